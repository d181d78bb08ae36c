' Stand-in for the columns and split of the data grid control C1TrueDBGrid, which does not exist on
' this machine. A data column (C1TrueDBGrid.Columns) is bound to a field of the list and reads and
' writes its cells; its display column (Splits(0).DisplayColumns) holds how it is shown. The grid
' has one split.

''' <summary>A column of the grid: its caption, its field and the values of its cells.</summary>
Public Class C1DataColumn
    Private ReadOnly m_Grid As C1TrueDBGrid
    Private ReadOnly m_GridColumn As New DataGridViewTextBoxColumn()
    Private ReadOnly m_Display As C1DisplayColumn
    Private m_DataField As String

    Friend Sub New(ByVal grid As C1TrueDBGrid, ByVal caption As String, ByVal dataField As String)
        m_Grid = grid
        m_DataField = dataField
        m_GridColumn.HeaderText = caption
        m_GridColumn.SortMode = DataGridViewColumnSortMode.NotSortable
        m_GridColumn.MinimumWidth = 2
        m_Display = New C1DisplayColumn(grid, m_GridColumn)
    End Sub

    Friend ReadOnly Property GridColumn() As DataGridViewTextBoxColumn
        Get
            Return m_GridColumn
        End Get
    End Property

    Friend ReadOnly Property Display() As C1DisplayColumn
        Get
            Return m_Display
        End Get
    End Property

    ''' <summary>The column's index in C1TrueDBGrid.Columns.</summary>
    Friend ReadOnly Property Index() As Integer
        Get
            Return m_GridColumn.Index
        End Get
    End Property

    ''' <summary>The text of the column's heading.</summary>
    Public Property Caption() As String
        Get
            Return m_GridColumn.HeaderText
        End Get
        Set(ByVal value As String)
            m_GridColumn.HeaderText = value
        End Set
    End Property

    ''' <summary>
    ''' The name of the field of the bound list that the column shows. Empty binds it to the field at
    ''' the column's own position.
    ''' </summary>
    Public Property DataField() As String
        Get
            Return m_DataField
        End Get
        Set(ByVal value As String)
            m_DataField = If(value, "")
            m_Grid.DataFieldChanged()
        End Set
    End Property

    ''' <summary>
    ''' The value of the column in the current row: while its cell is being edited, the text typed so
    ''' far; "" when the grid has no current row. Setting it while the cell is edited replaces the
    ''' typed text; otherwise it writes the value to the row.
    ''' </summary>
    Public Property Value() As Object
        Get
            Return m_Grid.GetCurrentValue(Me, False)
        End Get
        Set(ByVal value As Object)
            m_Grid.SetCurrentValue(Me, value)
        End Set
    End Property

    ''' <summary>The text the column shows in the current row (after FormatText); "" when the grid has no current row.</summary>
    Public ReadOnly Property Text() As String
        Get
            Return CStr(m_Grid.GetCurrentValue(Me, True))
        End Get
    End Property

    ''' <summary>The value of the column in the row of that bookmark.</summary>
    ''' <exception cref="ArgumentOutOfRangeException">No row has that bookmark.</exception>
    Public ReadOnly Property CellValue(ByVal bookmark As Integer) As Object
        Get
            Return m_Grid.GetCellValue(bookmark, Index)
        End Get
    End Property

    ''' <summary>The text the column shows in the row of that bookmark (after FormatText).</summary>
    ''' <exception cref="ArgumentOutOfRangeException">No row has that bookmark.</exception>
    Public ReadOnly Property CellText(ByVal bookmark As Integer) As String
        Get
            Return m_Grid.FormatCell(Index, m_Grid.GetCellValue(bookmark, Index))
        End Get
    End Property
End Class

''' <summary>The grid's columns, by index.</summary>
Public Class C1DataColumnCollection
    Private ReadOnly m_Columns As List(Of C1DataColumn)

    Friend Sub New(ByVal columns As List(Of C1DataColumn))
        m_Columns = columns
    End Sub

    Default Public ReadOnly Property Item(ByVal index As Integer) As C1DataColumn
        Get
            Return m_Columns(index)
        End Get
    End Property
End Class

