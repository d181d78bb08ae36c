' Stand-ins for the customer display and the payment terminal of the sale screen: no such device
' is here. Each works on its folder, named by the device's Param as a printer's is
' (GLocalPath\DEVICE\<name>): the display adds each screen it shows to DISPLAY.TXT as a line
' "<label> | <amount>" (a blank line when cleared), the last line being what it shows now; the
' terminal accepts a positive amount and writes each debit to OUT\.

''' <summary>A customer display of two lines.</summary>
Public Class DisplayDevice
    Inherits GDisplayDriver

    Private ReadOnly Property ScreenFile As String
        Get
            Return Path.Combine(DeviceFolder.FolderOf(Device.Param), "DISPLAY.TXT")
        End Get
    End Property

    Public Overrides Function Init() As Boolean
        Try
            Directory.CreateDirectory(DeviceFolder.FolderOf(Device.Param))
            Return True
        Catch ex As Exception
            Call New GBasic.GBGlobal().GB.Error.InitWithString(ex.Message, GBasic.EErrorLevel.EError, "DisplayDevice", "Init", Device.Name, "", 0, "")
            Return False
        End Try
    End Function

    Public Overrides Sub Display(ByVal Label As String, ByVal Amount As String)
        File.AppendAllText(ScreenFile, Label & " | " & Amount & vbCrLf)
    End Sub

    Public Overrides Sub Clear()
        File.AppendAllText(ScreenFile, vbCrLf)
    End Sub
End Class

''' <summary>A payment terminal that accepts a positive amount.</summary>
Public Class PaymentTerminal
    Inherits GPTDriver

    Public Overrides Function Init() As Boolean
        Try
            Directory.CreateDirectory(Path.Combine(DeviceFolder.FolderOf(Terminal.Param), "OUT"))
            Return True
        Catch ex As Exception
            Call New GBasic.GBGlobal().GB.Error.InitWithString(ex.Message, GBasic.EErrorLevel.EError, "PaymentTerminal", "Init", Terminal.Name, "", 0, "")
            Return False
        End Try
    End Function

    Public Overrides Function Debit(ByVal Amount As Double, ByVal CurrencyCode As String, ByVal CashDeskCode As String, ByVal PaymentTypeCode As String) As Boolean
        Dim accepted As Boolean = Amount > 0
        File.WriteAllText(Path.Combine(DeviceFolder.FolderOf(Terminal.Param), "OUT", CashDeskCode & "_" & DateTime.Now.ToString("yyyyMMddHHmmssfff") & ".txt"),
            "Debit " & Amount.ToString("0.00") & " " & CurrencyCode & " " & PaymentTypeCode & " " & If(accepted, "Accepted", "Refused") & vbCrLf)
        Return accepted
    End Function
End Class
