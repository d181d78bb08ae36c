''' <summary>
''' A device of the sale screen declared in the GDevice database (table Device): the customer
''' display, the camera or the payment terminal of this computer. Param names the device's
''' channel, as a printer's does.
''' </summary>
Public MustInherit Class GSaleDevice
    Public Property Code As String = ""
    Public Property Name As String = ""
    Public Property Param As String = ""
    ''' <summary>True when the till drives the device itself (a payment terminal debits on its own).</summary>
    Public Property Automatic As Boolean

    ''' <summary>Fills the device from the first local one of its type; False when there is none.</summary>
    Friend Function Find(ByVal DeviceType As String) As Boolean
        Dim rows As DataTable = Nothing
        If Not New GDevGlobal().GDev.DB.ExecuteQueryWithResultNoNbr("SELECT Code, Name, Param, Automatic FROM Device WHERE DeviceType = @p0 AND IsLocal <> 0 ORDER BY Code", rows, DeviceType) OrElse rows.Rows.Count = 0 Then
            Return False
        End If
        Code = CStr(rows.Rows(0)("Code"))
        Name = CStr(rows.Rows(0)("Name"))
        Param = CStr(rows.Rows(0)("Param"))
        Automatic = CInt(rows.Rows(0)("Automatic")) <> 0
        Return True
    End Function
End Class

''' <summary>The customer display.</summary>
Public Class GDisplay
    Inherits GSaleDevice
End Class

''' <summary>The camera that takes the photos of the cards.</summary>
Public Class GCamera
    Inherits GSaleDevice
End Class

''' <summary>The payment terminal of the cash desk.</summary>
Public Class GPT
    Inherits GSaleDevice

    ''' <summary>The payment terminal of this computer; Nothing when there is none.</summary>
    Public Shared Function FindPT() As GPT
        Dim terminal As New GPT()
        Return If(terminal.Find("PT"), terminal, Nothing)
    End Function
End Class

''' <summary>What every customer-display driver does.</summary>
Public MustInherit Class GDisplayDriver
    Implements IDisposable

    Public Property Device As GDisplay

    ''' <summary>Connects to the display; False, with GDev.Error set, when it can't.</summary>
    Public MustOverride Function Init() As Boolean
    ''' <summary>Shows a label on the first line and an amount on the second.</summary>
    Public MustOverride Sub Display(ByVal Label As String, ByVal Amount As String)
    Public MustOverride Sub Clear()

    Public Overridable Sub Dispose() Implements IDisposable.Dispose
    End Sub
End Class

''' <summary>What every payment-terminal driver does.</summary>
Public MustInherit Class GPTDriver
    Public Property Terminal As GPT

    ''' <summary>Connects to the terminal; False, with GDev.Error set, when it can't.</summary>
    Public MustOverride Function Init() As Boolean
    ''' <summary>Asks the terminal to debit an amount; True when the payment is accepted.</summary>
    Public MustOverride Function Debit(ByVal Amount As Double, ByVal CurrencyCode As String, ByVal CashDeskCode As String, ByVal PaymentTypeCode As String) As Boolean
End Class

''' <summary>A kind of reader.</summary>
Public Class GReaderType
    Public Property Code As EReaderType
End Class

''' <summary>
''' A card or ticket reader: the reader of a printer or one of its own. Its driver, when it reads
''' permissions, is the access control's reader driver.
''' </summary>
Public Class GReader
    Public Property ReaderCode As String = ""
    Public Property ReaderName As String = ""
    Public Property ReaderType As New GReaderType()
    ''' <summary>The printer the reader belongs to, if any.</summary>
    Public Property Printer As GPrinter
    Public Property ReaderDriver As Object
End Class
