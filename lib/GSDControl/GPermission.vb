Imports GBasic

''' <summary>
''' What identifies a data carrier for the access control: the kind of its chip (a
''' GDevice.GDeclaration.EChipType value) and the id of the chip. Written as text it is
''' "&lt;chip type&gt;-&lt;chip id&gt;", the form in which the sale keeps the card of a line.
''' </summary>
Public Class DataCarrierIdView
    Public ReadOnly Property ChipType As Integer
    Public ReadOnly Property Id As String

    Public Sub New(ByVal ChipType As Integer, ByVal Id As String)
        Me.ChipType = ChipType
        Me.Id = If(Id, "")
    End Sub

    Public Overrides Function ToString() As String
        Return ChipType & "-" & Id
    End Function

    ''' <summary>
    ''' The number printed on the card: ToString followed by the Luhn check digit of its digits (the
    ''' letters of a hexadecimal id are left out of the check).
    ''' </summary>
    Public Function ToStringWithLuhnNumber() As String
        Dim digits As String = New String(ToString().Where(AddressOf Char.IsDigit).ToArray())
        Dim sum As Integer = 0
        For position As Integer = 0 To digits.Length - 1
            Dim digit As Integer = AscW(digits(digits.Length - 1 - position)) - AscW("0"c)
            If position Mod 2 = 0 Then digit *= 2
            sum += If(digit > 9, digit - 9, digit)
        Next
        Return ToString() & ((10 - sum Mod 10) Mod 10)
    End Function
End Class

''' <summary>An answer of the access-control server: whether it agreed, and why not.</summary>
Public Class ValidationView
    Public ReadOnly Property Value As Boolean
    Public ReadOnly Property Message As String

    Public Sub New(ByVal Value As Boolean, ByVal Message As String)
        Me.Value = Value
        Me.Message = If(Message, "")
    End Sub
End Class

