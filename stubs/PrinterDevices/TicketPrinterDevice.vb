''' <summary>
''' A ticket printer and encoder: it prints and numbers tickets, and reads, writes and takes back
''' the ticket in its reader (IN\CARD.TXT). With no ticket there, a read waits a moment and
''' answers EWrongTicketReading.
''' </summary>
Public Class TicketPrinterDevice
    Inherits FileDevice
    Implements IPrinterReadPermission, IPrinterRecycle, IPrinterRental, IFirmwareUpdatable

    Private ReadOnly Property CardFile As String
        Get
            Return Path.Combine(Folder, "IN", "CARD.TXT")
        End Get
    End Property

    ''' <summary>Reads the card into the request; False, with the request's status set, when none.</summary>
    Private Function ReadCard(ByVal Request As GRequest) As Boolean
        If Not File.Exists(CardFile) Then
            Threading.Thread.Sleep(250)
            Request.Status = ERequestStatus.EWrongTicketReading
            Request.StatusText = "No ticket in the reader"
            Return False
        End If
        Dim lines() As String = File.ReadAllLines(CardFile)
        Request.SerialNumber.Value = If(lines.Length > 0, lines(0).Trim(), "")
        Request.Data.Clear()
        Request.Data.AddRange(lines.Skip(1))
        Request.Status = ERequestStatus.ESuccess
        Return True
    End Function

    ''' <summary>Prints one ticket; one with no serial number gets the device's next one.</summary>
    Public Overrides Function Edit(ByVal Request As GRequest, ByRef Data As String) As ERequestStatus
        Dim serialFile As String = Path.Combine(Folder, "SERIAL")
        Try
            If Request.SerialNumber.Value = "" Then
                Dim serial As Integer = If(File.Exists(serialFile), CInt(File.ReadAllText(serialFile).Trim()), 0) + 1
                File.WriteAllText(serialFile, CStr(serial))
                Request.SerialNumber.Value = Printer.LocalPrinterCode & Format(serial, "00000000")
            End If
            If Request.RTicketsCodes.Count > 0 AndAlso Request.RTicketsCodes(1).PermissionSerialNumber = "" Then Request.RTicketsCodes(1).PermissionSerialNumber = Request.SerialNumber.Value
            Data = Output(Request, Request.Code.Value & " " & Request.MainTicketCode.Value & " No " & Request.GetControlNumber() & " Serial " & Request.SerialNumber.Value)
        Catch ex As Exception
            Request.StatusText = ex.Message
            Return ERequestStatus.EError
        End Try
        Return Printed(Request)
    End Function

    Public Function ReadPermission(ByVal Request As GRequest) As Boolean Implements IPrinterReadPermission.ReadPermission
        If Not ReadCard(Request) Then Return False
        Request.NumberOfPrinted = Request.Quantity
        Return True
    End Function

    Public Function GetSerialNumber(ByVal Request As GRequest) As Boolean Implements IPrinterReadPermission.GetSerialNumber
        If ReadCard(Request) Then Request.NumberOfPrinted += 1
        Request.UpdateInProcess()
        Return True
    End Function

    ''' <summary>
    ''' Takes back the ticket: its file goes to RECYCLED; one whose permissions only are erased
    ''' (the request's PermissionsRawData) stays in the reader.
    ''' </summary>
    Public Function Recycle(ByVal Request As GRequest) As Boolean Implements IPrinterRecycle.Recycle
        Dim done As Boolean = ReadCard(Request)
        If done Then
            If Request.PermissionsRawData = "" Then
                Directory.CreateDirectory(Path.Combine(Folder, "RECYCLED"))
                File.Move(CardFile, Path.Combine(Folder, "RECYCLED", Request.SerialNumber.Value & ".TXT"))
            End If
            Request.RRecycledKeycards.Add(Request.SerialNumber.Value)
            Request.NumberOfPrinted = 1
        End If
        Request.UpdateInProcess()
        Return done
    End Function

    Public Function RentalRead(ByVal Request As GRequest) As Boolean Implements IPrinterRental.RentalRead
        Dim done As Boolean = ReadCard(Request)
        If done Then Request.NumberOfPrinted = Request.Quantity
        Request.UpdateInProcess()
        Return done
    End Function

    ''' <summary>Writes the request's data onto the card, keeping its serial number.</summary>
    Public Function RentalWrite(ByVal Request As GRequest) As ERequestStatus Implements IPrinterRental.RentalWrite
        Dim written As New List(Of String)(Request.Data)
        If ReadCard(Request) Then
            File.WriteAllLines(CardFile, {Request.SerialNumber.Value}.Concat(written).ToArray())
            Request.Data.Clear()
            Request.Data.AddRange(written)
            Request.NumberOfPrinted += 1
        End If
        Request.UpdateInProcess()
        Return Request.Status
    End Function

    Public Function QueryFirmwareUpdates() As FirmwareUpdate() Implements IFirmwareUpdatable.QueryFirmwareUpdates
        Dim updatesFolder As String = Path.Combine(Folder, "UPDATES")
        If Not Directory.Exists(updatesFolder) Then Return New FirmwareUpdate() {}
        Return Directory.GetFiles(updatesFolder, "*.fw").Select(Function(f) New FirmwareUpdate With {.Version = Path.GetFileNameWithoutExtension(f), .FileName = f}).
            Where(Function(u) New Version(u.Version) > CurrentVersion()).OrderBy(Function(u) New Version(u.Version)).ToArray()
    End Function

    Private Function CurrentVersion() As Version
        Dim versionFile As String = Path.Combine(Folder, "FIRMWARE.VER")
        Return New Version(If(File.Exists(versionFile), File.ReadAllText(versionFile).Trim(), "1.0"))
    End Function

    ''' <summary>Installs a firmware; an empty image is refused.</summary>
    Public Function UpdateFirmware(ByVal Update As FirmwareUpdate) As Boolean Implements IFirmwareUpdatable.UpdateFirmware
        If New FileInfo(Update.FileName).Length = 0 Then Return False
        File.Copy(Update.FileName, Path.Combine(Folder, "FIRMWARE.BIN"), True)
        File.WriteAllText(Path.Combine(Folder, "FIRMWARE.VER"), Update.Version)
        Return True
    End Function
End Class

''' <summary>A payment terminal: it accepts a positive amount and refuses any other.</summary>
Public Class PaymentTerminalDevice
    Inherits FileDevice
    Implements IPrinterMonetic

    Public Function TreatMonetic(ByVal Request As GRequest) As Boolean Implements IPrinterMonetic.TreatMonetic
        Dim accepted As Boolean = Request.Amount > 0
        Request.Status = If(accepted, ERequestStatus.ESuccess, ERequestStatus.EError)
        Request.StatusText = If(accepted, "Accepted", "Refused")
        Output(Request, "Payment " & Request.Amount.ToString("0.00") & " " & Request.StatusText)
        Request.NumberOfPrinted = Request.Quantity
        Request.UpdateInProcess()
        Return accepted
    End Function
End Class
