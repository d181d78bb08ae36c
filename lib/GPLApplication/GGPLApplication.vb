''' <summary>The applications of the product line.</summary>
Public Enum ApplicationEnum
    APPLI_GTSKPrinting
End Enum

''' <summary>Names and icons of the applications; each icon is the resource &lt;name&gt;.ico.</summary>
Public Class GGPLApplication
    Public Function Init() As Boolean
        Return True
    End Function

    Public Function GetApplicationName(ByVal Application As ApplicationEnum) As String
        Return Application.ToString().Replace("APPLI_", "")
    End Function

    Public Function GetApplicationIcon(ByVal Application As ApplicationEnum) As System.Drawing.Icon
        Return New System.Drawing.Icon(GetType(GGPLApplication).Assembly.GetManifestResourceStream("GPLApplication." & GetApplicationName(Application) & ".ico"))
    End Function
End Class
