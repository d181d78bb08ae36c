' Handles the closing of the sale form, the later release of devices and state, the loading of
' localized texts, and the events of the company, contract customer, price group, ticket and
' operation combos plus a few menus. The Closing handler decides through Ret and eventArgs.Cancel
' whether the form may close, and in stop mode it runs the cash desk stop. StopCashdeskMode then
' tells the Closed handler whether to show the stop message. The combo handlers write into the
' shared GGlobal.SOperation and call SetEnabledTape, which enables tape buttons according to the
' current operation type. Flags such as FirstTime, EscapeKey, OldTicketCompanyCode and
' bComboTicketHandleChange decide whether a change event acts at all.
Option Strict Off
Option Explicit On

Imports GSale.GDeclaration
Imports GUI.GDeclaration
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6

Partial Friend Class frmSale
    Inherits System.Windows.Forms.Form

    '------------------------------------------------------------------------------------------------------------------
    '   PROCEDURES RELATIONS WITH COMBOMENU
    '------------------------------------------------------------------------------------------------------------------
    Private Sub frmSale_Closing(ByVal eventSender As System.Object, ByVal eventArgs As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        ' Filled by FindLastOperation with the last stored operation, which decides whether
        ' closing may go on.
        Dim SO As New GSale.GSOperation
        ' Holds the answer of the message boxes and starts at 0. At OkEnd only the value 7, the
        ' vbNo answer, cancels the close, so any other answer lets the form close.
        Dim Ret As Short

        ' The stop date starts as Now and is handed to frmStopCashDesk through its d field. It is
        ' then used for the confirmation text and the StopCashDesk call.
        Dim CloseD As New GBasic.GBDate

        Dim CloseCash As New GBasic.GBBoolean
        Dim Amt As New GBasic.GBDouble

        Dim Client As New GData.GCashier
        Dim Str As New GBasic.GBString
        Dim AmtLost As New GBasic.GBDouble

        ' Dongle unload and performance mode skip every check, and Ret stays 0, so the close goes
        ' straight to hiding the calculator.
        If bUnloadBecauseDongle Or bTestPerformanceMode Then GoTo OkEnd

        CloseD.Value = Now
        CloseCash.Value = False
        Amt.Value = 0
        Str.Value = ""

        ' With no last operation found, the handler returns without cancelling, so the form closes
        ' without the steps after OkEnd.
        If (GSaleGSLGlobal_definst.GSL.FindLastOperation(SO) = False) Then Exit Sub

        ' Closing is refused while the last operation is not a cash desk stop and has no order
        ' code. For example, a last ticket sale with an empty order code keeps the form open. VB
        ' And evaluates both sides here.
        If SO.OperationType <> GSale.GDeclaration.EOperation.EOStopCashDesk And SO.OrderCode.Value = "" Then
            eventArgs.Cancel = True
            Return
        End If

        ' A normal close asks the order entry question, and a 7 answer cancels at OkEnd.
        If (StopCashdeskMode = False) Then
            Ret = GUI.GMessageBox.Display(GUI.GDeclaration.ETypeMessageBox.OrderEntry)
        Else
            GGlobal.ShowPaperConso(True)

            Dim frmAObject As New frmStopCashDesk
            frmAObject.d = CloseD

            frmAObject.ShowDialog()

            ' When the dialog's cal flag is False, the user is asked to confirm the stop for
            ' CloseD. Otherwise the else branch clears stop mode and forces a cancel.
            If frmAObject.cal = False Then
                Ret = GUI.GMessageBox.Question(GGlobal.MMessage.FindMessage(12, 30) & " " & CloseD.DateFormatString & " ?", GGlobal.MMessage.FindMessage(12, 29), MsgBoxStyle.OkOnly)

                If Ret = vbYes Then
                    Me.Refresh()
                    Me.Cursor = Windows.Forms.Cursors.WaitCursor

                    ' The timer is stopped and the sale data emptied before the stop, so no tick
                    ' runs on data that StopCashDesk is about to change.
                    tmrSale.Enabled = False
                    RefreshEmptyDataBaseSale()

                    GGlobal.MGUISale.ResetCrystalObjects()

                    ' Objects dropped by the two calls above are collected and finalized before
                    ' StopCashDesk runs.
                    GC.Collect()
                    GC.WaitForPendingFinalizers()

                    ' On failure the sale data is reloaded and an error text is built from the
                    ' class, method, message, info and system fields of GSL.Error, one per line.
                    ' Clearing stop mode keeps the Closed handler from showing the stop message.
                    If (GSaleGSLGlobal_definst.GSL.StopCashDesk(CloseD, True) = False) Then

                        '-b-TS-870-tr
                        RefreshDatabaseSale(Nothing)
                        '-e-TS-870-tr

                        Dim ErrorStr As String
                        With GSaleGSLGlobal_definst.GSL.Error
                            ErrorStr = GGlobal.MMessage.FindMessage(12, 32) & vbCrLf & .Class & " - " & .Method & vbCrLf & .message.Message & vbCrLf & .Info & vbCrLf & .System
                        End With

                        ' The value returned by Exclamation then decides the close at OkEnd, like
                        ' the other answers.
                        Ret = GUI.GMessageBox.Exclamation(ErrorStr, GGlobal.MMessage.FindMessage(12, 29))

                        StopCashdeskMode = False
                    Else

                        ' On success the state controls and sale data are refreshed before the
                        ' cash state is disconnected. StopCashdeskMode stays True, so the Closed
                        ' handler reports the stop.
                        UpdateSCashStateControl()

                        RefreshEmptyDataBaseSale()
                        GSaleGSLGlobal_definst.GSL.DisconnectSCashState()
                        If UI.CashDesk.AutoSendShift = True Then
                            ' Only bit 2 of the authorization mask matters. For example, an
                            ' authorization of 6 gives 6 And 2 = 2 and the shift is sent, while 5
                            ' gives 0 and nothing is sent.
                            If (UI.CashDesk.GetAuthorization() And 2) <> 0 Then
                                Dim Exe As String
                                ' The command line holds the transmission program path followed by
                                ' the company code, the send order, and the accounting date joined
                                ' to the cash state file name.
                                Exe = GBasic.GGBasic.GetExePath() & "\GuiTransmission Company:" & UI.CompanyCode.Value & " ShowError Auto:#CASH,Send,Network," & GSaleGSLGlobal_definst.GSL.SCashState.AccountingDate.DateFormatStringRevDB & "-" & GSaleGSLGlobal_definst.GSL.SCashState.GetFileNameWithOutPath()
                                ' Left drops the last four characters of the whole command, and
                                ' these come from the end of the file name part. The program is
                                ' started minimized and Shell does not wait for it.
                                Shell(Strings.Left(Exe, Len(Exe) - 4), AppWinStyle.MinimizedFocus, False)
                            End If
                        End If

                    End If
                Else
                    ' The user declined the stop, so stop mode is cleared, and only a 7 answer in
                    ' Ret cancels the close.
                    StopCashdeskMode = False
                End If
            Else
                ' Forcing Ret to 7 cancels the close, so the form stays open after the stop dialog
                ' returns with cal set.
                StopCashdeskMode = False
                Ret = 7
            End If
        End If
OkEnd:
        ' This is the single place where the close is refused after the questions; every path that
        ' did not set Ret to 7 continues below.
        If Ret = 7 Then
            eventArgs.Cancel = True
            Exit Sub
        End If

        ' The calculator is hidden and the cursor restored, because the stop path may have left it
        ' as a wait cursor.
        GUI.GCalculate.Hide()

        Me.Cursor = System.Windows.Forms.Cursors.Default
    End Sub

    ''' <summary>
    ''' Runs after the close was accepted. It hides the form first, then releases the timer, devices
    ''' and database state, and disconnects the cash desk last.
    ''' </summary>
    Private Sub frmSale_Closed(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Me.Closed

        Me.Hide()

        ' The timer is stopped so no sale tick runs while the form tears down.
        tmrSale.Enabled = False

        ' Printing, display and readers are released only in sale mode, where they are started. The printing task
        ' is stopped only when NoCare is False.
        If UI.CurrentMode = GDeclaration.EUISaleMode.EUISMSale Then
            If UI.NoCare = False Then GDevice.GTskPrinting.StopTskPrinting(False)
            SMDisplay.Dispose()
            GDriverFactory.GReaderFactory.DisposeReaders()
        End If

        If StopCashdeskMode = True Then
            ' Str puts a leading space before a positive number, and Trim removes it before the
            ' position number is appended to the title.
            MsgBox(GGlobal.MMessage.FindMessage(12, 31), MsgBoxStyle.Information, GGlobal.MMessage.FindMessage(12, 29) & " " & Trim(Str(GSaleGSLGlobal_definst.GSL.SCashState.PositionNumber)))
        End If

        ' In adjustment mode the cash state is updated from the adjustment before the database
        ' lock is released.
        If UI.CurrentMode = GDeclaration.EUISaleMode.EUISMadj Then
            UpdateCashStateWithAdjustement()

            GSaleGSLGlobal_definst.GSL.UnLockDatabase()
        End If

        ' The cash desk is disconnected in every mode, after all the mode-specific cleanup above.
        UI.CashDesk.Disconnect(1)
    End Sub

    ''' <summary>
    ''' Gives frame Index the same position and size as frame 0, so the operation frames stack over
    ''' one area. An Index of 0 changes nothing.
    ''' </summary>
    Private Sub AjustSize(ByVal Index As Short)
        fraOperation(Index).Top = fraOperation(0).Top
        fraOperation(Index).Left = fraOperation(0).Left
        fraOperation(Index).Height = fraOperation(0).Height
        fraOperation(Index).Width = fraOperation(0).Width
    End Sub

    ''' <summary>
    ''' Sets every menu, label, button, frame and grid caption from message group 1 by number. Some
    ''' numbers are shared, for example 31 for both amount labels and 65 for both currency frames.
    ''' </summary>
    Private Sub LoadMessage()

        mnuCashDesk.Text = GGlobal.MMessage.FindMessage(1, 0)
        mnuSearchPayment.Text = GGlobal.MMessage.FindMessage(1, 99)
        mnuCashDeskExit.Text = GGlobal.MMessage.FindMessage(1, 1)
        mnuCashDeskStop.Text = GGlobal.MMessage.FindMessage(1, 14)
        mnuCashDeskControl.Text = GGlobal.MMessage.FindMessage(1, 98)
        mnuCashDeskConfig.Text = GGlobal.MMessage.FindMessage(1, 16)
        mnuAutoPrint.Text = GGlobal.MMessage.FindMessage(1, 115)
        mnuReport.Text = GGlobal.MMessage.FindMessage(1, 17)
        mnuReportPosition.Text = GGlobal.MMessage.FindMessage(1, 18)
        mnuReportSaleBook.Text = GGlobal.MMessage.FindMessage(1, 19)
        mnuReportTermBook.Text = GGlobal.MMessage.FindMessage(1, 20)
        mnuReportCancelBook.Text = GGlobal.MMessage.FindMessage(1, 21)
        mnuReportFreeBook.Text = GGlobal.MMessage.FindMessage(1, 22)
        mnuReportFreeBookDetailed.Text = GGlobal.MMessage.FindMessage(1, 46)
        mnuReportListPayment.Text = GGlobal.MMessage.FindMessage(1, 23)
        mnuReportHistoryBook.Text = GGlobal.MMessage.FindMessage(1, 49)
        mnuReportListTerm.Text = GGlobal.MMessage.FindMessage(1, 83)
        mnuReportBalance.Text = GGlobal.MMessage.FindMessage(1, 84)
        mnuReportStockPrinted.Text = GGlobal.MMessage.FindMessage(1, 106)
        mnuReportStockSendCashDesk.Text = GGlobal.MMessage.FindMessage(1, 104)
        mnuReportStockSendCashState.Text = GGlobal.MMessage.FindMessage(1, 105)
        mnuEvidence.Text = GGlobal.MMessage.FindMessage(1, 51)
        mnuEvidenceReceipt.Text = GGlobal.MMessage.FindMessage(1, 52)
        mnuEvidenceDeliveryForm.Text = GGlobal.MMessage.FindMessage(1, 53)
        mnuDuplicate.Text = GGlobal.MMessage.FindMessage(1, 131)
        mnuSearch.Text = GGlobal.MMessage.FindMessage(1, 68)
        mnuSearchNumTicket.Text = GGlobal.MMessage.FindMessage(1, 69)
        mnuSearchMoreInfo.Text = GGlobal.MMessage.FindMessage(1, 70)
        mnuSearchContractCustomer.Text = GGlobal.MMessage.FindMessage(1, 71)
        mnuSearchClient.Text = GGlobal.MMessage.FindMessage(1, 112)
        mnuSearchTransaction.Text = GGlobal.MMessage.FindMessage(1, 114)
        mnuSearchVoucher.Text = GGlobal.MMessage.FindMessage(1, 72)

        mnuHelp.Text = GGlobal.MMessage.FindMessage(1, 24)
        mnuHelpDoc.Text = GGlobal.MMessage.FindMessage(1, 79)
        mnuReportRecycledKeycard.Text = GGlobal.MMessage.FindMessage(1, 122)

        lblCompany.Text = GGlobal.MMessage.FindMessage(1, 25)
        lblContractCustomer.Text = GGlobal.MMessage.FindMessage(1, 26)
        lblPriceGroup.Text = GGlobal.MMessage.FindMessage(1, 27)
        lblQuantity.Text = GGlobal.MMessage.FindMessage(1, 28)
        lblTicket.Text = GGlobal.MMessage.FindMessage(1, 29)
        lblValidityDate.Text = GGlobal.MMessage.FindMessage(1, 30)
        lblStartValidityDate.Text = GGlobal.MMessage.FindMessage(1, 54)
        lblStartEnd.Text = GGlobal.MMessage.FindMessage(1, 55)
        fraPU.Text = GGlobal.MMessage.FindMessage(1, 45)
        lblVoucher.Text = GGlobal.MMessage.FindMessage(1, 32)
        cmdAdd.Text = GGlobal.MMessage.FindMessage(1, 34)
        cmdModify.Text = GGlobal.MMessage.FindMessage(1, 35)
        cmdDelete.Text = GGlobal.MMessage.FindMessage(1, 36)
        lblPaymentType.Text = GGlobal.MMessage.FindMessage(1, 39)
        lblAmountType.Text = GGlobal.MMessage.FindMessage(1, 31)
        lblRepaymentType.Text = GGlobal.MMessage.FindMessage(1, 40)
        lblAmountRType.Text = GGlobal.MMessage.FindMessage(1, 31)

        ' Grid columns 5 to 10 take messages 2 to 7 in order, while the lower columns keep their
        ' design-time captions.
        TDBGridSale.Columns(5).Caption = GGlobal.MMessage.FindMessage(1, 2)

        TDBGridSale.Columns(6).Caption = GGlobal.MMessage.FindMessage(1, 3)

        TDBGridSale.Columns(7).Caption = GGlobal.MMessage.FindMessage(1, 4)

        TDBGridSale.Columns(8).Caption = GGlobal.MMessage.FindMessage(1, 5)

        TDBGridSale.Columns(9).Caption = GGlobal.MMessage.FindMessage(1, 6)

        TDBGridSale.Columns(10).Caption = GGlobal.MMessage.FindMessage(1, 7)

        lblSupp.Text = GGlobal.MMessage.FindMessage(1, 47)
        fraCA.Text = GGlobal.MMessage.FindMessage(1, 12)
        fraAmount.Text = GGlobal.MMessage.FindMessage(1, 56)
        fraPayCurrency.Text = GGlobal.MMessage.FindMessage(1, 65)
        fraRepayCurrency.Text = GGlobal.MMessage.FindMessage(1, 65)
        mnuSupport.Text = GGlobal.MMessage.FindMessage(1, 74)
        ' The About caption follows OpenAdj, and mnuAbout_Click uses GGlobal.OpenAdj to pick the
        ' matching application.
        If OpenAdj = True Then
            mnuAbout.Text = GGlobal.MMessage.FindMessage(1, 76)
        Else
            mnuAbout.Text = GGlobal.MMessage.FindMessage(1, 75)
        End If
        fraPayed.Text = GGlobal.MMessage.FindMessage(1, 8)
        mnuViewSupport.Text = GGlobal.MMessage.FindMessage(1, 77)
        mnuRecycleSupport.Text = GGlobal.MMessage.FindMessage(1, 137)
        mnuStock.Text = GGlobal.MMessage.FindMessage(1, 78)
        mnuAppro.Text = GGlobal.MMessage.FindMessage(1, 102)
        cmdMagneticCard.Text = GGlobal.MMessage.FindMessage(1, 87)
        cmdTempoSki.Text = GGlobal.MMessage.FindMessage(1, 88)
        ' Rental takes priority over client mode. If neither is allowed, the button keeps its
        ' design-time text and image. The picture is read through a stream (the native loader
        ' takes no Windows path here); a missing file throws.
        If SMRental.IsRentalAllowed Then
            cmdFidelity.Text = GGlobal.MMessage.FindMessage(1, 100)
            cmdFidelity.Image = System.Drawing.Image.FromStream(IO.File.OpenRead(GBasicGBGlobal_definst.GB.G7Path & "\Picture\Rental.png"))
        ElseIf SMClient.IsClientAllowed Then
            cmdFidelity.Text = GGlobal.MMessage.FindMessage(1, 101)
            cmdFidelity.Image = System.Drawing.Image.FromStream(IO.File.OpenRead(GBasicGBGlobal_definst.GB.G7Path & "\Picture\B2CCustomer.png"))
        End If
        cmdFamily.Text = GGlobal.MMessage.FindMessage(1, 133)
        cmdOrder.Text = GGlobal.MMessage.FindMessage(1, 113)
        chkDeposit.Text = GGlobal.MMessage.FindMessage(1, 103)
        ' These two texts are kept in fields rather than on controls, for use when the related
        ' message is shown later.
        MessCTimeTitle = GGlobal.MMessage.FindMessage(1, 107)
        MessCTime = GGlobal.MMessage.FindMessage(1, 108)
        mnuAutoControl.Text = GGlobal.MMessage.FindMessage(1, 116)
        mnuFollowTicket.Text = GGlobal.MMessage.FindMessage(1, 117)
        mnuFollowKeycard.Text = GGlobal.MMessage.FindMessage(1, 118)
        mnuBlockTicket.Text = GGlobal.MMessage.FindMessage(1, 120)
        mnuBlockKeycard.Text = GGlobal.MMessage.FindMessage(1, 121)
        mnuBlockKeycard.Text = GGlobal.MMessage.FindMessage(1, 121)
        mnuConnectSuper.Text = GGlobal.MMessage.FindMessage(1, 129)
        mnuServers.Text = GGlobal.MMessage.FindMessage(1, 136)

    End Sub

    '------------------------------------------------------------------------------------------------------------------
    '   PROCEDURES RELATIONS WITH COMBOCOMPANY
    '------------------------------------------------------------------------------------------------------------------

    Private Sub GComboCompany_Change(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles GComboCompany.Change

        ' The company update runs only when the bound code differs from the operation's company
        ' code, or on the first pass. Selecting the same company again does nothing.
        If GGlobal.SOperation.TicketCompanyCode.Value <> GComboCompany.BoundText Or FirstTime Then
            UpdateTicketCompanyCode(GComboCompany.BoundText, False)
        End If

    End Sub

    Private Sub GComboCompany_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles GComboCompany.Enter
        ' While a combo has focus, the tape is refreshed with the payment group disabled.
        SetEnabledTape(False)
    End Sub

    ''' <summary>
    ''' Enables or disables the tape buttons for GGlobal.SOperation.OperationType. Group 0 takes
    ''' named buttons, and groups 1, 2 and 3 are switched as a whole. EnablePayment drives group 2
    ''' for ticket and order types only, and a focused voucher field always turns it off.
    ''' </summary>
    Private Sub SetEnabledTape(ByVal EnablePayment As Boolean)
        Dim SO As New GSale.GSOperation

        '-b-TS-772-tr


        If mskVoucher.ContainsFocus = True Then
            EnablePayment = False
        End If

        ' While a print is awaited, the tape keeps its current state.
        If WaitEndPrint Then Exit Sub
        ' In adjustment mode, a cash state status with bit 8 set leaves the tape unchanged. For
        ' example, a status of 12 gives 12 And 8 = 8 and the handler exits, while 4 gives 0 and it
        ' continues.
        If (UI.CurrentMode = GDeclaration.EUISaleMode.EUISMadj And (CInt(GSaleGSLGlobal_definst.GSL.SCashState.Status) And 8) = 8) Then
            Exit Sub
        End If
        '-e-TS-772-tr

        MTape.SetEnabled(0, "BarCodeTemposki", True)

        ' Reservation, voucher, stop and voucher-from-stock types change nothing more than the bar
        ' code button enabled above.
        Select Case GGlobal.SOperation.OperationType
            Case EOperation.EOReservation, EOperation.EOVoucher, EOperation.EOStopCashDesk, EOperation.EOVoucherFromStock

            Case EOperation.EOTicket, EOperation.EODeposit
                MTape.SetEnabled(1, "", True)
                MTape.SetEnabled(3, "", True)
                If EnablePayment = True Then
                    MTape.SetEnabled(2, "", True)
                Else
                    MTape.SetEnabled(2, "", False)
                End If

                MTape.SetEnabled(0, "ESC", True)
                ' Enter and Ctrl+Enter are allowed only when a ticket price is shown in the label
                ' or typed in the mask.
                If (lblTicketPrice.Text <> "" Or mskTicketPrice.Text <> "") Then
                    MTape.SetEnabled(0, "ENTER", True)
                    MTape.SetEnabled(0, "CTRLENTER", True)

                Else
                    MTape.SetEnabled(0, "ENTER", False)
                    MTape.SetEnabled(0, "CTRLENTER", False)
                End If
                MTape.SetEnabled(0, "CopyAllVoucherIntoSale", False)
                MTape.SetEnabled(0, "Cancel", True)
                MTape.SetEnabled(0, "Detail", True)
                MTape.SetEnabled(0, "LinkTicket", True)
                MTape.SetEnabled(0, "Grid", True)
                MTape.SetEnabled(0, "StopPrint", True)
                MTape.SetEnabled(0, "Calc", False)
                MTape.SetEnabled(0, "GrpStd", True)
                MTape.SetEnabled(0, "DebVal", True)
                MTape.SetEnabled(0, "Receipt", True)
                MTape.SetEnabled(0, "Duplicate", True)
                MTape.SetEnabled(0, "Invoicing", True)
                MTape.SetEnabled(0, "Sale", True)
                MTape.SetEnabled(0, "Keyboard", True)
                MTape.SetEnabled(0, "Payment", True)
                MTape.SetEnabled(0, "ContractCustomer", True)
                MTape.SetEnabled(0, "MoreInfo", True)
                MTape.SetEnabled(0, "CancelTransaction", True)
                MTape.SetEnabled(0, "ViewTicket", True)
                MTape.SetEnabled(0, "OpenClient", True)
                MTape.SetEnabled(0, "DisplayClient", True)
                MTape.SetEnabled(0, "NewClient", True)
                MTape.SetEnabled(0, "CreateMultiCards", True)
                MTape.SetEnabled(0, "OpenCurrentClient", True)

            Case EOperation.EOOrder, EOperation.EODepositOrder 'Acompte
                MTape.SetEnabled(1, "", True)
                MTape.SetEnabled(3, "", True)
                If EnablePayment Then
                    MTape.SetEnabled(2, "", True)

                    ' The copy button is turned on only when the last operation belongs to the
                    ' same transaction and is a voucher operation.
                    Dim FoundLast As Boolean = GSaleGSLGlobal_definst.GSL.FindLastOperation(SO)
                    If FoundLast Then
                        If SO.TransactionCode = GGlobal.SOperation.TransactionCode And GSaleGSLGlobal_definst.GSL.IsVoucherOperation(SO.OperationType) Then
                            MTape.SetEnabled(0, "CopyAllVoucherIntoSale", True)
                        End If
                    End If

                    ' No last operation, or a stop as the last one, always turns the copy off. In
                    ' the remaining found cases its state is left as it was.
                    If FoundLast = False Or SO.OperationType = EOperation.EOStopCashDesk Then
                        MTape.SetEnabled(0, "CopyAllVoucherIntoSale", False)
                    End If

                Else
                    MTape.SetEnabled(2, "", False)

                    MTape.SetEnabled(0, "CopyAllVoucherIntoSale", False)

                End If
                MTape.SetEnabled(0, "ESC", True)
                If (lblTicketPrice.Text <> "" Or mskTicketPrice.Text <> "") Then
                    MTape.SetEnabled(0, "ENTER", True)
                    MTape.SetEnabled(0, "CTRLENTER", True)

                Else
                    MTape.SetEnabled(0, "ENTER", False)
                    MTape.SetEnabled(0, "CTRLENTER", False)
                End If

                MTape.SetEnabled(0, "Cancel", True)
                MTape.SetEnabled(0, "Detail", True)
                MTape.SetEnabled(0, "LinkTicket", True)
                MTape.SetEnabled(0, "Grid", True)
                MTape.SetEnabled(0, "StopPrint", True)
                MTape.SetEnabled(0, "Calc", False)
                MTape.SetEnabled(0, "GrpStd", True)
                MTape.SetEnabled(0, "DebVal", True)
                MTape.SetEnabled(0, "Receipt", True)
                MTape.SetEnabled(0, "Duplicate", True)
                MTape.SetEnabled(0, "Invoicing", True)
                MTape.SetEnabled(0, "Sale", True)
                MTape.SetEnabled(0, "Keyboard", True)
                MTape.SetEnabled(0, "Payment", True)
                MTape.SetEnabled(0, "ContractCustomer", True)
                MTape.SetEnabled(0, "MoreInfo", True)
                MTape.SetEnabled(0, "CancelTransaction", True)
                MTape.SetEnabled(0, "ViewTicket", True)
                ' For order types the client buttons are disabled, unlike for tickets and
                ' deposits.
                MTape.SetEnabled(0, "OpenClient", False)
                MTape.SetEnabled(0, "DisplayClient", False)
                MTape.SetEnabled(0, "NewClient", False)
                MTape.SetEnabled(0, "CreateMultiCards", False)
                MTape.SetEnabled(0, "OpenCurrentClient", False)

            ' Revaluation and repayment disable groups 1 and 3 and always enable payment, whatever
            ' EnablePayment says. Enter is enabled without a price check, and Calc is enabled only
            ' in this case.
            Case EOperation.EORevaluation, EOperation.EORepayment
                MTape.SetEnabled(1, "", False)
                MTape.SetEnabled(3, "", False)

                MTape.SetEnabled(2, "", True)
                MTape.SetEnabled(0, "ESC", True)
                MTape.SetEnabled(0, "ENTER", True)
                MTape.SetEnabled(0, "CTRLENTER", False)
                MTape.SetEnabled(0, "CopyAllVoucherIntoSale", False)
                MTape.SetEnabled(0, "Cancel", False)
                MTape.SetEnabled(0, "Detail", True)
                MTape.SetEnabled(0, "LinkTicket", False)
                MTape.SetEnabled(0, "Grid", True)
                MTape.SetEnabled(0, "StopPrint", True)
                MTape.SetEnabled(0, "Calc", True)

                MTape.SetEnabled(0, "GrpStd", False)
                MTape.SetEnabled(0, "DebVal", False)

                MTape.SetEnabled(0, "Receipt", True)
                MTape.SetEnabled(0, "Duplicate", True)
                MTape.SetEnabled(0, "Invoicing", True)

                MTape.SetEnabled(0, "Sale", False)
                MTape.SetEnabled(0, "Keyboard", True)
                MTape.SetEnabled(0, "Payment", True)
                MTape.SetEnabled(0, "ContractCustomer", True)
                MTape.SetEnabled(0, "MoreInfo", True)
                MTape.SetEnabled(0, "CancelTransaction", True)
                MTape.SetEnabled(0, "ViewTicket", True)
                MTape.SetEnabled(0, "OpenClient", False)
                MTape.SetEnabled(0, "DisplayClient", False)
                MTape.SetEnabled(0, "NewClient", False)
                MTape.SetEnabled(0, "CreateMultiCards", False)
                MTape.SetEnabled(0, "OpenCurrentClient", False)

        End Select

    End Sub

    Private Sub GComboContractCustomer_Change(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles GComboContractCustomer.Change
        ' OKSetFocus is False only while UpdateOperationType runs and is restored right after.
        ' Focus then moves to the voucher field when a voucher count is required and none has been
        ' entered.
        UpdateContractCustomerCode(GComboContractCustomer.BoundText, False)
        OKSetFocus = False
        UpdateOperationType(GGlobal.SOperation.OperationType, True)
        OKSetFocus = True

        If OKNumberOfVoucher() = True And GGlobal.SOperation.Voucher.Value = "" Then
            mskVoucher.Focus()
        End If
    End Sub

    Private Sub GComboContractCustomer_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles GComboContractCustomer.Enter
        SetEnabledTape(False)
    End Sub

    Private Sub GComboPriceGroup_Change(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles GComboPriceGroup.Change
        ' The price group update runs when the code changed, on the first pass, or when the
        ' company changed since the last run. For example, company A to B with the same price
        ' group gives Old = A, which differs from B, so the update runs and Old becomes B.
        If GGlobal.SOperation.PriceGroupCode.Value <> GComboPriceGroup.BoundText Or FirstTime _
        Or GGlobal.SOperation.TicketCompanyCode.Value <> OldTicketCompanyCode Then
            OldTicketCompanyCode = GGlobal.SOperation.TicketCompanyCode.Value
            UpdatePriceGroupCode(GComboPriceGroup.BoundText, False)
        End If
    End Sub

    Private Sub GComboPriceGroup_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles GComboPriceGroup.Enter
        SetEnabledTape(False)
    End Sub

    '------------------------------------------------------------------------------------------------------------------
    '   PROCEDURES RELATIONS WITH cboTicket
    '------------------------------------------------------------------------------------------------------------------

    Private Sub cboTicket_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles cboTicket.KeyPress
        ' Enter in the ticket combo is consumed and moves focus to the ticket code field.
        If e.KeyChar = vbCr Then
            e.Handled = True
            txtTicketCode.Focus()
        End If
    End Sub

    Private Sub cboTicket_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboTicket.SelectedIndexChanged
        ' When bComboTicketHandleChange is False, selection changes are ignored. tTicketCodes is
        ' read by the combo index, and an index of -1 gives an empty code.
        If bComboTicketHandleChange Then
            Dim Index As Integer
            Dim TmpCode As String
            Index = CType(sender, ComboBox).SelectedIndex
            If Index >= 0 Then
                TmpCode = tTicketCodes(Index)
            Else
                TmpCode = ""
            End If

            UpdateTicketCode(TmpCode, True, True)

            ' Focus moves on only when the list is closed, so a choice made while the drop-down is
            ' open leaves focus in the combo.
            If CType(sender, ComboBox).DroppedDown = False Then
                txtTicketCode.Focus()
            End If
        End If
    End Sub

    Private Sub cboTicket_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboTicket.Enter
        SetEnabledTape(False)
        ' With KeyPreview off, keys reach the combo without passing through the form's key
        ' handlers first. Leave turns it back on.
        Me.KeyPreview = False
    End Sub

    Private Sub cboTicket_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboTicket.Leave
        Me.KeyPreview = True
    End Sub

    '------------------------------------------------------------------------------------------------------------------
    '   PROCEDURES RELATIONS WITH OPERATION
    '------------------------------------------------------------------------------------------------------------------

    Private Sub GEcboOperation_Change(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles GEcboOperation.Change
        Dim Operation As GSale.GDeclaration.EOperation
        Dim LastOp As New GSale.GSOperation

        ' obtient l'op a partir du combo Operation
        Operation = CType(GBasicGBGlobal_definst.GB.StringToInteger(GEcboOperation.BoundText), GSale.GDeclaration.EOperation)

        ' A revaluation that payment rules forbid falls back to a ticket, or to an order when
        ' order entry is active.
        If Operation = EOperation.EORevaluation Then
            If AllowPaymentOperation() = False Then
                Operation = EOperation.EOTicket
                If IsOrderEntry() = True Then
                    Operation = EOperation.EOOrder
                End If
            End If
        End If

        ' On entering revaluation or repayment from another type, the payment type defaults to the
        ' first payment combo item, or to the configured term payment when a contract customer is
        ' set.
        If (Operation = EOperation.EORevaluation And GGlobal.SOperation.OperationType <> EOperation.EORevaluation) _
        Or (Operation = EOperation.EORepayment And GGlobal.SOperation.OperationType <> EOperation.EORepayment) Then
            If GGlobal.SOperation.ContractCustomerCode.Value = "" Then
                GGlobal.SOperation.PaymentTypeCode.Value = VB6.GetItemString(cboPaymentTypeCode, 0)
            Else
                GGlobal.SOperation.PaymentTypeCode.Value = GDataGDGlobal_definst.GD.GDConfig.TermPayment_Code.Value
            End If
        ElseIf IsOrderEntry() Then

            GSaleGSLGlobal_definst.GSL.FindLastOperation(LastOp)

            ' After a cash desk stop, a ticket becomes an order and a deposit becomes a deposit
            ' order.
            If LastOp.OperationType = EOperation.EOStopCashDesk Then
                If Operation = EOperation.EOTicket Then
                    Operation = EOperation.EOOrder
                ElseIf Operation = EOperation.EODeposit Then
                    Operation = EOperation.EODepositOrder
                End If

            ElseIf Operation = EOperation.EOTicket And LastOp.OperationType = EOperation.EOOrder _
            Or Operation = EOperation.EODeposit And LastOp.OperationType = EOperation.EODepositOrder Then
                If EscapeKey = False Then
                    GSaleGSLGlobal_definst.GSL.CopyAllVoucherIntoSOperation(GGlobal.SOperation, CashierCanCancel())
                    UpdateSOperationTransaction(True)
                End If

            ElseIf Operation = EOperation.EOTicket And LastOp.OperationType = EOperation.EODepositOrder _
            Or Operation = EOperation.EODeposit And LastOp.OperationType = EOperation.EOOrder Then
                Operation = LastOp.OperationType
            End If
        End If

        ' EscapeKey is consumed once, so the next change copies vouchers again.
        If EscapeKey = True Then
            EscapeKey = False
        End If

        ' Str pads with a space, which Trim removes before comparing with BoundText. A differing
        ' non-empty combo value is replaced by the new operation code; otherwise
        ' UpdateOperationType runs here.
        If Trim(Str(Operation)) <> GEcboOperation.BoundText And GEcboOperation.BoundText <> "" Then
            GEcboOperation.BoundText = Trim(Str(Operation))
        Else
            UpdateOperationType(Operation, False)
        End If

    End Sub

    Private Sub lblLinkTicket_DoubleClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lblLinkTicket.DoubleClick
        ' Double-clicking the link ticket label starts the same link ticket add used elsewhere in
        ' the form.
        AddNewLinkTicket(True, False)
    End Sub

    Public Sub mnuAbout_Click(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles mnuAbout.Click
        If GGlobal.OpenAdj Then
            GUIGUIGlobal_definst.GU.ShowAbout(GPLApplication.ApplicationEnum.Adjustement)
        Else
            GUIGUIGlobal_definst.GU.ShowAbout(GPLApplication.ApplicationEnum.Sale)
        End If
    End Sub

    Public Sub mnuAppro_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuAppro.Click
        ' PaperAppro is set before the modal stock dialog opens, and the grid is refreshed once it
        ' closes.
        GGlobal.PaperAppro = True
        Call (New frmStock).ShowDialog()
        UpdateGrid(False)

    End Sub

    Public Sub mnuAutoPrint_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuAutoPrint.Click
        SMAutoPrint.Run(True, 0, "", "")
    End Sub

End Class
