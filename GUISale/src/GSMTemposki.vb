' Handles Tempo-ski ski-time cards on the sale screen: enabling the feature, then crediting or
' debiting a card for the current transaction. AllowTemposki must succeed first, because it loads
' TemposkiComponent and sets IsTemposkiAllowed, which the public entry points check.
' DebitOrCreditTemposki picks credit or debit from the last recorded operation. The debit paths
' price the transaction's lines gathered by GetTempoTickets. Card passes run through MPrivateCard
' in retry loops, and results are stored as extra sale operations by AddCreditOperation and
' AddDebitOperation, each inside its own sale transaction. AddDebitOperation fills DebitTicketCode
' and DebitTicketUsage, which IsDebitTemposki then compares.
Option Strict Off
Option Explicit On
Imports GBasic
Imports GDevice
Imports GTempo
Imports GCard
Imports GSale
Imports GUI
Imports GData
Imports System.Windows.Forms
Imports GDCReservation

Friend Class GSMTemposki
    ''' <summary>
    ''' Set True only at the end of a successful AllowTemposki.
    ''' </summary>
    Public IsTemposkiAllowed As Boolean
    Private TemposkiComponent As GGTEMPO
    ''' <summary>
    ''' Debit ticket identity filled by the management model in AddDebitOperation, cleared by
    ''' AllowTemposki and compared by IsDebitTemposki.
    ''' </summary>
    Private DebitTicketCode As New GBString
    Private DebitTicketUsage As Short

    ''' <summary>
    ''' Message numbers within group 50 of MMessage, e.g. ECardNumber and ECredit build the credit
    ''' line label in AddCreditOperation.
    ''' </summary>
    Private Enum Label As Integer
        ETemposki = 1
        ECardIntroductionForCredit = 2
        ECredit = 3
        ECardNumber = 4
        ECardOwner = 5
        ECardIntroductionForDebit = 6
        ECreditTemposki = 7
        EDebitTemposki = 8
        EBarCode = 9
        EErrCalculateDebit = 10
        ECardUnknown = 11
        ECardTakeOff = 12
        EAvoirTemposki = 13
    End Enum

    ''' <summary>
    ''' Clears the debit ticket, then requires sale mode, an initialised magnetic card, a
    ''' card-system component with an available reader, the SSkiTime cashier right, a ski-time card
    ''' component and a default management model for the company. Any failed step falls through to
    ''' the implicit False return.
    ''' </summary>
    Public Function AllowTemposki() As Boolean
        Dim GCardSystemComponent As GGCardSystem.GCardSystem
        DebitTicketCode.Value = ""
        DebitTicketUsage = 0
        If GGlobal.UI.CurrentMode <> GDeclaration.EUISaleMode.EUISMSale Then
            Return False
        End If
        If GGlobal.SMMagCard.InitMagCard() Then
            GCardSystemComponent = Nothing
            If GGCardSystemGCSGlobal_definst.GGCS.GetCardSystemComponent(GGCardSystem.GDeclaration.ECardSystem.ECardSystemCard,
                                                                         GCardSystemComponent) Then
                If GCardSystemComponent.IsReaderAvailable And
                   GGlobal.UI.Cashier.Allow("SSkiTime") Then
                    TemposkiComponent =
                        CType(GCardGCGlobal_definst.GC.GetCardComponent(GData.GDeclaration.ECardType.ECardTypeSkiTime),
                              GTempo.GGTEMPO)
                    If TemposkiComponent IsNot Nothing Then
                        Dim ManagementModel As GTempo.GManagementModel = Nothing
                        If TemposkiComponent.FindDefaultManagementModel(GGlobal.UI.CompanyCode.Value,
                                                                        GData.GDeclaration.ECardType.ECardTypeSkiTime,
                                                                        ManagementModel) Then
                            ' Reached only once the management model is found; hands the current
                            ' cashier to the component before the feature is marked allowed.
                            TemposkiComponent.AllowCashierUpdateWaitTime(GGlobal.UI.Cashier)
                            IsTemposkiAllowed = True
                            Return True
                        End If
                    End If
                End If
            End If
        End If
    End Function

    ' Permet de savoir si l'on peut créditer ou débiter un forfait Tempo-ski :
    Public Function EnabledTemposki(ByVal SOperation As GSale.GSOperation, ByVal Amount As Double) As Boolean
        Dim bEnabledTemposki As Boolean
        ' Une vente de forfait ou autres produits peut donner lieu au dépot du cautionnement :
        bEnabledTemposki = False
        ' Lines linked to an order are excluded; the inner test also excludes payment operations,
        ' negative amounts, contract customers and a card already in progress. Both conditions use
        ' And, so every operand is evaluated; an amount of 0 still passes.
        If (IsTemposkiAllowed And (SOperation.OrderCode.Value = "")) Then
            ' Dédebit toujours possible :
            If (Not GGlobal.SMMagCard.IsPaymentOperation((SOperation.OperationType)) And Amount >= 0) And
                (SOperation.ContractCustomerCode.Value = "") And Not GGlobal.SMMagCard.IsCardInProgress() Then
                bEnabledTemposki = True
            End If
        End If
        EnabledTemposki = bEnabledTemposki
    End Function

    ' Permet de savoir si l'on peut créditer ou débiter un forfait Tempo-ski :
    Public Sub DebitOrCreditTemposki(ByVal frmMain As Form, ByVal SOperation As GSale.GSOperation,
                                     ByVal Amount As Double)
        Dim LastOperation As New GSale.GSOperation
        If IsTemposkiAllowed Then
            GSaleGSLGlobal_definst.GSL.FindLastOperation(LastOperation)
            ' If the previous line was a Tempo-ski credit or an avoir credit, another credit
            ' follows; any other previous line leads to a debit.
            If ((LastOperation.OperationType = GSale.GDeclaration.EOperation.EOperationCreditTemposki) Or
                (LastOperation.OperationType = GSale.GDeclaration.EOperation.EOperationCreditAvoir)) Then
                CreditTemposki(frmMain, SOperation, GGlobal.UI.CashDesk.Code, GGlobal.UI.CashDeskModel.Code)
            Else
                ' Only the debit path receives the company code and the amount.
                DebitTemposki(frmMain, SOperation, GGlobal.UI.CashDesk.Code, GGlobal.UI.CashDeskModel.Code,
                              GGlobal.UI.CompanyCode, Amount)
            End If
        End If
    End Sub

    ' Permet de récupérer les Tickets à l'aide de la table SOperation et SCashState 
    Private Sub GetTempoTickets(ByRef TTickets As GTempo.GCollectionGTTicket,
                                ByVal SOperation As GSale.GSOperation)
        Dim MoreSOperation As Boolean
        Dim ItemSOperation As New GSale.GSOperation

        ' TTickets is rebuilt from scratch as one GTTicket per operation of SOperation's
        ' transaction, copying quantity, ticket code, usage and ticket price; CalculateDebit
        ' prices this collection.
        TTickets = New GTempo.GCollectionGTTicket
        MoreSOperation =
            GSaleGSLGlobal_definst.GSL.SCashState.FindFirstSOperationFromTransaction(SOperation.TransactionCode, True,
                                                                                     ItemSOperation)
        Do While MoreSOperation
            Dim TTicket As New GTempo.GTTicket
            With TTicket
                .Quantity = ItemSOperation.Quantity
                .Code.Value = ItemSOperation.TicketCode.Value
                .Usage = ItemSOperation.Usage
                .Price.Value = ItemSOperation.TicketPrice.Value
            End With
            TTickets.Add(TTicket, Nothing, Nothing, Nothing)
            MoreSOperation = GSaleGSLGlobal_definst.GSL.SCashState.FindNextSOperationFromTransaction(ItemSOperation)
        Loop
    End Sub

    ''' <summary>
    ''' Credits and debits in one step for a positive payment on a line with no order and no
    ''' contract customer, and only when the last operation is not already a credit.
    ''' </summary>
    Public Sub CreditTemposkiBarCode(ByVal frmMain As Form, ByVal SOperation As GSale.GSOperation,
                                     ByVal PaymentAmount As Double)
        Dim LastSOperation As New GSale.GSOperation
        Dim TTickets As GTempo.GCollectionGTTicket = Nothing
        Dim Debit As Double

        Dim DetailCredit As GTempo.GCollectionGDetailCredit = Nothing
        Dim Avoir As Double
        Dim NumberOfUnit As Short
        If (IsTemposkiAllowed And SOperation.OrderCode.Value = "") And (SOperation.ContractCustomerCode.Value = "") And _
            (PaymentAmount > 0) Then
            GSaleGSLGlobal_definst.GSL.FindLastOperation(LastSOperation)
            If Not ((LastSOperation.OperationType = GSale.GDeclaration.EOperation.EOperationCreditTemposki) Or
                    (LastSOperation.OperationType = GSale.GDeclaration.EOperation.EOperationCreditAvoir)) Then
                GetTempoTickets(TTickets, SOperation)
                ' CalculateDebit fills Debit and NumberOfUnit; a failure or a zero in either shows
                ' the debit error message and leaves before the card is touched.
                If (Not TemposkiComponent.CalculateDebit(GGlobal.UI.CompanyCode, TTickets, Debit, NumberOfUnit) Or
                    (NumberOfUnit = 0) Or (Debit = 0)) Then
                    GMessageBox.Exclamation(GGlobal.MMessage.FindMessage(50, 10), GGlobal.MMessage.FindMessage(50, 8))
                    Exit Sub
                End If
                ' On success the card call fills Avoir and DetailCredit, which feed the credit
                ' lines and the debit line below.
                If GCardGCGlobal_definst.GC.MPrivateCard.CreditInstantTemposkiCard(Now, GGlobal.UI.CompanyCode,
                                                                                    GGlobal.UI.CashDesk.Code,
                                                                                    GGlobal.UI.CashDeskModel.Code,
                                                                                    frmMain, Avoir, DetailCredit,
                                                                                    PaymentAmount, Debit, NumberOfUnit) _
                    Then
                    ' Each credit detail uses up one unit, e.g. 3 units with 2 details leave 1.
                    NumberOfUnit = CShort(NumberOfUnit - DetailCredit.Count)
                    ' on crée l'operation concernant le crédit :
                    AddCreditOperation(SOperation, DetailCredit)
                    ' On affecte le montant du crédit :
                    If AddDebitOperation(SOperation, Avoir, False) Then
                        ' On affecte la nature de l'opération : cela écrase l'état original de l'opération
                        ' (Annulation ou Vente Normale), une fois la transaction garantie :
                        SOperation.OperationType = GSale.GDeclaration.EOperation.EOperationPaymentNoDeposit
                        ' Et enfin, on met à jour la fenêtre :
                        frmSale.DefInstance.UpdateOperationType((SOperation.OperationType), True)
                    End If
                End If
                ' The button stays enabled only while units remain and the avoir is still below
                ' the debit, e.g. 1 unit left with avoir 20 against debit 30 enables it, while 0
                ' units or avoir 30 disables it. This runs whatever the card call returned.
                frmSale.DefInstance.cmdTempoSki.Enabled = ((NumberOfUnit > 0) And GBasicGBGlobal_definst.GB.IsDoubleLT(Avoir, Debit))
            End If
        End If
    End Sub

    ''' <summary>
    ''' True for an operation that is neither a payment nor a Tempo-ski credit and carries the debit
    ''' ticket code and usage held from the last AddDebitOperation; otherwise the implicit False is
    ''' returned.
    ''' </summary>
    Public Function IsDebitTemposki(ByVal LastOperation As GSale.GSOperation) As Boolean
        If IsTemposkiAllowed Then
            If (Not GGlobal.SMMagCard.IsPaymentOperation((LastOperation.OperationType)) And
                (LastOperation.OperationType <> GSale.GDeclaration.EOperation.EOperationCreditTemposki)) And
               (LastOperation.TicketCode.Value = DebitTicketCode.Value And
                LastOperation.Usage = DebitTicketUsage) Then
                Return True
            End If
        End If
    End Function


    Private Sub CreditTemposki(ByVal frmMain As Form, ByVal SOperation As GSale.GSOperation,
                               ByVal CashDeskCode As GBasic.GBString, ByVal CashDeskModelCode As GBasic.GBString)
        Dim bHasCardToUpdate As Boolean
        Dim bWantRetry As Boolean
        Dim bOk As Boolean
        Dim NewAvoir As Double
        Dim bIsWrited As Boolean
        Dim DetailCredits As GTempo.GCollectionGDetailCredit = Nothing
        bIsWrited = False
        bOk = True
        bWantRetry = True
        ' bWantRetry only changes through the card call below, so the loop ends only when the card
        ' component clears it; several cards may be credited in one run.
        Do While bWantRetry
            frmSale.DefInstance.cmdTempoSki.Enabled = False
            frmSale.DefInstance.SetStatusBarText(GGlobal.MMessage.FindMessage(50, 2))
            bHasCardToUpdate = GCardGCGlobal_definst.GC.MPrivateCard.CreditTemposkiCard(Now, CashDeskCode,
                                                                                        CashDeskModelCode, frmMain,
                                                                                        bWantRetry, NewAvoir,
                                                                                        DetailCredits)
            ' Once the card call returns, the status bar message shown during the call is cleared.
            frmSale.DefInstance.SetStatusBarText("")
            If bHasCardToUpdate Then
                ' Shows message 13 of group 50 with the card's avoir formatted in the main
                ' currency.
                GGlobal.SMDisplay.Display(GGlobal.MMessage.FindMessage(50, 13),
                                          GDataGDGlobal_definst.GD.MainCurrency.FormatCurr(CType(GCardGCGlobal_definst.GC.
                                                                                               MPrivateCard.Card, GTempo.GType).Avoir))
                ' on crée l'operation concernant le crédit :
                bOk = AddCreditOperation(SOperation, DetailCredits)
                If bOk Then
                    ' The card is written only after its credit lines were saved.
                    bOk = GCardGCGlobal_definst.GC.MPrivateCard.WriteCard(CType(GCardGCGlobal_definst.GC.MPrivateCard.Card,
                                                                              GBCard.GCardCard).CardNumber,
                                                                          GDevice.GDeclaration.EPaperSource.EPaperSourceDefault)
                End If
                ' Latches: once any pass succeeds, later failed passes do not clear it.
                If Not bIsWrited Then
                    bIsWrited = bOk
                End If
            Else
                ' The card-missing message appears only when no card was read; the eject runs
                ' either way.
                If GCardGCGlobal_definst.GC.MPrivateCard.Card Is Nothing Then
                    GMessageBox.Exclamation(GGlobal.MMessage.FindMessage(50, 11), GGlobal.MMessage.FindMessage(50, 7))
                End If
                GCardGCGlobal_definst.GC.MPrivateCard.EjectCard(GDevice.GDeclaration.EPaperSource.EPaperSourceDefault)
            End If
            ' Polls with no delay until FollowEjectCard reports success, before the next pass or
            ' the exit.
            Do
                bOk = GCardGCGlobal_definst.GC.MPrivateCard.FollowEjectCard()
            Loop While Not bOk
        Loop
        If bIsWrited Then
            ' On affecte la nature de l'opération : cela écrase l'état original de l'opération
            ' (Annulation ou Vente Normale), une fois la transaction garantie :
            SOperation.OperationType = GSale.GDeclaration.EOperation.EOperationCreditTemposki
            ' on update la fenetre pour afficher les bons prix dans la grille
            '  (il faut mettre transaction + 1 car les lignes sur écran concernent la transaction suivante)
            frmSale.DefInstance.UpdateTransactionCode((SOperation.TransactionCode) + 1, True)
        End If
        ' Re-enabled in every case, since each pass disabled it.
        frmSale.DefInstance.cmdTempoSki.Enabled = True
    End Sub

    ''' <summary>
    ''' Debits the card one unit per successful pass, with the units and amount first worked out by
    ''' CalculateDebit.
    ''' </summary>
    Private Sub DebitTemposki(ByVal frmMain As Object, ByVal SOperation As GSale.GSOperation,
                              ByVal CashDeskCode As GBasic.GBString, ByVal CashDeskModelCode As GBasic.GBString,
                              ByVal CompanyCode As GBasic.GBString, ByVal PaymentAmount As Double)
        Dim bHasCardToUpdate As Boolean
        Dim bWantRetry As Boolean
        Dim bOk As Boolean
        Dim NumberOfUnit As Integer
        Dim Debit As Double
        Dim bIsWrited As Boolean
        Dim AvoirUtilise As Double

        Dim TTickets As GTempo.GCollectionGTTicket = Nothing


        bOk = True
        bWantRetry = True
        bIsWrited = False


        GetTempoTickets(TTickets, SOperation)
        bOk = TemposkiComponent.CalculateDebit(CompanyCode, TTickets, Debit, NumberOfUnit)
        If (Not bOk) Or (NumberOfUnit = 0) Or (Debit = 0) Then
            GMessageBox.Exclamation(GGlobal.MMessage.FindMessage(50, 10), GGlobal.MMessage.FindMessage(50, 8))
            Exit Sub
        End If

        ' E.g. with 2 units, two passes that return card data end the loop; a pass that returns
        ' none repeats without using up a unit.
        Do While (NumberOfUnit <> 0) And (Debit <> 0)

            ' Tested at the top of the loop, so the last pass's eject wait finishes before leaving
            ' when the card component clears bWantRetry.
            If Not bWantRetry Then GoTo ExitWhile

            frmSale.DefInstance.cmdTempoSki.Enabled = False
            ' TempoDebit is raised on the form only for the duration of the card call.
            frmSale.DefInstance.TempoDebit = True
            frmSale.DefInstance.SetStatusBarText(GGlobal.MMessage.FindMessage(50, 6))
            bHasCardToUpdate =
                GCardGCGlobal_definst.GC.MPrivateCard.DebitTemposkiCard(Now, CashDeskCode, CashDeskModelCode, frmMain,
                                                                        bWantRetry, AvoirUtilise, PaymentAmount, Debit)
            frmSale.DefInstance.SetStatusBarText("")
            frmSale.DefInstance.TempoDebit = False
            If bHasCardToUpdate Then
                ' On affecte le montant du crédit :
                bOk = AddDebitOperation(SOperation, AvoirUtilise, True)
                If Not bIsWrited Then
                    bIsWrited = bOk
                End If
                ' A unit is used up by every pass that returned card data, whether or not the
                ' debit line was saved.
                NumberOfUnit -= 1
            Else
                If GCardGCGlobal_definst.GC.MPrivateCard.Card Is Nothing Then
                    ' on affiche le message qu'une seule fois
                    GMessageBox.Exclamation(GGlobal.MMessage.FindMessage(50, 11), GGlobal.MMessage.FindMessage(50, 8))
                End If
                GCardGCGlobal_definst.GC.MPrivateCard.EjectCard(GDevice.GDeclaration.EPaperSource.EPaperSourceDefault)
            End If

            Do
                bOk = GCardGCGlobal_definst.GC.MPrivateCard.FollowEjectCard()
            Loop While Not bOk

        Loop
