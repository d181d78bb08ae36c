Imports GUISale

''' <summary>The access control on the sale till: a card's permissions read, acted on and recycled; the badge follow-up and blocking.</summary>
Partial Public Class GUISaleTests
    ''' <summary>
    ''' The gates SD (the access-control server) know company 1 and hold, on the chip 1-A1 of the card 1001 in the
    ''' reader of printer 1, the day pass P1 sold at C1 under ticket number 7 in PUB for 45.00 from today, with 3
    ''' units left; DAY is refunded by the ticket RFD (15.00 a unit). The reader reads the ticket support TKT.
    ''' </summary>
    Private Sub Gates(ByVal ParamArray rights() As String)
        Dim today As String = Date.Today.ToString("yyyy-MM-dd 00:00:00")
        ' One Execute runs the three statements split on ';'. The Permission row is positional, so
        ' its values follow the table's column order: P1 on company 1, chip type 1 and id A1,
        ' label Day pass, ticket DAY, control number 7, price 45, price group PUB and 3 units
        ' left.
        m_Root.Execute("DB/GSDControl.MDB", "INSERT INTO AccessControl VALUES ('SD', 'Gates', 1, 'ELinkContractWithPerso', 1, '');" &
            "INSERT INTO AccessControlCompany VALUES ('1');" &
            "INSERT INTO Permission VALUES ('P1', '1', 1, 'A1', '', 'Day pass', 'C1', '1', 'DAY', 1, 7, 45, '1', 'PUB', '', '', '', '', '', '" & today & "', '" & today & "', 1, 3, 0, NULL)")
        ' Each right becomes its own ';INSERT' for cashier AA, so Gates() with no argument adds
        ' none and the cashier holds no access-control right. RFD must exist before the UPDATE
        ' names it as DAY's refund ticket. Its 15.00 price in PUB is what a refund multiplies by
        ' the units left: 3 × 15.00 = 45.00.
        m_Root.Execute("DB/GData.MDB", "INSERT INTO ViewSupport VALUES ('STATION1', '1', 'TKT', 0, '1');" &
            "INSERT INTO Ticket (CompanyCode, Code, MinUnit, MaxUnit, Label, TaxCode, PriceMode, Printable) VALUES ('1', 'RFD', 1, 1, 'Refund', 'T1', 0, 0);" &
            "UPDATE Ticket SET RefundTicket_CompanyCode = '1', RefundTicket_Code = 'RFD', RefundTicket_MinUnit = 1 WHERE Code = 'DAY';" &
            "INSERT INTO Price VALUES ('1', 'PUB', '1', 'RFD', 1, 0, '1', 0, 'SEASON', 'ALL', '1', 'EUR', 15, NULL)" &
            String.Concat(rights.Select(Function(r) ";INSERT INTO CashierRight VALUES ('1', 'AA', '" & r & "')")))
        ' The reader is the folder DEVICE/PRINTER1/IN. CreateDirectory does nothing if that folder
        ' already exists.
        Dim reader As String = m_Root.Combine("DEVICE", "PRINTER1", "IN")
        Directory.CreateDirectory(reader)
        ' The card file gives the card number first, then the chip as key=value lines matching
        ' P1's chip type 1 and id A1, the chip P1 is held on.
        File.WriteAllLines(Path.Combine(reader, "CARD.TXT"), {"1001", "ChipType=1", "ChipId=A1"})
    End Sub

    ''' <summary>The view of the card, answered by checking its permissions and pressing a button.</summary>
    Private Shared Function Choosing(ByVal button As String, ByVal ParamArray permissions() As String) As Action(Of Form)
        ' The returned handler sets every item's check to whether its text is listed, so unlisted
        ' permissions end unchecked and an empty list unchecks them all. Single fails the test
        ' unless the view has exactly one ListView and exactly one button with the given text.
        Return Sub(view)
                   For Each item As ListViewItem In AllControls(view).OfType(Of ListView)().Single().Items
                       item.Checked = permissions.Contains(item.Text)
                   Next
                   AllControls(view).OfType(Of Button)().Single(Function(b) b.Text = button).PerformClick()
               End Sub
    End Function

    ''' <summary>
    ''' Each sale line is read as operation type, ticket, units, price and control ticket number.
    ''' Lines with an empty ticket code are left out, and the tests expect a single row.
    ''' </summary>
    Private Const LineOfTheCard As String = "SELECT OperationType || ' ' || TicketCode || ' ' || NumberOfUnit || ' ' || TicketPrice || ' ' || NumControlTicket FROM SOperation WHERE TicketCode <> ''"

    <Fact>
    Public Sub APermissionOfTheCardIsRefundedForItsUnitsLeftAsANegativeLine()
        ' SSRefund lets AA refund. ViewTicket reads the card, the view checks Day pass and presses
        ' Refund, then the refund form is confirmed.
        Gates("SSRefund")
        OnTheSaleScreen(Sub(sale) sale.TapeProcess("ViewTicket"),
                        Choosing("Refund", "Day pass"), Sub(refund) DirectCast(refund, frmSDRefund).cmdOK.PerformClick())
        ' RFD for 3 units at 15.00 each: the line carries -3 units and -45.0, with type 0 and no
        ' control number.
        Assert.Equal("0 RFD -3 -45.0 0", m_Root.Scalar(m_Session, LineOfTheCard))
    End Sub

    <Fact>
    Public Sub APermissionOfTheCardIsReloadedWithATicketTheGatesOfferForIt()
        ' No cashier right is inserted, and the reload is still reached.
        Gates()
        ' DAY is reloaded with RLD, unlimited passages for 30.00.
        m_Root.Execute("DB/GSDControl.MDB", "INSERT INTO ReloadTicket VALUES ('1', '1', 'DAY', '1', 'PUB', '', '', '1', 'RLD', 1)")
        ' RLD needs both a ticket row and a PUB price. The line then carries the 30.00 of that
        ' price with zero units.
        m_Root.Execute("DB/GData.MDB", "INSERT INTO Ticket (CompanyCode, Code, MinUnit, MaxUnit, Label, TaxCode, PriceMode, Printable) VALUES ('1', 'RLD', 1, 1, 'Reload', 'T1', 7, 0);" &
            "INSERT INTO Price VALUES ('1', 'PUB', '1', 'RLD', 1, 0, '1', 0, 'SEASON', 'ALL', '1', 'EUR', 30, NULL)")
        OnTheSaleScreen(Sub(sale) sale.TapeProcess("ViewTicket"),
                        Choosing("Reload", "Day pass"), Sub(reload) DirectCast(reload, frmSDReload).cmdOK.PerformClick())
        Assert.Equal("0 RLD 0 30.0 0", m_Root.Scalar(m_Session, LineOfTheCard))
    End Sub

    <Fact>
    Public Sub APermissionOfTheCardIsCancelledUnderItsTicketNumberAndTheLineNamesIt()
        Gates("SSCancelByCard")
        ' With control ticket numbers on, the cancel line ends with P1's number 7 instead of 0.
        m_Root.Execute("DB/GData.MDB", "UPDATE Config SET UseControlTicketNumber = 1")
        ' Through the menu, the reader chosen in the list.
        OnTheSaleScreen(Sub(sale) sale.mnuViewSupport.PerformClick(),
                        Sub(list)
                            ' The first support in the list is taken; Gates bound TKT to this
                            ' station.
                            DirectCast(list, frmGetSupport).lstSupports.SelectedIndex = 0
                            ' The handlers answer the forms in the order they open: the support
                            ' list, the card view, the cancel form, then one last form closed by
                            ' CloseBox.
                            DirectCast(list, frmGetSupport).cmdAction.PerformClick()
                        End Sub, Choosing("Cancel permissions", "Day pass"), Sub(cancel) DirectCast(cancel, frmSDCancel).cmdOK.PerformClick(), CloseBox)
        ' P1's ticket DAY at its 45.0 price with zero units, ending with the control number 7.
        Assert.Equal("8 DAY 0 45.0 7", m_Root.Scalar(m_Session, LineOfTheCard))
        ' Both more-info rows are joined with a space: first the permission id P1, then the chip
        ' written as type-id, 1-A1.
        Assert.Equal("P1 1-A1", m_Root.Scalar(m_Session, "SELECT group_concat(Info, ' ') FROM SSaleMoreInfo WHERE Code IN ('UPID', 'CTNUM')"))
    End Sub

    ''' <summary>Keycards KEY, fed to printer 1 by its external token zone.</summary>
    Private Sub Keycards()
        ' The PrintSupport row points KEY at local printer 1 of STATION1. That is the printer
        ' whose IN folder holds the card reader of Gates.
        m_Root.Execute("DB/GData.MDB", "INSERT INTO Support (CompanyCode, Code, Label, Duplicate) VALUES ('1', 'KEY', 'Keycard', 0);" &
            "INSERT INTO PrintSupport (LockKey, Support_CompanyCode, Support_Code, SupportType, LocalPrinterCode, PaperSource) VALUES ('STATION1', '1', 'KEY', 2, 1, 3)")
    End Sub

    ''' <summary>The medium for recycling, answered with the keycards.</summary>
    Private Shared ReadOnly TheKeycards As Action(Of Form) = Sub(media)
                                                                Dim list As ListBox = DirectCast(media, frmSupport).lstSupport
                                                                ' Items are matched by their displayed text through
                                                                ' GetItemText. If none starts with Keycard,
                                                                ' FindIndex gives -1, which clears the selection
                                                                ' before OK is pressed.
                                                                list.SelectedIndex = list.Items.Cast(Of Object).ToList().FindIndex(Function(item) list.GetItemText(item).StartsWith("Keycard"))
                                                                DirectCast(media, frmSupport).cmdOK.PerformClick()
                                                            End Sub

    <Fact>
    Public Sub TheCardViewedIsRecycledByTheKeycardPrinterThroughThePrintTaskAndItsSerialNumberLogged()
        ' SSEraseRecycle lets AA recycle.
        Gates("SSEraseRecycle")
        Keycards()
        Dim messages As New List(Of String)
        ' The print task runs as a separate process. Kill in Finally stops it even when a screen
        ' handler throws, so it does not outlive the test.
        Dim task As Process = StartPrintTask()
        Try
            ' Choosing with no permission unchecks every item and presses Recycle card. The medium
            ' is then answered with the keycards, and the one message is recorded.
            OnTheSaleScreen(Sub(sale) sale.TapeProcess("ViewTicket"), Choosing("Recycle card"), TheKeycards, Noting(messages))
        Finally
            task.Kill()
        End Try
        ' Exactly one message is shown during the recycle: the one FindMessage(45, 17) gives.
        Assert.Equal({GGlobal.MMessage.FindMessage(45, 17)}, messages)
        ' Serial number 1001 comes from the first line of CARD.TXT. A second logged row would show
        ' as 1001,1001.
        Assert.Equal("1001", m_Root.Scalar(m_Session, "SELECT group_concat(SerialNumber) FROM SRecycledKeycard"))
        ' The recycled card is written to the RECYCLED folder under its number.
        Assert.True(File.Exists(m_Root.Combine("DEVICE", "PRINTER1", "RECYCLED", "1001.TXT")))
    End Sub

    <Fact>
    Public Sub TheKeycardInThePrinterIsRecycledFromTheSupportMenuAndThePermissionsChosenOnACardWithoutLoggingIt()
        Gates("SSEraseRecycle")
        Keycards()
        Dim messages As New List(Of String)
        Dim task As Process = StartPrintTask()
        Try
            ' The forms are answered in order: the card view with Day pass checked for Recycle
            ' permissions, the medium, the first message, the support list with its first entry,
            ' the second message, then three closes.
            OnTheSaleScreen(Sub(sale)
                                sale.TapeProcess("ViewTicket")
                                ' The card stays in the reader.
                                Assert.True(File.Exists(m_Root.Combine("DEVICE", "PRINTER1", "IN", "CARD.TXT")))
                                ' ViewTicket has already read the card. The support-menu recycle
                                ' then works on the same card file left in the reader.
                                sale.mnuRecycleSupport.PerformClick()
                            End Sub, Choosing("Recycle permissions", "Day pass"), TheKeycards, Noting(messages),
                            Sub(list)
                                DirectCast(list, frmGetSupport).lstSupports.SelectedIndex = 0
                                DirectCast(list, frmGetSupport).cmdAction.PerformClick()
                            End Sub, Noting(messages), CloseBox, CloseBox, CloseBox) ' a message more fails the test rather than leave the list open
        Finally
            task.Kill()
        End Try
        ' The second message is FindMessage(45, 5) followed by a space and 1.
        Assert.Equal({GGlobal.MMessage.FindMessage(45, 17), GGlobal.MMessage.FindMessage(45, 5) & " 1"}, messages)
        ' Only one row with 1001 is logged, so the support-menu recycle adds none.
        Assert.Equal("1001", m_Root.Scalar(m_Session, "SELECT group_concat(SerialNumber) FROM SRecycledKeycard"))
    End Sub

    ''' <summary>Another permission on the card, labelled by its id, as P1 but for the SQL changes given.</summary>
    Private Sub AnotherPermission(ByVal id As String, ByVal changes As String)
        ' The copy goes through the temporary table t, so P1 itself is untouched. The id doubles
        ' as the label, so Choosing checks the new permission by its id. changes is spliced into
        ' the SET list and must be valid SQL assignments, e.g. "RemainingCredit = 0".
        m_Root.Execute("DB/GSDControl.MDB", "CREATE TEMP TABLE t AS SELECT * FROM Permission WHERE Id = 'P1'; UPDATE t SET Id = '" & id & "', Label = '" & id & "', " & changes & "; INSERT INTO Permission SELECT * FROM t")
    End Sub

    ''' <summary>An input box answered with a text.</summary>
    Private Shared Function Typing(ByVal text As String) As Action(Of Form)
        Return Sub(box)
                   ' Single fails the test unless the box has exactly one TextBox. The answer is
                   ' confirmed through the form's AcceptButton.
                   AllControls(box).OfType(Of TextBox)().Single().Text = text
                   box.AcceptButton.PerformClick()
               End Sub
    End Function

    <Fact>
    Public Sub APermissionUsedUpOrWithoutRefundTicketIsNotRefunded()
        Gates("SSRefund")
        ' P2 is P1 with no unit left, so there is nothing to refund.
        AnotherPermission("P2", "RemainingCredit = 0")
        ' WEK gets a price but, unlike DAY, no refund ticket. P3 is P1 on WEK.
        m_Root.Execute("DB/GData.MDB", "INSERT INTO Ticket (CompanyCode, Code, MinUnit, MaxUnit, Label, TaxCode, PriceMode, Printable) VALUES ('1', 'WEK', 1, 1, 'Week pass', 'T1', 0, 0);" &
            "INSERT INTO Price VALUES ('1', 'PUB', '1', 'WEK', 1, 0, '1', 0, 'SEASON', 'ALL', '1', 'EUR', 200, NULL)")
        AnotherPermission("P3", "TicketCode = 'WEK'")
        Dim refused As New List(Of String)
        ' The handler records the status text and whether OK is enabled, then cancels. It answers
        ' one refund form per checked permission, hence it is passed twice.
        Dim refusing As Action(Of Form) = Sub(form)
                                              Dim refund As frmSDRefund = DirectCast(form, frmSDRefund)
                                              refused.Add(refund.lblStatus.Text & " " & refund.cmdOK.Enabled)
                                              refund.cmdCancel.PerformClick()
                                          End Sub
        OnTheSaleScreen(Sub(sale) sale.TapeProcess("ViewTicket"), Choosing("Refund", "P2", "P3"), refusing, refusing)
        ' P2's refusal comes before P3's, and both have OK disabled.
        Assert.Equal({GGlobal.MMessage.FindMessage(75, 12) & " False", GGlobal.MMessage.FindMessage(75, 14) & " False"}, refused)
        ' No sale line was made for either permission.
        Assert.Equal(0L, m_Root.Scalar(m_Session, "SELECT COUNT(*) FROM SOperation WHERE TicketCode <> ''"))
    End Sub

    <Fact>
    Public Sub AReaderWithoutThePermissionInterfaceReadsNoCard()
        Gates()
        Dim messages As New List(Of String)
        OnTheSaleScreen(Sub(sale)
                            ' The driver of the reader is of another kind.
                            UpgradeSupport.GDeviceGDevGlobal_definst.GDev.Readers.Single().ReaderDriver = New Object()
                            sale.TapeProcess("ViewTicket")
                        End Sub, Noting(messages))
        ' The only form after ViewTicket is the message FindMessage(45, 12).
        Assert.Equal({GGlobal.MMessage.FindMessage(45, 12)}, messages)
    End Sub

    <Fact>
    Public Sub AKeycardIsBlockedFromTheAutomaticControlMenuShownByTheCompanysOption()
        ' SSBlockUnblock lets AA block keycards.
        Gates("SSBlockUnblock")
        OnTheSaleScreen(Sub(sale)
                            ' The menu stays hidden without the company's option SControlData; the till starts behind it.
                            Assert.False(sale.mnuAutoControl.Visible)
                            ' Showing the menu by hand stands in for the company's option before
                            ' its item is clicked.
                            sale.mnuAutoControl.Visible = True
                            ' The forms are answered in order: the block choice, the chip typed as
                            ' type-id, the reason, then a final close.
                            sale.mnuBlockKeycard.PerformClick()
                        End Sub, Sub(blocked) AllControls(blocked).OfType(Of Button)().Single(Function(b) b.Text = "Block").PerformClick(),
                        Typing("1-A1"), Typing("Lost"), CloseBox)
        ' The chip 1-A1 is stored split into chip type 1 and id A1, together with the reason
        ' typed.
        Assert.Equal("1 A1 Lost", m_Root.Scalar("DB/GSDControl.MDB", "SELECT ChipType || ' ' || ChipId || ' ' || Reason FROM BlockedDataCarrier"))
    End Sub

    <Fact>
    Public Sub BlockingAKeycardSaysSoWhenTheAccessControlServerDoesNotAnswer()
        Gates("SSBlockUnblock")
        Dim messages As New List(Of String)
        OnTheSaleScreen(Sub(sale)
                            ' The server is set offline after the till has started, just before
                            ' blocking.
                            m_Root.Execute("DB/GSDControl.MDB", "UPDATE AccessControl SET ServerOnline = 0")
                            sale.mnuAutoControl.Visible = True
                            sale.mnuBlockKeycard.PerformClick()
                        End Sub, Noting(messages))
        ' Blocking stops at the one message FindMessage(1, 127).
        Assert.Equal({GGlobal.MMessage.FindMessage(1, 127)}, messages)
    End Sub

    <Fact>
    Public Sub TheKeycardFollowUpListsThePassagesOfTheChipAskedAndNothingWithoutAnAnswer()
        Gates()
        ' Two passages of chip A1 and one of chip B2, which the follow-up for A1 must leave out.
        m_Root.Execute("DB/GSDControl.MDB", "INSERT INTO Passage VALUES ('1', 'A1', '2026-12-01 09:00:00', 'Gate 1', 'P1'), ('1', 'A1', '2026-12-02 09:00:00', 'Gate 2', 'P1'), ('1', 'B2', '2026-12-02 10:00:00', 'Gate 3', 'P2')")
        Dim passages As String = Nothing
        ' The menu's report is refused by the company's licence (SControlData): the test begins behind it.
        Dim follow As Action = Sub() UpgradeSupport.GWGSDControlGWGSDCGlobal_definst.GWGSDC.ShowReport(GGlobal.UI.CompanyCode, GWGSDControl.GDeclaration.EReportControlName.EFollowKeycard)
        ' Each follow() asks for a chip. The first is answered A1, and its list is read then
        ' closed. The second is answered with nothing, and the form that follows is closed.
        Assert.Equal(3, OnTheSaleScreen(Sub(sale)
                                            follow()
                                            follow()
                                        End Sub, Typing("A1"),
                                        Sub(list)
                                            ' The Gate cell of each grid row is joined with '|' in
                                            ' the grid's order.
                                            passages = String.Join("|", AllControls(list).OfType(Of DataGridView)().Single().Rows.Cast(Of DataGridViewRow).Select(Function(r) r.Cells("Gate").Value))
                                            list.Close()
                                        End Sub, Typing(""), CloseBox))
        ' Only A1's passages are listed, the later one first.
        Assert.Equal("Gate 2|Gate 1", passages)
    End Sub

    <Fact>
    Public Sub TheRefundTakesTheClientContractCustomerAndVoucherChosenInItsSaleContext()
        ' SCRMClientManagement lets AA sell to clients, which the change of the refund's client
        ' needs.
        Gates("SSRefund", "SCRMClientManagement")
        ' HC takes one voucher per sale.
        m_Root.Execute("DB/GData.MDB", "INSERT INTO ContractCustomer (CompanyCode, Code, Name, CashDeskPayment, NumberOfVoucher, OrderEntry, ContractType) VALUES ('1', 'HC', 'Hotel', 1, 1, 0, 0)")
        m_Root.Execute("DB/GGCLient.MDB", "INSERT INTO Client (CompanyCode, Code, Name, SurName, Valid, NPAI) VALUES ('1', '010000001', 'Jean', 'Dupont', 1, 0)")
        Dim withoutVoucher As Boolean = True
        ' The forms are answered in order: the card view, the refund form to change its client,
        ' the client search, then the refund form again for the contract customer and voucher.
        OnTheSaleScreen(Sub(sale) sale.TapeProcess("ViewTicket"), Choosing("Refund", "Day pass"),
                        Sub(form) DirectCast(form, frmSDRefund).cmdChangeB2C.PerformClick(), ChoosingClient("Dupont"),
                        Sub(form)
                            Dim refund As frmSDRefund = DirectCast(form, frmSDRefund)
                            refund.GComboB2B.BoundText = "HC"
                            ' The hotel's voucher is asked before the refund.
                            withoutVoucher = refund.cmdOK.Enabled
                            refund.txtVoucher.Text = "V1"
                            refund.cmdOK.PerformClick()
                        End Sub)
        Assert.False(withoutVoucher)
        ' The line takes -45.0 (3 × 15.00 of RFD), the client and contract customer chosen, the
        ' voucher V1 and P1's price group PUB.
        Assert.Equal("RFD -45.0 010000001 HC V1 PUB", m_Root.Scalar(m_Session, "SELECT TicketCode || ' ' || TicketPrice || ' ' || ClientCode || ' ' || ContractCustomerCode || ' ' || Voucher || ' ' || PriceGroupCode FROM SOperation WHERE TicketCode <> ''"))
    End Sub

    <Fact>
    Public Sub ACancelIsRefusedWhenTheContextOfItsPermissionIsNotAllowedHere()
        Gates("SSCancelByCard")
        ' Contract customer XX belongs to company 2, and HC to the sale calendar CAL; each is used
        ' by one permission below.
        m_Root.Execute("DB/GData.MDB", "UPDATE Config SET UseControlTicketNumber = 1;" &
            "INSERT INTO ContractCustomer (CompanyCode, Code, Name, CashDeskPayment, NumberOfVoucher, OrderEntry, ContractType, SaleCalendar_Code) VALUES ('1', 'HC', 'Hotel', 1, 0, 0, 0, 'CAL'), ('2', 'XX', 'Other', 1, 0, 0, 0, '')")
        m_Root.Execute("DB/GGCLient.MDB", "INSERT INTO Client (CompanyCode, Code, Name, SurName, Valid, NPAI) VALUES ('1', '010000001', 'Jean', 'Dupont', 1, 0)")
        ' Sold to a contract customer of another company, to the hotel (its sale calendar closed), in a price group
        ' not offered here, and to a client, which AA may not sell to.
        AnotherPermission("P2", "B2BCustomerCompanyCode = '2', B2BCustomerCode = 'XX'")
        AnotherPermission("P3", "B2BCustomerCompanyCode = '1', B2BCustomerCode = 'HC'")
        AnotherPermission("P4", "PriceGroupCode = 'OLD'")
        AnotherPermission("P5", "B2CCustomerCompanyCode = '1', B2CCustomerCode = '010000001'")
        Dim refused As New List(Of String)
        ' Each cancel form is answered as in the refund test: status, OK state, then cancel. This
        ' happens once for each of the four permissions.
        Dim refusing As Action(Of Form) = Sub(form)
                                              Dim cancel As frmSDCancel = DirectCast(form, frmSDCancel)
                                              refused.Add(cancel.lblStatus.Text & " " & cancel.cmdOK.Enabled)
                                              cancel.cmdCancel.PerformClick()
                                          End Sub
        OnTheSaleScreen(Sub(sale)
                            ' OLD is added only once the screen is up, before the card is read.
                            m_Root.Execute("DB/GData.MDB", "INSERT INTO PriceGroup VALUES ('1', 'OLD', 'Old', 0, 1, 0, '', '', '1', 'SEASON')")
                            sale.TapeProcess("ViewTicket")
                        End Sub, Choosing("Cancel permissions", "P2", "P3", "P4", "P5"), refusing, refusing, refusing, refusing)
        ' The refusals come in the order P2 to P5, each with OK disabled.
        Assert.Equal({GSDManageForm.FindMsg(GSDManageForm.MsgEnum.ErrB2BNotAllowedForCashDeskModel), GGlobal.MMessage.FindMessage(12, 44),
                      GSDManageForm.FindMsg(GSDManageForm.MsgEnum.EInvalidLockedPriceGroup), GSDManageForm.FindMsg(GSDManageForm.MsgEnum.ErrB2CNotAllowedForCashier)}.Select(Function(m) m & " False"), refused)
    End Sub

    <Fact>
    Public Sub AFreeTimePermissionOfAnIssuerTheGatesDoNotKnowIsShownInTheCardView()
        Gates("SSFreeTimeSpecialOp", "SCRMClientManagement")
        ' The card carries a free-time line from issuer 2, which is not among the gates'
        ' companies; Gates inserts only 1.
        File.AppendAllLines(m_Root.Combine("DEVICE", "PRINTER1", "IN", "CARD.TXT"), {"FreeTime=IssuerControlId=2;Label=Free time;TicketCompanyCode=1;TicketCode=DAY;TicketUsage=1"})
        Dim shown As String = Nothing
        OnTheSaleScreen(Sub(sale)
                            ' With SSFreeTimeSpecialOp and SCRMClientManagement given, free time
                            ' is allowed before the card is read.
                            Assert.True(GGlobal.SMFreeTime.IsFreeTimeAllowed)
                            sale.TapeProcess("ViewTicket")
                        End Sub, Sub(view)
                                     ' The view's items are read by text in list order, then the
                                     ' view is closed.
                                     shown = String.Join("|", AllControls(view).OfType(Of ListView)().Single().Items.Cast(Of ListViewItem).Select(Function(item) item.Text))
                                     view.Close()
                                 End Sub)
        ' The free-time permission is listed before P1.
        Assert.Equal("Free time|Day pass", shown)
    End Sub

    <Fact>
    Public Sub ACancelIsRefusedForAClientLinkedToAnotherContractCustomerThanTheOneTheModelLocks()
        Gates("SSCancelByCard", "SCRMClientManagement")
        ' The model locks the sale's contract customer. HC and HD are two contract customers of
        ' company 1.
        m_Root.Execute("DB/GData.MDB", "UPDATE Config SET UseControlTicketNumber = 1; UPDATE CashDeskModel SET LockContractCustomer = 1;" &
            "INSERT INTO ContractCustomer (CompanyCode, Code, Name, CashDeskPayment, NumberOfVoucher, OrderEntry, ContractType) VALUES ('1', 'HC', 'Hotel', 1, 0, 0, 0), ('1', 'HD', 'Hostel', 1, 0, 0, 0)")
        ' The client is linked to HD, not to the HC the sale will lock.
        m_Root.Execute("DB/GGCLient.MDB", "INSERT INTO Client (CompanyCode, Code, Name, SurName, Valid, NPAI, ContractCustomer_CompanyCode, ContractCustomer_Code) VALUES ('1', '010000002', 'Anne', 'Martin', 1, 0, '1', 'HD')")
        AnotherPermission("P2", "B2CCustomerCompanyCode = '1', B2CCustomerCode = '010000002'")
        Dim refused As String = Nothing
        OnTheSaleScreen(Sub(sale)
                            ' The sale's contract customer is set to HC before the card is read.
                            sale.GComboContractCustomer.BoundText = "HC"
                            sale.TapeProcess("ViewTicket")
                        End Sub, Choosing("Cancel permissions", "P2"), Sub(form)
                                                                         Dim cancel As frmSDCancel = DirectCast(form, frmSDCancel)
                                                                         refused = cancel.lblStatus.Text & " " & cancel.cmdOK.Enabled
                                                                         cancel.cmdCancel.PerformClick()
                                                                     End Sub)
        ' There is one refusal, about the client's link to another contract customer, with OK
        ' disabled.
        Assert.Equal(GSDManageForm.FindMsg(GSDManageForm.MsgEnum.ECannotSelectB2CBecauseOfLinkedB2B) & " False", refused)
    End Sub

    <Fact>
    Public Sub AClientLinkedToAnotherContractCustomerThanTheOneTheModelLocksIsRefusedInTheRefund()
        ' The model locks the hotel of the sale; the hostel's client chosen in the refund is refused.
        Gates("SSRefund", "SCRMClientManagement")
        m_Root.Execute("DB/GData.MDB", "UPDATE CashDeskModel SET LockContractCustomer = 1;" &
            "INSERT INTO ContractCustomer (CompanyCode, Code, Name, CashDeskPayment, NumberOfVoucher, OrderEntry, ContractType) VALUES ('1', 'HC', 'Hotel', 1, 0, 0, 0), ('1', 'HD', 'Hostel', 1, 0, 0, 0)")
        m_Root.Execute("DB/GGCLient.MDB", "INSERT INTO Client (CompanyCode, Code, Name, SurName, Valid, NPAI, ContractCustomer_CompanyCode, ContractCustomer_Code) VALUES ('1', '010000002', 'Anne', 'Martin', 1, 0, '1', 'HD')")
        OnTheSaleScreen(Sub(sale)
                            sale.GComboContractCustomer.BoundText = "HC"
                            sale.TapeProcess("ViewTicket")
                        End Sub, Choosing("Refund", "Day pass"),
                        Sub(form) DirectCast(form, frmSDRefund).cmdChangeB2C.PerformClick(), ChoosingClient("Martin"),
                        CloseBox, Sub(form) DirectCast(form, frmSDRefund).cmdOK.PerformClick())
        ' The refund line is found on a client other than the refused one, and it keeps the locked
        ' HC.
        Assert.Equal("HC", m_Root.Scalar(m_Session, "SELECT ContractCustomerCode FROM SOperation WHERE TicketCode <> '' AND ClientCode <> '010000002'"))
    End Sub
End Class
