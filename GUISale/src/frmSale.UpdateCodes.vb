' Keeps a sale form's contract customer, price group and ticket selections consistent with one
' another and with the shared sale operation SOperation. Changes cascade in one direction:
' UpdateContractCustomerCode rebuilds the price group combo's query and calls
' UpdatePriceGroupCode. UpdatePriceGroupCode loads MyPriceGroup, fills tTicketCodes and the ticket
' combo from a query, and then calls UpdateTicketCode again for the current ticket.
' UpdateTicketCode checks the ticket against that list and price group, then sets the price, the
' end validity date and the Add button. The ticket step reads MyPriceGroup and tTicketCodes, so
' the price group must be loaded before it runs.
Option Strict Off
Option Explicit On

Imports GSale.GSDeclaration
Imports GSale.GSFunctions
Imports GSale.GSGlobal
Imports GSDControl
Imports GSale.GSTape

Imports GBasic

Partial Friend Class frmSale
    Inherits System.Windows.Forms.Form

#Region "Membres"
	
#End Region

#Region "Update Code"
    ''' <summary>
    ''' NewValue carries the ticket code in its first three characters followed by the usage.
    ''' RefreshCbo and RefreshMsk choose whether the combo and the text box are rewritten. The
    ''' outcome is left in the SOperation fields and in control visibility, and bNoPriceError
    ''' decides whether the reset block near the end clears the price display.
    ''' </summary>
    Private Sub UpdateTicketCode(ByVal NewValue As String, ByVal RefreshCbo As Boolean, ByVal RefreshMsk As Boolean)

        Dim MyTicketGroup As New GBasic.GBString
        Dim Usage As Short
        Dim bNoError As Boolean
        Dim bNoPriceError As Boolean
        Dim ErrorInSale As Error_Ticket
        Dim MyPrintingFormat As New GData.GPrintingFormat
        Dim MyPeriodType As New GData.GPeriodType
        Dim LocalNewValue As String
        Dim MyPrice As New GData.GPrice
        Dim MyNewPriceGroup As New GData.GPriceGroup
        Dim MyCalender As New GData.GCalendar
        Dim tmpLastCalculatedDate As New GBasic.GBDate
        Dim TicketIndex As Integer

        bNoError = True
        ' The code part and the usage part each go through LimitationValue on their own and are
        ' joined again. For example, "ADU2" splits into Left 3 = "ADU" and Mid from position 4 =
        ' "2".
        LocalNewValue = LimitationValue(TicketCodes, Microsoft.VisualBasic.Left(NewValue, 3)) _
                & LimitationValue(TicketUsages, Mid(NewValue, 4, Len(NewValue)))

        ' A corrected value no longer matches what the controls show, so both refresh flags are
        ' forced on even if the caller passed False.
        If NewValue <> LocalNewValue Then
            NewValue = LocalNewValue
            RefreshCbo = True
            RefreshMsk = True
        End If

        bNoPriceError = False
        ErrorInSale = 0

        If NewValue <> "" Then
            MyTicketGroup.Value = RTrim(Microsoft.VisualBasic.Left(NewValue, 3))
            ' For "ADU2", Len is 4, so Right(NewValue, 1) gives "2" and Usage becomes 2. The group
            ' is trimmed, so a two-character code padded with a space still matches.
            Usage = GBasicGBGlobal_definst.GB.StringToInteger(RTrim(Microsoft.VisualBasic.Right(NewValue, Len(NewValue) - 3)))

            If tTicketCodes Is Nothing Then
                bNoError = False
            Else
                ' The position in tTicketCodes is also the position in cboTicket's items, because
                ' UpdatePriceGroupCode fills both from the same rows in the same order. That lets
                ' the index be reused at the SelectedIndex assignment below. When no list is
                ' loaded, every code is rejected.
                TicketIndex = Array.IndexOf(tTicketCodes, NewValue)
                bNoError = (TicketIndex >= 0)
            End If

            If bNoError Then
                bNoError = GDataGDGlobal_definst.GD.FindTicketWithoutKeyInPG(SOperation.PriceGroupCode, SOperation.TicketCompanyCode, MyTicketGroup, Usage, MyTicket)
                If bNoError Then
                    ' The validity check is skipped in EUISMadj mode. Otherwise the date tested
                    ' depends on the ticket's rule. The price group rule uses the start validity
                    ' date, and only when one is set. The price validity date rule uses the stop
                    ' date computed for this usage. Any other rule uses the current time.
                    If UI.CurrentMode <> EUISaleMode.EUISMadj Then
                        Select Case MyTicket.SaleValidityRule
                            Case GData.GDeclaration.ESaleValidityRule.ESVRPriceGroup
                                If Not SOperation.StartValidityDate.DateIsNull Then
                                    bNoError = MyTicket.ValidateSale(SOperation.StartValidityDate)
                                End If

                            Case GData.GDeclaration.ESaleValidityRule.ESVRPriceValidityDate
                                If MyTicket.CalculateStopValidityDateInPG(MyPriceGroup, SOperation.StartValidityDate, Usage, tmpLastCalculatedDate) Then
                                    If Not tmpLastCalculatedDate.DateIsNull Then
                                        bNoError = MyTicket.ValidateSale(tmpLastCalculatedDate)
                                    End If
                                End If

                            Case Else
                                tmpLastCalculatedDate.Value = Now
                                bNoError = MyTicket.ValidateSale(tmpLastCalculatedDate)
                        End Select
                    End If

                    If bNoError Then
                        SOperation.TicketCode.Value = MyTicketGroup.Value
                        SOperation.TicketMinUnit = MyTicket.MinUnit
                        SOperation.Usage = Usage
                        SOperation.TicketLabel.Value = MyTicket.Label.Value
                    Else
                        ErrorInSale = Error_Ticket.Error_NoPrivilege
                        SOperation.TicketCode.Value = ""
                    End If

                    ' The printing format lookup runs for printable tickets outside cancel
                    ' operations, whichever way the validity step went. If it fails, ErrorInSale
                    ' becomes Error_NoPrintingFormat, replacing any earlier code.
                    If MyTicket.Printable.Value And Not GSaleGSLGlobal_definst.GSL.IsCancelOperation(SOperation.OperationType) Then
                        bNoError = MyTicket.FindPrintingFormatInPG(MyPriceGroup, Nothing, GDataGDGlobal_definst.GD.UndefinedSupport, 0, GData.GDeclaration.EPFType.EPFTTicket, MyPrintingFormat)
                        If Not bNoError Then
                            ErrorInSale = Error_Ticket.Error_NoPrintingFormat
                            SOperation.TicketCode.Value = ""
                        End If
                    End If
                Else
                    ' A ticket missing from the price group is cleared with ErrorInSale still 0,
                    ' and 0 matches no case in the message Select below, so no box is shown.
                    SOperation.TicketCode.Value = ""
                End If
            Else
                SOperation.TicketCode.Value = ""
            End If
        Else
            SOperation.TicketCode.Value = ""
        End If

        If RefreshMsk Then txtTicketCode.Text = NewValue

        If RefreshCbo Then
            ' The flag is cleared around the programmatic SelectedIndex change and restored
            ' afterwards, so code reading it can tell this change apart from one made by the user.
            bComboTicketHandleChange = False
            If SOperation.TicketCode.Value <> "" Then
                cboTicket.SelectedIndex = TicketIndex
            Else
                cboTicket.SelectedIndex = -1
            End If
            bComboTicketHandleChange = True
        End If

        ' Everything in this branch needs an accepted ticket. An empty TicketCode skips to the
        ' Else, which sets bNoPriceError so the reset block clears the display.
        If SOperation.TicketCode.Value <> "" Then
            bNoError = GDataGDGlobal_definst.GD.FindTaxRate(SOperation.TicketCompanyCode, MyTicket.TaxCode, New GBasic.GBDate(Now), SOperation.TaxRate)  ' @09/02/2022

            ' For a free price ticket in a discount price group, the base price P is fetched
            ' without discount, and the discount percentage is applied to it further down.
            If MyTicket.PriceMode = GData.GDeclaration.ETicketPriceMode.ETPMFree And MyPriceGroup.PGType = GData.GDeclaration.EPriceGroupType.EPTDiscount Then
                bNoError = MyPriceGroup.FindPriceWithDateWithLinkTicketWithoutDiscount(MyTicket, SOperation.Usage, SOperation.CurrencyCode, SOperation.StartValidityDate, P, PLT)
            Else
                bNoError = MyPriceGroup.FindPriceWithDateWithLinkTicket(MyTicket, SOperation.Usage, SOperation.CurrencyCode, SOperation.StartValidityDate, P, PLT)
            End If
            ' A failed price lookup is fatal only in ETPMNoPrice mode. In other modes P falls back
            ' to 0 when the price box is hidden, or to the price already held in SOperation when
            ' the box is visible.
            If Not bNoError Then
                If MyTicket.PriceMode = GData.GDeclaration.ETicketPriceMode.ETPMNoPrice Then
                    ErrorInSale = Error_Ticket.Error_NoPrice
                    bNoPriceError = True
                Else
                    If Not mskTicketPrice.Visible Then
                        P.Value = 0
                    Else
                        P.Value = SOperation.TicketPrice.Value
                    End If
                End If
            End If

            ' A sale of a printable ticket needs a Support_Code. In a cancel operation, a ticket
            ' with CRetraining set needs a CSupport_Code. A missing code becomes an error here and
            ' goes through the same reset and message path.
            If Not bNoPriceError Then
                If Not GSaleGSLGlobal_definst.GSL.IsCancelOperation(SOperation.OperationType) Then
                    If MyTicket.Printable.Value And MyTicket.Support_Code.Value = "" Then bNoPriceError = True : ErrorInSale = Error_Ticket.Error_NoSupportPrint
                Else
                    If MyTicket.CRetraining.Value And MyTicket.CSupport_Code.Value = "" Then bNoPriceError = True : ErrorInSale = Error_Ticket.Error_NoSupportCancel
                End If
            End If

            If Not bNoPriceError Then
                SOperation.TicketPrice.Value = P.Value
                Me.fraPU.Text = MMessage.FindMessage(1, 45)

                If MyTicket.PriceMode = GData.GDeclaration.ETicketPriceMode.ETPMFree Then
                    lblTicketPrice.Visible = False

                    mskTicketPrice.Visible = True
                    ' Negative amounts can be typed only if the cashier holds the SSNegativeTariff
                    ' right.
                    mskTicketPrice.Negative = UI.Cashier.Allow("SSNegativeTariff")

                    If MyPriceGroup.PGType = GData.GDeclaration.EPriceGroupType.EPTVoucher Then
                        ' In a voucher price group, a refresh writes P into the box. Otherwise the
                        ' amount already typed becomes the ticket price after business rounding,
                        ' and an empty box is refilled with P.
                        If RefreshCbo Or RefreshMsk Then
                            mskTicketPrice.ViewFormat = GDataGDGlobal_definst.GD.MainCurrency.GetFormatCurr(True)

                            ' Str puts a leading space before non-negative numbers, which Trim
                            ' removes. Str always uses a period as the decimal separator.
                            mskTicketPrice.Text = Trim(Str(P.Value))
                        Else
                            If mskTicketPrice.Text = "" Then
                                mskTicketPrice.Text = Trim(Str(P.Value))
                            Else
                                SOperation.TicketPrice.Value = GDataGDGlobal_definst.GD.MainCurrency.CalculateBusinessAmount(GBasicGBGlobal_definst.GB.StringToDouble(mskTicketPrice.Text), GData.GDeclaration.ERoundMode.ERMRound)
                            End If
                        End If
                    ElseIf MyTicket.PriceMode = GData.GDeclaration.ETicketPriceMode.ETPMFree And MyPriceGroup.PGType = GData.GDeclaration.EPriceGroupType.EPTDiscount Then
                        If RefreshCbo Or RefreshMsk Then
                            mskTicketPrice.ViewFormat = "##0.00 \%"

                            bNoError = MyPriceGroup.FindPeriodType(SOperation.StartValidityDate, MyPeriodType)

                            MyPrice.DiscountPrice.Value = 0

                            ' The discount percentage is read from the price row for the period
                            ' type at the start validity date. If no row is found, it is looked up
                            ' again using the price group's stop-sale calendar. The second
                            ' FindPrice result overwrites the FindCalendar result in bNoError.
                            bNoError = GDataGDGlobal_definst.GD.FindPrice(MyPriceGroup.CompanyCode, MyPriceGroup.Code, MyTicket.Code, MyTicket.MinUnit, MyPeriodType.Calendar_Code, MyPeriodType.Calendar_Type, MyPeriodType.Code, SOperation.CurrencyCode, MyPrice)
                            If Not bNoError Then
                                bNoError = GDataGDGlobal_definst.GD.FindCalendar(MyPriceGroup.Calendar_CompanyCode, MyPriceGroup.Calendar_Code, GData.GDeclaration.ECalendarType.ECTStopSale, MyCalender)
                                bNoError = GDataGDGlobal_definst.GD.FindPrice(MyPriceGroup.CompanyCode, MyPriceGroup.Code, MyTicket.Code, MyTicket.MinUnit, MyCalender.Code, MyCalender.CType, MyCalender.PeriodType_Code, SOperation.CurrencyCode, MyPrice)
                            End If
                        Else
                            If mskTicketPrice.Text = "" Then
                                MyPrice.DiscountPrice.Value = 0
                            Else
                                MyPrice.DiscountPrice.Value = GBasicGBGlobal_definst.GB.StringToDouble(mskTicketPrice.Text)
                            End If
                            ' A typed percentage above 100 is capped, so 150 becomes 100 and the
                            ' price drops to 0 rather than going negative.
                            If MyPrice.DiscountPrice.Value > 100 Then MyPrice.DiscountPrice.Value = 100
                        End If

                        mskTicketPrice.Text = Trim(Str(MyPrice.DiscountPrice.Value))

                        ' For P = 50 and a discount of 20, the amount is 50 - 50 * 20 / 100 = 40,
                        ' which is then rounded by CalculateBusinessAmount.
                        SOperation.TicketPrice.Value = GDataGDGlobal_definst.GD.MainCurrency.CalculateBusinessAmount(P.Value - P.Value * MyPrice.DiscountPrice.Value / 100, GData.GDeclaration.ERoundMode.ERMRound)
                    End If
                ElseIf MyTicket.PriceMode = GData.GDeclaration.ETicketPriceMode.ETPMQuantityThenPrice Then
                    ' In quantity-then-price mode the box holds a whole quantity rather than
                    ' money. It is reset to 1 with NumberOfUnit 1, and the unit price is P.
                    If RefreshCbo Or RefreshMsk Then
                        mskTicketPrice.ViewFormat = "##0"
                    End If

                    lblTicketPrice.Visible = False
                    mskTicketPrice.Negative = False
                    mskTicketPrice.Visible = True
                    mskTicketPrice.Text = 1
                    SOperation.NumberOfUnit = 1
                    SOperation.TicketPrice.Value = P.Value
                    Me.fraPU.Text = MMessage.FindMessage(1, 124)
                Else
                    ' For a fixed price, DiscountMagCard may change SOperation.TicketPrice, so P
                    ' is reloaded from it before the label is formatted.
                    Call SMMagCard.DiscountMagCard(SOperation, True)
                    P.Value = SOperation.TicketPrice.Value
                    SOperation.NumberOfUnit = 0
                    mskTicketPrice.Visible = False
                    lblTicketPrice.Visible = True
                    lblTicketPrice.Text = GDataGDGlobal_definst.GD.MainCurrency.FormatCurr(P.Value)
                End If

                ' The sale amount is recomputed only after TicketPrice and NumberOfUnit have been
                ' set by the branch above.
                UpdateSaleAmount()

                ' The end date is shown only when it differs from the start date. An equal date is
                ' treated like a failure and hides both labels. A failed calculation also nulls
                ' EndValidityDate.
                bNoError = MyTicket.CalculateStopValidityDateInPG(MyPriceGroup, SOperation.StartValidityDate, SOperation.Usage, SOperation.EndValidityDate)
                If bNoError Then
                    If SOperation.StartValidityDate.Value <> SOperation.EndValidityDate.Value Then
                        lblEndValidityDate.Text = SOperation.EndValidityDate.DateFormatString
                        lblEndValidityDate.Visible = True
                        lblStartEnd.Visible = True
                    Else
                        bNoError = False
                    End If
                Else
                    SOperation.EndValidityDate.SetDateNull()
                End If
                If Not bNoError Then
                    lblStartEnd.Visible = False
                    lblEndValidityDate.Visible = False
                End If

                ' Enter, Ctrl+Enter and the Add button are enabled only on this path, where a
                ' ticket and price were accepted. The reset block disables Add again.
                MTape.SetEnabled(GTape.ETape.ETTape, "CTRLENTER", True)
                MTape.SetEnabled(GTape.ETape.ETTape, "ENTER", True)
                cmdAdd.Enabled = True
            End If
        Else
            bNoPriceError = True
        End If

        ' Resetting PLT to -1 and TicketPrice to 0 leaves no price from a rejected ticket in the
        ' operation.
        If bNoPriceError Then
            lblTicketPrice.Visible = False
            mskTicketPrice.Visible = False
            lblSupp.Visible = False
            lblLinkTicket.Visible = False
            lblTAmount.Visible = False
            lblTAmountNoFormat.Text = "0,00"
            lblTAmount.Text = ""
            lblEndValidityDate.Visible = False
            lblStartEnd.Visible = False
            cmdAdd.Enabled = False

            PLT.Value = -1
            SOperation.TicketPrice.Value = 0
            ' A message appears only when the code differs from the last one handled, so refreshes
            ' with an unchanged code do not repeat the box. OldTicketCode is updated at the end in
            ' every case.
            If OldTicketCode <> NewValue Then
                Select Case ErrorInSale
                    Case Error_Ticket.Error_NoPrivilege
                        GUI.GMessageBox.Exclamation(NewValue & " " & MMessage.FindMessage(12, 39), MMessage.FindMessage(12, 38))
                    Case Error_Ticket.Error_NoPrintingFormat
                        GUI.GMessageBox.Exclamation(NewValue & " " & MMessage.FindMessage(12, 41), MMessage.FindMessage(12, 38))
                    Case Error_Ticket.Error_NoTicketInPG
                        GUI.GMessageBox.Exclamation(NewValue & " " & MMessage.FindMessage(12, 50), MMessage.FindMessage(12, 38))
                    Case Error_Ticket.Error_NoSupportPrint
                        GUI.GMessageBox.Exclamation(NewValue & " " & MMessage.FindMessage(12, 56), MMessage.FindMessage(12, 38))
                    Case Error_Ticket.Error_NoSupportCancel
                        GUI.GMessageBox.Exclamation(NewValue & " " & MMessage.FindMessage(12, 57), MMessage.FindMessage(12, 38))
                End Select
            End If
        Else
            lblTAmount.Visible = True
        End If

        OldTicketCode = NewValue

    End Sub
    ''' <summary>
    ''' With Refresh_Renamed set, this call only moves the price group combo's bound value.
    ''' SOperation, MyPriceGroup, the ticket list and the ticket are updated only on a call made
    ''' with Refresh_Renamed False.
    ''' </summary>
    Public Sub UpdatePriceGroupCode(ByVal NewValue As String, ByVal Refresh_Renamed As Boolean)
        ' The static value persists across calls. It holds the code being bound only while
        ' BoundText is assigned, so a call that reaches this method during that assignment with
        ' the same corrected code does not force another refresh.
        Static O_OLDPriceGroupCode As String = Nothing

        Dim LocalNewValue As String
        Dim bNoError As Boolean
        Dim rdoTicket As GBasic.GMDBResultSet = Nothing
        Dim tTicketLabels() As String = Nothing
        Dim MyCustomerType As GData.GCustomerType
        Dim bCancelMode As Boolean

        bNoError = True
        LocalNewValue = LimitationValue(PriceGroupCodes, NewValue)

        If NewValue <> LocalNewValue Then
            NewValue = LocalNewValue
            If Not (O_OLDPriceGroupCode IsNot Nothing And O_OLDPriceGroupCode = NewValue) Then Refresh_Renamed = True
        End If

        If Refresh_Renamed Then
            O_OLDPriceGroupCode = NewValue
            GComboPriceGroup.BoundText = NewValue
            O_OLDPriceGroupCode = Nothing
        Else
            SOperation.PriceGroupCode.Value = NewValue
            bNoError = GDataGDGlobal_definst.GD.FindPriceGroup(SOperation.TicketCompanyCode, SOperation.PriceGroupCode, MyPriceGroup)

            If bNoError Then
                ' A price group without a group code takes its tickets straight from TmpCDMTicket
                ' for the company and the cash desk model. A grouped price group restricts them
                ' through a join with GroupTicket on code, minimum unit and company.
                If MyPriceGroup.Group_Code.Value = "" Then
                    ' CodeUnit joins the trimmed code and the usage as text, the same form
                    ' UpdateTicketCode receives and looks up with Array.IndexOf.
                    reqPriceGroup = " SELECT LTRIM(rtrim(Ticket_Code))+LTRIM(rtrim(" & GBasicGBGlobal_definst.GB.SQLConverter.GCStr(GDataGDGlobal_definst.GD.BaseType, "Ticket_Usage")
                    reqPriceGroup = reqPriceGroup & ")) AS CodeUnit,Ticket_Label"
                    reqPriceGroup = reqPriceGroup & " FROM TmpCDMTicket "
                    reqPriceGroup = reqPriceGroup & " WHERE Ticket_CompanyCode" & MyPriceGroup.CompanyCode.VBtoSQLEgal
                    reqPriceGroup = reqPriceGroup & " AND CashDeskModel_CompanyCode" & UI.CashDeskModel.CompanyCode.VBtoSQLEgal
                    reqPriceGroup = reqPriceGroup & " AND CashDeskModel_Code" & UI.CashDeskModel.Code.VBtoSQLEgal

                    If Not CustomerTypeCode Is Nothing Then
                        If CustomerTypeCode.Value <> "" Then
                            ' When a customer type is set, the piece of Ticket_Code that GMid
                            ' builds with arguments 2 and 1 must equal that type code.
                            reqPriceGroup = reqPriceGroup & " AND " & GBasicGBGlobal_definst.GB.SQLConverter.GMid(GDataGDGlobal_definst.GD.BaseType, "Ticket_Code", "2", "1")
                            reqPriceGroup = reqPriceGroup & CustomerTypeCode.VBtoSQLEgal
                        End If
                    End If

                    reqPriceGroup = reqPriceGroup & LimitationList(" AND Ticket_Code ", TicketCodes, True)
                    reqPriceGroup = reqPriceGroup & LimitationList(" AND Ticket_Usage ", TicketUsages, False)

                    reqPriceGroup = reqPriceGroup & " ORDER BY Ticket_Code, Ticket_Usage"

                Else
                    reqPriceGroup = " SELECT LTRIM(rtrim(TmpCDMTicket.Ticket_Code))+LTRIM(rtrim(" & GBasicGBGlobal_definst.GB.SQLConverter.GCStr(GDataGDGlobal_definst.GD.BaseType, "TmpCDMTicket.Ticket_Usage")
                    reqPriceGroup = reqPriceGroup & ")) AS CodeUnit,TmpCDMTicket.Ticket_Label"
                    reqPriceGroup = reqPriceGroup & " FROM TmpCDMTicket,GroupTicket "
                    reqPriceGroup = reqPriceGroup & " WHERE TmpCDMTicket.Ticket_CompanyCode" & MyPriceGroup.CompanyCode.VBtoSQLEgal
                    reqPriceGroup = reqPriceGroup & " AND GroupTicket.Group_Type" & MyPriceGroup.Group_Type.VBtoSQLEgal
                    reqPriceGroup = reqPriceGroup & " AND GroupTicket.Group_Code" & MyPriceGroup.Group_Code.VBtoSQLEgal
                    reqPriceGroup = reqPriceGroup & " AND GroupTicket.Ticket_Code=TmpCDMTicket.Ticket_Code "
                    reqPriceGroup = reqPriceGroup & " AND GroupTicket.Ticket_MinUnit=TmpCDMTicket.Ticket_MinUnit"
                    reqPriceGroup = reqPriceGroup & " AND GroupTicket.CompanyCode=TmpCDMTicket.Ticket_CompanyCode"
                    reqPriceGroup = reqPriceGroup & " AND GroupTicket.Ticket_CompanyCode=TmpCDMTicket.Ticket_CompanyCode"
                    reqPriceGroup = reqPriceGroup & " AND GroupTicket.Group_CompanyCode=TmpCDMTicket.Ticket_CompanyCode"
                    reqPriceGroup = reqPriceGroup & " AND TmpCDMTicket.CashDeskModel_CompanyCode" & UI.CashDeskModel.CompanyCode.VBtoSQLEgal
                    reqPriceGroup = reqPriceGroup & " AND TmpCDMTicket.CashDeskModel_Code" & UI.CashDeskModel.Code.VBtoSQLEgal

                    If Not (CustomerTypeCode Is Nothing) Then
                        If CustomerTypeCode.Value <> "" Then
                            reqPriceGroup = reqPriceGroup & " AND " & GBasicGBGlobal_definst.GB.SQLConverter.GMid(GDataGDGlobal_definst.GD.BaseType, "TmpCDMTicket.Ticket_Code", "2", "1")
                            reqPriceGroup = reqPriceGroup & CustomerTypeCode.VBtoSQLEgal
                        End If
                    End If

                    reqPriceGroup = reqPriceGroup & LimitationList(" AND TmpCDMTicket.Ticket_Code ", TicketCodes, True)
                    reqPriceGroup = reqPriceGroup & LimitationList(" AND TmpCDMTicket.Ticket_Usage ", TicketUsages, False)

                    reqPriceGroup = reqPriceGroup & " ORDER BY TmpCDMTicket.Ticket_Code, TmpCDMTicket.Ticket_Usage"
                End If

                ' A query that returns no rows is handled like a failure, leaving tTicketCodes
                ' Nothing, so UpdateTicketCode then rejects every code.
                bNoError = GDataGDGlobal_definst.GD.ExecuteQueryWithResultNoNbr(reqPriceGroup, rdoTicket)
                If bNoError Then
                    bNoError = bNoError And Not rdoTicket.EOF
                End If

                If bNoError Then
                    Dim NewI As Integer
                    ' The arrays grow in steps of 1000 and are trimmed after the loop. With 2500
                    ' rows they grow at indexes 1001 and 2002, then shrink to upper bound 2499.
                    ' The EOF check above guarantees at least one row, so NewI - 1 is never below
                    ' 0.
                    ReDim tTicketCodes(1000)
                    ReDim tTicketLabels(1000)
                    Do While Not rdoTicket.EOF
                        If NewI > tTicketCodes.GetUpperBound(0) Then
                            ReDim Preserve tTicketCodes(NewI + 1000)
                            ReDim Preserve tTicketLabels(NewI + 1000)
                        End If
                        tTicketCodes(NewI) = GBasic.GBString.ConvertFromSQL(rdoTicket.rdoColumns("CodeUnit").Value)
                        tTicketLabels(NewI) = GBasic.GBString.ConvertFromSQL(rdoTicket.rdoColumns("Ticket_Label").Value)

                        rdoTicket.MoveNext()
                        NewI = NewI + 1
                    Loop
                    ReDim Preserve tTicketCodes(NewI - 1)
                    ReDim Preserve tTicketLabels(NewI - 1)
                Else
                    tTicketCodes = Nothing
                End If
                rdoTicket.Close()
            Else
                tTicketCodes = Nothing
                reqPriceGroup = ""
            End If

            cboTicket.Items.Clear()
            ' The comparison reads (tTicketCodes Is Nothing) = False. The labels are added in the
            ' same order as tTicketCodes, keeping the combo index and the array index aligned.
            If tTicketCodes Is Nothing = False Then cboTicket.Items.AddRange(CType(tTicketLabels, Object()))

            MyCustomerType = New GData.GCustomerType

            ' The customer type label is refreshed only when the lookup succeeds. Otherwise it
            ' keeps its previous text.
            If Not CustomerTypeCode Is Nothing Then
                If CustomerTypeCode.Value <> "" Then
                    bNoError = GDataGDGlobal_definst.GD.FindCustomerType(MyPriceGroup.CompanyCode, CustomerTypeCode, MyCustomerType)
                    If bNoError Then
                        lblCTLabel.Text = MyCustomerType.Label.Value
                    End If
                End If
            End If

            ' The current ticket is checked again against the new price group, with Usage
            ' implicitly converted to text and appended to the code. An empty code still runs the
            ' reset path.
            If SOperation.TicketCode.Value <> "" Then
                UpdateTicketCode(SOperation.TicketCode.Value & SOperation.Usage, True, True)
            Else
                UpdateTicketCode("", True, True)
            End If
        End If

    End Sub
    ''' <summary>
    ''' Both parameters are ByRef, so the caller sees the corrected customer code and refresh flag.
    ''' The refresh path only sets the combo's bound text, while the non-refresh path rebuilds the
    ''' voucher field, the price group combo and the payment types.
    ''' </summary>
    Public Sub UpdateContractCustomerCode(ByRef NewValue As String, ByRef Refresh_Renamed As Boolean)
        Dim MyContractCustomerCode As New GBasic.GBString
        Dim LocalNewValue As String
        Dim bForceUpdate As Boolean

        ' When the cash desk model locks the contract customer, a blank entry is replaced by the
        ' locked customer and treated as a refresh.
        If UI.CashDeskModel.LockContractCustomer.Value = True And _
            LockedContractCustomer <> "" And Trim(NewValue) = "" Then
            Refresh_Renamed = True
            NewValue = LockedContractCustomer
            If LockedContractCustomer = "" Then Exit Sub
        Else
            LocalNewValue = LimitationValue(ContractCustomerCodes, NewValue)

            If NewValue <> LocalNewValue Then
                NewValue = LocalNewValue
                Refresh_Renamed = True
            End If
        End If

        If NewValue <> "" Then
            MyContractCustomerCode.Value = NewValue
            If GDataGDGlobal_definst.GD.FindContractCustomer(SOperation.TicketCompanyCode, _
                    MyContractCustomerCode, MyContractCustomer) Then
                ' A customer that fails ValidateContractCustomerSale is cleared after a warning,
                ' and focus moves to the operation type. Under a lock, bForceUpdate is set and the
                ' refresh is cancelled, so the rebuild below runs with an empty price group query.
                If Not MyContractCustomer.ValidateContractCustomerSale Then
                    GUI.GMessageBox.Exclamation(GetMessageContractCustomerOutOfCalendar() & " " & NewValue, _
                            MMessage.FindMessage(12, 45))
                    NewValue = ""
                    Refresh_Renamed = True
                    Call SetFocusOperationType()

                    If UI.CashDeskModel.LockContractCustomer.Value Then
                        bForceUpdate = True
                        Refresh_Renamed = False
                    End If
                End If
            End If
        End If

        ' The code is stored before the branch, so both paths see the corrected value.
        SOperation.ContractCustomerCode.Value = NewValue

        If Refresh_Renamed Then
            GComboContractCustomer.BoundText = NewValue
        Else
            If SOperation.ContractCustomerCode.Value = "" Then
                SOperation.Voucher.Value = ""
                lblVoucher.Visible = False
                mskVoucher.Visible = False
            Else
                ' The voucher field is shown only when OKNumberOfVoucher returns True. Otherwise
                ' any voucher is erased.
                If Not OKNumberOfVoucher() Then
                    SOperation.Voucher.Value = ""
                    mskVoucher.Text = SOperation.Voucher.Value
                    lblVoucher.Visible = False
                    mskVoucher.Visible = False
                Else
                    mskVoucher.Text = SOperation.Voucher.Value
                    lblVoucher.Visible = True
                    mskVoucher.Visible = True
                End If
            End If

            ' X_OLDPriceGroupCode starts as Nothing, is passed to MakeReqPriceGroup, and is then
            ' used as the price group code for UpdatePriceGroupCode.
            Dim X_OLDPriceGroupCode As String

            X_OLDPriceGroupCode = Nothing

            GComboPriceGroup.DSN = GDataGDGlobal_definst.GD.DSN

            If bForceUpdate Then
                GComboPriceGroup.SQL = ""
            Else
                Dim tempContractCustomer As GData.GContractCustomer

                tempContractCustomer = Nothing

                ' MakeReqPriceGroup receives Nothing when no customer is selected, and the loaded
                ' MyContractCustomer otherwise.
                If SOperation.ContractCustomerCode.Value <> "" Then tempContractCustomer = MyContractCustomer

                GComboPriceGroup.SQL = GSaleManager.MakeReqPriceGroup(tempContractCustomer, X_OLDPriceGroupCode)

            End If

            GComboPriceGroup.BoundColumn = "tCode"
            GComboPriceGroup.ListField = "CodeLabel"

            ' Both calls pass True, so only the combo's bound value changes here.
            If bForceUpdate Then
                UpdatePriceGroupCode("", True)
            Else
                UpdatePriceGroupCode(X_OLDPriceGroupCode, True)
            End If

            ' Payment types are reloaded last, after the price group combo has been rebuilt.
            Call LoadPaymentType()
        End If
    End Sub
    ''' <summary>
    ''' The message text comes from entry 12, 44 of MMessage and is reused as the prefix of the
    ''' out-of-calendar warning.
    ''' </summary>
    Public Function GetMessageContractCustomerOutOfCalendar() As String

        GetMessageContractCustomerOutOfCalendar = MMessage.FindMessage(12, 44)

    End Function

#End Region

End Class