ExitWhile:
        ' Set by the first pass whose debit line was saved; only then is the line retyped and the
        ' screen refreshed.
        If bIsWrited Then
            ' On affecte la nature de l'opération : cela écrase l'état original de l'opération
            ' (Annulation ou Vente Normale), une fois la transaction garantie :
            SOperation.OperationType = GSale.GDeclaration.EOperation.EOperationPaymentNoDeposit
            ' Et enfin, on met à jour la fenêtre :
            frmSale.DefInstance.UpdateOperationType((SOperation.OperationType), True)
        End If
        frmSale.DefInstance.cmdTempoSki.Enabled = True
        Exit Sub

ErrorTrap:
        frmSale.DefInstance.cmdTempoSki.Enabled = True
        bHasCardToUpdate = False
        Resume Next
    End Sub

    ''' <summary>
    ''' Inserts one debit line at a negative price for the Tempo-ski debit ticket, then adds the
    ''' card details and, if asked, writes the card, all in one sale transaction. The commit depends
    ''' on every step succeeding. It also refreshes DebitTicketCode and DebitTicketUsage.
    ''' </summary>
    Private Function AddDebitOperation(ByVal SOperation As GSale.GSOperation,
                                       ByVal Debit As Double, ByVal bWriteCard As Boolean) As Boolean
        Dim DebitOperation As New GSale.GSOperation
        Dim Ticket As New GData.GTicket
        Dim PriceGroup As New GData.GPriceGroup

        ' On ouvre la Transaction :
        GSaleGSLGlobal_definst.GSL.BeginTransaction()
        ' On met a jour les opérations :
        ' 1. on recupere les infos du ticket de debit :
        CType(GCardGCGlobal_definst.GC.MPrivateCard.ManagementModel, GTempo.GManagementModel).GetDebitTicket(DebitTicketCode, DebitTicketUsage)
        GDataGDGlobal_definst.GD.FindTicketWithoutKey(SOperation.CompanyCode, DebitTicketCode, DebitTicketUsage, Ticket)
        GDataGDGlobal_definst.GD.FindDefaultPriceGroup(SOperation.CompanyCode, PriceGroup)
        With DebitOperation
            .CompanyCode.Value = SOperation.CompanyCode.Value
            ' The new line takes the next internal reference; SOperation.InternalRef is advanced
            ' to match only after a committed transaction.
            .InternalRef = SOperation.InternalRef + 1
            .TransactionCode = SOperation.TransactionCode
            .OperationType = GSale.GDeclaration.EOperation.EOperationTemposkiDebit
            .TicketCompanyCode.Value = SOperation.CompanyCode.Value
            .TicketCode.Value = DebitTicketCode.Value
            .Usage = DebitTicketUsage
            .TicketMinUnit = Ticket.MinUnit
            .TicketLabel.Value = Ticket.Label.Value
            .ContractCustomerCode.Value = SOperation.ContractCustomerCode.Value
            .Voucher.Value = SOperation.Voucher.Value
            .PriceGroupCode.Value = PriceGroup.Code.Value
            ' Always a single item with zero units, whatever number of units the card debit
            ' covered.
            .Quantity = 1
            .NumberOfUnit = 0
            .StartValidityDate.Value = DateTime.Today()
            ' The label is the day's date, a line break, then the ticket label.
            .Label.Value = .StartValidityDate.DateFormatString & ControlChars.NewLine & Ticket.Label.Value
            .CurrencyCode.Value = SOperation.CurrencyCode.Value
            ' The debit arrives positive and is stored negated, e.g. 25 gives a ticket price,
            ' amount and currency amount of -25.
            .TicketPrice.Value = -Debit
            .Amount.Value = .TicketPrice.Value
            .CurrencyAmount.Value = .Amount.Value
            .Amountlabel.Value = GDataGDGlobal_definst.GD.MainCurrency.FormatCurr(.Amount.Value)
        End With
        ' on recupere le taux de taxe
        GDataGDGlobal_definst.GD.FindTaxRate(DebitOperation.TicketCompanyCode, Ticket.TaxCode, New GBasic.GBDate(Now),
                                             DebitOperation.TaxRate)
        ' On insere la ligne :
        AddDebitOperation = GGlobal.MGUISale.AddNewUpdateSOperation(DebitOperation, GDeclaration.EAddNewUpdateSOperation.
                                                                        EAddNewMode, False)
        ' Each later step runs only if the previous one succeeded, so EndTransaction receives the
        ' combined result.
        If AddDebitOperation Then
            ' on insere le reste des informations dans sales par la card (info CARDNBR, etc...
            AddDebitOperation = GGlobal.SMMagCard.AddMoreInfo(DebitOperation, False)
        End If
        If AddDebitOperation And bWriteCard Then
            ' Et enfin, on inscrit l'information dans la carte :
            AddDebitOperation = GCardGCGlobal_definst.GC.MPrivateCard.WriteCard(CType(GCardGCGlobal_definst.GC.MPrivateCard.
                                                                                    Card, GBCard.GCardCard).CardNumber,
                                                                                GDevice.GDeclaration.EPaperSource.EPaperSourceDefault)
        End If

        ' On valide la transaction :
        GSaleGSLGlobal_definst.GSL.EndTransaction(AddDebitOperation)
        ' The header refresh and the reference increment happen only when the transaction was
        ' committed.
        If AddDebitOperation Then
            ' on affecte le sale/ course dans l'entête de la fenetre :
            frmSale.DefInstance.UpdateSOperationTransaction(True)
            ' On incrémente le numéro de facture s'il fallait le faire :
            SOperation.InternalRef = SOperation.InternalRef + 1
        End If
    End Function

    ''' <summary>
    ''' Adds one avoir credit line per credit detail inside one sale transaction, stopping at the
    ''' first failed insert. Every line carries the current card's number, with the detail's credit
    ''' as ticket price and its avoir as amount.
    ''' </summary>
    Private Function AddCreditOperation(ByVal SOperation As GSale.GSOperation,
                                        ByVal DetailCredits As GTempo.GCollectionGDetailCredit) As Boolean
        Dim CreditOperation As New GSale.GSOperation
        Dim DetailCredit As GTempo.GDetailCredit

        ' On ouvre la Transaction :
        GSaleGSLGlobal_definst.GSL.BeginTransaction()
        ' On met a jour les opérations :
        For Each DetailCredit In DetailCredits
            With CreditOperation
                ' SOperation.InternalRef is advanced after each insert, so successive lines get
                ' consecutive references, e.g. 100 gives 101, 102, 103 for three details.
                .InternalRef = SOperation.InternalRef + 1
                .TransactionCode = SOperation.TransactionCode
                .OperationType = GSale.GDeclaration.EOperation.EOperationCreditAvoir
                ' CInt requires the card number to be numeric and within the Integer range.
                .NumControlTicket = CInt(CType(GCardGCGlobal_definst.GC.MPrivateCard.Card, GBCard.GCardCard).CardNumber)
                .TicketLabel.Value = DetailCredit.BarCode
                .OperationDate.Value = Now
                ' On ajoute toutes les informations du ticket dans Label
                .Label.Value = .OperationDate.DateFormatString
                ' The label holds the date, the card-number caption and number, a line break, the
                ' credit caption, then the bar code in parentheses.
                .Label.Value = .Label.Value & " " & GGlobal.MMessage.FindMessage(50, Label.ECardNumber) &
                               CType(GCardGCGlobal_definst.GC.MPrivateCard.Card, GBCard.GCardCard).CardNumber & ControlChars.NewLine
                ' mise a jour de label
                .Label.Value = .Label.Value & GGlobal.MMessage.FindMessage(50, Label.ECredit)
                .Label.Value = .Label.Value & " ("
                .Label.Value = .Label.Value & GGlobal.MMessage.FindMessage(50, Label.EBarCode) & " " &
                               DetailCredit.BarCode
                .Label.Value = .Label.Value & ")"
                .TicketPrice.Value = DetailCredit.Credit
                .Amount.Value = DetailCredit.Avoir
                .Amountlabel.Value = GDataGDGlobal_definst.GD.MainCurrency.FormatCurr(.Amount.Value)
            End With
            AddCreditOperation = CreditOperation.AddNew(False)
            If AddCreditOperation Then
                ' On incrémente le numéro de facture s'il fallait le faire :
                SOperation.InternalRef = SOperation.InternalRef + 1
            Else
                ' Leaves the loop with False, so the transaction below is ended with False.
                Exit For
            End If
        Next
        ' On valide la transaction :
        GSaleGSLGlobal_definst.GSL.EndTransaction(AddCreditOperation)
        ' With no details the loop never runs and the result stays at its default False, so the
        ' transaction is ended with False and the grid is not refreshed.
        If AddCreditOperation Then
            ' On met a jour le montant total des operations :
            frmSale.DefInstance.UpdateGrid(False)
        End If
    End Function
End Class
