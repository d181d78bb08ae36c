' Stand-in for the printers, encoders, readers and payment terminals behind the print task's
' drivers: no such device is here. Each device works on its own folder, named by the part of the
' printer's Param after the comma ("DISC,PRINTER1" is GLocalPath\DEVICE\PRINTER1):
'   OUT\       what it prints, one text file a ticket or document;
'   IN\CARD.TXT the ticket or card in its reader, dropped there by the user: its serial number on
'              the first line, the data on it on the next lines;
'   STATUS     when present, the status number the device reports (for example 7, printer off);
'   FIRMWARE.VER and UPDATES\<version>.fw its firmware version and the firmwares it can take.

''' <summary>The folder of a device, named by the part of its Param after the comma: GLocalPath\DEVICE\&lt;name&gt;.</summary>
Public Module DeviceFolder
    Public Function FolderOf(ByVal Param As String) As String
        Dim gb As GBasic.GGBasic = New GBasic.GBGlobal().GB
        Dim name As String = If(Param.Contains(","), Param.Substring(Param.IndexOf(",") + 1), Param)
        Return Path.Combine(gb.ConcatDirectoryFile(gb.GLocalPath, "DEVICE"), name.Trim())
    End Function
End Module

''' <summary>A device working on its folder.</summary>
Public MustInherit Class FileDevice
    Inherits GPrinterDriver

    Protected ReadOnly Property Folder As String
        Get
            Return DeviceFolder.FolderOf(Printer.Param)
        End Get
    End Property

    Public Overrides Function Init(ByVal Automatic As Boolean, ByRef ErrorMessage As String) As Boolean
        Try
            Directory.CreateDirectory(Path.Combine(Folder, "OUT"))
            Directory.CreateDirectory(Path.Combine(Folder, "IN"))
            Return True
        Catch ex As Exception
            ErrorMessage = ex.Message
            Return False
        End Try
    End Function

    Public Overrides Function GetStatus() As ERequestStatus
        Dim statusFile As String = Path.Combine(Folder, "STATUS")
        If File.Exists(statusFile) Then Return CType(CInt(File.ReadAllText(statusFile).Trim()), ERequestStatus)
        Return ERequestStatus.ESuccess
    End Function

    ''' <summary>Writes what is printed to OUT; returns the text written.</summary>
    Protected Function Output(ByVal Request As GRequest, ByVal Header As String) As String
        Dim text As String = Header & vbCrLf & String.Join(vbCrLf, Request.Lines) & vbCrLf
        File.WriteAllText(Path.Combine(Folder, "OUT", Path.GetFileNameWithoutExtension(Request.BuildFileName()) & "-" & (Request.NumberOfPrinted + 1) & ".txt"), text)
        Return text
    End Function

    ''' <summary>Prints one copy of a document.</summary>
    Public Overrides Function Cancel(ByVal Request As GRequest) As ERequestStatus
        Try
            Output(Request, Request.Code.Value)
        Catch ex As Exception
            Request.StatusText = ex.Message
            Return ERequestStatus.EError
        End Try
        Return Printed(Request)
    End Function

    ''' <summary>Counts one more copy printed and writes the request's state.</summary>
    Protected Function Printed(ByVal Request As GRequest) As ERequestStatus
        Request.NumberOfPrinted += 1
        Request.Status = ERequestStatus.ESuccess
        Request.UpdateInProcess()
        Return Request.Status
    End Function

    Public Overrides Function Edit(ByVal Request As GRequest, ByRef Data As String) As ERequestStatus
        Return Cancel(Request)
    End Function

    Public Overrides Sub ConfigureAndTest(ByVal Silent As Boolean)
        Dim testFile As String = Path.Combine(Folder, "OUT", "TEST.txt")
        File.WriteAllText(testFile, Printer.LocalPrinterCode & " - " & Printer.PrinterName & " (" & Printer.Param & ")" & vbCrLf & "Test " & DateTime.Now.ToString("s") & vbCrLf)
        If Not Silent Then MsgBox("Test printed: " & testFile, MsgBoxStyle.Information, Printer.PrinterName)
    End Sub
End Class

''' <summary>A document or label printer.</summary>
Public Class DocumentPrinterDevice
    Inherits FileDevice
End Class
