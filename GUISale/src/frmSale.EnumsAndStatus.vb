' Partial piece of the sale form that holds the enums used as message keys and codes, plus
' handlers for supervisor login, start-of-validity date entry, and the status bar. Supervisor
' login and logout feed CashierCanCancel, which UpdateDomainSaleOperation uses to choose the
' message domains for operations before the operation type is re-applied. The validity-date
' handlers check input against the configured season and write accepted dates into SOperation. A
' two-second timer refreshes the date and time panels, and the server panel lists disconnected
' servers while in sale mode.
Imports GUI.FctUtils

Imports GSDControl

Imports GBasic.EgfFind
Imports GSale.GDeclaration
Imports GDeclaration
Imports EMoreInfoType = GData.GDeclaration.EMoreInfoType

#If VB_DEBUG Then
Imports GUISale.ProxyLSO
#Else
Imports GSaleObject
#End If


Partial Friend Class frmSale
    Inherits System.Windows.Forms.Form



    ''' <summary>
    ''' Set only by UpdateDomainSaleOperation: the cancel-capable domains when cancelling is
    ''' allowed, otherwise the no-cancel or card-only variants.
    ''' </summary>
    Private DomainOperationVoucher As EUISaleDomain
    Private DomainOperationSale As EUISaleDomain

    ''' <summary>
    ''' Base title: shown again when the supervisor disconnects, and the prefix of the title while a
    ''' supervisor is connected.
    ''' </summary>
    Private NormalFormTitle As String

    ''' <summary>
    ''' Numbered from 1, so EITF1..EITF12 take 1 to 12, and EITShift, EITCtrl and EITAlt take 13, 14
    ''' and 15.
    ''' </summary>
    Public Enum EInitialTape
        EITF1 = 1
        EITF2
        EITF3
        EITF4
        EITF5
        EITF6
        EITF7
        EITF8
        EITF9
        EITF10
        EITF11
        EITF12
        EITShift
        EITCtrl
        EITAlt
    End Enum

    ''' <summary>
    ''' Implicit values run from 0 (EISale) to 6 (EICreditTemposki).
    ''' </summary>
    Public Enum EInitials 'Should never be modified, otherwise history won't be consistent
        EISale
        EIPayRepay
        EICancel
        EIAdjustment
        EIVoucher
        EIVoucherCancel
        EICreditTemposki
    End Enum

    ''' <summary>
    ''' Members are passed as message numbers to FindMessage, as ToolTipServerOffline is in
    ''' DisplayServersOffline. Inserting or reordering members shifts every later key. The explicit
    ''' 49 and 74 leave 48 and 73 unassigned, because EmnuSupp counts to 47 and EmnuSearchVoucher to
    ''' 72.
    ''' </summary>
    Private Enum ELabel
        EmnuCashDesk
        EmnuCashDeskExit
        EmnuColumn2
        EmnuColumn3
        EmnuColumn4
        EmnuColumn5
        EmnuColumn6
        EmnuColumn7
        EmnuColumn8
        EmnuColumn9
        EmnuColumn10
        EmnuColumn11
        EmnuColumn12
        EmnuColumn13
        EmnuCashDeskStop
        EmnuCashDeskTransmission
        EmnuCashDeskConfig
        EmnuReport
        EmnuReportPosition
        EmnuReportSalesNews
        EmnuReportSalesTermsNews
        EmnuReportCancelNews
        EmnuReportFreeNews
        EmnuReportPaymentsNote
        EmnuHelp
        EmnuCompany
        EmnuContractCustomer
        EmnuPriceGroup
        EmnuQuantity
        EmnuTicket
        ElblValidityDate
        EmnuAmount
        EmnuVoucher
        EmnuOperation
        EmnuAdd
        EmnuModify
        EmnuDelete
        EmnuDiscount
        EmnuReason
        EmnuPaymentType
        EmnuRepaymentType
        EmnuFirstTicket
        EmnuLastTicket
        EmnuPaymentType1
        EmnuPaymentType2
        EmnuTicketPrice
        EmnuReportFreeNewsDetailed
        EmnuSupp
        EmnuReportNews = 49
        EmnuCashDeskStartCash
        EmnuEvidence
        EmnuEvidenceReceipt
        EmnuEvidenceDeliveryForm
        ElblStartValidityDate
        ElblStartEnd
        EfraAmount
        EmnuCashDeskConfigModify
        EmnuCashDeskConfigExport
        EmnuCashDeskConfigImport
        EFree
        ETapeReceiptTitle
        ETapeReceiptNoEdit
        ETapeReceiptEdit
        EWaitEdit
        EfraCurrency
        ELabelTransaction
        EfraTransaction
        EmnuSearch
        EmnuSearchNumTicket
        EmnuSearchMoreInfo
        EmnuSearchContractCustomer
        EmnuSearchVoucher
        EmnuSupport = 74
        EmnuAbout
        EmnuAboutAdj
        EmnuVisuDel
        EmnuStock
        EmnuHelpDoc
        EAdjTransaction
        ETapeReceiptConfirmEdit
        ETapeReceiptConfirmTitle
        EmnuReportListTerm
        EmnuReportBalance
        EStopPrintingTitle
        EConfirmStopPrinting
        EcmdMagneticCard
        EcmdTemposki
        EcmdFidelity
        ETapeNoBascule
        ETapeBasculeTitle
        EPrepareEdit
        ETapeInvoicingNoEdit
        ETapeInvoicingTitle
        ETapeInvoicingConfirmEdit
        ETapeInvoicingConfirmTitle
        EThankYouMessage
        EmnuCashDeskControl
        Emnusearchpayment
        EcmdRental
        EcmdClient
        Emnuappro
        EchkDeposit
        EmnuReportStockSendCashDesk
        EmnuReportStockSendCashState
        EmnuReportStockPrinted
        EmsgCTimeTitle
        EmsgCTime
        EmsgStopPrintByUser
        ENoReceiptInAdjustment
        EmsgStopPrintByUserComment
        EmnuSearchClient
        EcmdOrder
        EmnuSearchTransaction
        EmnuAutoPrint
        EmnuAutoControl
        EmnuFollowTicket
        EmnuFollowKeycard
        EmnuRestPoint
        EmnuBlockTicket
        EmnuBlockKeycard
        EmnuReportRecycledKeycard
        EstatDuplicata
        EfraPUUnit
        ETitleCancelNotprinted
        EAskCancelNotPrinted
        ELNoConnectionWithControlServer
        ElBlockNotPossible
        EmnuConnectSuper
        ElblModeSuper
        EmnuDuplicate
        ENoDuplicateInAdjustment
        EcmdFamily
        EAccessServerOffline
        EAccessServerRequestPending
        EmnuServers
        EmnuRecycle
        errCheckDeviceAdapter
        errNoValidPrintSupports
        errNoValidCancelSupports
        ToolTipServerOffline
    End Enum

    ''' <summary>
    ''' Starts at 1 and is looked up in the EUISDMsgBox domain, so for example EMBExclam1 is message
    ''' 1 and EMBExclam2 is message 2.
    ''' </summary>
    Public Enum EMsgBox
        EMBExclam1 = 1
        EMBExclam2
        EMBQuest1
        EMBQuest2
        EMBExclam3
        EMBExclam4
        EMBExclam5
        EMBExclam6
        EMBAffirmation1
        EMBAffirTitle1
        EMBAffirmation3
        EMBAffirTitle2
        EMBAffirmation4
        EMBExclam7
        EMBExclam8
        EMBExclam9
        EMBExclam10
        EMBExclam11
        EMBExclam12
        EMBExclam13
        EMBExclam14
        EMBTitlePB
        EMBProblem1
        EMBEnterVoucher
        EMBEnterVoucherTitle
        EMBStartValidityDateInf
        EMBStartValidityDateSup
        EMBStartValidityDateTitle
        EMBConfirmStopCashdeskTitle
        EMBConfirmStopCashdesk
        EMBOKStopCashdesk
        EMBNotOKStopCashdesk
        EMBPrintingTicket
        EMBPrintingDuplicata
        EMBPrintingSupport
        EMBExclam15
        EMBExclam16
        EMBSaleDisabled
        EMBOutOfCalendar
        EMBNoPrice
        EMBNoPrintingFormat
        EMBStockNotFinish
        EMBStockNotFinishTitle
        EMBCCOutOfCalendar
        EMBCCSaleDisabled
        EMBExclam17
        EMBExclam18
        EcmdMagneticCardQuestion
        EcmdMagneticCardTitle
        EMBNoTicketInPG
        ETransactionNotValidTitle
        EVoucherAmountNotReached
        EMBExclam19
        EMBExclam20
        EMBNoWinPrinter
        EMBNoSupportPrint
        EMBNoSupportCancel
    End Enum

    Public Enum EReport
        ERAskEdit = 1
        ERTitle
        ERPosition
        ERSSaleBook
        ERSListTerm
        ERSCancelBook
        ERSFreeBook
        ERSListPayment
        ERSTermBook
        ERSFreeBookDetailed
        ERSRecycledKeycard
    End Enum

    ''' <summary>
    ''' Numbered from 1 so that no error code equals the default value 0.
    ''' </summary>
    Private Enum Error_Ticket
        Error_NoPrivilege = 1
        Error_NoPrice
        Error_NoPrintingFormat
        Error_NoTicketInPG
        Error_NoSupportPrint
        Error_NoSupportCancel
    End Enum



