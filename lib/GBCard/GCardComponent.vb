Imports GBasic

''' <summary>
''' The component of a card application (the class that table CardComponent of the card engine
''' names for a kind of card, such as GTempo.GGTEMPO): it makes the cards of its application, finds
''' the management models (contracts) of its card program, and does with a card what the
''' application lets the sale do. The card engine (GCard) hands each operation the card it read
''' and the card's management model, then the caller's arguments. An operation that an
''' application does not offer is refused (False).
''' </summary>
Public MustInherit Class GCardComponent
    ''' <summary>A new card of the application, with no header and no data yet.</summary>
    Public Overridable Function CreateCard() As GCardCard
        Return New GCardCard()
    End Function

    ''' <summary>
    ''' The management model of a company's card program for a kind of card and its contract;
    ''' False, with ManagementModel left as it was, when there is none.
    ''' </summary>
    Public MustOverride Function FindManagementModel(ByVal CompanyCode As String, ByVal CardType As GData.GDeclaration.ECardType, ByVal ContractCode As String, ByRef ManagementModel As GCardManagementModel) As Boolean

    ''' <summary>
    ''' Shows a private (monetique) card to read it, reload it or use it for the sale: when a
    ''' reload is entered, CreditTicketCode (the ticket code with its usage) and CreditAmount come
    ''' back. False when the card can't be used, or the cashier left.
    ''' </summary>
    Public Overridable Function ShowMonetiqueCard(ByVal Card As GCardCard, ByVal ManagementModel As GCardManagementModel, ByVal CardSystem As Object, ByVal ValiditySchedule As Date, ByVal CashDeskCode As GBString, ByVal CashDeskModelCode As GBString, ByVal Owner As Form,
                                                  ByRef CreditTicketCode As String, ByRef CreditAmount As Double, ByVal Reload As Boolean, ByVal ClientRequired As Boolean, ByVal Change As Boolean,
                                                  ByVal ContractCustomerCode As String, ByVal Voucher As String) As Boolean
        Return False
    End Function

    ''' <summary>
    ''' Credits a ski-time card at once with a payment of PaymentAmount against a debit of
    ''' NumberOfUnit units: Avoir and DetailCredit (the credits taken) come back. False when it
    ''' can't.
    ''' </summary>
    Public Overridable Function CreditInstantTemposkiCard(ByVal Card As GCardCard, ByVal ManagementModel As GCardManagementModel, ByVal OperationDate As Date, ByVal CompanyCode As GBString, ByVal CashDeskCode As GBString, ByVal CashDeskModelCode As GBString, ByVal Owner As Form,
                                                          ByRef Avoir As Double, ByRef DetailCredit As Object, ByVal PaymentAmount As Double, ByVal Debit As Double, ByVal NumberOfUnit As Short) As Boolean
        Return False
    End Function

    ''' <summary>
    ''' Credits a ski-time card with its unused time: NewAvoir and DetailCredits come back.
    ''' WantRetry says whether the cashier wants to pass another card. False when the card is not
    ''' credited.
    ''' </summary>
    Public Overridable Function CreditTemposkiCard(ByVal Card As GCardCard, ByVal ManagementModel As GCardManagementModel, ByVal OperationDate As Date, ByVal CashDeskCode As GBString, ByVal CashDeskModelCode As GBString, ByVal Owner As Form,
                                                   ByRef WantRetry As Boolean, ByRef NewAvoir As Double, ByRef DetailCredits As Object) As Boolean
        WantRetry = False
        Return False
    End Function

    ''' <summary>
    ''' Pays Debit (of a sale of PaymentAmount) with the credit of a ski-time card: AvoirUsed comes
    ''' back. WantRetry says whether the cashier wants to pass another card. False when the card is
    ''' not debited.
    ''' </summary>
    Public Overridable Function DebitTemposkiCard(ByVal Card As GCardCard, ByVal ManagementModel As GCardManagementModel, ByVal OperationDate As Date, ByVal CashDeskCode As GBString, ByVal CashDeskModelCode As GBString, ByVal Owner As Form,
                                                  ByRef WantRetry As Boolean, ByRef AvoirUsed As Double, ByVal PaymentAmount As Double, ByVal Debit As Double) As Boolean
        WantRetry = False
        Return False
    End Function
End Class
