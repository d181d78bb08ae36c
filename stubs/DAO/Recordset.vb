' Stand-in for DAO's Recordset: the rows of a table or a query of an SQLite database (SqlEngine),
' read when it is opened, with a current record. The parts only read recordsets.

''' <summary>The rows of a query and a current record.</summary>
Public Class Recordset
    Private m_Rows As DataTable
    Private m_Position As Integer

    Friend Sub New(ByVal Database As SqlEngine.SqlDatabase, ByVal Source As String)
        m_Rows = Database.Query(Source)
        Fields = New Fields(Me, m_Rows.Columns)
    End Sub

    Public ReadOnly Property Fields As Fields

    ''' <summary>rs("Name") is rs.Fields("Name"): Fields is the recordset's default member.</summary>
    Default Public ReadOnly Property Item(ByVal Index As Object) As Field
        Get
            Return Fields(Index)
        End Get
    End Property

    Private Function Rows() As DataTable
        If m_Rows Is Nothing Then Throw New InvalidOperationException("The recordset is closed.")
        Return m_Rows
    End Function

    ''' <summary>Whether the position is after the last record (or the recordset is empty).</summary>
    Public ReadOnly Property EOF As Boolean
        Get
            Return m_Position >= Rows().Rows.Count
        End Get
    End Property

    ''' <summary>The number of records.</summary>
    Public ReadOnly Property RecordCount As Integer
        Get
            Return Rows().Rows.Count
        End Get
    End Property

    Private Sub MoveTo(ByVal Position As Integer)
        If Rows().Rows.Count = 0 Then Throw New InvalidOperationException("No current record.")
        m_Position = Position
    End Sub

    Public Sub MoveFirst()
        MoveTo(0)
    End Sub

    Public Sub MoveLast()
        MoveTo(Rows().Rows.Count - 1)
    End Sub

    ''' <summary>Moves to the next record; after the last one, EOF is True.</summary>
    Public Sub MoveNext()
        If EOF Then Throw New InvalidOperationException("No current record.")
        m_Position += 1
    End Sub

    Friend Function GetValue(ByVal Index As Integer) As Object
        If EOF Then Throw New InvalidOperationException("No current record.")
        Return m_Rows.Rows(m_Position)(Index)
    End Function

    ''' <summary>Closes the recordset; the database stays open.</summary>
    Public Sub Close()
        m_Rows = Nothing
    End Sub
End Class
