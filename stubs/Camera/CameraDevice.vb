' Stand-in for the camera that takes the photos of the cards and tickets, and for its capture
' driver: no camera is here. The camera works on its folder, named by its Param as a printer's is
' ("DISC,CAMERA" is GLocalPath\DEVICE\CAMERA):
'   IN\     the photo to take, an image file (.jpg, .jpeg, .png, .bmp) that the user drops there;
'   TAKEN\  the photos taken: taking a photo reads the newest file of IN and moves it here, so that
'           each photo is taken once.

''' <summary>A camera working on its folder.</summary>
Public Class CameraDevice
    Private Shared ReadOnly PhotoExtensions As String() = {".jpg", ".jpeg", ".png", ".bmp"}

    Private ReadOnly m_Folder As String

    Public Sub New(ByVal Camera As GDevice.GCamera)
        m_Folder = PrinterDevices.DeviceFolder.FolderOf(Camera.Param)
    End Sub

    ''' <summary>The folder the user drops the photo to take into.</summary>
    Public ReadOnly Property InFolder As String
        Get
            Return Path.Combine(m_Folder, "IN")
        End Get
    End Property

    ''' <summary>Connects to the camera (makes its folders); False when it can't.</summary>
    Public Function Open() As Boolean
        Try
            Directory.CreateDirectory(InFolder)
            Directory.CreateDirectory(Path.Combine(m_Folder, "TAKEN"))
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>Takes a photo: the newest image of IN; False when there is none or it can't be read.</summary>
    Public Function TakePhoto(ByRef Photo As Image) As Boolean
        If Not Directory.Exists(InFolder) Then Return False
        Dim newest As String = Directory.GetFiles(InFolder).Where(Function(f) PhotoExtensions.Contains(Path.GetExtension(f).ToLowerInvariant())).
            OrderByDescending(Function(f) File.GetLastWriteTimeUtc(f)).FirstOrDefault()
        If newest Is Nothing Then Return False
        Try
            Using stream As New MemoryStream(File.ReadAllBytes(newest)), picture As Image = Image.FromStream(stream)
                Photo = New Bitmap(picture)
            End Using
            Dim taken As String = Path.Combine(m_Folder, "TAKEN", Path.GetFileName(newest))
            If File.Exists(taken) Then File.Delete(taken)
            File.Move(newest, taken)
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function
End Class
