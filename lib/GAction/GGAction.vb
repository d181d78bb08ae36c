Imports System.Globalization
Imports GBasic

''' <summary>
''' The component of the discount application (table CardComponent of the card engine names it for
''' ECardTypeDebit and ECardTypeCredit): its cards (GType) are debit cards, which pay the sale with
''' the credit loaded on them, and credit cards, which give a discount on some tickets up to the
''' most of their contract. The contracts (management models) are table ActionManagementModel of
''' the GAction database (DSN GAction).
''' </summary>
Public Class GGAction
    Inherits GBCard.GCardComponent

    Public Overrides Function CreateCard() As GBCard.GCardCard
        Return New GType()
    End Function

    ''' <summary>The contract of a company by its code; False when there is none.</summary>
    Public Overrides Function FindManagementModel(ByVal CompanyCode As String, ByVal CardType As GData.GDeclaration.ECardType, ByVal ContractCode As String, ByRef ManagementModel As GBCard.GCardManagementModel) As Boolean
        Dim rows As DataTable = Nothing
        Using data As New GMDB()
            If Not data.Init("GAction") OrElse Not data.ExecuteQueryWithResultNoNbr("SELECT * FROM ActionManagementModel WHERE CompanyCode = @p0 AND Code = @p1", rows, CompanyCode, ContractCode) OrElse rows.Rows.Count = 0 Then Return False
        End Using
        ManagementModel = New GActionModel(rows.Rows(0))
        Return True
    End Function

    ''' <summary>
    ''' Shows the card (its number, contract and credit or discount given) to the cashier, who may
    ''' type an amount to reload on a debit card: CreditTicketCode (the contract's reload ticket
    ''' with its usage) and CreditAmount come back and the card's credit grows by it. False when the
    ''' card expired before ValiditySchedule, or the cashier cancels.
    ''' </summary>
    Public Overrides Function ShowMonetiqueCard(ByVal Card As GBCard.GCardCard, ByVal ManagementModel As GBCard.GCardManagementModel, ByVal CardSystem As Object, ByVal ValiditySchedule As Date, ByVal CashDeskCode As GBString, ByVal CashDeskModelCode As GBString, ByVal Owner As Form,
                                                  ByRef CreditTicketCode As String, ByRef CreditAmount As Double, ByVal Reload As Boolean, ByVal ClientRequired As Boolean, ByVal Change As Boolean,
                                                  ByVal ContractCustomerCode As String, ByVal Voucher As String) As Boolean
        Dim actionCard As GType = DirectCast(Card, GType)
        Dim model As GActionModel = DirectCast(ManagementModel, GActionModel)
        If actionCard.ExpiryDate <> Date.MinValue AndAlso actionCard.ExpiryDate < ValiditySchedule.Date Then
            MsgBox("The card " & actionCard.CardNumber & " expired on " & actionCard.ExpiryDate.ToShortDateString() & ".", MsgBoxStyle.Exclamation)
            Return False
        End If
        Dim canReload As Boolean = actionCard.CardType = GData.GDeclaration.ECardType.ECardTypeDebit AndAlso model.CreditTicket <> ""
        Dim shown As String = If(actionCard.CardType = GData.GDeclaration.ECardType.ECardTypeDebit, "Credit: " & actionCard.Balance, "Discount given: " & actionCard.TotDiscountAmount)
        Dim txtAmount As New TextBox With {.Dock = DockStyle.Top, .Enabled = canReload}
        Dim cmdOK As New Button With {.Text = "OK", .DialogResult = DialogResult.OK}
        Dim cmdCancel As New Button With {.Text = "Cancel", .DialogResult = DialogResult.Cancel}
        Dim buttons As New FlowLayoutPanel With {.Dock = DockStyle.Bottom, .AutoSize = True, .FlowDirection = FlowDirection.RightToLeft}
        buttons.Controls.AddRange({cmdCancel, cmdOK})
        Using window As New Form With {.Text = "Card " & actionCard.CardNumber, .ClientSize = New Drawing.Size(320, 130), .StartPosition = FormStartPosition.CenterParent, .AcceptButton = cmdOK, .CancelButton = cmdCancel, .MinimizeBox = False, .MaximizeBox = False}
            window.Controls.AddRange({New Label With {.Dock = DockStyle.Fill, .Text = model.GetLabel() & vbCrLf & shown}, txtAmount, New Label With {.Dock = DockStyle.Top, .Text = "Amount to reload", .AutoSize = True}, buttons})
            If window.ShowDialog(Owner) <> DialogResult.OK Then Return False
        End Using
        Dim amount As Double
        If canReload AndAlso Double.TryParse(txtAmount.Text, NumberStyles.Float, CultureInfo.InvariantCulture, amount) AndAlso amount > 0 Then
            CreditTicketCode = model.CreditTicket
            CreditAmount = amount
            actionCard.AddCredit(amount)
        End If
        Return True
    End Function
End Class

''' <summary>
''' A contract of the discount card program (table ActionManagementModel): the quantities a card
''' sells in a transaction, the discount of a credit card on its discount tickets and its most,
''' and the tickets of a debit card's payments and reloads.
''' </summary>
Friend Class GActionModel
    Inherits GBCard.GCardManagementModel

    Private ReadOnly m_Row As DataRow

    Friend Sub New(ByVal Row As DataRow)
        m_Row = Row
    End Sub

    Private Function Number(ByVal Column As String, ByVal Default_ As Double) As Double
        Return CDbl(If(GBConvert.FieldValue(m_Row(Column)), Default_))
    End Function

    ''' <summary>The reload ticket, its code followed by its usage; "" when the contract reloads no card.</summary>
    Friend ReadOnly Property CreditTicket As String
        Get
            Return GBString.ConvertFromSQL(m_Row("CreditTicket"))
        End Get
    End Property

    Public Overrides Function GetLabel() As String
        Return GBString.ConvertFromSQL(m_Row("Label"))
    End Function

    ''' <summary>
    ''' The units left to sell (MaxQuantity, less those sold, handed in), the least to sell; a
    ''' credit card's discount and what is left of its most; a debit card's credit and its ticket.
    ''' </summary>
    Public Overrides Sub GetSaleParameter(ByVal Card As GBCard.GCardCard, ByVal SaleParameter As GBCard.GSaleParameterCard)
        Dim actionCard As GType = DirectCast(Card, GType)
        Dim most As Double = Number("MaxQuantity", -1)
        SaleParameter.MaxQuantity = CShort(If(most < 0, -1, Math.Max(0, most - SaleParameter.MaxQuantity)))
        SaleParameter.MinQuantity = CShort(Number("MinQuantity", 0))
        If actionCard.CardType = GData.GDeclaration.ECardType.ECardTypeCredit Then
            SaleParameter.DiscountRate = Number("DiscountRate", 0)
            SaleParameter.MaxDiscountAmount = Math.Max(0, Number("MaxDiscountAmount", 0) - actionCard.TotDiscountAmount)
            For Each key As String In GBString.ConvertFromSQL(m_Row("DiscountTickets")).Split({","c}, StringSplitOptions.RemoveEmptyEntries)
                SaleParameter.DiscountTickets.Add(key.Trim(), key.Trim())
            Next
        ElseIf actionCard.CardType = GData.GDeclaration.ECardType.ECardTypeDebit Then
            SaleParameter.MaxDebitAmount = Math.Max(0, actionCard.Balance)
            SaleParameter.DebitTicketCode.Value = GBString.ConvertFromSQL(m_Row("DebitTicket_Code"))
            SaleParameter.DebitTicketUsage = CShort(Number("DebitTicket_Usage", 0))
        End If
    End Sub
End Class
