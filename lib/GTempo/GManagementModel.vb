Imports GBasic

''' <summary>
''' A contract of the ski-time card program (table TempoManagementModel): the ticket that a payment
''' with a card's credit is booked on, the part of the unused value of a ticket that becomes credit
''' (CreditRate, in percent) and the minutes to wait after a ticket's last use before it is
''' credited (WaitTime).
''' </summary>
Public Class GManagementModel
    Inherits GBCard.GCardManagementModel

    Friend ReadOnly Code As New GBString()
    Friend ReadOnly Label As New GBString()
    Private ReadOnly m_DebitTicketCode As New GBString()
    Private m_DebitTicketUsage As Short
    Friend CreditRate As Double
    Friend WaitTime As Integer

    Friend Sub Load(ByVal Row As DataRow)
        Code.SQLToVB(Row("Code"))
        Label.SQLToVB(Row("Label"))
        m_DebitTicketCode.SQLToVB(Row("DebitTicket_Code"))
        m_DebitTicketUsage = CShort(If(GBConvert.FieldValue(Row("DebitTicket_Usage")), 0))
        CreditRate = CDbl(If(GBConvert.FieldValue(Row("CreditRate")), 100))
        WaitTime = CInt(If(GBConvert.FieldValue(Row("WaitTime")), 0))
    End Sub

    ''' <summary>The ticket (code and usage) that a payment with a card's credit is booked on.</summary>
    Public Sub GetDebitTicket(ByRef Code As GBString, ByRef Usage As Short)
        If Code Is Nothing Then Code = New GBString()
        Code.Value = m_DebitTicketCode.Value
        Usage = m_DebitTicketUsage
    End Sub

    Public Overrides Function GetLabel() As String
        Return Label.Value
    End Function

    ''' <summary>A ski-time card pays, with its credit, the sale's tickets on the contract's debit ticket.</summary>
    Public Overrides Sub GetSaleParameter(ByVal Card As GBCard.GCardCard, ByVal SaleParameter As GBCard.GSaleParameterCard)
        SaleParameter.MaxQuantity = -1
        SaleParameter.MaxDebitAmount = If(TypeOf Card Is GType, DirectCast(Card, GType).Avoir, 0)
        GetDebitTicket(SaleParameter.DebitTicketCode, SaleParameter.DebitTicketUsage)
    End Sub
End Class
