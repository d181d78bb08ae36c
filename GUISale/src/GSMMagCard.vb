' Drives a payment card through the sale screen. It starts the card services once, decides whether
' the card button is usable, reads a card and loads its sale limits, applies card discounts to
' operations, records reload (credit) and debit operations, and writes the updated card before
' ejecting it. State is shared through class fields: IsMagCardAllowed gates nearly every entry
' point, CardInReader marks a card in progress, and MagCardStartRef and MagCardEndRef bound the
' operations that belong to the current card. The expected order is AllowMagCard, then ShowMagCard
' (which calls GetSaleParameter), then the discount and more-info calls per operation, and finally
' WriteCard or AddDebitMagCard, both of which eject the card.
Imports VB = Microsoft.VisualBasic
Imports GBasic
Imports GDevice
Imports GData
Imports GCard
Imports GGCardSystem
Imports GWGCardSystem
Imports GWGCard
Imports GSale
Imports GReport
Imports GBCard
Imports GUI

Friend Class GSMMagCard
    ''' <summary>
    ''' Caches the result of InitMagCard so the card services are not initialised again once they
    ''' succeed.
    ''' </summary>
    Private IsInitMagCard As Boolean

    ''' <summary>
    ''' Set only by AllowMagCard; every public routine that touches the card checks it first.
    ''' </summary>
    Public IsMagCardAllowed As Boolean
    ''' <summary>
    ''' Set to True by ShowMagCard just before the card is read and cleared by EjectCard and at the
    ''' end of the reload loop.
    ''' </summary>
    Private CardInReader As Boolean
    ''' <summary>
    ''' Card limit filled by GetSaleParameter; a value above 1 makes AllowPaymentOperation refuse
    ''' payments.
    ''' </summary>
    Private MinQuantity As Short
    ''' <summary>
    ''' Percentage from the card parameters; discount code divides it by 100, and a zero value turns
    ''' card discounts off.
    ''' </summary>
    Private DiscountRate As Double
    Private DiscountTickets As New Collection
    ''' <summary>
    ''' Cap on the discount the card may accumulate; CheckDiscountAmount clamps totals to it, and
    ''' zero turns discounts off.
    ''' </summary>
    Private MaxDiscountAmount As Double
    Private RoundRule As GBasic.GDeclaration.ERoundDoubleMode
    ''' <summary>
    ''' Zero disables the debit check and the debit operation.
    ''' </summary>
    Private MaxDebitAmount As Double
    ''' <summary>
    ''' Compared in WriteCard with the last operation's ticket code to recognise a debit reload;
    ''' also sent to the card parameters.
    ''' </summary>
    Private DebitTicketCode As New GBasic.GBString
    Private DebitTicketUsage As Short
    ''' <summary>
    ''' Filled through the card read in ShowMagCard and split into code and usage by
    ''' IsCreditMagCard.
    ''' </summary>
    Private CreditTicketCode As New GBasic.GBString

    Private CardSystem As GGCardSystem.GCardSystem
    Private CurrentViewSupport As GData.GViewSupport

    ''' <summary>
    ''' First InternalRef counted for the current card; CalculateQuantity and CalculateDiscount
    ''' ignore operations below it.
    ''' </summary>
    Private MagCardStartRef As Double
    ''' <summary>
    ''' InternalRef of the operation on which the last card was written; OKDeleteSale only allows
    ''' deleting operations after it.
    ''' </summary>
    Private MagCardEndRef As Double

    ''' <summary>
    ''' Because Recursive is set on the first call and never cleared, the initialisation below runs
    ''' on the first call only; every later or reentrant call returns the stored IsInitMagCard
    ''' unchanged.
    ''' </summary>
    Public Function InitMagCard() As Boolean
        ' Get out the MagCard is already initialized
        Static Recursive As Boolean

        If Recursive Then
            InitMagCard = IsInitMagCard
            Exit Function
        End If

        Recursive = True

        ' Magnetic cards are not initialized
        If Not IsInitMagCard Then
            ' Initialize private MagCards
            IsInitMagCard = GCardGCGlobal_definst.GC.Init()
            ' The connection steps run only when the private card service starts.
            If IsInitMagCard Then
                ' Initialize connection to card services
                GCardGCGlobal_definst.GC.InitAfterConnect((UI.Cashier))
                GGCardSystemGCSGlobal_definst.GGCS.InitAfterConnect((UI.Cashier))
                ' Initialize webgate
                IsInitMagCard = GWGCardGWGCDGlobal_definst.GWGCD.Init()
                ' IsInitMagCard now carries the webgate Init result; these two connection calls
                ' run regardless of it.
                GWGCardGWGCDGlobal_definst.GWGCD.InitAfterConnect(UI.Cashier)
                GWGCardSystemGWGCSGlobal_definst.GWGCS.InitAfterConnect(UI.Cashier)
            End If
            ' The final result is that of the private card Init, so a failure there leaves the
            ' module uninitialised.
            If IsInitMagCard Then
                'Do not allow read card when service is locked		
                GCardGCGlobal_definst.GC.Allow((UI.CompanyCode))
                'Initialise the MPrivateCard. If init can't be done, return false.
                IsInitMagCard = GCardGCGlobal_definst.GC.MPrivateCard.Init()
            End If
        End If
        InitMagCard = IsInitMagCard
    End Function

    ''' <summary>
    ''' All four conditions must hold: sale mode, successful initialisation, the cashier right
    ''' "SSMoneticCard", and a connected client service. In any other mode the result is False.
    ''' </summary>
    Public Function AllowMagCard() As Boolean
        ' User can use monetique module in mode tempo sale
        AllowMagCard = False
        If UI.CurrentMode = GDeclaration.EUISaleMode.EUISMSale Then
            If InitMagCard() Then
                If UI.Cashier.Allow("SSMoneticCard") Then
                    ' The client service is initialised before its connection state is read, so
                    ' IsConnected reflects this attempt.
                    GGCLientGGCGlobal_definst.GGC.Init(False, "GUISale")
                    AllowMagCard = GGCLientGGCGlobal_definst.GGC.IsConnected
                End If
            End If
        End If
        ' Stores the decision for all later checks in this class.
        IsMagCardAllowed = AllowMagCard
    End Function

    Public Sub RefreshMagCardButton()
        ' Recomputes the enabled state from the current sale and card, then repaints the button.
        EnableMagCardButton(EnabledMagCard())
    End Sub

    Private Sub EnableMagCardButton(ByVal bEnabled As Boolean)
        With frmSale.DefInstance.cmdMagneticCard
            ' The highlight colour marks a card in progress; an enabled button with no card keeps
            ' the default look.
            If CardInReader And bEnabled Then
                .BackColor = System.Drawing.Color.FromArgb(CType(252, Byte), CType(195, Byte), CType(0, Byte))
            Else
                .BackColor = System.Windows.Forms.Form.DefaultBackColor
                .UseVisualStyleBackColor = True
            End If
            ' Enabled is set whatever the colour branch chose.
            .Enabled = bEnabled
        End With
    End Sub

    ''' <summary>
    ''' Enabled only when neither the current operation nor the last recorded one carries an order
    ''' code. With no card, or a debit, credit or member card, it is enabled unless the last
    ''' operation is one of five excluded types; any other card type enables it only after a
    ''' pay-on-account operation.
    ''' </summary>
    Private Function EnabledMagCard() As Boolean
        Dim LastOperation As New GSOperation
        Dim CardType As Short
        EnabledMagCard = False
        ' SOperation here is not a parameter of this method; it is the current operation held
        ' outside this class.
        If IsMagCardAllowed And SOperation.OrderCode.Value = "" Then
            GSaleGSLGlobal_definst.GSL.FindLastOperation(LastOperation)
            If LastOperation.OrderCode.Value = "" Then
                If GCardGCGlobal_definst.GC.MPrivateCard.Card Is Nothing Then
                    ' -1 stands for no card, so the button follows the same rules as for a debit
                    ' or credit card.
                    CardType = -1
                Else
                    CardType = CType(GCardGCGlobal_definst.GC.MPrivateCard.Card, GBCard.GCardcard).CardType
                End If
                If CardType = -1 Or CardType = GData.GDeclaration.ECardType.ECardTypeDebit Or CardType = GData.GDeclaration.ECardType.ECardTypeCredit Or CardType = GData.GDeclaration.ECardType.ECardTypeMemberCard Then
                    Select Case LastOperation.OperationType
                        Case GSale.GDeclaration.EOperation.EOperationCashManagement, GSale.GDeclaration.EOperation.EOperationStockFlashTicket, GSale.GDeclaration.EOperation.EOperationDeposit, Global.GSale.GDeclaration.EOperation.EOperationWithdrawal, Global.GSale.GDeclaration.EOperation.EOperationMemberExtension
                            Exit Function
                        Case Else
                            EnabledMagCard = True
                    End Select
                Else
                    ' Example: with a card of another type, the button is enabled after a
                    ' pay-on-account and disabled after a normal sale.
                    EnabledMagCard = (LastOperation.OperationType = GSale.GDeclaration.EOperation.EOperationPayOnAccount)
                End If
            End If
        End If
    End Function

    ''' <summary>
    ''' Writes three more-info entries (owner company, card type, card number) from the card object,
    ''' which must be present. Each assignment overwrites the result, so the returned value is that
    ''' of the card-number entry.
    ''' </summary>
    Public Function AddMoreInfo(ByRef SOperation As GSale.GSOperation, ByRef GCommit As Boolean) As Boolean
        ' Save the magnetic card number in sale more info.

        ' Add OwnerCompanyCode in Sale more info
        AddMoreInfo = BasicAddMoreInfo(SOperation, "OwnerCompanyCode", CType(GCardGCGlobal_definst.GC.MPrivateCard.Card, GBCard.GCardCard).OwnerCompanyCode, GCommit)

        ' Add CardType in Sale more info
        AddMoreInfo = BasicAddMoreInfo(SOperation, "CardType", CStr(CType(GCardGCGlobal_definst.GC.MPrivateCard.Card, GBCard.GCardCard).CardType), GCommit)

        ' Add CardNumber in Sale more info
        AddMoreInfo = BasicAddMoreInfo(SOperation, "CardNumber", CType(GCardGCGlobal_definst.GC.MPrivateCard.Card, GBCard.GCardCard).CardNumber, GCommit)
    End Function

    Public Function TapeEchap() As Boolean
        ' Returns True only if a card was in the reader and has been ejected with a full reset.
        TapeEchap = EjectCard(True)
    End Function

    ''' <summary>
    ''' Does nothing and returns False unless a card is in progress. Otherwise it clears the
    ''' discount state and ejects the card; with bReset it also drops the client, resets the ticket
    ''' company and refreshes the transaction.
    ''' </summary>
    Private Function EjectCard(ByVal bReset As Boolean) As Boolean
        Dim LastOperation As New GSOperation
        EjectCard = False
        If IsMagCardAllowed And CardInReader Then
            ' Undoes the limitations that GetSaleParameter set with LimitationInit(True).
            frmSale.DefInstance.LimitationInit(False)
            DiscountRate = 0
            MaxDiscountAmount = 0
            ' GetSaleParameter assigns this again for the next card.
            DiscountTickets = Nothing
            GCardGCGlobal_definst.GC.MPrivateCard.EjectCard(GDevice.GDeclaration.EPaperSource.EPaperSourceAuto)
            ' Clearing this makes later calls to this routine, and every other card routine,
            ' return early until a new card is read.
            CardInReader = False
            If bReset Then
                ' The client tied to the card is dropped only on a full reset.
                GGCLientGGCGlobal_definst.GGC.Client = Nothing
                UpdateTicketCompanyCode()
                ' If operation of reload or Credit, the client properties have to be back to normal to authorised a future advance payment or reload  
                If (GSaleGSLGlobal_definst.GSL.FindLastOperation(LastOperation) And LastOperation.OperationType = GSale.GDeclaration.EOperation.EOperationPayOnAccount) Then
                    ' Clears the contract customer code so a later advance payment or reload is
                    ' accepted again.
                    frmSale.DefInstance.UpdateContractCustomerCode("", True)
                End If
                ' Recalculates the transaction display after the reset.
                frmSale.DefInstance.UpdateSOperationTransaction(True)
            End If
            EjectCard = True
        End If

    End Function

    ''' <summary>
    ''' Values are message numbers looked up under EUISaleDomain.EUISDMagCard, starting at 1. Inserting
    ''' or reordering members changes which message is shown.
    ''' </summary>
    Private Enum Label
        ''' <summary>
        ''' Later members take consecutive numbers, so ETakeOldCardAndPutNewCard is message 15.
        ''' </summary>
        EMonétique = 1
        ECardIntroduction
        EReadErrorTitle
        ECardTakeOff
        EMaxDiscount
        EContinueReload
        EContinueReloadTitle
        ENotEnoughMoney
        ENotEnoughMoneyTitle
        EKeepClient
        EKeepClientTitle
        EWriteErrorTitle
        EWaitCard
        EWritingCard
        ETakeOldCardAndPutNewCard
    End Enum

    ''' <summary>
    ''' Counts the units sold since the card was read. If any, it updates the card and writes it: a
    ''' debit card is written only when the last operation is the debit ticket, and with that
    ''' operation's amount; other cards are written with the accumulated discount, clamped. The card
    ''' is then ejected, with a reset when bRefresh is True.
    ''' </summary>
    Public Sub WriteCard(ByRef SOperation As GSOperation, ByVal TransactionCode As Integer, Optional ByVal bRefresh As Boolean = False)
        Dim LastOperation As New GSOperation
        If IsMagCardAllowed And CardInReader Then
            ' Printing is allowed to finish before the card is written.
            WaitEndPrinting(TransactionCode)
            ' Update the Magnetic card only when the amount value is not empty
            Dim CreditAmount As Double = 0
            Dim newduration As Short
            ' newduration receives the duration of the last counted operation.
            Dim quantity As Short = CalculateQuantity(TransactionCode, newduration)
            ' Any nonzero count, including a negative one from cancellations, counts as True.
            If quantity Then
                If CType(GCardGCGlobal_definst.GC.MPrivateCard.Card, GCardCard).CardType = GData.GDeclaration.ECardType.ECardTypeDebit Then
                    If GSaleGSLGlobal_definst.GSL.FindLastOperation(LastOperation) Then
                        ' Both code and usage must match, so another usage of the same ticket does
                        ' not update a debit card.
                        If LastOperation.TicketCode.Value = DebitTicketCode.Value And LastOperation.Usage = DebitTicketUsage Then
                            CreditAmount = LastOperation.Amount.Value
                            GCardGCGlobal_definst.GC.MPrivateCard.Card.Update(newduration, quantity, CreditAmount, SOperation.StartValidityDate.Value)
                        End If
                    End If
                Else
                    ' Example: if the discounts since the card was read total 12 and
                    ' MaxDiscountAmount is 10, CheckDiscountAmount lowers CreditAmount to 10
                    ' before it is written.
                    CreditAmount = CalculateDiscount(TransactionCode)
                    CheckDiscountAmount(CreditAmount)
                    GCardGCGlobal_definst.GC.MPrivateCard.Card.Update(newduration, quantity, CreditAmount, SOperation.StartValidityDate.Value)
                End If
                frmSale.DefInstance.SetStatusBarText(MMessage.FindMessage(EUISaleDomain.EUISDMagCard, Label.EWritingCard))
                ' Blocks until the write succeeds, showing the status text meanwhile.
                WriteCardWithRetry()
                frmSale.DefInstance.SetStatusBarText("")
            End If

            ' Eject the card from the reader
            EjectCard(bRefresh)
            ' Set after the eject; OKDeleteSale then refuses deleting this operation or any before
            ' it.
            MagCardEndRef = SOperation.InternalRef
        End If
    End Sub

    ''' <summary>
    ''' The loop ends only when WriteCard returns True. Each failure shows the card service message,
    ''' with the card number in the title, and the write is tried again.
    ''' </summary>
    Private Sub WriteCardWithRetry()
        Dim Success As Boolean
        Do
            ' The wait cursor is shown during each attempt and restored before any message box.
            frmSale.DefInstance.Cursor = System.Windows.Forms.Cursors.WaitCursor
            Success = GCardGCGlobal_definst.GC.MPrivateCard.WriteCard((CType(GCardGCGlobal_definst.GC.MPrivateCard.Card, GCardCard).CardNumber))
            frmSale.DefInstance.Cursor = System.Windows.Forms.Cursors.Default
            If Not Success Then
                MsgBox(GCardGCGlobal_definst.GC.Error.message.Message, MsgBoxStyle.Exclamation, MMessage.FindMessage(EUISaleDomain.EUISDMagCard, Label.EWriteErrorTitle) & "  " & CType(GCardGCGlobal_definst.GC.MPrivateCard.Card, GCardCard).CardNumber)
            End If
        Loop While Not Success
    End Sub

    Public Function IsPaymentOperation(ByRef OperationType As GSale.GDeclaration.EOperation) As Boolean
        ' True only for a payment or a cancelled payment; GetSaleParameter and IsCreditMagCard use
        ' this to skip such operations.
        IsPaymentOperation = (OperationType = GSale.GDeclaration.EOperation.EOperationCancelPayment OrElse OperationType = GSale.GDeclaration.EOperation.EOperationPayment)
    End Function

    ''' <summary>
    ''' Skipped for payment operations. It gathers the form's price groups, ticket codes, usages and
    ''' customer type, adds the quantity already sold on the card, and passes them to the card
    ''' service. The limits it returns are then copied back to the form and to this class's fields.
    ''' </summary>
    Public Sub GetSaleParameter(ByRef SOperation As GSOperation, ByRef First As Boolean)
        Dim LastOperation As New GSOperation
        Dim SaleParameterCard As New GBCard.GSaleParameterCard
        Dim MaxQuantity As Short
        Dim newduration As Short
        If IsMagCardAllowed And CardInReader Then
            If Not (IsPaymentOperation(SOperation.OperationType)) Then
                ' The quantity already counted since the card was read is sent as the starting
                ' MaxQuantity.
                MaxQuantity = CalculateQuantity(SOperation.TransactionCode, newduration)
                'Filling collection of limitation
                frmSale.DefInstance.LimitationInit(True)

                ' A new empty collection to receive the authorised contract customer codes, used
                ' when First is True.
                SaleParameterCard.ContractCustomerCodes = New GBasic.GCollectionString
                SaleParameterCard.PriceGroupCodes = frmSale.DefInstance.PriceGroupCodes
                SaleParameterCard.TicketCodes = frmSale.DefInstance.TicketCodes
                SaleParameterCard.TicketUsages = frmSale.DefInstance.TicketUsages
                SaleParameterCard.CustomerTypeCode = frmSale.DefInstance.CustomerTypeCode
                SaleParameterCard.MaxQuantity = MaxQuantity
                SaleParameterCard.DebitTicketCode = DebitTicketCode
                ' Fills SaleParameterCard from the card and its management model; the values read
                ' after this call come from it.
                GCardGCGlobal_definst.GC.GetSaleParameter(GCardGCGlobal_definst.GC.MPrivateCard.ManagementModel, GCardGCGlobal_definst.GC.MPrivateCard.Card, SaleParameterCard)

                With SaleParameterCard
                    'Update the MaxQuantity
                    frmSale.DefInstance.MaxQuantity = .MaxQuantity
                    MinQuantity = .MinQuantity
                    DiscountRate = .Discountrate
                    MaxDiscountAmount = .MaxDiscountAmount
                    RoundRule = .RoundRule
                    MaxDebitAmount = .MaxDebitAmount
                    DebitTicketUsage = .DebitTicketUsage
                    DiscountTickets = .DiscountTickets
                End With

                ' A zero minimum leaves the form's current minimum unchanged.
                If MinQuantity Then
                    frmSale.DefInstance.MinQuantity = MinQuantity
                End If
                ' If there are ticket codes into the card set the ticket code to first sale
                If First Then
                    ' Fill the collection with the authorised contractcustomercodes.
                    frmSale.DefInstance.ContractCustomerCodes = SaleParameterCard.ContractCustomerCodes
                ElseIf MinQuantity > 0 Then
                    ' After the first call, a positive card minimum forces a normal sale so the
                    ' required tickets are sold first.
                    SOperation.OperationType = GSale.GDeclaration.EOperation.EOperationNormalSale
                ElseIf frmSale.DefInstance.MaxQuantity = 0 Then
                    ' When the card allows no more tickets, voucher lines are first copied into
                    ' the sale and the operation moves to payment.
                    If GSaleGSLGlobal_definst.GSL.IsVoucherOperation(SOperation.OperationType) Then
                        frmSale.DefInstance.TapeProcess("CopyAllVoucherIntoSale")
                    End If
                    SOperation.OperationType = GSale.GDeclaration.EOperation.EOperationPayment

                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Returns True when there is no card or nothing to add. A credit card adds entries only when
    ''' the operation has a discount, a debit card always adds them, and other cards add them only
    ''' when the link is not optional.
    ''' </summary>
    Public Function AddMoreInfoMagCardLinkTicket(ByRef SOperation As GSale.GSOperation, ByVal LinkOptional As Boolean, ByVal GCommit As Boolean) As Boolean
        AddMoreInfoMagCardLinkTicket = True
        If IsMagCardAllowed And CardInReader Then
            If Not (GCardGCGlobal_definst.GC.MPrivateCard.Card Is Nothing) Then
                Dim bAddMoreInfo As Boolean
                Select Case CType(GCardGCGlobal_definst.GC.MPrivateCard.Card, GBCard.GCardCard).CardType
                    Case GData.GDeclaration.ECardType.ECardTypeCredit
                        bAddMoreInfo = (Not SOperation.DiscountRate.Value = 0)
                    Case GData.GDeclaration.ECardType.ECardTypeDebit
                        bAddMoreInfo = True
                    Case Else
                        bAddMoreInfo = Not LinkOptional
                End Select
                If bAddMoreInfo Then AddMoreInfoMagCardLinkTicket = AddMoreInfo(SOperation, GCommit)
            End If
        End If
    End Function

    ''' <summary>
    ''' The entries are skipped only when card discounts are active but this operation got none.
    ''' Example: DiscountRate 10, MaxDiscountAmount 50 and an operation discount of 0 add nothing;
    ''' with DiscountRate 0 the entries are always added.
    ''' </summary>
    Public Function AddMoreInfoMagCard(ByRef SOperation As GSale.GSOperation, ByRef GCommit As Boolean) As Boolean
        ' Update information into operation and add more sale info
        AddMoreInfoMagCard = True
        'Info calculate into Eject card
        If IsMagCardAllowed And CardInReader Then
            If Not ((DiscountRate <> 0 And MaxDiscountAmount <> 0) And SOperation.DiscountRate.Value = 0) Then
                AddMoreInfoMagCard = AddMoreInfo(SOperation, GCommit)
            End If
        End If
    End Function

    ''' <summary>
    ''' With a card already in progress, it first writes and ejects that card and asks for the next
    ''' one. It then picks a card system and reads the card, with three outcomes: a reload amount
    ''' starts the credit loop; a plain read turns the sale into a card sale and loads the card
    ''' limits; a failed read shows the error and ejects.
    ''' </summary>
    Public Sub ShowMagCard(ByRef SOperation As GSale.GSOperation)
        Dim TicketCode As New GBString
        Dim ReturnOK As Boolean
        Dim CreditAmount As New GBDouble
        Dim enough As Boolean

        Dim LastOperation As New GSOperation
        Dim bClientRequired As Boolean
        Dim strError As String

        ' The reload amount and ticket code start empty so a nonzero value after the read means
        ' the card requested a reload.
        CreditAmount.Value = 0
        TicketCode.Value = ""
        If IsMagCardAllowed Then
            'button enabled means a ticket code exist
            If CardInReader Then
                ' The previous card is written and ejected with a full reset before the next one
                ' is read.
                WriteCard(SOperation, SOperation.TransactionCode, True)
                ' Declining the swap returns the screen to a normal sale without reading a new
                ' card.
                If MsgBox(MMessage.FindMessage(EUISaleDomain.EUISDMagCard, Label.ETakeOldCardAndPutNewCard), MsgBoxStyle.OkCancel Or MsgBoxStyle.Question, MMessage.FindMessage(EUISaleDomain.EUISDMagCard, Label.EMonétique)) <> MsgBoxResult.Ok Then
                    frmSale.DefInstance.UpdateSOperationTransaction(True)
                    frmSale.DefInstance.UpdateOperationType(GSale.GDeclaration.EOperation.EOperationNormalSale)
                    frmSale.DefInstance.SetFocusOperationType()
                    Exit Sub
                End If
            End If
            Dim ContractCustomerQuantity As New GBInteger
            ContractCustomerQuantity.Value = 1
            Dim AllowSelect As New GBBoolean
            AllowSelect.Value = True
            ' Set the amount to 0 before read will be done 
            ReturnOK = GWGCardSystemGWGCSGlobal_definst.GWGCS.ChooseCardSystem(Nothing, ContractCustomerQuantity, AllowSelect, CardSystem, Nothing)
            frmSale.DefInstance.Refresh()
            ' A cancelled choice returns with no new card in progress.
            If Not ReturnOK Then Exit Sub

            ' WaitEndPrinting later uses this view support to check the reader type.
            CurrentViewSupport = GData.GViewSupport.GetViewSupport(New GCodeAndCompany(CardSystem.ViewSupportCode.Value, UI.CompanyCode.Value))

            ' The card and tempo buttons stay disabled while the card is being read.
            EnableMagCardButton(False)
            frmSale.DefInstance.cmdTempoSki.Enabled = False

            ' Set before the read so that EjectCard in the failure branch actually ejects.
            CardInReader = True

            ' The operation's validity start date is passed to the card read.
            Dim ValiditySchedule As Date = SOperation.StartValidityDate.Value

            ' Sale operation authorized in case of debit card not to disturbed ticket not present and debit .
            bClientRequired = GSaleGSLGlobal_definst.GSL.FindLastOperation(LastOperation) AndAlso LastOperation.OperationType = GSale.GDeclaration.EOperation.EOperationPayOnAccount

            ' The waiting text is shown during the read and cleared right after.
            frmSale.DefInstance.SetStatusBarText(MMessage.FindMessage(EUISaleDomain.EUISDMagCard, Label.EWaitCard))
            ' The branch below treats a nonzero CreditAmount after this call as a reload request,
            ' and CreditTicketCode as its ticket.
            ReturnOK = GCardGCGlobal_definst.GC.MPrivateCard.ShowMonetiqueCard(CardSystem, ValiditySchedule, UI.CashDesk.Code, UI.CashDeskModel.Code, frmSale.DefInstance, CreditTicketCode.Value, CreditAmount.Value, False, bClientRequired, GGlobal.SConfig.Change, SOperation.ContractCustomerCode.Value, "", True, GDevice.GDeclaration.EPaperSource.EPaperSourceAuto)
            frmSale.DefInstance.Refresh()
            frmSale.DefInstance.SetStatusBarText("")

            ' A nonzero amount tests as True.
            If CreditAmount.Value Then
                ' Records the reload, writes the card and ejects it.
                enough = AddCreditOperation(SOperation, CreditTicketCode, CreditAmount)
                ' Each further reload clears the amount and ticket and reads again with the
                ' continuation flag set to True; a read with no amount ejects the card directly.
                ' The loop ends when the cashier answers No.
                Do Until GMessageBox.Question(MMessage.FindMessage(EUISaleDomain.EUISDMagCard, Label.EContinueReload), MMessage.FindMessage(EUISaleDomain.EUISDMagCard, Label.EContinueReloadTitle)) = MsgBoxResult.No
                    CreditAmount.Value = 0
                    CreditTicketCode.Value = ""
                    ReturnOK = GCardGCGlobal_definst.GC.MPrivateCard.showMonetiqueCard(CardSystem, ValiditySchedule, UI.CashDesk.Code, UI.CashDeskModel.Code, frmSale.DefInstance, CreditTicketCode.Value, CreditAmount.Value, True, bClientRequired, GGlobal.SConfig.Change, SOperation.ContractCustomerCode.Value, "", True, GDevice.GDeclaration.EPaperSource.EPaperSourceAuto)
                    If CreditAmount.Value Then
                        enough = AddCreditOperation(SOperation, CreditTicketCode, CreditAmount)
                    Else
                        ' The debit ticket is left open because another payment operation may
                        ' follow.
                        ReturnOK = GCardGCGlobal_definst.GC.MPrivateCard.EjectCard() ' Do not closing the debit ticket here for the case where is another payment operation
                    End If
                Loop
                frmSale.DefInstance.UpdateGrid(True)
                ' Only the result of the last reload decides whether the sale moves on to payment.
                If enough Then
                    SOperation.OperationType = GSale.GDeclaration.EOperation.EOperationPayment
                    ' Set focus on operation type
                    frmSale.DefInstance.UpdateOperationType(SOperation.OperationType)
                End If

                ' The card is finished here; returning early skips the final reset to a normal
                ' sale below.
                CardInReader = False
                Exit Sub

            ElseIf ReturnOK Then
                'debit card possible as credit card
                SOperation.OperationType = GSale.GDeclaration.EOperation.EOperationNormalSale
                ' Operations from the next InternalRef onwards belong to this card. Example:
                ' current ref 41 means operations 42 and above are counted.
                MagCardStartRef = SOperation.InternalRef + 1
                ' First is True, so the authorised contract customer codes are loaded into the
                ' form.
                GetSaleParameter(SOperation, True)
                UpdateTicketCompanyCode()
            Else
                ' If user press ESC or switch mode, a error message should not been displayed
                If GCardGCGlobal_definst.GC.MPrivateCard.Card Is Nothing Then
                    strError = GCardGCGlobal_definst.GC.Error.message.Message
                    If Not GCardGCGlobal_definst.GC.Error.Info = "" Then
                        ' Extra error detail is appended after a colon when present.
                        strError = strError & " : " & GCardGCGlobal_definst.GC.Error.Info
                    End If
                    GUI.GMessageBox.Exclamation(strError, GGlobal.MMessage.FindMessage(EUISaleDomain.EUISDMagCard, Label.EReadErrorTitle))
                End If
                ' Ejects without the full reset, so the client and transaction are left as they
                ' are.
                EjectCard(False)
            End If
            ' Every path that reaches this point ends in a normal sale with focus on the operation
            ' type.
            frmSale.DefInstance.UpdateSOperationTransaction(True)
            frmSale.DefInstance.UpdateOperationType(GSale.GDeclaration.EOperation.EOperationNormalSale)
            ' Set focus on operation type
            frmSale.DefInstance.SetFocusOperationType()
        End If
    End Sub

    Public Function OKAddNewLinkTicket() As Boolean
        ' Always allows a new link ticket.
        Return True
    End Function

    Public Function AllowPaymentOperation() As Boolean
        AllowPaymentOperation = True
        If IsMagCardAllowed And CardInReader Then
            ' Example: MinQuantity 2 refuses payment while the card is in progress; MinQuantity 1
            ' still allows it.
            If MinQuantity > 1 Then
                AllowPaymentOperation = False
            End If
        End If
    End Function

    ''' <summary>
    ''' Adds one more-info record per unit of the operation, numbered 1 to Quantity, reusing the
    ''' same object each time. Example: quantity 3 adds NumOrder 1, 2 and 3. With a zero or negative
    ''' quantity the loop does not run and the result stays False.
    ''' </summary>
    Private Function BasicAddMoreInfo(ByVal SOperation As GSale.GSOperation, ByVal CardMoreinfo As String, ByVal Info As String, ByVal GCommit As Boolean) As Boolean
        Dim SSaleMoreInfo As New GSale.GSSaleMoreInfo
        ' The more-info code is looked up from the entry name passed in.
        GCardGCGlobal_definst.GC.GetMoreInfoCode(CardMoreinfo, SSaleMoreInfo.Code)
        With SSaleMoreInfo
            ' The entry takes the operation's ticket company, not the operating company.
            .CompanyCode.Value = SOperation.TicketCompanyCode.Value
            .Info.Value = Info
            .Quantity = 1
            .Store.Value = True
            Dim OpQuantity As Short = SOperation.Quantity
            Dim i As Short
            For i = 1 To OpQuantity
                SSaleMoreInfo.NumOrder = i
                BasicAddMoreInfo = SOperation.AddNewSSaleMoreInfo(SSaleMoreInfo, GCommit)
            Next i
        End With

    End Function

    ''' <summary>
    ''' The last operation decides voucher mode; then every operation of the transaction from
    ''' MagCardStartRef onwards is counted: sales and link-ticket sales in voucher mode, normal and
    ''' cancelled sales otherwise. Cancels add their quantity without a sign. Duration takes the
    ''' value of the last operation counted and is left unchanged when none match. Example: start
    ''' 42, op 42 normal sale of 2, op 43 cancel of 1, gives 3.
    ''' </summary>
    Public Function CalculateQuantity(ByRef TransactionCode As Integer, ByRef Duration As Short) As Short
        Dim SOperation As New GSOperation
        Dim Voucher As Boolean
        Dim Quantity As Short
        Dim ok As Boolean
        ' The same variable first holds the last operation, then is overwritten by the walk over
        ' the transaction.
        GSaleGSLGlobal_definst.GSL.FindLastOperation(SOperation)
        Voucher = GSaleGSLGlobal_definst.GSL.IsVoucherOperation(SOperation.OperationType)
        Quantity = 0
        ok = GSaleGSLGlobal_definst.GSL.SCashState.FindFirstSOperationFromTransaction(TransactionCode, False, SOperation)
        Do While ok
            If SOperation.InternalRef >= MagCardStartRef Then
                If Voucher Then
                    If SOperation.OperationType = GSale.GDeclaration.EOperation.EOperationSale Or SOperation.OperationType = Global.GSale.GDeclaration.EOperation.EOperationLinkTicketSale Then
                        Quantity = Quantity + SOperation.Quantity
                        Duration = CalculateDuration(SOperation.TicketCompanyCode, SOperation.TicketCode, SOperation.Usage)
                    End If
                Else
                    If SOperation.OperationType = GSale.GDeclaration.EOperation.EOperationNormalSale Or SOperation.OperationType = GSale.GDeclaration.EOperation.EOperationCancelSale Then
                        Quantity = Quantity + SOperation.Quantity
                        Duration = CalculateDuration(SOperation.TicketCompanyCode, SOperation.TicketCode, SOperation.Usage)
                    End If
                End If
            End If
            ' The loop ends when there is no further operation in the transaction.
            ok = GSaleGSLGlobal_definst.GSL.SCashState.FindNextSOperationFromTransaction(SOperation)
        Loop
        CalculateQuantity = Quantity
    End Function

    Private Sub UpdateTicketCompanyCode()
        ' FirstTime is True only while the form updates the ticket company.
        frmSale.DefInstance.FirstTime = True
        frmSale.DefInstance.UpdateTicketCompanyCode(UI.CompanyCode.Value, True)
        frmSale.DefInstance.FirstTime = False
    End Sub

    ''' <summary>
    ''' Uses the third character of the ticket code as a unit code, finds that unit, and gets its
    ''' interval string for DateAdd. It adds usage times NumberOfRefUnit of that interval to a fixed
    ''' reference date and returns the whole days between the two dates. Any error returns 0.
    ''' </summary>
    Private Function CalculateDuration(ByRef CompanyCode As GBasic.GBString, ByRef TicketCode As GBasic.GBString, ByRef ticketusage As Short) As Short
        Dim MinUnit As New GBasic.GBString
        Dim minutes As String
        Dim RefTime As Date
        Dim NowDate As Date

        Dim Unit As New GData.GUnit
        ' Any failure in the lookups, the date functions or the conversion to Short jumps to the
        ' handler.
        On Error GoTo PASDUREE

        minutes = ""
        ' Mid is 1-based; a code shorter than three characters gives an empty unit code.
        MinUnit.Value = Mid(TicketCode.Value, 3, 1)
        GDataGDGlobal_definst.GD.FindUnit(CompanyCode, MinUnit, Unit)
        GDataGDGlobal_definst.GD.UnitRefInterval(Unit.RefUnit, minutes)

        NowDate = #1/1/2000#
        ' Example: with interval "h", usage 2 and NumberOfRefUnit 12, the reference date moves 24
        ' hours forward.
        RefTime = VB.DateAdd(minutes, ticketusage * Unit.NumberOfRefUnit.Value, NowDate)

        ' Counts day boundaries crossed, so the 24 hours above give 1 day and 12 hours give 0.
        CalculateDuration = CType(VB.DateDiff(Microsoft.VisualBasic.DateInterval.Day, NowDate, RefTime, FirstDayOfWeek.Sunday, FirstWeekOfYear.Jan1), Short)
        Exit Function
