Imports GBasic

''' <summary>Hands out the one GGReportClient engine of the process.</summary>
Public Class GRCGlobal
    Private Shared ReadOnly m_GRC As New GGReportClient()

    Public ReadOnly Property GRC() As GGReportClient
        Get
            Return m_GRC
        End Get
    End Property
End Class

''' <summary>
''' The engine of the client reports: reports made from the client server (GGC's database), laid
''' out by the report files of G7Path\DesignReport and written out by GUI.GReportDoc.
''' </summary>
Public Class GGReportClient
    ''' <summary>The last error of the engine.</summary>
    Public ReadOnly Property [Error] As New GError()

    Friend Shared ReadOnly Property GGC() As GGCLient.GGGCLient
        Get
            Return New GGCLient.GGCGlobal().GGC
        End Get
    End Property

    ''' <summary>Makes the engine ready; False, with Error set, when the client server can't be reached.</summary>
    Public Function Init() As Boolean
        If GGC.IsConnected() Then Return True
        [Error].InitWithString("Cannot reach the client server", EErrorLevel.EError, "GGReportClient", "Init", GGC.DSN, "", 0, "")
        Return False
    End Function
End Class
