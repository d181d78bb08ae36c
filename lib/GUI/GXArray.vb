''' <summary>
''' A table of values in two dimensions, rows (dimension 1) and columns (dimension 2), each
''' numbered from the lower bound that Redim gives (0 otherwise), that a grid shows and edits
''' (BindToGrid). An empty cell reads Nothing. A row inserted or removed in the middle moves the
''' values of the rows after it, so that row n of the table stays row n of the grid.
''' </summary>
Public Class GXArray
    Private ReadOnly m_Table As New DataTable()
    Private m_RowLow As Integer
    Private m_ColLow As Integer

    ''' <summary>Gives the table its bounds; the values whose row and column stay are kept.</summary>
    Public Sub [Redim](ByVal RowLow As Integer, ByVal RowHigh As Integer, ByVal ColLow As Integer, ByVal ColHigh As Integer)
        m_RowLow = RowLow
        m_ColLow = ColLow
        While m_Table.Columns.Count > ColHigh - ColLow + 1
            m_Table.Columns.RemoveAt(m_Table.Columns.Count - 1)
        End While
        If m_Table.Columns.Count < ColHigh - ColLow + 1 Then AddColumn(GetType(Object), ColHigh - ColLow + 1 - m_Table.Columns.Count)
        NumberOfRows = Math.Max(0, RowHigh - RowLow + 1)
    End Sub

    ''' <summary>Adds Count columns whose values are of type Type.</summary>
    Public Sub AddColumn(ByVal Type As Type, ByVal Count As Integer)
        For i As Integer = 1 To Count
            m_Table.Columns.Add(CStr(m_Table.Columns.Count), Type)
        Next
    End Sub

    ''' <summary>Adds one column for each type given, in order.</summary>
    Public Sub AddColumnsRange(ByVal ParamArray Types() As Type)
        For Each columnType As Type In Types
            AddColumn(columnType, 1)
        Next
    End Sub

    ''' <summary>The number of rows; new rows are empty, rows past the new number are dropped.</summary>
    Public Property NumberOfRows() As Integer
        Get
            Return m_Table.Rows.Count
        End Get
        Set(ByVal value As Integer)
            While m_Table.Rows.Count < value
                m_Table.Rows.Add(m_Table.NewRow())
            End While
            While m_Table.Rows.Count > value
                m_Table.Rows.RemoveAt(m_Table.Rows.Count - 1)
            End While
        End Set
    End Property

    ''' <summary>The first row (Dimension 1) or column (Dimension 2).</summary>
    Public Function LowerBound(ByVal Dimension As Integer) As Integer
        Return If(Dimension = 1, m_RowLow, m_ColLow)
    End Function

    ''' <summary>The last row (Dimension 1) or column (Dimension 2); one below LowerBound when there is none.</summary>
    Public Function UpperBound(ByVal Dimension As Integer) As Integer
        Return If(Dimension = 1, m_RowLow + m_Table.Rows.Count, m_ColLow + m_Table.Columns.Count) - 1
    End Function

    Public Property Value(ByVal Row As Integer, ByVal Col As Integer) As Object
        Get
            Dim cell As Object = m_Table.Rows(Row - m_RowLow)(Col - m_ColLow)
            Return If(IsDBNull(cell), Nothing, cell)
        End Get
        Set(ByVal value As Object)
            m_Table.Rows(Row - m_RowLow)(Col - m_ColLow) = If(value, DBNull.Value)
        End Set
    End Property

    ''' <summary>Removes every row; the columns stay.</summary>
    Public Sub Clear()
        m_Table.Rows.Clear()
    End Sub

    ''' <summary>Puts an empty row at Row, the rows from there moving down by one.</summary>
    Public Sub InsertRowAt(ByVal Row As Integer)
        NumberOfRows += 1
        For i As Integer = m_Table.Rows.Count - 1 To Row - m_RowLow + 1 Step -1
            m_Table.Rows(i).ItemArray = m_Table.Rows(i - 1).ItemArray
        Next
        m_Table.Rows(Row - m_RowLow).ItemArray = Enumerable.Repeat(Of Object)(DBNull.Value, m_Table.Columns.Count).ToArray()
    End Sub

    ''' <summary>Removes the row Row, the rows after it moving up by one.</summary>
    Public Sub RemoveRowAt(ByVal Row As Integer)
        For i As Integer = Row - m_RowLow To m_Table.Rows.Count - 2
            m_Table.Rows(i).ItemArray = m_Table.Rows(i + 1).ItemArray
        Next
        NumberOfRows -= 1
    End Sub

    ''' <summary>Removes the row (Dimension 1) or the column (Dimension 2) at Index.</summary>
    Public Sub Delete(ByVal Dimension As Integer, ByVal Index As Integer)
        If Dimension = 1 Then
            RemoveRowAt(Index)
        Else
            m_Table.Columns.RemoveAt(Index - m_ColLow)
        End If
    End Sub

    ''' <summary>
    ''' Makes a grid show the table: its columns keep their layout and show the table's columns in
    ''' order; what the user types in a cell goes into the table.
    ''' </summary>
    Public Sub BindToGrid(ByVal Grid As C1.Win.C1TrueDBGrid.C1TrueDBGrid)
        Grid.SetDataBinding(m_Table, "", True)
    End Sub
End Class

''' <summary>Tables (GXArray) found by a key.</summary>
Public Class GCollectionGXArray
    Inherits GBasic.GGenericCollection(Of GXArray)

    ''' <summary>The table of a key; a key that is not there raises an error.</summary>
    Default Public Overloads ReadOnly Property Item(ByVal Key As String) As GXArray
        Get
            If Not ExistItem(Key) Then Throw New ArgumentException("Item not found in this collection: " & Key)
            Return FindItem(Key)
        End Get
    End Property
End Class

''' <summary>The look of the grids of the applications.</summary>
Public Class GTDBGrid
    ''' <summary>Draws a grid flat: one thin border around it, flat headings and row selectors.</summary>
    Public Shared Sub SetFlatStyle(ByVal Grid As C1.Win.C1TrueDBGrid.C1TrueDBGrid)
        Grid.BorderStyle = BorderStyle.FixedSingle
        Grid.EnableHeadersVisualStyles = False
        Grid.ColumnHeadersBorderStyle = DataGridViewHeaderBorderStyle.Single
        Grid.RowHeadersBorderStyle = DataGridViewHeaderBorderStyle.Single
    End Sub
End Class
