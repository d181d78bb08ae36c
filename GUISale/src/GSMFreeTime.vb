' Runs the free-time card actions at the sale counter. When a card is read, ShowCard builds the
' card object, finds the client and the management model, and prices the options from a price
' group. It then shows a form offering add-ons, repayment, transfer or guarantee refund.
' AllowFreeTime must run first, because ShowCard does nothing unless the flag it sets is True.
' Each chosen action builds one or two sale operations through InitOperation and passes them to
' BasicAddSale, which posts them in one sale transaction through AddSOperation. Card credits come
' in tenths and are divided by 10 before they are priced or shown.
Option Strict Off
Option Explicit On

Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6

''' <summary>
''' Holds one flag between calls: AllowFreeTime writes it and ShowCard reads it. All other work uses
''' globals and the sale form's shared MyPriceGroup, MyTicket and timer.
''' </summary>
Friend Class GSMFreeTime
    'ERRORS
    Private Enum EGSMFreeTime
        EcardNotUsedYet = 1
        EManagementModelNotFound = 3
        ECardExpired = 4
        ENoInsurance = 5
        EClientNotFound = 6
        EBadgeHistoNotFound = 7
    End Enum
    'FIN ERRORS
    Private mvarIsFreeTimeAllowed As Boolean

    ''' <summary>
    ''' Only AllowFreeTime changes the backing field, so this stays False until AllowFreeTime has
    ''' run and passed.
    ''' </summary>
    Public ReadOnly Property IsFreeTimeAllowed() As Boolean
        Get
            IsFreeTimeAllowed = mvarIsFreeTimeAllowed
        End Get
    End Property

    ''' <summary>
    ''' The flag is cleared first, so a failed check also revokes an earlier grant. All three checks
    ''' must pass: the UI is in sale mode, the cashier holds the "SSFreeTimeSpecialOp" right, and
    ''' the current client is allowed.
    ''' </summary>
    Public Sub AllowFreeTime()
        mvarIsFreeTimeAllowed = False
        If GGlobal.UI.CurrentMode = GDeclaration.EUISaleMode.EUISMSale Then
            If GGlobal.UI.Cashier.Allow("SSFreeTimeSpecialOp") Then
                If GGlobal.SMClient.IsClientAllowed Then
                    mvarIsFreeTimeAllowed = True
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Shows the card details form and carries out the action the cashier picks there. It returns
    ''' the display action for the caller: NewRead or RedirectToSales when those actions are picked,
    ''' otherwise 0. When free time is not allowed it returns the enum default without doing
    ''' anything.
    ''' </summary>
    Public Function ShowCard(ByVal ReadData As GSDControl.IReaderPermission.ReadPermissionData, ByVal psft As GACSki370.GPermissionSkiFreetime) As GWGSDControl.GDeclaration.DisplayActionEnum
        Dim retValue As GWGSDControl.GDeclaration.DisplayActionEnum = Nothing
        Dim hasError As Boolean = False
        Dim clientFound As Boolean = False
        Dim actionEnum As GWGSDControl.GDeclaration.DisplayActionEnum = 0
        Dim result As Boolean
        Dim moreInfoClientName As New GBasic.GBString
        Dim sClientName As String = ""
        Dim scontractName As New GBasic.GBString
        Dim priceGroup As New GData.GPriceGroup
        Dim client As New GGCLient.GClient
        Dim freeTimeCard As GFreeTime.GType = Nothing
        Dim loyaltyCard As GBCard.GCardComponent = Nothing
        Dim management As GFreeTime.GManagementModel = Nothing
        Dim showAction As GFreeTime.GDeclaration.EShowAction = Nothing
        Dim lastOperation As New GSale.GSOperation
        Dim ticketNewRead As New GTape
        Dim tapeDisplayClient As New GTape
        Dim param As New GFreeTime.GParamShow
        Dim amountTOPayDay As Double
        Dim amountTOPayHalfDay As Double
        Dim amountTOPayNight As Double
        Dim amountTOPayToRefund As Double
        Dim freetimeValidityDate As New GBasic.GBString
        Dim freetimeLastUse As New GBasic.GBString
        Dim creditSkiStr As String
        Dim creditinsuranceStr As String
        Dim insuranceRemain As String = ""
        Dim validityDate As New GBasic.GBDate
        Dim tmpDate As New GBasic.GBDate(Now)
        Dim ExpiredCard As Boolean
        Dim CardInsuranceLostBySC As Boolean
        Dim repayGuarantee As Boolean
        Dim cardnotused As Boolean
        Dim goodNotUSable As Boolean
        Dim AllowAddOn As Boolean
        Dim allowNightAddOn As Boolean
        Dim allowHalfDayAddOn As Boolean
        Dim allowRepayment As Boolean
        Dim allowTransfert As Boolean
        Dim canAddOn As Boolean
        Dim addOnAmountDay As New GBasic.GBDouble
        Dim addOnAmountHalfDay As New GBasic.GBDouble
        Dim addOnAmountNight As New GBasic.GBDouble
        Dim insuranceAmount As New GBasic.GBDouble
        Dim repaymentAmount As New GBasic.GBDouble

        ' Everything below is skipped unless AllowFreeTime granted free time, so retValue keeps
        ' its default.
        If IsFreeTimeAllowed Then

            ' The time part is dropped here, so the expiry test below compares whole days.
            tmpDate.Value = tmpDate.StartOfDay
            repayGuarantee = psft.Account2 = 0 And psft.Account1 = 0 ' If the client refund insurance or guarantee we do not make further action to save the commission
            ' A VIP value of 1 switches on the insurance-credit handling in the labels, in the
            ' add-on rules and in the refund sum below.
            CardInsuranceLostBySC = (psft.VIP = 1)

            ' We must Find the card Inforamtion: Loyalty Card, Client, Badge, Contract
            result = True
            If result Then
                ' Each lookup step runs only while the previous one succeeded. A missing card
                ' component or card leaves result False, which skips the display and leads to the
                ' error message at the end.
                loyaltyCard = GCardGCGlobal_definst.GC.GetCardComponent(GData.GDeclaration.ECardType.ECFreeTime)
                result = (Not loyaltyCard Is Nothing)
            End If
            If result Then
                freeTimeCard = loyaltyCard.CreateCard()
                result = (Not freeTimeCard Is Nothing)
            End If
            If result Then
                ' The new card becomes the global loyalty card. AddSOperation and BasicAddSale
                ' later read its CardNumber from there.
                GCardGCGlobal_definst.GC.MLoyaltyCard.Card = freeTimeCard
                freeTimeCard.SetHeaderInfos(GData.GDeclaration.ECardType.ECFreeTime, GGlobal.UI.CompanyCode.Value, ReadData.SerialNumberAndChipId)
                client.CompanyCode.Value = GGlobal.UI.CompanyCode.Value
                ' A client code in the chip's personalisation is used first. Otherwise the code is
                ' looked up from the serial number, but only when the client server is connected,
                ' so offline the code stays empty.
                If Not ReadData.PersoClient Is Nothing Then
                    client.Code.Value = ReadData.PersoClient.ClientCode
                ElseIf GGCLientGGCGlobal_definst.GGC.IsConnected Then
                    GGCLientGGCGlobal_definst.GGC.FindClientFromSerialNumber(GGlobal.UI.CompanyCode, New GBasic.GBString(ReadData.SerialNumberAndChipId), client.Code, True)
                End If
                ' With no client code, a "no client in badge" message is shown instead of a name.
                If client.Code.Value = "" Then
                    moreInfoClientName.Value = GGlobal.MMessage.FindMessage(GData.GDeclaration.EMessages.EMMoreInfo, GData.GDeclaration.EMoreInfoMessages.EMINoClientInBadge)
                Else
                    moreInfoClientName.Value = client.Code.Value
                    ' clientFound is True only when the server is connected and FindClient
                    ' succeeds. It decides whether the name is added here and whether EOpenClient
                    ' can open the client form.
                    clientFound = GGCLientGGCGlobal_definst.GGC.IsConnected
                    If clientFound Then
                        clientFound = GGCLientGGCGlobal_definst.GGC.FindClient(GGlobal.UI.CompanyCode, client.Code, client)
                    End If
                    If clientFound Then
                        moreInfoClientName.Value = moreInfoClientName.Value & " " & client.Name.Value & " " & client.SurName.Value
                    End If
                End If
            End If
            ' Find Loyalty Management model
            scontractName.Value = ""
            ' The management model is found from the ticket code joined with its usage number. The
            ' model's code is then used to load the full model through the card global below.
            If Not loyaltyCard Is Nothing AndAlso CType(loyaltyCard, GFreeTime.GGFreeTime).FindManagementModelFromTicket(GGlobal.UI.CompanyCode, GData.GDeclaration.ECardType.ECFreeTime, New GBasic.GBString(psft.TicketCode & psft.TicketUsage.ToString()), management) Then
                scontractName.Value = management.Code.Value
            End If
            If result And scontractName.Value <> "" Then   ' If we found the code of the management Model we find the management model to initailize the price group of the contract
                sClientName = scontractName.Value
                ' If the second lookup fails, management is cleared. Prices, add-ons, repayment
                ' and transfer then stay unavailable, and a "ski pass not found" error is raised.
                If Not GCardGCGlobal_definst.GC.FindManagementModel(GGlobal.UI.CompanyCode.Value, GData.GDeclaration.ECardType.ECFreeTime, scontractName.Value, management) Then
                    management = Nothing
                End If
            End If

            If result Then
                ' We find out if some operation have been affected on the client or contract customer
                GSaleGSLGlobal_definst.GSL.FindLastOperation(lastOperation)
                ' The last operation's contract customer is copied only when the client has none
                ' of its own, as in the guarantee case.
                If lastOperation.ContractCustomerCode.Value <> "" And _
                   client.ContractCustomer_Code.Value = "" Then      ' Only Cases of guaranttee
                    client.ContractCustomer_Code.Value = lastOperation.ContractCustomerCode.Value
                End If
                ' The card counts as unused when the last operation was a free-time init or has
                ' the same contract customer as the client. Both codes being empty also counts,
                ' for example, and so does the copy made just above.
                cardnotused = (lastOperation.OperationType = GSale.GDeclaration.EOperation.ESFreetimeInit) Or (lastOperation.ContractCustomerCode.Value = client.ContractCustomer_Code.Value)

                ' Open view ticket and display client
                GGlobal.MTape.FindTapeWithAllocation("ViewTicket", 0, "Tape", ticketNewRead)

                GGlobal.MTape.FindTapeWithAllocation("DisplayClient", 0, "Tape", tapeDisplayClient)

                ' We test the expired Date
                validityDate.Value = psft.EndValidityDate
                freetimeValidityDate.Value = validityDate.DateFormatString
                ' Expired means today's start of day is later than the card's end-validity date,
                ' as tested by IsSupTo.
                ExpiredCard = tmpDate.IsSupTo(validityDate)
                ' We find out if the Card has already been Read
                If psft.BlockingTimeDay = 0 Then
                    freetimeLastUse.Value = GGlobal.MMessage.FindMessage(GData.GDeclaration.EMessages.EMMoreInfo, GData.GDeclaration.EMoreInfoMessages.EMINoRead)
                Else
                    freetimeLastUse.Value = CStr(psft.BlockingTimeDay) & " " & GUIGUIGlobal_definst.GU.Translator.GetMonthLabel(psft.BlockingTimeMonth) & " " & _
                                    VB6.Format(psft.BlockingTimeHour, "00") & ":" & VB6.Format(psft.BlockingTimeMinute, "00")
                End If
                ' We find out we can Repay or get AddOn
                creditSkiStr = GDataGDGlobal_definst.GD.MainCurrency.FormatCurrency(psft.Account1 / 10, True)
                ' For VIP cards the insurance label shows Account2 as a count of days. Other cards
                ' show the transfer message instead.
                If CardInsuranceLostBySC Then
                    creditinsuranceStr = GetCreditInsuranceLabel(psft.Account2)
                Else
                    creditinsuranceStr = GGlobal.MMessage.FindMessage(GData.GDeclaration.EMessages.EMMoreInfo, GData.GDeclaration.EMoreInfoMessages.EMITransfert)
                End If
                ' The remaining-insurance text is filled only for cards that are not VIP and have
                ' a positive Account2.
                If psft.Account2 > 0 And Not CardInsuranceLostBySC Then
                    insuranceRemain = GetCreditInsuranceLabel(psft.Account2)
                End If
                ' Without a management model no price group is read, so all five amounts keep
                ' their initial values.
                If Not management Is Nothing Then
                    ' Set the label of the contract
                    sClientName = management.Label.Value
                    ' Find the price group of the contract
                    GetPriceGroup(management, ExpiredCard, priceGroup)
                    ' Find AddOn,Repayment, Guarantee
                    FindFreeTimeAmount(management.DayTicketCode, priceGroup, addOnAmountDay)
                    FindFreeTimeAmount(management.HalfDayTicketCode, priceGroup, addOnAmountHalfDay)
                    FindFreeTimeAmount(management.NightTicketCode, priceGroup, addOnAmountNight)
                    FindFreeTimeAmount(management.InsuranceTicketCode, priceGroup, insuranceAmount)
                    FindFreeTimeAmount(management.GuaranteeTicketCode, priceGroup, repaymentAmount)
                End If
                ' The expiry and missing-model errors do not stop the flow. They set ShowError so
                ' the form can report them, and the form is still shown.
                If ExpiredCard Then ' We raise an error 
                    GBasicGBGlobal_definst.GB.Error.Init(GGlobal.MMessage, GData.GDeclaration.EMessages.EMMoreInfo, GData.GDeclaration.EMoreInfoMessages.EMICardExpired, GBasic.GDeclaration.EErrorLevel.ECRitical, "GSMFreeTime", "ShowCard", "", "", 0, "")
                    hasError = True
                End If
                If management Is Nothing Then
                    GBasicGBGlobal_definst.GB.Error.InitWithString(GGlobal.MMessage.FindMessage(GData.GDeclaration.EMessages.EMMoreInfo, GData.GDeclaration.EMoreInfoMessages.EMISkiPassNotFound), GBasic.GDeclaration.EErrorLevel.ECRitical, "GSMFreeTime", "ShowCard", "", "", 0, "")
                    hasError = True
                End If
                ' Add-ons and repayment each need their own cashier right, a management model and
                ' an unused card.
                canAddOn = GGlobal.UI.Cashier.Allow("SSFreeTimeAddOn") And (Not management Is Nothing) And cardnotused
                goodNotUSable = GGlobal.UI.Cashier.Allow("SSFreeTimeRepayment") And (Not management Is Nothing) And cardnotused
                ' In VB, And binds tighter than Or. An add-on is therefore allowed when a VIP card
                ' has no insurance days left, or when the credit is below the price. Example: a
                ' day price of 30 and Account1 of 250 gives 250 < 300, so the add-on is allowed.
                AllowAddOn = canAddOn And Not ExpiredCard And (psft.Account2 <= 0 And CardInsuranceLostBySC Or psft.Account1 < addOnAmountDay.Value * 10)
                allowHalfDayAddOn = canAddOn And Not ExpiredCard And (psft.Account2 <= 0 And CardInsuranceLostBySC Or psft.Account1 < addOnAmountHalfDay.Value * 10)
                allowNightAddOn = canAddOn And Not ExpiredCard And (psft.Account2 <= 0 And CardInsuranceLostBySC Or psft.Account1 < addOnAmountNight.Value * 10)
                ' Repayment needs goodNotUSable. If both accounts are zero, it also needs the
                ' "SCRMCMUpdate" right and the configuration to allow client updates.
                allowRepayment = goodNotUSable And (Not repayGuarantee Or GGlobal.UI.Cashier.Allow("SCRMCMUpdate") And GGlobal.SConfig.AllowUpdateClient)
                allowTransfert = (Not management Is Nothing)
                ' Add ons
                amountTOPayDay = IIf(psft.Account1 < addOnAmountDay.Value * 10, addOnAmountDay.Value - (psft.Account1 / 10), 0) + _
                                 IIf(CardInsuranceLostBySC And psft.Account2 = 0, insuranceAmount.Value, 0)
                amountTOPayHalfDay = IIf(psft.Account1 < addOnAmountHalfDay.Value * 10, addOnAmountHalfDay.Value - (psft.Account1 / 10), 0) + _
                                 IIf(CardInsuranceLostBySC And psft.Account2 = 0, insuranceAmount.Value, 0)
                amountTOPayNight = IIf(psft.Account1 < addOnAmountNight.Value * 10, addOnAmountNight.Value - (psft.Account1 / 10), 0) + _
                                 IIf(CardInsuranceLostBySC And psft.Account2 = 0, insuranceAmount.Value, 0)
                ' The refund is the credit plus, for VIP cards, one insurance price per remaining
                ' day. Example: Account1 250, Account2 3 and an insurance price of 4 give 25 + 12
                ' = 37.
                amountTOPayToRefund = psft.Account1 / 10 + IIf(CardInsuranceLostBySC, insuranceAmount.Value * psft.Account2, 0)
                ' We init Param object
                param.SerialNumber = ReadData.DataCarrierId.ToStringWithLuhnNumber
                param.DateValidity = freetimeValidityDate.Value
                param.ClientName = moreInfoClientName.Value
                param.LastUse = freetimeLastUse.Value
                param.CreditSki = creditSkiStr
                param.CreditInsurance = creditinsuranceStr
                param.InsuranceRemain = insuranceRemain
                param.ContractName = sClientName
                param.ClientPhotoPath = GetClientPhotoPath(client)
                param.RepayGuaranteeMode = repayGuarantee
                param.TapeNewRead = ticketNewRead.ToSystemKey
                param.TapeOpenClient = tapeDisplayClient.ToSystemKey
                param.AllowDayAddOn = AllowAddOn
                param.AllowHalfDayAddOn = allowHalfDayAddOn
                param.AllowNightAddOn = allowNightAddOn
                param.AllowRepayment = allowRepayment
                param.AllowTransfert = allowTransfert
                param.ShowError = hasError
                ' Add-on amounts are shown with "+" and refunds with "-". The sign is a text
                ' prefix here, not part of the value.
                param.AddOnAmountDay = "+" & GDataGDGlobal_definst.GD.MainCurrency.FormatCurrency(amountTOPayDay, True)
                param.AddOnAmountHalfDay = "+" & GDataGDGlobal_definst.GD.MainCurrency.FormatCurrency(amountTOPayHalfDay, True)
                param.AddOnAmountNight = "+" & GDataGDGlobal_definst.GD.MainCurrency.FormatCurrency(amountTOPayNight, True)
                param.AmountRepayment = "-" & GDataGDGlobal_definst.GD.MainCurrency.FormatCurrency(amountTOPayToRefund, True)
                param.AmountGuarantee = "-" & GDataGDGlobal_definst.GD.MainCurrency.FormatCurrency(repaymentAmount.Value, True)

                ' we have to show the form the first time
                ' It will be the loop point
msgGo:
                ' Control returns to this point after the client form closes, so the card form is
                ' shown again with the same param values.
                freeTimeCard.ShowFreeTime(param, showAction)
                Select Case showAction
                    Case GFreeTime.GDeclaration.EShowAction.EDayAddOn
                        ' The amount passed is the price minus the credit, even when the credit
                        ' covers the price. MakeAddOn then adds no add-on line for a result of 0
                        ' or less and may post only the insurance.
                        result = MakeAddOn(client, management, priceGroup.Code.Value, addOnAmountDay.Value - (psft.Account1 / 10), insuranceAmount.Value, (CardInsuranceLostBySC And psft.Account2 = 0))
                    Case GFreeTime.GDeclaration.EShowAction.EHalfDayAddOn
                        result = MakeAddOn(client, management, priceGroup.Code.Value, addOnAmountHalfDay.Value - (psft.Account1 / 10), insuranceAmount.Value, (CardInsuranceLostBySC And psft.Account2 = 0))
                    Case GFreeTime.GDeclaration.EShowAction.ENightAddOn
                        result = MakeAddOn(client, management, priceGroup.Code.Value, addOnAmountNight.Value - (psft.Account1 / 10), insuranceAmount.Value, (CardInsuranceLostBySC And psft.Account2 = 0))
                    Case GFreeTime.GDeclaration.EShowAction.ERepayment
                        ' Account1 is passed still in tenths; MakeRepayment divides it by 10
                        ' itself.
                        result = MakeRepayment(client, management, priceGroup.Code.Value, psft.Account1, psft.Account2, insuranceAmount.Value)
                    Case GFreeTime.GDeclaration.EShowAction.ETransfert
                        result = MakeTransfer(client, management, priceGroup.Code.Value, psft.Account1, psft.Account2, insuranceAmount.Value)
                    Case GFreeTime.GDeclaration.EShowAction.EGuaranteeRepeament
                        result = MakeGuaranteeRepayment(client, management, priceGroup.Code.Value, repaymentAmount.Value)
                        actionEnum = GWGSDControl.GDeclaration.DisplayActionEnum.RedirectToSales
                    Case GFreeTime.GDeclaration.EShowAction.EShowConso
                        ' After the consumption view, ShowCard runs again from the start with the
                        ' same read data, so the card, client and prices are looked up again. That
                        ' call's return value is not used, and this call then continues to the end
                        ' with actionEnum still 0.
                        result = GWGSDControlGWGSDCGlobal_definst.GWGSDC.ShowConsumation(ReadData.ChipId, ReadData.SerialNumber, GGlobal.UI.Company.Code.Value, client.Code.Value)

                        ShowCard(ReadData, psft)
                    Case GFreeTime.GDeclaration.EShowAction.ENewRead
                        actionEnum = GWGSDControl.GDeclaration.DisplayActionEnum.NewRead
                    Case GFreeTime.GDeclaration.EShowAction.EOpenClient
                        ' Without a found client, picking this action falls through and ShowCard
                        ' ends.
                        If clientFound Then
                            GWGClientGWGCGlobal_definst.GWGC.ShowFormClient(GGlobal.UI.CompanyCode, False, False, False, False, False, client.Code, ReadData.SerialNumberAndChipId)

                            Call frmSale.DefInstance.Refresh()
                            GoTo msgGo
                        End If
                End Select
            End If

            ' result is False only after a failed lookup or a failed consumption display, because
            ' every Make routine returns True. The error then shown is whatever the global error
            ' object currently holds.
            If Not result Then
                Call GUI.GErrorMessage.Display(GBasicGBGlobal_definst.GB.Error, False, "", "", Nothing)
            End If

            retValue = actionEnum
        End If

        ShowCard = retValue
    End Function
    ''' <summary>
    ''' Builds the photo path as the client code with ".jpg" in the client photo folder. It does not
    ''' check that the file exists.
    ''' </summary>
    Private Function GetClientPhotoPath(ByRef Client As GGCLient.GClient) As String
        GetClientPhotoPath = GGCLientGGCGlobal_definst.GGC.PathPhoto & "\" & Client.Code.Value & ".jpg"
    End Function
    ''' <summary>
    ''' Returns the count followed by the lowercased day label. Only counts above 1 take the plural,
    ''' so 0 and 1 both give the singular, for example "1 day" and "3 days".
    ''' </summary>
    Private Function GetCreditInsuranceLabel(ByRef CreditInsurance As Integer) As String
        GetCreditInsuranceLabel = CreditInsurance & " " & LCase(IIf(CreditInsurance > 1, GUIGUIGlobal_definst.GU.Translator.GetDateTimeLabelPlural(GUI.GDeclaration.EGUIDateTimeLabel.EGLDay), GUIGUIGlobal_definst.GU.Translator.GetDateTimeLabel(GUI.GDeclaration.EGUIDateTimeLabel.EGLDay)))
    End Function
    ''' <summary>
    ''' Splits the combined code into ticket code and usage, finds that ticket in the given price
    ''' group, and then reads the price for the ticket's minimum unit in the main currency at
    ''' today's date. Amount is written only when both lookups succeed.
    ''' </summary>
    Private Function FindFreeTimeAmount(ByRef TicketCode As GBasic.GBString, ByRef PriceGroup As GData.GPriceGroup, ByRef Amount As GBasic.GBDouble) As Boolean
        Dim result As Boolean = True
        Dim ticket As New GData.GTicket
        Dim basicTicketCode As New GBasic.GBString
        Dim basicTicketUsage As Short
        Dim SkiDate As New GBasic.GBDate(Now)
        Dim lastOne As Boolean

        With New GBasic.GTicketCodeUsage("", TicketCode.Value)
            basicTicketCode.Value = .Code
            basicTicketUsage = .Usage
        End With

        If result Then
            result = GDataGDGlobal_definst.GD.FindTicketWithoutKeyInPG(GGlobal.UI.CompanyCode, PriceGroup.Code, GGlobal.UI.CompanyCode, basicTicketCode, basicTicketUsage, ticket)
        End If
        If result Then
            result = PriceGroup.FindPriceWithDate(ticket, ticket.MinUnit, GDataGDGlobal_definst.GD.MainCurrency.Code, SkiDate, Amount, lastOne)
        End If
        FindFreeTimeAmount = result
    End Function
    ''' <summary>
    ''' Expired cards are priced with the model's last-year price group. Valid cards use the
    ''' company's default price group.
    ''' </summary>
    Private Function GetPriceGroup(ByRef ManagementModel As GFreeTime.GManagementModel, ByRef Expired As Boolean, ByRef PriceGroup As GData.GPriceGroup) As Boolean
        Dim result As Boolean = True

        If Expired Then
            result = GDataGDGlobal_definst.GD.FindPriceGroup(GGlobal.UI.CompanyCode, ManagementModel.LastYearPriceGroupCode, PriceGroup)
        Else
            result = GDataGDGlobal_definst.GD.FindDefaultPriceGroup(GGlobal.UI.CompanyCode, PriceGroup)
        End If

        GetPriceGroup = result
    End Function
    ''' <summary>
    ''' Moves the insurance credit into an add-on line. One unit is sold at the insurance price
    ''' times the day count, and that many days of insurance are taken back at minus the insurance
    ''' price. Example: price 4 and 3 days give +12 and 3 × -4 = -12, a net of zero. With 0 days
    ''' both lines are priced at zero.
    ''' </summary>
    Private Function MakeTransfer(ByRef Client As GGCLient.GClient, ByRef ManagementModel As GFreeTime.GManagementModel, ByRef PriceGroupCode As String, ByRef CreditSki As Integer, ByRef CreditInsurance As Short, ByRef insurancePrice As Double) As Boolean
        Dim result As Boolean
        Dim OpPayment As New GSale.GSOperation
        Dim OpInsurance As New GSale.GSOperation
        Dim OpList As New GSale.GCollectionGSOperation

        result = True

        If result Then
            result = InitOperation(Client, PriceGroupCode, 1, insurancePrice * CreditInsurance, ManagementModel.AddOnTicketCode.Value, OpPayment)
            OpList.Add(OpPayment, Nothing, Nothing, Nothing)
        End If
        If result Then
            result = InitOperation(Client, PriceGroupCode, CreditInsurance, -insurancePrice, ManagementModel.InsuranceTicketCode.Value, OpInsurance)
            OpList.Add(OpInsurance, Nothing, Nothing, Nothing)
        End If

        ' The list always holds both operations here, so BasicAddSale posts them as a main line
        ' and a linked line.
        If OpList.Count > 0 Then
            BasicAddSale(OpList, True)
        End If

        MakeTransfer = True
    End Function
    ''' <summary>
    ''' Builds only the refund lines that have credit. With both credits at zero the list stays
    ''' empty and nothing is posted, though True is still returned.
    ''' </summary>
    Private Function MakeRepayment(ByRef Client As GGCLient.GClient, ByRef ManagementModel As GFreeTime.GManagementModel, ByRef PriceGroupCode As String, ByRef CreditSki As Integer, ByRef CreditInsurance As Short, ByRef insurancePrice As Double) As Boolean
        Dim OpPayment As New GSale.GSOperation
        Dim OpInsurance As New GSale.GSOperation
        Dim OpList As New GSale.GCollectionGSOperation

        If CreditSki > 0 Then
            ' The credit arrives in tenths, so Account1 of 250 becomes one refund unit at -25.
            Call InitOperation(Client, PriceGroupCode, 1, -CreditSki / 10, ManagementModel.RepaymentTicketCode.Value, OpPayment)
            OpList.Add(OpPayment, Nothing, Nothing, Nothing)
        End If

        If CreditInsurance > 0 Then
            Call InitOperation(Client, PriceGroupCode, CreditInsurance, -insurancePrice, ManagementModel.InsuranceTicketCode.Value, OpInsurance)
            OpList.Add(OpInsurance, Nothing, Nothing, Nothing)
        End If

        If OpList.Count > 0 Then
            BasicAddSale(OpList, True)
        End If

        MakeRepayment = True
    End Function
    ''' <summary>
    ''' Refunds the guarantee as one negative operation and posts it without printing tickets.
    ''' </summary>
    Private Function MakeGuaranteeRepayment(ByRef Client As GGCLient.GClient, ByRef ManagementModel As GFreeTime.GManagementModel, ByRef PriceGroupCode As String, ByRef GuaranteePrice As Double) As Boolean
        Dim Operation As New GSale.GSOperation
        Dim OpList As New GSale.GCollectionGSOperation

        Call InitOperation(Client, PriceGroupCode, 1, -GuaranteePrice, ManagementModel.GuaranteeTicketCode.Value, Operation)
        OpList.Add(Operation, Nothing, Nothing, Nothing)

        BasicAddSale(OpList, False)

        MakeGuaranteeRepayment = True
    End Function
    ''' <summary>
    ''' Either line can be left out. If the credit already covers the price and no insurance is due,
    ''' the list is empty and nothing is sold.
    ''' </summary>
    Private Function MakeAddOn(ByRef Client As GGCLient.GClient, ByRef ManagementyModel As GFreeTime.GManagementModel, ByRef PriceGroupCode As String, ByRef AddOnAmount As Double, ByRef insurancePrice As Double, ByRef WithInsurance As Boolean) As Boolean
        Dim OpAddOn As New GSale.GSOperation
        Dim OpInsurance As New GSale.GSOperation
        Dim OpList As New GSale.GCollectionGSOperation

        If AddOnAmount > 0 Then
            Call InitOperation(Client, PriceGroupCode, 1, AddOnAmount, ManagementyModel.AddOnTicketCode.Value, OpAddOn)
            OpList.Add(OpAddOn, Nothing, Nothing, Nothing)
        End If
        If WithInsurance Then
            Call InitOperation(Client, PriceGroupCode, 1, insurancePrice, ManagementyModel.InsuranceTicketCode.Value, OpInsurance)
            OpList.Add(OpInsurance, Nothing, Nothing, Nothing)
        End If

        If OpList.Count > 0 Then
            BasicAddSale(OpList, True)
        End If

        MakeAddOn = True
    End Function
    ''' <summary>
    ''' Fills the operation with company, cash state, client, quantity, ticket code, price group,
    ''' price and currency. It never fails and always returns True; the label, amount and references
    ''' are filled later by AddSOperation.
    ''' </summary>
    Private Function InitOperation(ByRef Client As GGCLient.GClient, ByRef PriceGroupCode As String, ByRef Quantity As Short, ByRef TicketPrice As Double, ByRef TicketCode As String, ByRef SOperation As GSale.GSOperation) As Boolean

        ' Global attributes
        SOperation.CompanyCode.Value = GGlobal.UI.CompanyCode.Value
        SOperation.TicketCompanyCode.Value = GGlobal.UI.CompanyCode.Value
        SOperation.SCashState_InternalRef.Value = GGlobal.SOperation.SCashState_InternalRef.Value

        ' Client and contract customer
        If Not Client Is Nothing Then
            ' When a client is given, the client's contract customer is written into the
            ' operation. BasicAddSale later passes it to the sale form.
            SOperation.ClientCode.Value = Client.Code.Value
            SOperation.ClientCompanyCode.Value = Client.CompanyCode.Value
            SOperation.ContractCustomerCode.Value = Client.ContractCustomer_Code.Value
        End If

        ' Quantity
        SOperation.Quantity = Quantity
        'Sale Date
        SOperation.StartValidityDate.Value = Today
        ' Start and end dates are both today, so AddSOperation builds a single-date label.
        SOperation.EndValidityDate.Value = Today
        ' Ticket Code
        With New GBasic.GTicketCodeUsage("", TicketCode)
            SOperation.TicketCode.Value = .Code
            SOperation.TicketMinUnit = .Usage
        End With

        ' Price group inf
        SOperation.PriceGroupCode.Value = PriceGroupCode
        ' Ticket Price group
        SOperation.TicketPrice.Value = TicketPrice

        ' By default
        SOperation.Usage = SOperation.TicketMinUnit
        SOperation.CurrencyCode.Value = GDataGDGlobal_definst.GD.MainCurrency.Code.Value

        InitOperation = True
    End Function
    ''' <summary>
    ''' Completes one operation and adds it to the current sale. The lookups write into the sale
    ''' form's shared MyPriceGroup and MyTicket, so each call replaces what the form held before.
    ''' </summary>
    Private Sub AddSOperation(ByRef SOperation As GSale.GSOperation, ByRef WithPrint As Boolean)
        ' Find the price group and Ticket attch to SOperation
        Call GDataGDGlobal_definst.GD.FindPriceGroup(GGlobal.UI.CompanyCode, SOperation.PriceGroupCode, frmSale.DefInstance.MyPriceGroup)
        Call GDataGDGlobal_definst.GD.FindTicketWithoutKeyInPG(frmSale.DefInstance.MyPriceGroup.Code, GGlobal.UI.CompanyCode, SOperation.TicketCode, SOperation.TicketMinUnit, frmSale.DefInstance.MyTicket)
        ' Find the taxRate
        Call GDataGDGlobal_definst.GD.FindTaxRate(GGlobal.UI.CompanyCode, frmSale.DefInstance.MyTicket.TaxCode, New GBasic.GBDate(Now), SOperation.TaxRate)

        SOperation.TicketLabel.Value = frmSale.DefInstance.MyTicket.Label.Value
        ' The operation takes the next global reference, and the global counter moves on with it,
        ' so two operations in one batch get consecutive references.
        SOperation.InternalRef = GGlobal.SOperation.InternalRef + 1
        GGlobal.SOperation.InternalRef = GGlobal.SOperation.InternalRef + 1
        SOperation.TransactionCode = GGlobal.SOperation.TransactionCode
        SOperation.Deposit.Value = False


        ' The label puts a single date on the first line when the end date is null or equal to the
        ' start date, and a start -> end range otherwise. The ticket label goes on the second
        ' line.
        If SOperation.EndValidityDate.DateIsNull Then
            SOperation.Label.Value = frmSale.DefInstance.DateToString(SOperation.StartValidityDate) & vbCrLf & _
                                     frmSale.DefInstance.MyTicket.Label.Value
        Else
            If DateDiff(DateInterval.Second, SOperation.StartValidityDate.Value, SOperation.EndValidityDate.Value) = 0 Then
                SOperation.Label.Value = frmSale.DefInstance.DateToString(SOperation.StartValidityDate) & vbCrLf & _
                                         frmSale.DefInstance.MyTicket.Label.Value
            Else
                SOperation.Label.Value = frmSale.DefInstance.DateToString(SOperation.StartValidityDate) & " -> " & _
                                         frmSale.DefInstance.DateToString(SOperation.EndValidityDate) & vbCrLf & _
                                         frmSale.DefInstance.MyTicket.Label.Value
            End If
        End If

        ' The amount is quantity times unit price. For example, 3 insurance days at -4 gives -12.
        SOperation.Amount.Value = SOperation.Quantity * SOperation.TicketPrice.Value
        SOperation.CurrencyAmount.Value = SOperation.Amount.Value
        SOperation.Amountlabel.Value = GDataGDGlobal_definst.GD.MainCurrency.FormatCurr(SOperation.Amount.Value)
        SOperation.NumFirstTicket = 0
        SOperation.NumberOfDuplicate = -2
        ' Linked operations and calls without printing get -2; all others get -1.
        SOperation.NumberOfPrinted = IIf(GSaleGSLGlobal_definst.GSL.IsLinkOperation(SOperation.OperationType) Or (Not WithPrint), -2, -1)


        ' Then add the sales operation
        GGlobal.MGUISale.AddNewUpdateSOperation(SOperation, GDeclaration.EAddNewUpdateSOperation.EAddNewMode, False)
        ' The card number is attached as extra information only when ChooseSupport accepts the
        ' operation.
        If frmSale.DefInstance.ChooseSupport(SOperation, "", False, False, False, Nothing, Nothing, False) Then
            GGlobal.SMClient.BasicAddMoreInfo(SOperation, CType(GCardGCGlobal_definst.GC.MLoyaltyCard.Card, GBCard.GCardCard).CardNumber, True)
        End If
    End Sub
    ''' <summary>
    ''' Posts at most the first two operations of the list inside one sale transaction, with the
    ''' sale timer off meanwhile. Returns False for a null or empty list.
    ''' </summary>
    Private Function BasicAddSale(ByRef OpList As GSale.GCollectionGSOperation, ByVal WithPrint As Boolean) As Boolean
        Dim SOperation As New GSale.GSOperation
        Dim ReturnResult As Boolean
        Dim internalRef As Double
        Dim numFirstTicket As Double

        ReturnResult = True

        ReturnResult = OpList IsNot Nothing
        If ReturnResult Then
            ReturnResult = OpList.Count > 0
        End If
        ' Add to the Card
        If ReturnResult Then
            internalRef = GGlobal.SOperation.InternalRef
            numFirstTicket = GSaleGSLGlobal_definst.GSL.SCashState.NumLastTicket
            frmSale.DefInstance.tmrSale.Enabled = False
            Call GSaleGSLGlobal_definst.GSL.BeginTransaction()
            ' The collection is one-based. The first item must be added before the second, because
            ' the second takes the first's InternalRef, which AddSOperation assigns.
            SOperation = OpList.Item(1)
            AddSOperation(SOperation, WithPrint)
            If OpList.Count > 1 Then
                SOperation = OpList.Item(2)
                ' The second operation is made a free-time line linked to the first, with its link
                ' quantity equal to its own quantity.
                SOperation.OperationType = GSale.GDeclaration.EOperation.ESFreetime
                SOperation.LinkQuantity = SOperation.Quantity
                SOperation.MainInternalRef = OpList.Item(1).InternalRef
                AddSOperation(SOperation, WithPrint)
            End If
            Call GSaleGSLGlobal_definst.GSL.EndTransaction(True)
            ' SOperation here is the last operation posted, so its contract customer and operation
            ' type are the ones passed to the sale form.
            If SOperation.ContractCustomerCode.Value <> "" Then
                Call frmSale.DefInstance.UpdateContractCustomerCode(SOperation.ContractCustomerCode.Value, True)
                Call frmSale.DefInstance.UpdateSOperationTransaction(True)
            End If
            Call frmSale.DefInstance.UpdateOperationType(SOperation.OperationType, True)

            frmSale.DefInstance.tmrSale.Enabled = True
            If WithPrint Then
                ' Ticket printing starts from the first operation's reference and uses the loyalty
                ' card number.
                Call frmSale.DefInstance.EditTickets(OpList.Item(1).InternalRef, GDeclaration.EEditTicketMode.DefaultMode, CType(GCardGCGlobal_definst.GC.MLoyaltyCard.Card, GBCard.GCardCard).CardNumber, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
            End If
            Call frmSale.DefInstance.UpdateSOperationTransaction(True)
        End If

        BasicAddSale = ReturnResult

    End Function
    ''' <summary>
    ''' Returns False when no access control is current, without asking about the company.
    ''' </summary>
    Public Function IsCompanyIDOK(ByVal CompanyID As Integer) As Boolean
        ' The card is this installation's when its issuer id is the number of a company that the
        ' access control knows.
        Return GSDControl.GAccessControl.CurrentAccessControl IsNot Nothing AndAlso GSDControl.GAccessControl.CurrentAccessControl.KnowsCompany(CStr(CompanyID))
    End Function


End Class