''' <summary>How a column is shown in the split: visibility, width, styles and what the user may do with it.</summary>
Public Class C1DisplayColumn
    Private ReadOnly m_Grid As C1TrueDBGrid
    Private ReadOnly m_GridColumn As DataGridViewColumn
    Private ReadOnly m_Style As New Style()
    Private ReadOnly m_HeadingStyle As New Style()
    Private m_FetchStyle As Boolean
    Private m_Locked As Boolean
    Private m_AllowFocus As Boolean = True

    Friend Sub New(ByVal grid As C1TrueDBGrid, ByVal gridColumn As DataGridViewColumn)
        m_Grid = grid
        m_GridColumn = gridColumn
        AddHandler m_Style.Changed, AddressOf Style_Changed
        AddHandler m_HeadingStyle.Changed, AddressOf HeadingStyle_Changed
    End Sub

    Public Property Visible() As Boolean
        Get
            Return m_GridColumn.Visible
        End Get
        Set(ByVal value As Boolean)
            m_GridColumn.Visible = value
            m_Grid.ApplyColumnState()
        End Set
    End Property

    ''' <summary>The width in pixels.</summary>
    Public Property Width() As Integer
        Get
            Return m_GridColumn.Width
        End Get
        Set(ByVal value As Integer)
            m_GridColumn.Width = Math.Max(value, m_GridColumn.MinimumWidth)
        End Set
    End Property

    ''' <summary>The style of the column's cells, over the grid's Normal style.</summary>
    Public ReadOnly Property Style() As Style
        Get
            Return m_Style
        End Get
    End Property

    ''' <summary>The style of the column's heading, over the grid's Heading style.</summary>
    Public ReadOnly Property HeadingStyle() As Style
        Get
            Return m_HeadingStyle
        End Get
    End Property

    ''' <summary>Whether the user may drag the column's border.</summary>
    Public Property AllowSizing() As Boolean
        Get
            Return m_GridColumn.Resizable <> DataGridViewTriState.False
        End Get
        Set(ByVal value As Boolean)
            m_GridColumn.Resizable = If(value, DataGridViewTriState.True, DataGridViewTriState.False)
        End Set
    End Property

    ''' <summary>Whether the grid raises FetchCellStyle for each cell of the column it draws.</summary>
    Public Property FetchStyle() As Boolean
        Get
            Return m_FetchStyle
        End Get
        Set(ByVal value As Boolean)
            m_FetchStyle = value
            m_Grid.Invalidate()
        End Set
    End Property

    ''' <summary>Whether the column's cells are kept from editing.</summary>
    Public Property Locked() As Boolean
        Get
            Return m_Locked
        End Get
        Set(ByVal value As Boolean)
            m_Locked = value
            m_Grid.ApplyColumnState()
        End Set
    End Property

    ''' <summary>Whether a cell of the column may become the current cell; when not, clicks and keys pass it by.</summary>
    Public Property AllowFocus() As Boolean
        Get
            Return m_AllowFocus
        End Get
        Set(ByVal value As Boolean)
            m_AllowFocus = value
        End Set
    End Property

    Private Sub Style_Changed(ByVal sender As Object, ByVal e As EventArgs)
        m_Grid.Invalidate()
    End Sub

    Private Sub HeadingStyle_Changed(ByVal sender As Object, ByVal e As EventArgs)
        Dim cellStyle As DataGridViewCellStyle = m_GridColumn.HeaderCell.Style
        cellStyle.BackColor = m_HeadingStyle.BackColor
        cellStyle.ForeColor = m_HeadingStyle.ForeColor
        cellStyle.Font = m_HeadingStyle.Font
        If m_HeadingStyle.HorizontalAlignment = AlignHorzEnum.General Then
            cellStyle.Alignment = DataGridViewContentAlignment.NotSet
        Else
            cellStyle.Alignment = C1TrueDBGrid.CellAlignment(m_HeadingStyle.HorizontalAlignment, False, False)
        End If
    End Sub
End Class

''' <summary>The split's display columns, by index; they follow the order of C1TrueDBGrid.Columns.</summary>
Public Class C1DisplayColumnCollection
    Private ReadOnly m_Columns As List(Of C1DataColumn)

    Friend Sub New(ByVal columns As List(Of C1DataColumn))
        m_Columns = columns
    End Sub

    Default Public ReadOnly Property Item(ByVal index As Integer) As C1DisplayColumn
        Get
            Return m_Columns(index).Display
        End Get
    End Property
End Class

''' <summary>The grid's one split: the part of the grid that shows the display columns.</summary>
Public Class Split
    Private ReadOnly m_Grid As C1TrueDBGrid
    Private ReadOnly m_DisplayColumns As C1DisplayColumnCollection
    Private m_FetchRowStyles As Boolean

    Friend Sub New(ByVal grid As C1TrueDBGrid, ByVal columns As List(Of C1DataColumn))
        m_Grid = grid
        m_DisplayColumns = New C1DisplayColumnCollection(columns)
    End Sub

    Public ReadOnly Property DisplayColumns() As C1DisplayColumnCollection
        Get
            Return m_DisplayColumns
        End Get
    End Property

    ''' <summary>Whether the grid raises FetchRowStyle for each row it draws.</summary>
    Public Property FetchRowStyles() As Boolean
        Get
            Return m_FetchRowStyles
        End Get
        Set(ByVal value As Boolean)
            m_FetchRowStyles = value
            m_Grid.Invalidate()
        End Set
    End Property
End Class

''' <summary>The grid's splits; the grid has one, Splits(0).</summary>
Public Class SplitCollection
    Private ReadOnly m_Split As Split

    Friend Sub New(ByVal split As Split)
        m_Split = split
    End Sub

    ''' <exception cref="ArgumentOutOfRangeException">index is not 0.</exception>
    Default Public ReadOnly Property Item(ByVal index As Integer) As Split
        Get
            If index <> 0 Then Throw New ArgumentOutOfRangeException("index", index, "The grid has one split.")
            Return m_Split
        End Get
    End Property
End Class
