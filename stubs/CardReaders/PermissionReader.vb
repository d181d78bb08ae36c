' Stand-in for the card readers of the access control (the readers of the keycard printers): no
' such reader is here. A reader works on the folder of its printer, named as the printer devices
' name theirs (the part of the printer's Param after the comma: "DISC,PRINTER1" is
' GLocalPath\DEVICE\PRINTER1). The card on the reader is the file IN\CARD.TXT there, dropped by
' the user, the same card that the printer reads, whatever the source asked:
'   the first line is the card's serial number;
'   ChipType=<n> and ChipId=<id> give its chip (n a GDevice.GDeclaration.EChipType value);
'   Perso.ClientCode=, Perso.ContractCode=, Perso.EndValidityDate=yyyy-MM-dd, Perso.CardType=<n>
'   give its personalisation;
'   every other line is a record written on the chip (see GACSki370.GPermissionSkiFreetime).

''' <summary>The permission reader of a printer.</summary>
Public Class PermissionReader
    Implements GSDControl.IReaderPermission, IDisposable

    Public Property Reader As GReader

    Private ReadOnly Property Folder As String
        Get
            Return PrinterDevices.DeviceFolder.FolderOf(Reader.Printer.Param)
        End Get
    End Property

    ''' <summary>Makes the reader's folder; False, with ErrorMessage set, when it can't.</summary>
    Public Function Init(ByRef ErrorMessage As String) As Boolean
        Try
            Directory.CreateDirectory(Path.Combine(Folder, "IN"))
            Return True
        Catch ex As Exception
            ErrorMessage = ex.Message
            Return False
        End Try
    End Function

    ''' <summary>Reads IN\CARD.TXT; with no card there, waits a moment and says so.</summary>
    Public Function ReadPermission(ByVal ReaderSource As EPaperSource) As GSDControl.IReaderPermission.ReadPermissionData Implements GSDControl.IReaderPermission.ReadPermission
        Dim data As New GSDControl.IReaderPermission.ReadPermissionData()
        Dim cardFile As String = Path.Combine(Folder, "IN", "CARD.TXT")
        If Not File.Exists(cardFile) Then
            Threading.Thread.Sleep(250)
            data.ErrorMessage = "No card on " & Reader.ReaderName
            Return data
        End If
        Dim lines() As String
        Try
            lines = File.ReadAllLines(cardFile)
        Catch ex As IOException
            data.ErrorMessage = ex.Message
            Return data
        End Try
        data.SerialNumber = If(lines.Length > 0, lines(0).Trim(), "")
        Dim chipType As Integer = -1
        Dim chipId As String = ""
        For Each line As String In lines.Skip(1)
            If Not line.Contains("=") Then Continue For
            Dim key As String = line.Substring(0, line.IndexOf("=")).Trim()
            Dim value As String = line.Substring(line.IndexOf("=") + 1).Trim()
            Select Case key.ToUpperInvariant()
                Case "CHIPTYPE"
                    chipType = CInt(Val(value))
                Case "CHIPID"
                    chipId = value
                Case "PERSO.CLIENTCODE"
                    Perso(data).ClientCode = value
                Case "PERSO.CONTRACTCODE"
                    Perso(data).ContractCode = value
                Case "PERSO.ENDVALIDITYDATE"
                    Perso(data).EndValidityDate = Date.Parse(value, Globalization.CultureInfo.InvariantCulture)
                Case "PERSO.CARDTYPE"
                    Perso(data).CardType = CInt(Val(value))
                Case Else
                    data.ChipData.Add(line.Trim())
            End Select
        Next
        If chipType >= 0 AndAlso chipId <> "" Then data.DataCarrierId = New GSDControl.DataCarrierIdView(chipType, chipId)
        Return data
    End Function

    Private Shared Function Perso(ByVal Data As GSDControl.IReaderPermission.ReadPermissionData) As GPersoClient
        If Data.PersoClient Is Nothing Then Data.PersoClient = New GPersoClient()
        Return Data.PersoClient
    End Function

    ''' <summary>
    ''' Ends a read. The card file stays where it is, the card being still in the printer for what
    ''' follows (a recycle); the read holds nothing open.
    ''' </summary>
    Public Sub EndReadPermission(ByVal Mode As Integer) Implements GSDControl.IReaderPermission.EndReadPermission
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
    End Sub
End Class