#Region " Procedure "
    ''' <summary>
    ''' Removes every row from dtGridSale, then redraws TDBGridSale so it shows the empty table.
    ''' </summary>
    Public Sub RefreshEmptyDataBaseSale()
        dtGridSale.Clear()
        TDBGridSale.Refresh()
        Return
    End Sub

    ''' <summary>
    ''' Sets the highlight colour to blue on every call, then scans rows in order and makes the
    ''' first row whose first column equals SearchInternalRef the current row. If no row matches, or
    ''' the table is empty, the grid moves to its last row instead.
    ''' </summary>
    Public Sub GridPosition(ByVal SearchInternalRef As Integer)
        Dim ForeColor As System.Drawing.Color
        Dim Index As Integer

        ForeColor = System.Drawing.Color.FromArgb(0, 0, 255)
        TDBGridSale.Styles("HighlightRow").ForeColor = ForeColor
        For Index = 0 To dtGridSale.Rows.Count - 1
            If dtGridSale.Rows(Index).Item(0) = SearchInternalRef Then
                TDBGridSale.Row = Index
                Return
            End If
        Next
        TDBGridSale.MoveLast()
    End Sub

    ''' <summary>
    ''' Toggles supervisor mode. Checked is changed before UpdateDomainSaleOperation runs, because
    ''' CashierCanCancel reads it.
    ''' </summary>
    Private Sub mnuConnectSuper_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuConnectSuper.Click

        Dim operationType As EOperation = SOperation.OperationType

        If (mnuConnectSuper.Checked) Then
            mnuConnectSuper.Checked = False
            UI.SuperCashier = Nothing
            Me.Text = NormalFormTitle

            ' Logging out turns adjustment-only operations back into normal ones: EOAdjCancel
            ' becomes EONothing and EOAdjFree becomes EOFree. Other types are kept.
            Select Case (operationType)
                Case EOperation.EOAdjCancel
                    operationType = EOperation.EONothing
                Case EOperation.EOAdjFree
                    operationType = EOperation.EOFree
            End Select
        Else
            ' A failed or cancelled login returns before anything changes, so the title, domains
            ' and operation type stay as they were.
            If (Not frmConnectSuper.ShowConnect()) Then
                Return
            End If
            mnuConnectSuper.Checked = True
            Me.Text = NormalFormTitle & " - " & MMessage.FindMessage(EUISaleDomain.EUISDSale, 130) & ": " & UI.SuperCashier.Name.Value
        End If

        ' Both paths recompute the message domains and re-apply the operation type, which may have
        ' been remapped above.
        UpdateDomainSaleOperation()
        UpdateOperationType(operationType, True)
    End Sub

    ''' <summary>
    ''' A connected supervisor grants cancellation whatever the cashier's rights are. Without one,
    ''' the cashier needs the "SSCancel" privilege.
    ''' </summary>
    Private Function CashierCanCancel() As Boolean
        If (mnuConnectSuper.Checked) Then
            Return True
        End If

        Return UI.Cashier.Allow("SSCancel")
    End Function

    Private Sub UpdateDomainSaleOperation()

        If (Not CashierCanCancel()) Then
            DomainOperationVoucher = EUISaleDomain.EUISDOperationVoucherCancelByCard
            DomainOperationSale = EUISaleDomain.EUISDOperationSaleNoCancel
            Return
        End If

        DomainOperationVoucher = EUISaleDomain.EUISDOperationVoucher
        DomainOperationSale = EUISaleDomain.EUISDOperationSale
        Return
    End Sub

    ''' <summary>
    ''' Runs on every text change. Text that is not yet a full date is ignored here and dealt with
    ''' in the Leave handler.
    ''' </summary>
    Private Sub mskStartValidityDate_Change1(ByVal Sender As Object, ByVal e As System.EventArgs) Handles mskStartValidityDate.Change
        Dim DateTemp As New GBasic.GBDate
        Dim Message As String
        Dim Title As String

        If (Me.StringIsDate(mskStartValidityDate.Text)) Then
            ' Bold red marks a date other than today, so a non-current validity start is easy to
            ' see.
            If (Today <> CType(mskStartValidityDate.Text, Date)) Then
                mskStartValidityDate.FontBold = True
                mskStartValidityDate.ForeColor = System.Drawing.Color.Red
            Else
                mskStartValidityDate.FontBold = False
                mskStartValidityDate.ForeColor = System.Drawing.Color.Black
            End If

            DateTemp.Value = mskStartValidityDate.Text
            ' A date before the season start is refused only when the cashier lacks
            ' "SSValidityDateOutOfSeason" and the form is not in adjustment mode. When refused,
            ' the text reverts to the date already stored in SOperation.
            If (DateTemp.IsInfTo(GD.GDConfig.StartDate)) Then

                If (Not UI.Cashier.Allow("SSValidityDateOutOfSeason")) Then
                    If (Not UI.CurrentMode = EUISaleMode.EUISMadj) Then
                        Message = MMessage.FindMessage(EUISaleDomain.EUISDMsgBox, EMsgBox.EMBStartValidityDateInf)
                        Title = MMessage.FindMessage(EUISaleDomain.EUISDMsgBox, EMsgBox.EMBStartValidityDateTitle)
                        GUI.GMessageBox.Exclamation(Message, Title)
                        mskStartValidityDate.Text = SOperation.StartValidityDate.DateFormatString
                        Exit Sub
                    End If
                End If
            Else
                ' A date after the season end has no privilege override; only adjustment mode lets
                ' it through.
                If (DateTemp.IsSupTo(GD.GDConfig.EndDate) And (Not UI.CurrentMode = EUISaleMode.EUISMadj)) Then
                    Message = MMessage.FindMessage(EUISaleDomain.EUISDMsgBox, EMsgBox.EMBStartValidityDateSup)
                    Title = MMessage.FindMessage(EUISaleDomain.EUISDMsgBox, EMsgBox.EMBStartValidityDateTitle)
                    GUI.GMessageBox.Exclamation(Message, Title)
                    mskStartValidityDate.Text = SOperation.StartValidityDate.DateFormatString
                    Exit Sub
                End If
            End If

            SOperation.StartValidityDate.Value = mskStartValidityDate.Text

            ' Re-applies the current ticket using the code with the usage appended. Str puts a
            ' leading space before non-negative numbers, which Trim removes, so code "X" with
            ' Usage 3 gives "X3".
            If SOperation.TicketCode.Value <> "" Then
                UpdateTicketCode(SOperation.TicketCode.Value & Trim(Str(SOperation.Usage)), False, False)
            End If
        End If
    End Sub

    Private Sub mskStartValidityDate_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles mskStartValidityDate.Enter
        Me.mskStartValidityDate.BackColor = System.Drawing.Color.White
        ' Enables the tape while the date field has focus.
        SetEnabledTape(True)
    End Sub

    Private Sub mskStartValidityDate_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles mskStartValidityDate.Leave
        mskStartValidityDate.BackColor = System.Drawing.SystemColors.Control
        Dim Message As String
        Dim Title As String
        ' Invalid text shows a warning. Either way, the field is rewritten from SOperation, which
        ' reverts bad input and normalises valid input to DateFormatString.
        If (Not Me.StringIsDate(mskStartValidityDate.Text)) Then
            Message = MMessage.FindMessage(EUISaleDomain.EUISDMsgBox, EMsgBox.EMBExclam1)
            Title = MMessage.FindMessage(EUISaleDomain.EUISDMsgBox, EMsgBox.EMBExclam2)
            GUI.GMessageBox.Exclamation(Message, Title)
        Else
            SOperation.StartValidityDate.Value = mskStartValidityDate.Text
        End If
        mskStartValidityDate.Text = SOperation.StartValidityDate.DateFormatString
    End Sub

    Private Sub cmdFamily_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdFamily.Click
        ' Opens the client screen in normal mode for the company, in family-list use. One optional
        ' argument is left at its default.
        SMClient.ShowClient(DefInstance, UI.CompanyCode, GGCLient.GDeclaration.ECallMode.ENormalMode, , GDeclaration.EUseOfFamily.EUseOfFamilyList)
    End Sub
