''' <summary>
''' The rows of a query, read one at a time in the manner of an RDO result set: the current row's
''' columns by name or number (from 0), EOF after the last row.
''' </summary>
Public Class GMDBResultSet
    Private ReadOnly m_Table As DataTable
    Private m_Position As Integer

    Public Sub New(ByVal Table As DataTable)
        m_Table = Table
    End Sub

    Public ReadOnly Property EOF As Boolean
        Get
            Return m_Table Is Nothing OrElse m_Position >= m_Table.Rows.Count
        End Get
    End Property

    Public Sub MoveNext()
        m_Position += 1
    End Sub

    Public Sub MoveFirst()
        m_Position = 0
    End Sub

    Public ReadOnly Property FieldCount As Integer
        Get
            Return m_Table.Columns.Count
        End Get
    End Property

    ''' <summary>A column of the current row, by name or by number; the default member, as in RDO.</summary>
    Default Public ReadOnly Property rdoColumns(ByVal NameOrIndex As Object) As GMDBColumn
        Get
            Dim column As DataColumn = If(TypeOf NameOrIndex Is String, m_Table.Columns(CStr(NameOrIndex)), m_Table.Columns(CInt(NameOrIndex)))
            If column Is Nothing Then Throw New ArgumentException("Item not found in this collection: " & CStr(NameOrIndex))
            Return New GMDBColumn(column.ColumnName, m_Table.Rows(m_Position)(column))
        End Get
    End Property

    Public ReadOnly Property Fields(ByVal NameOrIndex As Object) As GMDBColumn
        Get
            Return rdoColumns(NameOrIndex)
        End Get
    End Property

    Public Sub Close()
        m_Position = Integer.MaxValue
    End Sub
End Class

''' <summary>One column of a result set's current row.</summary>
Public Class GMDBColumn
    Public ReadOnly Property Name As String
    ''' <summary>The value; DBNull.Value for Null.</summary>
    Public ReadOnly Property Value As Object

    Friend Sub New(ByVal Name As String, ByVal Value As Object)
        Me.Name = Name
        Me.Value = Value
    End Sub
End Class
