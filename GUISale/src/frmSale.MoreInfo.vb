' Partial frmSale members that handle sale and payment more-info prompts, payment permission and
' amount rounding, start-date defaults, support viewing, print cancellation and the sale grid
' refresh. Most methods read or write the shared SOperation and form fields such as TitleMoreInfo
' and Obligatory, which are set before a more-info dialog opens, or AddTicket and AllMoreInfo,
' which are read after it closes. Edits to stored more-info rows run between GSL.BeginTransaction
' and GSL.EndTransaction, and the flag passed at the end is the last add or delete result. Viewing
' and print stopping wait with MGUISale.WaitUntilRequestsInProcess and resume with
' MGUISale.ReActivateTimer.
#Region "Import"

Imports System
Imports Microsoft.VisualBasic
Imports Microsoft.VisualBasic.Compatibility
Imports GUI.GGUI
Imports GUI.GMessageBox
Imports GSale
Imports GSale.GDeclaration
Imports GData
Imports GBasic
Imports GBasic.GBasic
Imports GDevice
Imports GUI
Imports GWGClient
Imports GWGCard
Imports GSDControl
Imports GReport
Imports GCard
Imports GTempo
Imports GPLApplication
Imports GDriverFactory
Imports Skidata.Internationalization

#End Region

Partial Friend Class frmSale
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Enables the voucher box and the contract-customer combo as asked. The company combo follows
    ''' the same flag only while SOperation has a contract customer code; otherwise it is always
    ''' enabled.
    ''' </summary>
    Private Sub EnabledContractCustomer(ByRef Enabled As Boolean)

        mskVoucher.Enabled = Enabled
        EnabledGComboContractCustomer(Enabled)
        If SOperation.ContractCustomerCode.Value <> "" Then
            EnabledGComboCompany(Enabled)
        Else
            EnabledGComboCompany(True)
        End If

    End Sub

    ''' <summary>
    ''' Moves focus to the input that matches the current operation: payment goes to mskAmountPay,
    ''' refund to mskAmountRePay, and entry and repayment kinds to the sale input through
    ''' SetFocusSale.
    ''' </summary>
    Public Sub SetFocusOperationType()

        Select Case SOperation.OperationType
            ' Visual Basic cases do not fall through, so free, start and direct-payment operations
            ' leave the focus where it is.
            Case GSale.GDeclaration.EOperation.EOFree
            Case GSale.GDeclaration.EOperation.EOStart
            Case GSale.GDeclaration.EOperation.EODirectPayment
            Case GSale.GDeclaration.EOperation.EOPayment
                Call GU.SetFocus(mskAmountPay)
            Case GSale.GDeclaration.EOperation.EORefund
                Call GU.SetFocus(mskAmountRePay)
            Case GSale.GDeclaration.EOperation.EOForcedEntry, GSale.GDeclaration.EOperation.EOEntry, GSale.GDeclaration.EOperation.EODirectRepayment, GSale.GDeclaration.EOperation.EORepayment
                Call SetFocusSale()
            Case Else
        End Select

    End Sub

    ''' <summary>
    ''' Returns True only when SMMagCard.AllowPaymentOperation holds, the cashier check passes and
    ''' SMMagCard.AddDebitMagCard succeeds. On a failed debit the grid is refreshed and False is
    ''' returned.
    ''' </summary>
    Private Function AllowPaymentOperation() As Boolean

        Dim LastOperation As New GSOperation

        AllowPaymentOperation = False

        ' The return value is not checked; LastOperation is used in whatever state this call
        ' leaves it.
        GSL.FindLastOperation(LastOperation)

        If SMMagCard.AllowPaymentOperation Then

            ' 03/04/2013  Add GA-141 : Concession validation by MagCard

            If ((UI.Cashier.Allow("SSAdjustPayment") OrElse Not (LastOperation.OperationType = EOperation.EODirectPayment))) Then

                ' Payment is blocked after a direct payment unless the cashier holds
                ' SSAdjustPayment; any other previous operation type passes.
                AllowPaymentOperation = True

            End If

            ' T8253 ==>>
            If AllowPaymentOperation Then

                ' After a repayment or direct repayment, the vouchers are copied into SOperation
                ' and the transaction is updated before the mag-card debit runs.
                If LastOperation.OperationType = EOperation.EODirectRepayment Or LastOperation.OperationType = EOperation.EORepayment Then

                    GSL.CopyAllVoucherIntoSOperation(SOperation, CashierCanCancel)
                    UpdateSOperationTransaction(True)

                End If

            End If

            ' <<== T8253

            If Not SMMagCard.AddDebitMagCard(TotalAmount, SOperation) Then

                ' AddDebitMagCard runs whenever SMMagCard.AllowPaymentOperation is True, even if
                ' the permission check left the result False. A failed debit forces False here.
                UpdateGrid(True)
                AllowPaymentOperation = False

            End If

        End If

    End Function

    ''' <summary>
    ''' SCashStateControl is only updated in sale mode; other modes leave it untouched.
    ''' </summary>
    Private Sub UpdateSCashStateControl()

        If UI.CurrentMode = GData.GDeclaration.EUISaleMode.EUISMSale Then

            SCashStateControl.Update(True)

        End If

    End Sub

    ''' <summary>
    ''' Returns the single code when Codes holds exactly one entry, else defaultValue. For example,
    ''' {"A"} gives "A", while {"A","B"}, an empty collection or Nothing gives the default.
    ''' </summary>
    Private Function LimitationValue(ByVal Codes As GCollectionString, ByVal defaultValue As String) As String

        LimitationValue = defaultValue

        If (Not Codes Is Nothing) AndAlso (Codes.Count = 1) Then
            ' The collection is one-based, so index 1 is its only item.
            LimitationValue = Codes(1)
        End If

    End Function

    Public Sub LockComboContractCustomer(ByVal bLock As Boolean)

        bLockComboContractCustomer = bLock

    End Sub

    ''' <summary>
    ''' With Create True, the limitation collections and CustomerTypeCode are replaced by new empty
    ''' objects and the contract-customer combo is locked. With False they become Nothing, the combo
    ''' is unlocked and lblCTLabel is blanked.
    ''' </summary>
    Public Sub LimitationInit(ByRef Create As Boolean)

        Call LockComboContractCustomer(Create)

        If Create Then
            ContractCustomerCodes = New GCollectionString
            PriceGroupCodes = New GCollectionString
            TicketCodes = New GCollectionString
            TicketUsages = New GCollectionString
            CustomerTypeCode = New GBString
        Else
            ContractCustomerCodes = Nothing
            PriceGroupCodes = Nothing
            TicketCodes = Nothing
            TicketUsages = Nothing
            CustomerTypeCode = Nothing
            lblCTLabel.Text = ""
        End If

        ' The quantity bounds and the loyalty-card flag are reset on both branches.
        MinQuantity = 1
        MaxQuantity = -1

        bSaleWithLoyaltyCard = False

    End Sub

    ''' <summary>
    ''' Order entry needs both a contract customer code on SOperation and the OrderEntry flag on
    ''' MyContractCustomer.
    ''' </summary>
    Private Function IsOrderEntry() As Boolean

        IsOrderEntry = False

        If (SOperation.ContractCustomerCode.Value <> "") AndAlso (MyContractCustomer.OrderEntry.Value = True) Then
            IsOrderEntry = True
        End If

    End Function

    ''' <summary>
    ''' The turnover frame is shown only when SConfig.TurnOver is set, and the deposit box starts
    ''' from SConfig.DefaultDeposit.
    ''' </summary>
    Private Sub Configure()

        If SConfig.TurnOver Then
            fraCA.Visible = True
        Else
            fraCA.Visible = False
        End If

        chkDeposit.Checked = SConfig.DefaultDeposit

    End Sub

    ''' <summary>
    ''' Re-edits the sale more-info entries of TmpSOperation. Editable entries are collected, all
    ''' deleted, then each is re-added from what frmMoreInfo leaves in it.
    ''' </summary>
    Private Sub UpdateMoreInfo(ByRef TmpSOperation As GSale.GSOperation)

        Dim bRTmp As Boolean
        Dim SMITmp As GSSaleMoreInfo
        Dim iOrder As Short
        Dim bRSMI As Boolean
        Dim AllMI As Microsoft.VisualBasic.Collection
        Dim UpdatedMI As Microsoft.VisualBasic.Collection
        Dim MyPriceGroup As GData.GPriceGroup
        Dim MyTicket As GData.GTicket
        Dim MyMoreInfo As GData.GMoreInfo

        Dim AllowDelete As GBBoolean

        Dim EffectiveDateFirst As GBDate
        Dim EffectiveDateLast As GBDate

        Dim LinkOrder As Short
        Dim Obligatory As GBBoolean
        Dim LinkNumber As Short
        Dim RestrictToShift As GBBoolean

        AllMI = New Microsoft.VisualBasic.Collection
        UpdatedMI = New Microsoft.VisualBasic.Collection

        MyPriceGroup = New GData.GPriceGroup
        MyTicket = New GData.GTicket
        MyMoreInfo = New GData.GMoreInfo

        AllowDelete = New GBBoolean

        EffectiveDateFirst = New GBDate
        EffectiveDateLast = New GBDate

        Obligatory = New GBBoolean
        RestrictToShift = New GBBoolean

        ' Both results are overwritten unchecked. MyPriceGroup and MyTicket are used below to read
        ' each entry's link settings.
        bRTmp = GD.FindPriceGroup(TmpSOperation.TicketCompanyCode, TmpSOperation.PriceGroupCode, MyPriceGroup)
        bRTmp = GD.FindTicketWithoutKeyInPG(TmpSOperation.PriceGroupCode, TmpSOperation.TicketCompanyCode, _
                                            TmpSOperation.TicketCode, TmpSOperation.Usage, MyTicket)

        SMITmp = New GSSaleMoreInfo
        bRTmp = TmpSOperation.FindFirstSSaleMoreInfo(SMITmp)
        ' An entry is collected only if its definition is found, MoreInfoTypeIsAllowed accepts its
        ' type, and it is neither a photo nor InfoSys.
        Do While bRTmp
            bRTmp = GD.FindMoreInfo(SMITmp.CompanyCode, SMITmp.Code, MoreInfo)
            If bRTmp Then
                If MoreInfoTypeIsAllowed(MoreInfo.MIType) Then
                    If Not MoreInfo.MIType = GData.GDeclaration.EMoreInfoType.EMIPhoto And Not MoreInfo.InfoSys.Value Then
                        AllMI.Add(SMITmp)
                    End If
                End If
            End If
            SMITmp = New GSSaleMoreInfo
            bRTmp = TmpSOperation.FindNextSSaleMoreInfo(SMITmp)
        Loop

        ' Every collected entry is deleted before any prompt, so an entry whose prompt returns
        ' empty text is not re-added.
        GSL.BeginTransaction()
        GSL.StartEditingSSaleMoreInfos()

        For Each SSaleMoreInfo In AllMI
            bRSMI = TmpSOperation.DeleteSSaleMoreInfo(SSaleMoreInfo)
        Next

        For Each SSaleMoreInfo In AllMI

            ' UpdatedMI is keyed by code. Once an entry has been applied to all units, later
            ' entries with the same code are skipped.
            If Not GB.ExistColItem(UpdatedMI, SSaleMoreInfo.Code.Value) Then

                ' AddTicket is preset True and read back after the dialog. OKForAll is True only
                ' when more than one unit is sold. For example, NumOrder 2 on a ticket labelled
                ' Day gives the title "(2) - Day".
                AddTicket = True
                OKForAll = (TmpSOperation.Quantity > 1)
                TitleMoreInfo = "(" & CStr(SSaleMoreInfo.NumOrder) & ") - " & TmpSOperation.TicketLabel.Value
                bRTmp = GD.FindMoreInfo(SSaleMoreInfo.CompanyCode, SSaleMoreInfo.Code, MoreInfo)

                ' Walks every more-info link of the ticket in the price group and copies the
                ' Obligatory flag of the link whose code matches this entry. Without a match,
                ' Me.Obligatory keeps its earlier value.
                bRTmp = MyTicket.FindFirstLinkMoreInfoInPG(MyPriceGroup, MyMoreInfo, AllowDelete, Obligatory, EffectiveDateFirst, EffectiveDateLast, LinkOrder, LinkNumber, RestrictToShift)
                Do While bRTmp
                    If SSaleMoreInfo.Code.Value = MyMoreInfo.Code.Value Then
                        Me.Obligatory.Value = Obligatory.Value
                    End If
                    bRTmp = MyTicket.FindNextLinkMoreInfoInPG(MyMoreInfo, AllowDelete, Obligatory, EffectiveDateFirst, EffectiveDateLast, LinkOrder, LinkNumber, RestrictToShift)
                Loop

                ' The dialog receives the operation's InternalRef and is flagged as an update.
                With New frmMoreInfo
                    .InternalRef = TmpSOperation.InternalRef
                    .IsUpdate = True
                    .ShowDialog()
                End With
                Me.Refresh()                                                 'GP_DEV8086

                ' A False AddTicket sets the failure flag, which ends the loop at the check below.
                If AddTicket Then
                    If SSaleMoreInfo.Info.Value <> "" Then
                        ' Non-empty text is stored with quantity 1 and is formatted with the
                        ' definition's Format when one is set.
                        SSaleMoreInfo.Quantity = 1
                        If Not MoreInfo.Format.Value = "" Then
                            SSaleMoreInfo.Info.Value = VB6.Format(SSaleMoreInfo.Info.Value, MoreInfo.Format.Value)
                        End If
                        ' With AllMoreInfo set, the entry is added once for each order from its
                        ' NumOrder up to the absolute quantity; for example, NumOrder 2 and
                        ' Quantity -3 add orders 2 and 3. Its code then goes into UpdatedMI.
                        If AllMoreInfo Then
                            For iOrder = SSaleMoreInfo.NumOrder To Math.Abs(TmpSOperation.Quantity)
                                SSaleMoreInfo.NumOrder = iOrder
                                bRSMI = TmpSOperation.AddNewSSaleMoreInfo(SSaleMoreInfo)
                            Next
                            UpdatedMI.Add(SSaleMoreInfo.Code, SSaleMoreInfo.Code.Value)
                        Else
                            bRSMI = TmpSOperation.AddNewSSaleMoreInfo(SSaleMoreInfo)
                        End If
                    Else
                        ' Empty text adds nothing, yet with AllMoreInfo the code is still marked
                        ' done, so the other units' entries stay deleted.
                        If AllMoreInfo Then
                            UpdatedMI.Add(SSaleMoreInfo.Code, SSaleMoreInfo.Code.Value)
                        End If
                    End If
                Else
                    bRSMI = False
                End If
            End If

            ' Any failed add ends the loop, and bRSMI is then passed to EndTransaction.
            If Not bRSMI Then
                Exit For
            End If

        Next SSaleMoreInfo

        GSL.EndTransaction(bRSMI)
        GSL.StopEditingSSaleMoreInfos()

    End Sub

    ''' <summary>
    ''' Fills dictionary with the tickets of the contract customer's payment group, keyed by
    ''' company, code and Ticket_MinUnit as usage. The dictionary is created when Nothing (the
    ''' caller gets it back because it is ByRef) or cleared otherwise. It is therefore empty when
    ''' the customer has no payment group or the query fails.
    ''' </summary>
    Private Sub InitPaymentTicketGroup(ByRef CC As GData.GContractCustomer, _
                                 ByRef dictionary As Dictionary(Of GBasic.GTicketCodeUsage, GData.GTicket))


        Dim query As String
        Dim rs As GBasic.GMDBResultSet = Nothing
        Dim nb As Integer

        If dictionary Is Nothing Then
            dictionary = New Dictionary(Of GBasic.GTicketCodeUsage, GData.GTicket)
        Else
            dictionary.Clear()
        End If

        If Not String.IsNullOrEmpty(CC.PaymentGroup_Code.Value) Then

            ' The fragments have no operator and no trailing space, so each VBtoSQLEgal text has
            ' to supply them for the SQL to be valid.
            query = " SELECT Ticket_CompanyCode, Ticket_Code, Ticket_MinUnit FROM GroupTicket "
            query &= "WHERE CompanyCode" & CC.PaymentGroup_CompanyCode.VBtoSQLEgal
            query &= "AND Group_Type" & CC.PaymentGroup_Type.VBtoSQLEgal
            query &= "AND Group_Code" & CC.PaymentGroup_Code.VBtoSQLEgal

            If GD.ExecuteQueryWithResult(query, rs, nb) Then
                While Not rs.EOF
                    Dim ticketCodeUsage As New GBasic.GTicketCodeUsage
                    ticketCodeUsage.CompanyCode = GBasic.GBString.ConvertFromSQL(rs.rdoColumns("Ticket_CompanyCode").Value)
                    ticketCodeUsage.Code = GBasic.GBString.ConvertFromSQL(rs.rdoColumns("Ticket_Code").Value)
                    ' Ticket_MinUnit goes through CShort, so a non-numeric value or one outside
                    ' the Short range raises an exception.
                    ticketCodeUsage.Usage = CShort(GBasic.GBString.ConvertFromSQL(rs.rdoColumns("Ticket_MinUnit").Value))
                    ' Dictionary.Add throws if an equal key is already present.
                    dictionary.Add(ticketCodeUsage, GData.GDataProxy.GetTicket(ticketCodeUsage))
                    rs.MoveNext()
                End While
            End If

        End If

        ' rs stays Nothing when no query runs, so it is closed only when assigned.
        If rs IsNot Nothing Then
            rs.Close()
        End If

    End Sub

    ''' <summary>
    ''' Prompts for each more-info linked to MyPaymentType and adds the non-empty answers to
    ''' SOperation. Returns Abort as soon as a prompt is aborted, otherwise OK.
    ''' </summary>
    Private Function AddNewPaymentMoreInfo() As System.Windows.Forms.DialogResult

        Dim Obligatory As Boolean
        Dim iOrder As Short
        Dim bR As Boolean
        Dim MISales As GCollectionGSPaymentMoreInfo
        Dim SMITmp As GSPaymentMoreInfo
        Dim MPTmp As GData.GMoreInfo
        Dim DR As System.Windows.Forms.DialogResult

        MISales = New GCollectionGSPaymentMoreInfo
        MPTmp = New GData.GMoreInfo

        TitleMoreInfo = MyPaymentType.Label.Value
        bR = MyPaymentType.FindFirstLinkMoreInfo(MPTmp, Obligatory, iOrder)
        Do While bR
            If MoreInfoTypeIsAllowed(MPTmp.MIType) Then
                ' Me.Obligatory is overwritten for each link, so it holds the current item's flag
                ' while that item is prompted.
                Me.Obligatory.Value = Obligatory

                SMITmp = New GSPaymentMoreInfo

                ' Photo items go through SMPhoto.ShowPhoto, starting from the default value,
                ' instead of the dialog. They are kept only if Info ends non-empty.
                If MPTmp.MIType = GData.GDeclaration.EMoreInfoType.EMIPhoto Then
                    SMITmp.CompanyCode = MPTmp.CompanyCode
                    SMITmp.Code = MPTmp.Code
                    SMITmp.Info = MPTmp.DefaultValue

                    SMPhoto.ShowPhoto(SOperation, SMITmp, False)

                    If SMITmp.Info.Value.Length > 0 Then
                        MISales.Add(SMITmp)
                    End If

                Else

                    Dim frmPMoreInfo As frmPaymentMoreInfo
                    frmPMoreInfo = New frmPaymentMoreInfo(SOperation.TransactionCode, False, MPTmp, SMITmp)

                    DR = frmPMoreInfo.ShowDialog()
                    Me.Refresh()                                                 'GP_DEV8086
                    ' Only OK keeps a non-empty answer; Cancel or any other result skips that item
                    ' and continues.
                    Select Case DR
                        Case System.Windows.Forms.DialogResult.OK
                            If SMITmp.Info.Value.Length > 0 Then ' si la ligne est vide il ne faut pas la créer
                                MISales.Add(SMITmp)
                            End If
                        Case System.Windows.Forms.DialogResult.Abort
                            ' Answers are only written after the loop, so an abort adds none of
                            ' the items already collected.
                            AddNewPaymentMoreInfo = System.Windows.Forms.DialogResult.Abort
                            Exit Function
                    End Select

                End If

            End If
            MPTmp = New GData.GMoreInfo
            bR = MyPaymentType.FindNextLinkMoreInfo(MPTmp, Obligatory, iOrder)
        Loop

        For Each SMITmp In MISales
            bR = SOperation.AddNewSPaymentMoreInfo(SMITmp, True)
        Next SMITmp

        AddNewPaymentMoreInfo = System.Windows.Forms.DialogResult.OK

    End Function

    ''' <summary>
    ''' Re-prompts the editable payment more-info entries of TmpSOperation (allowed type, not photo,
    ''' not InfoSys) inside one transaction, replacing each answered entry.
    ''' </summary>
    Private Sub UpdatePaymentMoreInfo(ByRef TmpSOperation As GSale.GSOperation)

        Dim SMITmp As GSPaymentMoreInfo
        Dim bR As Boolean
        Dim SMIPayments As GCollectionGSPaymentMoreInfo
        Dim DR As System.Windows.Forms.DialogResult
        Dim mPITmp As GData.GMoreInfo
        Dim bRTmp As Boolean
        Dim Obligatory As Boolean
        Dim iOrder As Short

        SMITmp = New GSPaymentMoreInfo
        SMIPayments = New GCollectionGSPaymentMoreInfo
        mPITmp = New GData.GMoreInfo

        bR = TmpSOperation.FindFirstSPaymentMoreInfo(SMITmp)
        Do While bR
            bRTmp = GD.FindMoreInfo(SMITmp.CompanyCode, SMITmp.Code, MoreInfo)
            If bRTmp Then
                If MoreInfoTypeIsAllowed(MoreInfo.MIType) Then
                    If Not MoreInfo.MIType = GData.GDeclaration.EMoreInfoType.EMIPhoto And Not MoreInfo.InfoSys.Value Then
                        SMIPayments.Add(SMITmp)
                    End If
                End If
            End If
            SMITmp = New GSPaymentMoreInfo
            bR = TmpSOperation.FindNextSPaymentMoreInfo(SMITmp)
        Loop

        ' MyPaymentType is reloaded from TmpSOperation's payment type, so its links and label
        ' match that operation.
        bR = GD.FindPaymentType(TmpSOperation.PaymentTypeCode, MyPaymentType)
        TitleMoreInfo = MyPaymentType.Label.Value

        GSL.BeginTransaction()

        For Each SMITmp In SMIPayments

            ' The link search stops at the matching code, which leaves mPITmp on that definition
            ' for the dialog.
            bR = MyPaymentType.FindFirstLinkMoreInfo(mPITmp, Obligatory, iOrder)
            Do While bR
                If SMITmp.Code.Value = mPITmp.Code.Value Then
                    Me.Obligatory.Value = Obligatory
                    Exit Do
                End If
                bR = MyPaymentType.FindNextLinkMoreInfo(mPITmp, Obligatory, iOrder)
            Loop

            Dim frmPMoreInfo As frmPaymentMoreInfo
            frmPMoreInfo = New frmPaymentMoreInfo(SOperation.TransactionCode, True, mPITmp, SMITmp)

            DR = frmPMoreInfo.ShowDialog()
            Me.Refresh()
            Select Case DR
                Case System.Windows.Forms.DialogResult.OK
                    ' On OK the old entry is deleted and re-added only with non-empty text, so
                    ' clearing the text removes the entry.
                    bRTmp = TmpSOperation.DeleteSPaymentMoreInfo(SMITmp)
                    If bRTmp And SMITmp.Info.Value <> "" Then
                        bRTmp = TmpSOperation.AddNewSPaymentMoreInfo(SMITmp)
                    End If
                    ' A failed delete or add ends the loop with False.
                    If Not bRTmp Then
                        Exit For
                    End If
                ' Abort ends the loop with False. Any other result keeps the previous flag and
                ' moves on.
                Case System.Windows.Forms.DialogResult.Abort
                    bRTmp = False
                    Exit For
            End Select

        Next SMITmp

        ' The last flag is passed to EndTransaction.
        GSL.EndTransaction(bRTmp)

    End Sub

    ''' <summary>
    ''' A control inside a disabled frame is always disabled; otherwise it takes the requested
    ''' state.
    ''' </summary>
    Private Sub EnabledControlOfFrame(ByRef fra As System.Windows.Forms.GroupBox, ByRef C As System.Windows.Forms.Control, ByRef Enabled As Boolean)

        If fra.Enabled Then
            C.Enabled = Enabled
        Else
            C.Enabled = False
        End If

    End Sub

    ''' <summary>
    ''' Rejects the payment only for order-entry sales where the last operation is not a payment and
    ''' the voucher over-amount exceeds the total in absolute value. For example, OverAmount 120
    ''' against TotalAmount 100 shows the message and returns False, while 80 passes.
    ''' </summary>
    Private Function OKPayment(ByRef LastOperation As GSale.GSOperation) As Boolean

        Dim OverAmount As Double
        Dim UnderAmount As Double

        OKPayment = True

        If (IsOrderEntry()) And Not (GSL.IsPaymentOperation(LastOperation.OperationType)) Then
            GSL.CalculateVoucher(SOperation.TransactionCode, GD.MainCurrency, MyPaymentCurrency, OverAmount, UnderAmount)
            If Math.Abs(OverAmount) > Math.Abs(TotalAmount) Then
                OKPayment = False
                Call GMessageBox.Exclamation(MMessage.FindMessage(12, 52), MMessage.FindMessage(12, 51))
            End If
        End If

    End Function

    ''' <summary>
    ''' Converts Amount into the business amount of Cur and, for cash, rounds it to the currency's
    ''' cash precision and rule.
    ''' </summary>
    Private Function CalculateBusinessPaymentAmount(ByRef Cur As GData.GCurrency, ByRef Amount As Double, ByRef Cash As Boolean) As Double

        Dim SOpeAtLastInd As New GSOperation

        Dim bRoundInf As Boolean
        Dim BusinessAmount As Double

        ' Round-up mode applies only to a negative amount following an EOPayment. For example, -15
        ' after a payment uses ERMOver and asymmetric cash rounding, while -15 after a refund, or
        ' any positive amount, uses ERMNearest and symmetric rounding.
        If (Amount < 0) Then
            If (GSL.FindLastOperation(SOpeAtLastInd)) Then
                If (SOpeAtLastInd.OperationType = GSale.GDeclaration.EOperation.EOPayment) Then
                    bRoundInf = True
                End If
            End If
        End If

        ' Amounts in the main currency are taken as they are; only other currencies go through
        ' CalculateBusinessAmount.
        If Cur.Code.Value = GD.MainCurrency.Code.Value Then
            BusinessAmount = Amount
        Else
            If bRoundInf Then
                BusinessAmount = Cur.CalculateBusinessAmount(Amount, GData.GDeclaration.ERoundMode.ERMOver)
            Else
                BusinessAmount = Cur.CalculateBusinessAmount(Amount, GData.GDeclaration.ERoundMode.ERMNearest)
            End If
        End If

        If Cash Then
            If bRoundInf Then
                CalculateBusinessPaymentAmount = GB.RoundDoubleWithPrecisionAsym(BusinessAmount, Cur.CashPrecision.Value, Cur.CashRoundRule)
            Else
                CalculateBusinessPaymentAmount = GB.RoundDoubleWithPrecisionSym(BusinessAmount, Cur.CashPrecision.Value, Cur.CashRoundRule)
            End If
        Else
            ' Non-cash amounts skip cash rounding.
            CalculateBusinessPaymentAmount = BusinessAmount
        End If

    End Function

    ''' <summary>
    ''' Returns tomorrow once the time of day has reached SConfig.TomorrowHour, else today. With an
    ''' hour of 18:00, a call at 19:30 gives tomorrow and one at 17:00 gives today.
    ''' </summary>
    Function CalculateTomorrowDate() As Date

        Dim daHourChangesDate As Date

        daHourChangesDate = CDate(SConfig.TomorrowHour)

        If TimeOfDay >= daHourChangesDate Then
            CalculateTomorrowDate = Today.AddDays(1) 'GP_DEV5143
        Else
            CalculateTomorrowDate = Today
        End If

    End Function

    'GP_DEV8684>>
    Public Sub ChangeDate()

        ' StartValidityDate becomes CalculateTomorrowDate on the first run or with AutoReturn.
        ' Otherwise it changes only while the start date is still today, and any other date is
        ' kept.
        Dim bChangeDate As Boolean = False
        If FirstTime Or SConfig.AutoReturn Then
            SOperation.StartValidityDate.Value = Today
            bChangeDate = True
        ElseIf SOperation.StartValidityDate.Value = Today Then
            bChangeDate = True
        End If

        If bChangeDate Then
            SOperation.StartValidityDate.Value = CalculateTomorrowDate()
        End If

    End Sub
    'GP_DEV8684<<

    Public Sub ViewTicket()

        Dim MyViewSupport As GData.GViewSupport

        ' With no permitted view supports, a message is shown and nothing else happens.
        If GData.GViewSupport.ViewPermissionSupports.Length = 0 Then
            frmGetSupport.DisplaySupportsNotConfigurated()
        Else

            ' Pending requests are waited for before viewing, and the timer is reactivated
            ' afterwards.
            MGUISale.WaitUntilRequestsInProcess()

            ' The user picks a support only when several are permitted and there is no single
            ' default. With exactly one permitted support it is used directly; otherwise the
            ' default is used.
            If (MGUISale.MoreThanOneDefaultViewSupport Or MGUISale.DefaultViewSupport Is Nothing) And GData.GViewSupport.ViewPermissionSupports.Length > 1 Then
                Call frmGetSupport.ViewSupport()
            Else
                If GData.GViewSupport.ViewPermissionSupports.Length = 1 Then
                    MyViewSupport = GData.GViewSupport.ViewPermissionSupports(0)
                Else
                    MyViewSupport = MGUISale.DefaultViewSupport
                End If
                SMSDControl.ViewSupport(MyViewSupport, Nothing)
            End If

            MGUISale.ReActivateTimer()

        End If

    End Sub

    Private Sub SetClient(ByRef SOperation As GSale.GSOperation)

        '---------------------------------------------------------------------------------
        ' Description
        ' -----------
        ' Mise à jour de SOperation avec le client
        '---------------------------------------------------------------------------------

        If Not GGC.Client Is Nothing Then
            SOperation.ClientCompanyCode.Value = GGC.Client.CompanyCode.Value
            SOperation.ClientCode.Value = GGC.Client.Code.Value
        Else
            ' Both fields are blanked when there is no client, so a previous client's codes do not
            ' remain.
            SOperation.ClientCompanyCode.Value = ""
            SOperation.ClientCode.Value = ""
        End If

    End Sub

    Private Sub SetOrder(ByRef SOperation As GSale.GSOperation)

        '---------------------------------------------------------------------------------
        ' Description
        ' -----------
        ' Update the SOperation with the order
        '---------------------------------------------------------------------------------

        If Not GGC.Order Is Nothing Then
            SOperation.OrderCompanyCode.Value = GGC.Order.CompanyCode.Value
            SOperation.OrderCode.Value = GGC.Order.Code.Value
        Else
            ' Both fields are blanked when there is no order, so a previous order's codes do not
            ' remain.
            SOperation.OrderCompanyCode.Value = ""
            SOperation.OrderCode.Value = ""
        End If

    End Sub

    ''' <summary>
    ''' Cancels this cash desk's pending requests and marks every unfinished sale operation of
    ''' EditTransactionCode as printed. One error is logged per operation, using the reason typed in
    ''' the input box.
    ''' </summary>
    Private Sub StopPrint()

        Dim Reply As String
        Dim MyInputBox As GInputBox
        Dim bR As Boolean
        Dim SOpeTmp As GSOperation
        Dim MyRequest As GRequest

        MyInputBox = New GInputBox
        SOpeTmp = New GSOperation
        MyRequest = New GRequest

        ' The timer stays off for the whole routine and is reactivated at the end, whatever the
        ' answer.
        tmrSale.Enabled = False
        If GMessageBox.Question(MMessage.FindMessage(1, 86), MMessage.FindMessage(1, 85), MsgBoxStyle.OkOnly) = MsgBoxResult.Yes Then

            ' The cancel pattern is the cash desk code followed by "_*.*".
            GDev.CancelRequest(GSL.SCashState.CashDeskCode.Value & "_*.*")

            Reply = ""
            bR = MyInputBox.InputValue(MMessage.FindMessage(1, 109), MMessage.FindMessage(1, 111), Reply, "")
            ' An empty reply falls back to the prompt's default message text.
            If Reply = "" Then
                Reply = MMessage.FindMessage(1, 109)
            End If

            Call MGUISale.WaitUntilRequestsInProcess()

            SError.Label.Value = Reply

            bR = GSL.SCashState.FindFirstSOperationFromTransaction(EditTransactionCode, , SOpeTmp)
            Do While bR
                If GSL.IsSaleOperation(SOpeTmp.OperationType) Then
                    ' Operations whose counters are -2 are skipped. The logged ticket number is
                    ' the first (or control) number plus the count already printed; for example,
                    ' NumFirstTicket 100, Quantity 3 and NumberOfPrinted 1 log 101, then set
                    ' NumberOfPrinted to 3.
                    If (SOpeTmp.NumberOfPrinted <> -2) And SOpeTmp.NumberOfPrinted < Math.Abs(SOpeTmp.Quantity) Then
                        SError.Source = GSale.GSError.SErrorSource.SOperation
                        SError.InternalRef = CInt(SOpeTmp.InternalRef)
                        SError.TransactionCode = SOpeTmp.TransactionCode
                        If GD.GDConfig.UseControlTicketNumber.Value Then
                            SError.TicketNumber = SOpeTmp.NumControlTicket + SOpeTmp.NumberOfPrinted
                        Else
                            SError.TicketNumber = SOpeTmp.NumFirstTicket + SOpeTmp.NumberOfPrinted
                        End If
                        MyRequest.Status = GDevice.GDeclaration.ERequestStatus.RSFalseCancel
                        LogError(MyRequest, SOpeTmp)

                        SOpeTmp.NumberOfPrinted = Math.Abs(SOpeTmp.Quantity)
                        If SOpeTmp.NumberOfDuplicate <> -2 Then SOpeTmp.NumberOfDuplicate = Math.Abs(SOpeTmp.Quantity)

                        ' The " *" suffix is added only once, so repeated stops do not stack it.
                        If Not (Microsoft.VisualBasic.Right(SOpeTmp.Label.Value, 1) = "*") Then
                            SOpeTmp.Label.Value = SOpeTmp.Label.Value & " *"
                        End If
                        bR = SOpeTmp.Update(True)

                    ElseIf (SOpeTmp.NumberOfDuplicate <> -2) And SOpeTmp.NumberOfDuplicate < Math.Abs(SOpeTmp.Quantity) Then

                        ' Fully printed operations with missing duplicates only have their
                        ' duplicate count filled up, without an error log.
                        SOpeTmp.NumberOfDuplicate = Math.Abs(SOpeTmp.Quantity)
                        bR = SOpeTmp.Update(True)
                    End If
                End If
                bR = GSL.SCashState.FindNextSOperationFromTransaction(SOpeTmp)
            Loop

            ' Calls EndPrint when the form is waiting for the print to end, otherwise refreshes
            ' the grid.
            If WaitEndPrint Then
                Call EndPrint()
            Else
                UpdateGrid(False)
            End If

        End If

        MGUISale.ReActivateTimer()

    End Sub

    Public Function MakeLabelPayment(ByVal bRepayment As Boolean, ByVal PaymentType As GData.GPaymentType) As String

        ' Starts with a line break, then the repayment or payment column caption, then the payment
        ' type label.
        MakeLabelPayment = vbCrLf & MMessage.FindMessage(1, CInt(IIf(bRepayment, ELabel.EmnuColumn10, ELabel.EmnuColumn11))) & " " & PaymentType.Label.Value

    End Function

    Private Sub CheckDongle()

        ' On a failed dongle check the form closes, and bUnloadBecauseDongle records the reason
        ' for unloading.
        If Not GB.Dongle.CheckDongleMsgBox(CShort(UI.CompanyCode.Value), UI.CurrentMode = GDeclaration.EUISaleMode.EUISMSale, 120) Then
            bUnloadBecauseDongle = True
            Close()
        End If

    End Sub


#Region "Grid Sale"

    ''' <summary>
    ''' Reloads the sale grid from the GCashState database. A non-empty Req becomes the stored query
    ''' z, while Nothing or "" reruns the previous one, since Visual Basic treats Nothing as equal
    ''' to "".
    ''' </summary>
    Private Sub RefreshDatabaseSale(Optional ByVal Req As String = Nothing)

        Dim dbGridSale As New GBasic.GMDB ' The session database, by its DSN
        Dim tblGridSale As DataTable = Nothing

        If Req <> "" Then
            z = Req
        End If

        ' The rows are merged into the existing table, so the table is cleared first.
        dtGridSale.Clear()
        ' When Init or the query fails, the table stays cleared and the grid shows no rows.
        If dbGridSale.Init("GCashState") AndAlso dbGridSale.ExecuteQueryWithResultNoNbr(z, tblGridSale) Then dtGridSale.Merge(tblGridSale)
        dbGridSale.Dispose()

        With TDBGridSale
            ' Column bindings are reset on every refresh, and OperationType feeds both columns 2
            ' and 4.
            .Columns(3).DataField = "NumberOfPrinted"
            .Columns(4).DataField = "OperationType"
            .Columns(5).DataField = "Quantity"
            .Columns(9).DataField = "TicketPrice"
            .Columns(10).DataField = "AmountLabel"
            .Columns(6).DataField = "TCode"
            .Columns(0).DataField = "InternalRef"
            .Columns(1).DataField = "TransactionCode"
            .Columns(2).DataField = "OperationType"
            .Columns(7).DataField = "Indication"
        End With

        ' The grid is rebound to dtGridSale on every refresh.
        TDBGridSale.SetDataBinding(dtGridSale, "", True)

    End Sub

#End Region

End Class
