' Stand-in for the event arguments of the data grid control C1TrueDBGrid, which does not exist on
' this machine. Rows are counted from 0 in the order of the bound list, columns by their index in
' C1TrueDBGrid.Columns.

''' <summary>Arguments of FetchCellStyle: the style of one cell, which the handler may change.</summary>
Public Class FetchCellStyleEventArgs
    Inherits EventArgs

    Private ReadOnly m_Row As Integer
    Private ReadOnly m_Col As Integer
    Private ReadOnly m_CellStyle As Style

    Friend Sub New(ByVal row As Integer, ByVal col As Integer, ByVal cellStyle As Style)
        m_Row = row
        m_Col = col
        m_CellStyle = cellStyle
    End Sub

    ''' <summary>The row of the cell (its bookmark).</summary>
    Public ReadOnly Property Row() As Integer
        Get
            Return m_Row
        End Get
    End Property

    ''' <summary>The column of the cell.</summary>
    Public ReadOnly Property Col() As Integer
        Get
            Return m_Col
        End Get
    End Property

    ''' <summary>The style the cell is drawn with; it holds the row's style when the handler is called.</summary>
    Public ReadOnly Property CellStyle() As Style
        Get
            Return m_CellStyle
        End Get
    End Property
End Class

''' <summary>Arguments of FetchRowStyle: the style of one row, which the handler may change.</summary>
Public Class FetchRowStyleEventArgs
    Inherits EventArgs

    Private ReadOnly m_Row As Integer
    Private ReadOnly m_CellStyle As Style

    Friend Sub New(ByVal row As Integer, ByVal cellStyle As Style)
        m_Row = row
        m_CellStyle = cellStyle
    End Sub

    ''' <summary>The row (its bookmark).</summary>
    Public ReadOnly Property Row() As Integer
        Get
            Return m_Row
        End Get
    End Property

    ''' <summary>The style every cell of the row is drawn with.</summary>
    Public ReadOnly Property CellStyle() As Style
        Get
            Return m_CellStyle
        End Get
    End Property
End Class

''' <summary>Arguments of FormatText: the text a cell shows, which the handler may replace.</summary>
Public Class FormatTextEventArgs
    Inherits EventArgs

    Private ReadOnly m_ColIndex As Integer
    Private m_Value As String

    Friend Sub New(ByVal colIndex As Integer, ByVal value As String)
        m_ColIndex = colIndex
        m_Value = value
    End Sub

    ''' <summary>The column of the cell.</summary>
    Public ReadOnly Property ColIndex() As Integer
        Get
            Return m_ColIndex
        End Get
    End Property

    ''' <summary>The cell's value as text; what the handler leaves here is shown.</summary>
    Public Property Value() As String
        Get
            Return m_Value
        End Get
        Set(ByVal value As String)
            m_Value = value
        End Set
    End Property
End Class

''' <summary>Arguments of RowColChange, raised when the current row or column has changed.</summary>
Public Class RowColChangeEventArgs
    Inherits EventArgs
End Class

''' <summary>Arguments of BeforeColUpdate, raised before an edited cell's new text is written to the row.</summary>
Public Class BeforeColUpdateEventArgs
    Inherits EventArgs

    Private ReadOnly m_ColIndex As Integer
    Private ReadOnly m_OldValue As Object

    Friend Sub New(ByVal colIndex As Integer, ByVal oldValue As Object)
        m_ColIndex = colIndex
        m_OldValue = oldValue
    End Sub

    ''' <summary>The column of the edited cell; Columns(ColIndex).Value gives the new text meanwhile.</summary>
    Public ReadOnly Property ColIndex() As Integer
        Get
            Return m_ColIndex
        End Get
    End Property

    ''' <summary>The value the cell held before the edit.</summary>
    Public ReadOnly Property OldValue() As Object
        Get
            Return m_OldValue
        End Get
    End Property
End Class

''' <summary>Arguments of BeforeColEdit, raised before a cell opens for editing.</summary>
Public Class BeforeColEditEventArgs
    Inherits EventArgs

    Private ReadOnly m_ColIndex As Integer
    Private m_Cancel As Boolean

    Friend Sub New(ByVal colIndex As Integer)
        m_ColIndex = colIndex
    End Sub

    ''' <summary>The column of the cell.</summary>
    Public ReadOnly Property ColIndex() As Integer
        Get
            Return m_ColIndex
        End Get
    End Property

    ''' <summary>True keeps the cell closed.</summary>
    Public Property Cancel() As Boolean
        Get
            Return m_Cancel
        End Get
        Set(ByVal value As Boolean)
            m_Cancel = value
        End Set
    End Property
End Class
