Imports GBasic

''' <summary>Hands out the one GGReport engine of the process.</summary>
Public Class GRGlobal
    Private Shared ReadOnly m_GR As New GGReport()

    Public ReadOnly Property GR() As GGReport
        Get
            Return m_GR
        End Get
    End Property
End Class

''' <summary>
''' The engine of the sale reports: the reports of a cash session, made from its database (DSN
''' GCashState, the session's file), laid out by the report files of G7Path\DesignReport and
''' written out by GUI.GReportDoc (GLocalPath\REPORT), each under the header RSHeader.
''' </summary>
Public Class GGReport
    ''' <summary>The last error of the engine.</summary>
    Public ReadOnly Property [Error] As New GError()

    ''' <summary>The header of the reports: who and what they are about.</summary>
    Public ReadOnly Property RSHeader As New GRSHeader()

    Friend Shared ReadOnly Property GB() As GGBasic
        Get
            Return New GBGlobal().GB
        End Get
    End Property

    Friend Shared ReadOnly Property GR() As GGReport
        Get
            Return New GRGlobal().GR
        End Get
    End Property

    ''' <summary>Makes the engine ready: the folder the reports are written to; False, with Error set, when it can't be made.</summary>
    Public Function Init() As Boolean
        Dim folder As String = GB.ConcatDirectoryFile(GB.GLocalPath, "REPORT")
        If GB.MakeDirectory(folder) Then Return True
        [Error].InitWithString("Cannot make the report folder", EErrorLevel.EError, "GGReport", "Init", folder, "", 0, "")
        Return False
    End Function
End Class
