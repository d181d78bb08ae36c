''' <summary>
''' The applications of the product line. A name that the code gives in several forms stands for
''' one application: the sale till is GUISale, Sale, SO or ApplicationWKstationConnect (its
''' connection window), its adjustment mode GUIAdj, EAPAdj, Adjustement or AutoCAD.
''' </summary>
Public Enum ApplicationEnum
    APPLI_GTSKPrinting = 0
    GUISale = 1
    Sale = GUISale
    SO = GUISale
    ApplicationWKstationConnect = GUISale
    GUIAdj = 2
    EAPAdj = GUIAdj
    Adjustement = GUIAdj
    AutoCAD = GUIAdj
End Enum

''' <summary>
''' Names, titles and icons of the applications. The icon of an application is the resource
''' &lt;name&gt;.ico; its title is the message of domain 0 numbered as the application in the file
''' G7Path\Message\GPLApplication.MSG.
''' </summary>
Public Class GGPLApplication
    Private Const MessageFile As String = "GPLApplication.MSG"

    Private Shared m_Titles As GBasic.GMMessage

    Public Function Init() As Boolean
        Return True
    End Function

    Public Function GetApplicationName(ByVal Application As ApplicationEnum) As String
        Select Case Application
            Case ApplicationEnum.GUISale
                Return "GUISale"
            Case ApplicationEnum.GUIAdj
                Return "GUIAdj"
            Case Else
                Return Application.ToString().Replace("APPLI_", "")
        End Select
    End Function

    ''' <summary>The title shown in the windows of the application; its name when no title can be read.</summary>
    Public Function GetApplicationTitle(ByVal Application As ApplicationEnum) As String
        If m_Titles Is Nothing Then m_Titles = ReadTitles()
        If m_Titles Is Nothing Then Return GetApplicationName(Application)
        Return m_Titles.FindMessage(0, Application)
    End Function

    Public Function GetApplicationIcon(ByVal Application As ApplicationEnum) As System.Drawing.Icon
        Return New System.Drawing.Icon(GetType(GGPLApplication).Assembly.GetManifestResourceStream("GPLApplication." & GetApplicationName(Application) & ".ico"))
    End Function

    ''' <summary>Reads the titles; Nothing when the message file can't be read.</summary>
    Private Shared Function ReadTitles() As GBasic.GMMessage
        Dim gb As GBasic.GGBasic = New GBasic.GBGlobal().GB
        If gb.G7Path Is Nothing Then gb.Init(False)
        Dim titles As New GBasic.GMMessage()
        If Not titles.Init(gb.ConcatDirectoryFile(gb.G7Path, "Message\" & MessageFile)) Then Return Nothing
        Return titles
    End Function
End Class
