''' <summary>Hands out the one GGBasic engine of the process.</summary>
Public Class GBGlobal
    Private Shared ReadOnly m_GB As New GGBasic()

    Public ReadOnly Property GB() As GGBasic
        Get
            Return m_GB
        End Get
    End Property
End Class

''' <summary>
''' The basic engine: the roots of the installation and the file helpers. Every root comes from
''' the G7ROOT setting (the C:\Geski7 folder on Windows).
''' </summary>
Partial Public Class GGBasic
    Public Enum EInitMessages
        EimCannotReadMsgPrtConfig
        EimCannotReadMessage
        EIMInitMessageFailed
        EIMFileNotFound
        EFIMMessage
        EFIMDefaultMessage
        Ini
        Message
    End Enum

    Private m_G7Path As String

    Public ReadOnly Property FSystem As New GFSystem()

    ''' <summary>The last error of the engine.</summary>
    Public ReadOnly Property [Error] As New GError()

    ''' <summary>Text of an init failure, given before any message file can be read.</summary>
    Public Shared Function MessageForInit(ByVal message As EInitMessages) As String
        Select Case message
            Case EInitMessages.EimCannotReadMsgPrtConfig, EInitMessages.EFIMMessage
                Return "Cannot read the message file name in the configuration file"
            Case EInitMessages.EIMFileNotFound
                Return "File not found:"
            Case EInitMessages.Ini
                Return "Cannot read the configuration file"
            Case Else
                Return "Cannot read the message file"
        End Select
    End Function

    ''' <summary>Records an init failure as a critical error and shows it to the user.</summary>
    Public Sub ErrorInitMessage(ByVal Message As String, ByVal [Class] As String, ByVal Method As String, ByVal Info As String)
        [Error].InitWithString(Message, EErrorLevel.Critical, [Class], Method, Info, "", 0, "")
        MsgBox(Message & If(Info = "", "", vbCrLf & Info), MsgBoxStyle.Critical)
    End Sub

    ''' <summary>Reads the roots; with Reload False, roots already read are kept.</summary>
    Public Function Init(Optional ByVal Reload As Boolean = True) As Boolean
        If Reload OrElse m_G7Path Is Nothing Then
            m_G7Path = If(Environment.GetEnvironmentVariable("G7ROOT"), "C:\Geski7")
            m_GPath = GBasicCS.GG7.GetGPath()
            m_GCurrentPath = GBasicCS.GG7.GetGCurrentPath()
            m_GSharedPath = GBasicCS.GG7.GetGSharedPath()
            GBasicCS.GTrace.Folder = ConcatDirectoryFile(GLocalPath, "TRACE")
            Config.Init(ConcatDirectoryFile(GPath, "INI\GBasic.ini"))
            Dim season As New GConfig()
            season.Init(ConcatDirectoryFile(GPath, "INI\GSeason.ini"))
            season.ReadString("Season", "Code", "", ActiveSeasonCode, False)
            season.ReadString("Season", "Label", "", ActiveSeasonLabel, False)
        End If
        Return Directory.Exists(m_G7Path)
    End Function

    Public ReadOnly Property G7Path() As String
        Get
            Return m_G7Path
        End Get
    End Property

    Private m_GPath As String
    Private m_GCurrentPath As String

    ''' <summary>The working data (GBasicCS.GG7 keeps it; G7Path unless the admin moved it).</summary>
    Public Property GPath() As String
        Get
            Return m_GPath
        End Get
        Set(ByVal Value As String)
            m_GPath = Value
        End Set
    End Property

    ''' <summary>The season in use (GPath\INI\GSeason.ini [Season] Code and Label).</summary>
    Public Property ActiveSeasonCode As String = ""
    Public Property ActiveSeasonLabel As String = ""

    ''' <summary>The root of the databases shared by the cash desks.</summary>
    Private m_GSharedPath As String

    Public ReadOnly Property GSharedPath() As String
        Get
            Return m_GSharedPath
        End Get
    End Property

    ''' <summary>The data root of the current season (GBasicCS.GG7 keeps it).</summary>
    Public Property GCurrentPath() As String
        Get
            Return m_GCurrentPath
        End Get
        Set(ByVal Value As String)
            m_GCurrentPath = Value
        End Set
    End Property

    Public ReadOnly Property GLocalPath() As String
        Get
            Return m_G7Path
        End Get
    End Property

    ''' <summary>Joins a folder and a file name with one backslash between them.</summary>
    Public Function ConcatDirectoryFile(ByVal Directory As String, ByVal FileName As String) As String
        If Directory.EndsWith("\") OrElse Directory.EndsWith("/") Then Return Directory & FileName
        Return Directory & "\" & FileName
    End Function
End Class

Partial Public Class GFSystem
    Public Sub Sleep(ByVal Milliseconds As Integer)
        Threading.Thread.Sleep(Milliseconds)
    End Sub
End Class

''' <summary>The engine under its bare name GB, for the code that imports the GBasic namespace.</summary>
Public Module GBGlobals
    Public ReadOnly Property GB() As GGBasic
        Get
            Return New GBGlobal().GB
        End Get
    End Property
End Module
