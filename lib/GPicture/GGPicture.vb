Imports GBasic

''' <summary>Hands out the one GGPicture engine of the process.</summary>
Public Class GPGlobal
    Private Shared ReadOnly m_GP As New GGPicture()

    Public ReadOnly Property GP() As GGPicture
        Get
            Return m_GP
        End Get
    End Property
End Class

''' <summary>
''' The photo engine: photos taken with the camera of this computer (GDevice's camera) in a
''' window, saved as JPEG files, and prepared for printing on tickets (GLocalPath\PRINT\PHOTO, where
''' the print task finds them and GDev.DeletePhoto clears them).
''' </summary>
Public Class GGPicture
    Private m_Camera As Camera.CameraDevice

    Friend Shared ReadOnly Property GB() As GGBasic
        Get
            Return New GBGlobal().GB
        End Get
    End Property

    ''' <summary>Connects to the camera of this computer; False when it has none or it can't be reached.</summary>
    Public Function Init() As Boolean
        Dim device As New GDevice.GCamera()
        m_Camera = Nothing
        If Not New GDevice.GDevGlobal().GDev.FindCamera(device) Then Return False
        Dim camera As New Camera.CameraDevice(device)
        If Not camera.Open() Then Return False
        m_Camera = camera
        Return GB.MakeDirectory(GB.ConcatDirectoryFile(GB.GLocalPath, "PRINT\PHOTO"))
    End Function

    ''' <summary>
    ''' Opens the photo window over Owner, titled Title, for a ticket that the printer
    ''' LocalPrinterCode (0 for none) prints. Finish saves the photo taken as the JPEG file Path.
    ''' An Obligatory photo can't be left out: the window then offers no way on without one but
    ''' giving up the ticket.
    ''' </summary>
    Public Function Show(ByVal Owner As IWin32Window, ByVal Title As String, ByVal LocalPrinterCode As Short, ByVal Obligatory As Boolean, ByVal Path As String) As GDeclaration.EGPShowResult
        If m_Camera Is Nothing AndAlso Not Init() Then Return GDeclaration.EGPShowResult.EGPRCancel
        Dim printer As GDevice.GPrinter = If(LocalPrinterCode = 0, Nothing, GDevice.GPrinter.GetPrinter(LocalPrinterCode))
        Using window As New frmPicture(m_Camera, Title, If(printer Is Nothing, "", printer.PrinterName), Obligatory, Path)
            window.ShowDialog(Owner)
            Return window.Result
        End Using
    End Function

    ''' <summary>
    ''' Prepares the photo Path for printing on a ticket of Device: it is copied to
    ''' GLocalPath\PRINT\PHOTO\&lt;FileName&gt;.jpg, where the print task takes it.
    ''' </summary>
    Public Sub PrepareToEdit(ByVal Device As GDevice.GPrinter, ByVal Path As String, ByVal FileName As String)
        Dim folder As String = GB.ConcatDirectoryFile(GB.GLocalPath, "PRINT\PHOTO")
        If Not File.Exists(Path) OrElse Not GB.MakeDirectory(folder) Then Return
        GB.CopyFile(Path, GB.ConcatDirectoryFile(folder, FileName & ".jpg"), True)
    End Sub
End Class