PASDUREE:
        CalculateDuration = 0
    End Function

    ''' <summary>
    ''' The static TicketPrice keeps the undiscounted price taken when bInit is True. Later calls
    ''' with bInit False start again from that base, so repeated calls do not stack discounts. At
    ''' least one call with bInit True must come first. Discounts apply only to tickets listed in
    ''' DiscountTickets and stop once the total reaches MaxDiscountAmount.
    ''' </summary>
    Public Function DiscountMagCard(ByRef SOperation As GSale.GSOperation, ByVal bInit As Boolean) As Boolean
        Static TicketPrice As Double

        DiscountMagCard = True
        ' Application discount into operation
        If IsMagCardAllowed And CardInReader Then
            If DiscountRate <> 0 And MaxDiscountAmount <> 0 Then
                If bInit Then TicketPrice = SOperation.TicketPrice.Value
                Dim MagCardAmount As Double

                Dim MagCardDiscountRate As Double
                Dim Quantity As Integer
                Dim Success As Boolean
                Dim TicketCodeUsage As String

                ' Cancels use a negative quantity so their discount is taken off the running
                ' total.
                If GSaleGSLGlobal_definst.GSL.IsCancelOperation(SOperation.OperationType) Then
                    Quantity = -SOperation.Quantity
                Else
                    Quantity = SOperation.Quantity
                End If

                ' The lookup key is the ticket code followed by its minimum unit, which must match
                ' the keys in DiscountTickets.
                TicketCodeUsage = SOperation.TicketCode.Value & CStr(SOperation.TicketMinUnit)
                Success = findDiscountTickets(TicketCodeUsage)

                If Success Then
                    ' Discount already granted on this card in the transaction.
                    MagCardAmount = CalculateDiscount(SOperation.TransactionCode)
                    ' Nothing is changed once the cap is already reached.
                    If Not GBasicGBGlobal_definst.GB.IsDoubleGE(MagCardAmount, MaxDiscountAmount) Then
                        ' Per-unit discount rounded with the main currency's business rounding.
                        ' Example: price 20 at 15 percent gives 3.
                        MagCardDiscountRate = GBasicGBGlobal_definst.GB.RoundDoubleWithPrecisionSym(TicketPrice * DiscountRate / 100, GDataGDGlobal_definst.GD.MainCurrency.BusinessRound.Value, RoundRule)
                        Dim NewAmount As Double = MagCardAmount + (MagCardDiscountRate) * (Quantity)
                        Dim NewDiscount As Double
                        ' CheckDiscountAmount clamps NewAmount in place and returns False when it
                        ' had to.
                        If CheckDiscountAmount(NewAmount) Then
                            'No reduction if enough magnetic card discount
                            SOperation.DiscountRate.Value = MagCardDiscountRate
                        Else
                            If bInit Then
                                ' The cap warning is shown only on the first call for this
                                ' operation.
                                GMessageBox.Exclamation(MMessage.FindMessage(EUISaleDomain.EUISDMagCard, Label.EMaxDiscount), MMessage.FindMessage(EUISaleDomain.EUISDMagCard, Label.EMonétique))
                            End If
                            If Quantity > 0 Then
                                ' Example: max 10, already 8, per-unit 3, quantity 1: NewAmount 11
                                ' is clamped to 10, so the discount becomes 2.
                                NewDiscount = NewAmount - MagCardAmount
                            Else
                                'we cannot put a positive discount on credit if there is not enough credit. This allows to adapt the amount to 0, with rounding
                                NewDiscount = -(NewAmount - MagCardAmount)
                            End If
                            ' Spreads the allowed discount over the units; the sign of the
                            ' quantity was handled above.
                            SOperation.DiscountRate.Value = NewDiscount / System.Math.Abs(Quantity)
                        End If
                        ' The price is always recomputed from the saved base, never from the
                        ' already discounted price.
                        SOperation.TicketPrice.Value = GDataGDGlobal_definst.GD.MainCurrency.RoundCurrencyPrecision(TicketPrice - SOperation.DiscountRate.Value)
                    End If
                End If
            End If
        End If
    End Function

    ''' <summary>
    ''' Returns True when UpdateAmount fits, otherwise clamps it in place and returns False. The
    ''' upper bound is MaxDiscountAmount. For a credit card there is also a lower bound of minus the
    ''' card's accumulated discount. Example: update -7 with a card total of 5 gives -2 below 0, so
    ''' it becomes -5.
    ''' </summary>
    Private Function CheckDiscountAmount(ByRef UpdateAmount As Double) As Boolean
        CheckDiscountAmount = True
        Dim TotDiscountAmount As Double

        'Check if it exceeded the MaxAmount
        'Check that CurrentCard is credit card
        If GBasicGBGlobal_definst.GB.IsDoubleGT(UpdateAmount, MaxDiscountAmount) Then
            UpdateAmount = MaxDiscountAmount
            CheckDiscountAmount = False
        ElseIf CType(GCardGCGlobal_definst.GC.MPrivateCard.Card, GBCard.GCardcard).CardType = GData.GDeclaration.ECardType.ECardTypeCredit Then
            ' The card object is read through another type to get the accumulated discount.
            TotDiscountAmount = CType(GCardGCGlobal_definst.GC.MPrivateCard.Card, GAction.GType).TotDiscountAmount
            If GBasicGBGlobal_definst.GB.IsDoubleLT(UpdateAmount + TotDiscountAmount, 0) Then
                UpdateAmount = -TotDiscountAmount
                CheckDiscountAmount = False
            End If
        End If

    End Function

    ''' <summary>
    ''' Applies the per-unit card discount to a linked ticket only if the whole discount fits under
    ''' MaxDiscountAmount; otherwise the link keeps its price, with no partial discount. SOperation
    ''' is again the current operation held outside this class.
    ''' </summary>
    Public Sub DiscountMagCardlinkTicket(ByRef LinkTicket As GLinkTicket)
        If IsMagCardAllowed And CardInReader Then
            If DiscountRate <> 0 And MaxDiscountAmount <> 0 Then
                Dim MagCardDiscountRate As Double
                Dim TicketCodeUsage As String
                Dim UnitPrice As Double
                Dim QuantitySOp As Integer
                Dim QuantityLink As Integer
                If GSaleGSLGlobal_definst.GSL.IsCancelOperation(SOperation.OperationType) Then
                    QuantitySOp = -SOperation.Quantity
                    QuantityLink = -LinkTicket.Quantity
                Else
                    QuantitySOp = SOperation.Quantity
                    QuantityLink = LinkTicket.Quantity
                End If

                TicketCodeUsage = LinkTicket.Code.Value & CStr(LinkTicket.MinUnit)
                UnitPrice = LinkTicket.UnitPrice.Value
                If findDiscountTickets(TicketCodeUsage) Then
                    ' Adds the current operation's own discount, since CalculateDiscount only sees
                    ' recorded operations.
                    Dim MagCardAmount As Double = CalculateDiscount(SOperation.TransactionCode) + SOperation.DiscountRate.Value * QuantitySOp
                    ' The rate is rounded with a precision of 1 here, not with the currency's
                    ' business rounding.
                    MagCardDiscountRate = GBasicGBGlobal_definst.GB.RoundDoubleWithPrecisionSym(UnitPrice * DiscountRate / 100, 1, RoundRule)
                    If MagCardAmount + (MagCardDiscountRate * QuantityLink) <= MaxDiscountAmount Then
                        LinkTicket.DiscountRate.Value = MagCardDiscountRate
                        ' The discount is taken from the link's current unit price.
                        LinkTicket.UnitPrice.Value = LinkTicket.UnitPrice.Value - MagCardDiscountRate
                    End If
                End If
            End If
        End If
    End Sub

    Private Function findDiscountTickets(ByRef Code As String) As Boolean
        ' True when the key is present in DiscountTickets.
        findDiscountTickets = GBasicGBGlobal_definst.GB.ExistColItem(DiscountTickets, Code)
    End Function

    ''' <summary>
    ''' Adds up DiscountRate times signed quantity for the operations of the transaction from
    ''' MagCardStartRef onwards. The last operation decides voucher mode, which changes which
    ''' operation types count. Example: two normal-sale units with a discount of 3, then one
    ''' cancelled unit, give 6 - 3 = 3.
    ''' </summary>
    Private Function CalculateDiscount(ByRef TransactionCode As Integer) As Double
        Dim SOperation As New GSOperation
        Dim Voucher As Boolean
        Dim Discount As Double
        Dim Sign As Integer
        Dim Ok As Boolean
        Ok = GSaleGSLGlobal_definst.GSL.FindLastOperation(SOperation)
        Voucher = GSaleGSLGlobal_definst.GSL.IsVoucherOperation(SOperation.OperationType)
        Discount = 0
        Ok = GSaleGSLGlobal_definst.GSL.SCashState.FindFirstSOperationFromTransaction(TransactionCode, False, SOperation)
        Do While Ok
            If SOperation.InternalRef >= MagCardStartRef Then
                If GSaleGSLGlobal_definst.GSL.IsCancelOperation(SOperation.OperationType) Then
                    Sign = -SOperation.Quantity
                Else
                    Sign = SOperation.Quantity
                End If
                If Voucher Then
                    If SOperation.OperationType = GSale.GDeclaration.EOperation.EOperationSale Or SOperation.OperationType = Global.GSale.GDeclaration.EOperation.EOperationLinkTicketSale Then
                        Discount = Discount + SOperation.DiscountRate.Value * Sign
                    End If
                Else
                    ' Outside voucher mode, refunds and variable sales count as well.
                    If SOperation.OperationType = GSale.GDeclaration.EOperation.EOperationNormalSale Or SOperation.OperationType = GSale.GDeclaration.EOperation.EOperationCancelSale Or SOperation.OperationType = GSale.GDeclaration.EOperation.EOperationRefund Or SOperation.OperationType = Global.GSale.GDeclaration.EOperation.EOperationVariableSale Then
                        Discount = Discount + SOperation.DiscountRate.Value * Sign
                    End If
                End If
            End If
            Ok = GSaleGSLGlobal_definst.GSL.SCashState.FindNextSOperationFromTransaction(SOperation)
        Loop
        CalculateDiscount = Discount
    End Function

    ''' <summary>
    ''' Within one sale transaction it splits the reload ticket into code and usage and records a
    ''' one-unit normal sale for the amount at the next InternalRef. It then adds the card more-info
    ''' entries, writes the card in a single attempt and ejects it. The transaction is committed
    ''' only if every step succeeded; otherwise the error is shown and the operation type combo goes
    ''' back to the last operation's type.
    ''' </summary>
    Private Function AddCreditOperation(ByVal SOperation As GSale.GSOperation, ByVal TicketCode As GBasic.GBString, ByVal Amount As GBasic.GBDouble) As Boolean
        Dim NewSOperation As New GSale.GSOperation
        Dim PriceGroup As New GData.GPriceGroup
        Dim Ticket As New GData.GTicket
        Dim CreditCreated As Boolean
        Dim CreditTicketWithoutUsage As New GBasic.GBString
        Dim CreditUsage As Short

        ' Paired with EndTransaction(CreditCreated): True commits and False rolls back everything
        ' recorded since.
        GSaleGSLGlobal_definst.GSL.BeginTransaction()
        ' Parses the combined ticket string into its code and usage.
        Dim CreditTicketCodeUsage As New GBasic.GTicketCodeUsage(, TicketCode.Value)
        CreditTicketWithoutUsage.Value = CreditTicketCodeUsage.Code
        CreditUsage = CreditTicketCodeUsage.Usage
        CreditTicketCodeUsage = Nothing
        GDataGDGlobal_definst.GD.FindTicketWithoutKey(SOperation.CompanyCode, CreditTicketWithoutUsage, CreditUsage, Ticket)
        GDataGDGlobal_definst.GD.FindDefaultPriceGroup(SOperation.CompanyCode, PriceGroup)
        With NewSOperation
            ' The reload is placed right after the current operation; on success the caller's
            ' reference is advanced to match.
            .InternalRef = SOperation.InternalRef + 1
            .TransactionCode = SOperation.TransactionCode
            'specific attribute for cyberrécharge operation
            .OperationType = GSale.GDeclaration.EOperation.EOperationNormalSale
            .TicketCompanyCode.Value = SOperation.CompanyCode.Value
            .TicketCode.Value = CreditTicketWithoutUsage.Value
            .Usage = CreditUsage
            .TicketMinUnit = Ticket.MinUnit
            .TicketLabel.Value = Ticket.Label.Value
            .ContractCustomerCode.Value = SOperation.ContractCustomerCode.Value

            '41410MC20023688 20070206
            .Voucher.Value = SOperation.Voucher.Value
            .PriceGroupCode.Value = PriceGroup.Code.Value
            .Quantity = 1
            .NumberOfUnit = 0
            .CurrencyCode.Value = SOperation.CurrencyCode.Value
            .Amount.Value = Amount.Value
            .StartValidityDate.Value = Date.Today
            .Label.Value = .StartValidityDate.DateFormatString & vbCrLf & Ticket.Label.Value
            .CurrencyAmount.Value = .Amount.Value
            .Amountlabel.Value = GDataGDGlobal_definst.GD.MainCurrency.FormatCurr(.Amount.Value)

            'Specific attribute
            .TicketPrice.Value = Amount.Value

            If Not (GGCLientGGCGlobal_definst.GGC.Client Is Nothing) Then
                .ClientCode.Value = GGCLientGGCGlobal_definst.GGC.Client.Code.Value
            End If
        End With
        ' Each later step runs only if the previous one succeeded.
        CreditCreated = MGUISale.AddNewUpdateSOperation(NewSOperation, GUISale.GDeclaration.EAddNewUpdateSOperation.EAddNewMode, False)
        If CreditCreated Then
            'Update the GSalesMoreInfo
            CreditCreated = SMMagCard.AddMoreInfo(NewSOperation, False)
        End If

        'Update the MagCard withoutCard
        If CreditCreated Then
            ' A single write attempt here; a failure leads to the rollback below.
            CreditCreated = GCardGCGlobal_definst.GC.MPrivateCard.WriteCard(CType(GCardGCGlobal_definst.GC.MPrivateCard.Card, GBCard.GCardCard).CardNumber)
            ' Clears CardInReader, so the reload loop in ShowMagCard reads the card again.
            EjectCard(False)
        End If

        GSaleGSLGlobal_definst.GSL.EndTransaction(CreditCreated)
        Dim LastOperation As New GSOperation
        If CreditCreated Then
            ' Recalcul des totaux de la caisse
            'modif Du 11/10/2004 Pour ne recharger qu'une seule fois
            frmSale.DefInstance.UpdateSOperationTransaction(True)
            ' Keeps the caller's InternalRef on the reload just recorded.
            SOperation.InternalRef = SOperation.InternalRef + 1
        Else
            ' On failure the operation type combo is reset from the last operation still recorded.
            If GSaleGSLGlobal_definst.GSL.FindLastOperation(LastOperation) Then
                frmSale.DefInstance.UpdateOperationType(LastOperation.OperationType)
            End If
            GUI.GErrorMessage.Display(GCardGCGlobal_definst.GC.Error)
        End If
        ' The amount is cleared so the caller's next read starts from zero.
        Amount.Value = 0
        AddCreditOperation = CreditCreated
    End Function

    ''' <summary>
    ''' Runs only when the card has a debit limit. Example: previous transaction total 30, this
    ''' operation 25, limit 50: 55 is over 50, so the warning is shown and False returned.
    ''' </summary>
    Public Function OKDebitMagCard(ByRef SOperation As GSale.GSOperation) As Boolean
        OKDebitMagCard = True
        If IsMagCardAllowed And CardInReader And MaxDebitAmount <> 0 Then
            Dim PreviousAmount As Double
            Dim PreviousCurrencyAmount As Double
            ' Fills PreviousAmount with the transaction total in the main currency.
            GSaleGSLGlobal_definst.GSL.CalculateAmount(SOperation.TransactionCode, GDataGDGlobal_definst.GD.MainCurrency, GDataGDGlobal_definst.GD.SecondCurrency, PreviousAmount, PreviousCurrencyAmount)
            If PreviousAmount + SOperation.Amount.Value > MaxDebitAmount Then
                Dim Title, MsgError As String
                Title = MMessage.FindMessage(EUISaleDomain.EUISDMagCard, Label.ENotEnoughMoneyTitle)
                MsgError = MMessage.FindMessage(EUISaleDomain.EUISDMagCard, Label.ENotEnoughMoney)
                GUI.GMessageBox.Exclamation(MsgError, Title)
                OKDebitMagCard = False
            End If
        End If
    End Function

    ''' <summary>
    ''' Returns True when there is nothing to debit: no card, no debit limit or a zero total.
    ''' Otherwise it records the debit.
    ''' </summary>
    Public Function AddDebitMagCard(ByRef TotalAmount As Double, ByRef SOperation As GSale.GSOperation) As Boolean
        If Not (IsMagCardAllowed) OrElse Not (CardInReader) OrElse (MaxDebitAmount = 0) OrElse (TotalAmount = 0) Then
            AddDebitMagCard = True
        Else
            AddDebitMagCard = AddDebitOperation(SOperation, DebitTicketCode, DebitTicketUsage, TotalAmount)
            ' After a successful debit the card is already ejected, so this call does nothing;
            ' after a failure it ejects the card.
            EjectCard(False)
        End If

    End Function

    ''' <summary>
    ''' Within one sale transaction it records a one-unit normal sale whose price is the negative
    ''' amount, with the ticket's current tax rate. It adds the more-info entries, updates the card
    ''' with the amount, writes it until success and ejects it. The transaction commits only if the
    ''' operation and its entries were stored. Amount is cleared through ByRef, so the caller's
    ''' total becomes 0.
    ''' </summary>
    Private Function AddDebitOperation(ByRef SOperation As GSale.GSOperation, ByRef TicketCode As GBasic.GBString, ByRef ticketusage As Short, ByRef Amount As Double) As Boolean
        Dim NewSOperation As New GSale.GSOperation
        Dim PriceGroup As New GData.GPriceGroup
        Dim Ticket As New GData.GTicket
        Dim DebitCreated As Boolean
        Dim Debit As New GBasic.GBDouble
        GSaleGSLGlobal_definst.GSL.BeginTransaction()
        GDataGDGlobal_definst.GD.FindTicketWithoutKey(SOperation.CompanyCode, TicketCode, ticketusage, Ticket)
        GDataGDGlobal_definst.GD.FindDefaultPriceGroup(SOperation.CompanyCode, PriceGroup)
        Debit.Value = Amount
        With NewSOperation
            .CompanyCode.Value = SOperation.CompanyCode.Value
            .InternalRef = SOperation.InternalRef + 1
            .TransactionCode = SOperation.TransactionCode
            .OperationType = GSale.GDeclaration.EOperation.EOperationNormalSale
            .TicketCompanyCode.Value = SOperation.CompanyCode.Value
            .TicketCode.Value = TicketCode.Value
            .Usage = ticketusage
            .TicketMinUnit = Ticket.MinUnit
            .TicketLabel.Value = Ticket.Label.Value
            .ContractCustomerCode.Value = SOperation.ContractCustomerCode.Value

            '41410MC20023688 20070206
            .Voucher.Value = SOperation.Voucher.Value
            .PriceGroupCode.Value = PriceGroup.Code.Value
            .Quantity = 1
            .NumberOfUnit = 0
            ' Negative so the debit lowers the transaction total. Example: Amount 25 gives a
            ' ticket price and amount of -25.
            .TicketPrice.Value = -Debit.Value
            .CurrencyCode.Value = SOperation.CurrencyCode.Value
            .StartValidityDate.Value = Date.Today
            .Label.Value = .StartValidityDate.DateFormatString & vbCrLf & Ticket.Label.Value
            .Amount.Value = .TicketPrice.Value
            .CurrencyAmount.Value = .Amount.Value
            .Amountlabel.Value = GDataGDGlobal_definst.GD.MainCurrency.FormatCurr(.Amount.Value)
            If Not (GGCLientGGCGlobal_definst.GGC.Client Is Nothing) Then
                .ClientCode.Value = GGCLientGGCGlobal_definst.GGC.Client.Code.Value
            End If
            ' The tax rate is the one valid now for the ticket's tax code.
            GDataGDGlobal_definst.GD.FindTaxRate(NewSOperation.TicketCompanyCode, Ticket.TaxCode, New GBasic.GBDate(Now), .TaxRate)
        End With
        DebitCreated = MGUISale.AddNewUpdateSOperation(NewSOperation, GUISale.GDeclaration.EAddNewUpdateSOperation.EAddNewMode, False)

        'Insert the Sale more info
        If DebitCreated Then
            DebitCreated = SMMagCard.AddMoreInfo(NewSOperation, False)
        End If

        'Update the MagCard with
        If DebitCreated Then
            Dim validitydate As Date
            ' Duration and quantity are 0, so only the amount changes on the card.
            GCardGCGlobal_definst.GC.MPrivateCard.Card.Update(0, 0, Amount, validitydate)
            ' Unlike the reload, the write is retried until it succeeds.
            WriteCardWithRetry()
            EjectCard(False)
        End If
        GSaleGSLGlobal_definst.GSL.EndTransaction(DebitCreated)
        If DebitCreated Then
            'modif du 11/10/2004 pour ne recharger qu'une seule fois
            frmSale.DefInstance.UpdateSOperationTransaction(True)
            ' Keeps the caller's InternalRef on the debit just recorded.
            SOperation.InternalRef = SOperation.InternalRef + 1
        Else
            GUI.GErrorMessage.Display(GCardGCGlobal_definst.GC.Error, True, "", "", Nothing)
        End If

        ' Clears the caller's total through ByRef.
        Amount = 0
        AddDebitOperation = DebitCreated
    End Function

    ''' <summary>
    ''' True only when a reload ticket is known and the last operation is neither a payment nor a
    ''' pay-on-account, and its ticket code and usage match that reload ticket. An empty reload
    ''' ticket gives False.
    ''' </summary>
    Public Function IsCreditMagCard(ByRef LastOperation As GSOperation) As Boolean
        Dim CreditTicketWithoutUsage As New GBasic.GBString
        Dim CreditUsage As Short
        IsCreditMagCard = False
        If IsMagCardAllowed AndAlso CreditTicketCode.Value <> "" Then
            Dim CreditTicketCodeUsage As New GBasic.GTicketCodeUsage(, CreditTicketCode.Value)
            CreditTicketWithoutUsage.Value = CreditTicketCodeUsage.Code
            CreditUsage = CreditTicketCodeUsage.Usage
            CreditTicketCodeUsage = Nothing
            If Not (GGlobal.SMMagCard.IsPaymentOperation(LastOperation.OperationType)) AndAlso Not (LastOperation.OperationType = GSale.GDeclaration.EOperation.EOperationPayOnAccount) AndAlso LastOperation.TicketCode.Value = CreditTicketWithoutUsage.Value And LastOperation.Usage = CreditUsage Then IsCreditMagCard = True
        End If
    End Function

    Public Function IsCardInProgress() As Boolean
        IsCardInProgress = CardInReader
    End Function

    Public Function IsCardNoSale(ByVal InternalRef As Double) As Boolean
        ' True for operations that came before the current card was read.
        IsCardNoSale = (InternalRef < MagCardStartRef)
    End Function

    Public Function OKDeleteSale(ByVal InternalRef As Double) As Boolean
        ' Only operations after the last card write may be deleted; before any write the limit is
        ' 0.
        OKDeleteSale = (InternalRef > MagCardEndRef)
    End Function

    ''' <summary>
    ''' Runs only when printing is on, the reader has a specific type, and the form check passes;
    ''' CurrentViewSupport must already be set by ShowMagCard. It points the form at the given
    ''' transaction, waits for pending requests, restarts the timer and restores the form's previous
    ''' transaction code.
    ''' </summary>
    Private Sub WaitEndPrinting(ByVal TransactionCode As Integer)
        If UI.PrintEnabled And CurrentViewSupport.Reader.ReaderType.Code = GDevice.GDeclaration.EReaderType.EReaderSAGEM_T And frmSale.DefInstance.OKAuFilDeLeau() Then
            Dim OldTransactionCode As Integer
            OldTransactionCode = frmSale.DefInstance.EditTransactionCode
            ' The swap makes the wait cover the transaction being written to the card.
            frmSale.DefInstance.EditTransactionCode = TransactionCode
            MGUISale.WaitUntilRequestsInProcess(False, 0)
            MGUISale.ReActivateTimer()
            ' Restored so the form keeps editing the transaction it had before.
            frmSale.DefInstance.EditTransactionCode = OldTransactionCode
        End If
    End Sub

End Class