''' <summary>
''' A permission that the access control holds on a data carrier: the ticket it was sold as, with
''' the sale's context (cash desk, price group, customers, voucher) as far as the server knows it.
''' </summary>
Public Class PermissionView
    ''' <summary>The permission's unique id on the server (the UPID of the sale).</summary>
    Public Property Id As String = ""
    Public Property Label As String = ""
    Public Property DataCarrierId As DataCarrierIdView
    ''' <summary>The order line the permission was sold from; "" when none.</summary>
    Public Property OrderItemId As String = ""
    Public Property CashDeskCode As String = ""
    Public Property TicketCompanyCode As String = ""
    Public Property TicketCode As String = ""
    Public Property TicketUsage As Short
    ''' <summary>The control number of the ticket that was sold.</summary>
    Public Property TicketNumber As Integer
    Public Property TicketPrice As Double
    Public Property IsKnownTicketPrice As Boolean
    Public Property PriceGroupCompanyCode As String = ""
    Public Property PriceGroupCode As String = ""
    Public Property Voucher As String = ""
    Public Property B2CCustomerCompanyCode As String = ""
    Public Property B2CCustomerCode As String = ""
    Public Property B2BCustomerCompanyCode As String = ""
    Public Property B2BCustomerCode As String = ""
    ''' <summary>The first day of validity, when IsKnownStartValididityDate.</summary>
    Public Property StartValididityDate As Date
    Public Property IsKnownStartValididityDate As Boolean
    Public Property EndValidityDate As Date
    ''' <summary>How the permission counts: by days, or a credit of hours or passages.</summary>
    Public Property AccessControlType As GAccessControl.AccessControlTypeEnum
    ''' <summary>The hours or passages left on a credit permission.</summary>
    Public Property RemainingCredit As Integer

    ''' <summary>True when the server knows the client (B2C) of the sale.</summary>
    Public ReadOnly Property IsKnownB2CCustomer As Boolean
        Get
            Return B2CCustomerCode <> ""
        End Get
    End Property

    ''' <summary>True when the server knows the contract customer (B2B) of the sale.</summary>
    Public ReadOnly Property IsKnownB2BCustomer As Boolean
        Get
            Return B2BCustomerCode <> ""
        End Get
    End Property

    ''' <summary>Fills the permission from a row of the server's table Permission.</summary>
    Friend Sub Load(ByVal Row As DataRow)
        Id = GBString.ConvertFromSQL(Row("Id"))
        Label = GBString.ConvertFromSQL(Row("Label"))
        DataCarrierId = New DataCarrierIdView(CInt(If(GBConvert.FieldValue(Row("ChipType")), 0)), GBString.ConvertFromSQL(Row("ChipId")))
        OrderItemId = GBString.ConvertFromSQL(Row("OrderItemId"))
        CashDeskCode = GBString.ConvertFromSQL(Row("CashDeskCode"))
        TicketCompanyCode = GBString.ConvertFromSQL(Row("TicketCompanyCode"))
        TicketCode = GBString.ConvertFromSQL(Row("TicketCode"))
        TicketUsage = CShort(If(GBConvert.FieldValue(Row("TicketUsage")), 0))
        TicketNumber = CInt(If(GBConvert.FieldValue(Row("TicketNumber")), 0))
        Dim price As New GBDouble()
        price.SQLToVB(Row("TicketPrice"))
        TicketPrice = price.Value
        IsKnownTicketPrice = Not price.DoubleIsNull
        PriceGroupCompanyCode = GBString.ConvertFromSQL(Row("PriceGroupCompanyCode"))
        PriceGroupCode = GBString.ConvertFromSQL(Row("PriceGroupCode"))
        Voucher = GBString.ConvertFromSQL(Row("Voucher"))
        B2CCustomerCompanyCode = GBString.ConvertFromSQL(Row("B2CCustomerCompanyCode"))
        B2CCustomerCode = GBString.ConvertFromSQL(Row("B2CCustomerCode"))
        B2BCustomerCompanyCode = GBString.ConvertFromSQL(Row("B2BCustomerCompanyCode"))
        B2BCustomerCode = GBString.ConvertFromSQL(Row("B2BCustomerCode"))
        Dim startDate As New GBDate()
        startDate.SQLToVB(Row("StartValidityDate"))
        StartValididityDate = startDate.Value
        IsKnownStartValididityDate = Not startDate.DateIsNull
        Dim endDate As New GBDate()
        endDate.SQLToVB(Row("EndValidityDate"))
        EndValidityDate = endDate.Value
        AccessControlType = CType(CInt(If(GBConvert.FieldValue(Row("AccessControlType")), 0)), GAccessControl.AccessControlTypeEnum)
        RemainingCredit = CInt(If(GBConvert.FieldValue(Row("RemainingCredit")), 0))
    End Sub

    ''' <summary>How a list shows it: its label and its ticket.</summary>
    Public Overrides Function ToString() As String
        Return Label & " (" & TicketCode & TicketUsage & ")"
    End Function

    ''' <summary>
    ''' The tickets that reload this permission, sold by a company at a cash-desk model in a price
    ''' group (and for a contract customer, Nothing for none): those the access control lists for
    ''' the read ticket (the permission's ticket as found in the price group) and that the price
    ''' group sells. Each item's code is the ticket code followed by its usage, its suffix the
    ''' ticket's company. None without an access control or a read ticket.
    ''' </summary>
    Public Function FindReloadTickets(ByVal CompanyCode As String, ByVal CashDeskModelCode As String, ByVal ReadTicket As GData.GTicket, ByVal PriceGroup As GData.GPriceGroup, ByVal ContractCustomer As GData.GContractCustomer) As IEnumerable(Of GXComboBox.GComboBoxItem)
        Dim items As New List(Of GXComboBox.GComboBoxItem)
        Dim accessControl As GAccessControl = GAccessControl.CurrentAccessControl
        If accessControl Is Nothing OrElse ReadTicket Is Nothing OrElse ReadTicket.Code.Value = "" OrElse PriceGroup Is Nothing Then Return items
        Dim contractCustomerCode As String = If(ContractCustomer Is Nothing, "", ContractCustomer.Code.Value)
        Dim rows As DataTable = accessControl.Query("SELECT ReloadTicketCompanyCode, ReloadTicketCode, ReloadTicketUsage FROM ReloadTicket WHERE CompanyCode = @p0 AND TicketCompanyCode = @p1 AND TicketCode = @p2 AND PriceGroupCompanyCode = @p3 AND PriceGroupCode = @p4" &
            " AND (CashDeskModelCode = '' OR CashDeskModelCode = @p5) AND (ContractCustomerCode = '' OR ContractCustomerCode = @p6) ORDER BY ReloadTicketCode, ReloadTicketUsage",
            CompanyCode, ReadTicket.CompanyCode.Value, ReadTicket.Code.Value, PriceGroup.CompanyCode.Value, PriceGroup.Code.Value, CashDeskModelCode, contractCustomerCode)
        If rows Is Nothing Then Return items
        Dim gd As GData.GGData = New GData.GDGlobal().GD
        For Each row As DataRow In rows.Rows
            Dim ticket As New GData.GTicket()
            Dim ticketCompanyCode As String = GBString.ConvertFromSQL(row("ReloadTicketCompanyCode"))
            Dim usage As Short = CShort(If(GBConvert.FieldValue(row("ReloadTicketUsage")), 0))
            If gd.FindTicketWithoutKeyInPG(PriceGroup.CompanyCode, PriceGroup.Code, New GBString(ticketCompanyCode), New GBString(GBString.ConvertFromSQL(row("ReloadTicketCode"))), usage, ticket) Then
                items.Add(New GXComboBox.GComboBoxItem(ticket.Code.Value & usage, ticket.Label.Value, ticketCompanyCode))
            End If
        Next
        Return items
    End Function

    ''' <summary>Fills a ticket of a print request with the ids that name this permission on the server.</summary>
    Public Sub UpdateRTicket(ByVal RTicket As GDevice.GRTicketCode)
        RTicket.PermissionUPID = Id
        RTicket.OrderItemId = OrderItemId
        If DataCarrierId IsNot Nothing Then RTicket.PermissionSerialNumber = DataCarrierId.ToString()
    End Sub
End Class

''' <summary>Permissions, numbered from 1.</summary>
Public Class GPermissionCollection
    Inherits GGenericCollection(Of PermissionView)

    Public Function ToArray() As PermissionView()
        Return Enumerable.ToArray(Me)
    End Function
End Class

''' <summary>Permissions given to a device, such as those to take off a card when it is recycled.</summary>
Public Class PermissionResponseView
    Public Property Permissions As GPermissionCollection

    ''' <summary>
    ''' The permissions as text for a print request: one line a permission, of Key=Value fields
    ''' separated by ";" (values escaped as in URIs): Id, ChipType, ChipId, TicketCompanyCode,
    ''' TicketCode and TicketUsage.
    ''' </summary>
    Public Function Serialize() As String
        Dim lines As New List(Of String)
        If Permissions IsNot Nothing Then
            For Each permission As PermissionView In Permissions
                Dim carrier As DataCarrierIdView = If(permission.DataCarrierId, New DataCarrierIdView(0, ""))
                lines.Add(String.Join(";", {"Id=" & Uri.EscapeDataString(permission.Id), "ChipType=" & carrier.ChipType, "ChipId=" & Uri.EscapeDataString(carrier.Id),
                    "TicketCompanyCode=" & Uri.EscapeDataString(permission.TicketCompanyCode), "TicketCode=" & Uri.EscapeDataString(permission.TicketCode), "TicketUsage=" & permission.TicketUsage}))
            Next
        End If
        Return String.Join(vbCrLf, lines)
    End Function
End Class
