Imports GBasic

''' <summary>
''' A free-time ski permission: a credit written on the chip of the card by the access control of
''' the issuer, not held by the server. The chip keeps it as one record
''' FreeTime=Field=Value;Field=Value;... with the fields IssuerControlId, Label, TicketCompanyCode,
''' TicketCode, TicketUsage, Account1 (the ski credit, in tenths of the currency), Account2 (the
''' insurance days left), VIP (1: the insurance days are lost), EndValidityDate (yyyy-MM-dd) and
''' BlockingTimeDay, BlockingTimeMonth, BlockingTimeHour, BlockingTimeMinute (the last use, which
''' blocks the card for a while; day 0 for a card never used).
''' </summary>
Public Class GPermissionSkiFreetime
    Inherits GSDControl.PermissionView

    ''' <summary>The name of the chip record.</summary>
    Private Const RecordName As String = "FreeTime"

    ''' <summary>The access-control id of the company that issued the card.</summary>
    Public Property IssuerControlId As Integer
    ''' <summary>The ski credit, in tenths of the currency.</summary>
    Public Property Account1 As Integer
    ''' <summary>The insurance days left.</summary>
    Public Property Account2 As Short
    ''' <summary>1 when the card's insurance days are lost.</summary>
    Public Property VIP As Short
    Public Property BlockingTimeDay As Integer
    Public Property BlockingTimeMonth As Integer
    Public Property BlockingTimeHour As Integer
    Public Property BlockingTimeMinute As Integer

    ''' <summary>
    ''' The free-time permission of a chip record on a data carrier, with an id unique on the card;
    ''' Nothing when the record is not a free-time one.
    ''' </summary>
    Public Shared Function FromChipRecord(ByVal Record As String, ByVal DataCarrierId As GSDControl.DataCarrierIdView, ByVal Id As String) As GPermissionSkiFreetime
        If Record Is Nothing OrElse Not Record.StartsWith(RecordName & "=", StringComparison.OrdinalIgnoreCase) Then Return Nothing
        Dim fields As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
        For Each field As String In Record.Substring(RecordName.Length + 1).Split(";"c)
            If field.Contains("=") Then fields(field.Substring(0, field.IndexOf("=")).Trim()) = field.Substring(field.IndexOf("=") + 1).Trim()
        Next
        Dim number = Function(name As String) As Integer
                         Dim value As Integer = 0
                         If fields.ContainsKey(name) Then Integer.TryParse(fields(name), value)
                         Return value
                     End Function
        Dim text = Function(name As String) If(fields.ContainsKey(name), fields(name), "")
        Dim permission As New GPermissionSkiFreetime With {
            .Id = Id, .DataCarrierId = DataCarrierId, .IssuerControlId = number("IssuerControlId"),
            .TicketCompanyCode = text("TicketCompanyCode"), .TicketCode = text("TicketCode"), .TicketUsage = CShort(number("TicketUsage")),
            .Account1 = number("Account1"), .Account2 = CShort(number("Account2")), .VIP = CShort(number("VIP")),
            .BlockingTimeDay = number("BlockingTimeDay"), .BlockingTimeMonth = number("BlockingTimeMonth"),
            .BlockingTimeHour = number("BlockingTimeHour"), .BlockingTimeMinute = number("BlockingTimeMinute"),
            .AccessControlType = GSDControl.GAccessControl.AccessControlTypeEnum.AccessControl}
        permission.Label = If(text("Label") <> "", text("Label"), permission.TicketCode & permission.TicketUsage)
        Dim endDate As Date
        If Date.TryParse(text("EndValidityDate"), Globalization.CultureInfo.InvariantCulture, Globalization.DateTimeStyles.None, endDate) Then permission.EndValidityDate = endDate
        Return permission
    End Function
End Class
