' Stand-in for the query task, the program that carries the queries of a till started in query mode
' (queryrental) to the central servers: no central server is here, the servers are the local
' databases, so there is nothing to carry. The till makes it by CreateObject("GTSKQuery.GGTSKQuery").

''' <summary>The link of the till to the query task.</summary>
Public Class GGTSKQuery
    Private m_Open As Boolean

    ''' <summary>Opens the link; True when the task carries the queries.</summary>
    Public Function Init() As Boolean
        m_Open = True
        Return m_Open
    End Function

    ''' <summary>Closes the link.</summary>
    Public Sub ExitTskQuery()
        m_Open = False
    End Sub
End Class
