Imports GBasic

''' <summary>Hands out the one GGGGUISale engine of the process.</summary>
Public Class GUISaleGlobal
    Private Shared ReadOnly m_GGUISale As New GGGGUISale()

    Public ReadOnly Property GGUISale() As GGGGUISale
        Get
            Return m_GGUISale
        End Get
    End Property
End Class

''' <summary>
''' The sale till's library form: the till's local database, named by the DSN GUISale that the till
''' saves at its start (its season's LocalDB\&lt;season&gt;\GUISale.MDB), reached through DAO. The
''' admin component reads and writes the till's table SCashStateControl through it.
''' </summary>
Public Class GGGGUISale
    Private Function Open() As GMDBDAO
        Dim db As New GMDBDAO()
        If db.Init(GDsn.FileOf("GUISale")) Then Return db
        Return Nothing
    End Function

    ''' <summary>Runs a query; Result reads its rows and Number gets how many there are.</summary>
    Public Function ExecuteQueryWithResult(ByVal Sql As String, ByRef Result As DAO.Recordset, ByRef Number As Integer) As Boolean
        Dim db As GMDBDAO = Open()
        If db Is Nothing Then Return False
        Try
            Return db.ExecuteQueryWithResult(Sql, Result, Number)
        Finally
            db.Dispose()
        End Try
    End Function

    Public Function ExecuteQuery(ByVal Sql As String) As Boolean
        Dim db As GMDBDAO = Open()
        If db Is Nothing Then Return False
        Try
            Return db.ExecuteQuery(Sql)
        Finally
            db.Dispose()
        End Try
    End Function
End Class