#End Region

#Region "status bar panels"

    Private WithEvents tmrRefreshDateTime As System.Windows.Forms.Timer

    ''' <summary>
    ''' The timer ticks every 2000 ms, so the clock changes at most about two seconds after the
    ''' minute turns. DisplayDateTime is also called once here, so the panels are filled before the
    ''' first tick.
    ''' </summary>
    Private Sub InitStatusbar()
        tmrRefreshDateTime = New Timer()
        With tmrRefreshDateTime
            .Interval = 2000
            .Start()
        End With

        StatusPanelAccessControlServer.Visible = False

        DisplayDateTime()
    End Sub

    Private Sub DisplayServersOffline()
        ' Persists between calls so the panel is updated only when the offline list changes. VB
        ' compares Nothing as equal to "", so a first call with no offline servers returns early
        ' and relies on InitStatusbar having hidden the panel.
        Static LastText As String = Nothing

        ' Outside sale mode the panel is left as it is.
        If UI.CurrentMode <> EUISaleMode.EUISMSale Then
            Return
        End If
        Dim offlinelist As String = ""

        For Each server As GBasic.IServerManager In ServerManagers
            If (Not server.IsConnected) Then
                If (offlinelist <> "") Then
                    offlinelist &= ", "
                End If
                offlinelist &= server.Name
            End If
        Next

        'don't update if no changes
        If (LastText = offlinelist) Then
            Return
        End If
        LastText = offlinelist

        If String.IsNullOrEmpty(offlinelist) Then
            StatusPanelAccessControlServer.Visible = False
        Else
            StatusPanelAccessControlServer.Visible = True
            StatusPanelAccessControlServer.ToolTipText = MMessage.FindMessage(EUISaleDomain.EUISDSale, ELabel.ToolTipServerOffline) _
            & " " & offlinelist
        End If
    End Sub

    Private Function MoreInfoTypeIsAllowed(ByVal MoreInfoType As EMoreInfoType) As Boolean
        ' Five categories are allowed. Any other value falls through and returns the Boolean
        ' default, False.
        Select Case MoreInfoType
            Case EMoreInfoType.EMITLicenceCategory, EMoreInfoType.EMITActivityCategory, _
                EMoreInfoType.EMITContract, EMoreInfoType.EMITCustomer, EMoreInfoType.EMITCommercialCategory
                Return True
        End Select
    End Function


    Public Sub SetStatusBarText(ByVal text As String)
        StatusPanelMessage.Text = text
    End Sub

    Private Sub DisplayDateTime()
        ' Starts at the default Date, so the first call always differs and fills both panels.
        Static OldTime As Date

        ' Redraws only when the minute, hour or day changes. For example, with OldTime at 10:15, a
        ' tick at 10:15:58 does nothing and a tick at 10:16:01 updates both panels.
        If (OldTime.Minute <> Now.Minute) Or _
            (OldTime.Hour <> Now.Hour) Or _
            (OldTime.Day <> Now.Day) Then
            OldTime = Now
            StatusPanelDate.Text = OldTime.ToShortDateString
            StatusPanelTime.Text = OldTime.ToShortTimeString
        End If
    End Sub

    Private Sub tmrRefreshDateTime_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles tmrRefreshDateTime.Tick
        DisplayDateTime()
    End Sub

#End Region

    Private Sub mnuServers_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuServers.Click
        ' Shown modally, and the dialog is disposed once it closes.
        Dim F As New frmServers()
        F.ShowDialog()
        F.Dispose()
    End Sub
End Class
