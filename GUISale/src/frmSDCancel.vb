' A dialog that collects customer, price group, voucher, start validity date and ticket price for
' a permission, fixing whatever the permission already supplies and leaving the rest editable.
' ShowMe stores the permission and shows the dialog modally. The Load handler sets captions, calls
' LoadData to hand the controls and preset values to the GSDManageForm helper MF, sets bLoaded,
' then runs UpdateContext. Each price or date edit and each MF context or voucher event reruns
' UpdateContext, which enables OK only when ticket, date, price and voucher all check out. After
' the dialog closes, ShowMe copies the result out only if OK was pressed.
Option Strict Off
Option Explicit On
Friend Class frmSDCancel
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Message indices, looked up in message group 74 through MMessage.FindMessage.
    ''' </summary>
    Private Enum EfrmSDCancel
        ETitle = 0
        ElblTicket = 4
        ElblTicketPrice = 5
        ElblStartValidityDate = 6
        EInvalidTicketInPG = 8
    End Enum

    Private Permission As GSDControl.PermissionView

    Dim Price As New GBasic.GBDouble
    Dim Ticket As New GData.GTicket
    Dim StartValidityDate As New GBasic.GBDate
    ''' <summary>
    ''' Set only by the OK button; ShowMe reads it after ShowDialog returns.
    ''' </summary>
    Dim bValidOk As Boolean

    ''' <summary>
    ''' Returns True and fills OutData only when OK was pressed; on Cancel, OutData is left as
    ''' passed. MF is disposed and cleared here in both cases, so the helper is gone once ShowMe
    ''' returns.
    ''' </summary>
    Function ShowMe(ByVal Permission As GSDControl.PermissionView, ByRef OutData As GDeclaration.OutDataPermission) As Boolean
        Me.Permission = Permission
        Me.ShowDialog()
        frmSale.DefInstance.Refresh()
        If bValidOk = True Then
            OutData.B2C = MF.SC.B2C
            OutData.B2B = MF.SC.B2B
            OutData.Voucher = MF.SC.Voucher
            OutData.PriceGroup = MF.SC.PriceGroup
            OutData.Ticket = Ticket
            OutData.StartValidityDate = StartValidityDate.Value
            ' When the price is fixed, UpdateContext never writes Price, so the permission's price
            ' is returned instead.
            If bLockPrice = True Then
                OutData.Price = Permission.TicketPrice
            Else
                OutData.Price = Price.Value
            End If
        End If
        MF.Dispose()
        MF = Nothing
        ShowMe = bValidOk
    End Function

    ''' <summary>
    ''' WithEvents so that MF's ContextChange and VoucherChange events reach UpdateContext.
    ''' </summary>
    Private WithEvents MF As New GSDManageForm
    ''' <summary>
    ''' Keeps UpdateContext from running on change events raised while LoadData is still filling the
    ''' controls.
    ''' </summary>
    Dim bLoaded As Boolean = False
    Dim bLockPrice As Boolean = False

    Private Sub LoadData()
        'Reference
        Dim cCD As GSDManageForm.ControlData
        Dim cLC As GSDManageForm.LockContextData
        'Load Context Params
        cLC = New GSDManageForm.LockContextData
        cCD.lblB2C = Me.lblB2C
        cCD.lblLockB2C = Me.lblLockB2C
        cCD.cmdB2C = Me.cmdChangeB2C
        cCD.lblB2B = Me.lblB2B
        cCD.lblLockB2B = Me.lblLockB2B
        cCD.cboB2B = Me.GComboB2B
        cCD.lblPriceGroup = Me.lblPriceGroup
        cCD.lblLockPriceGroup = Me.lblLockPriceGroup
        cCD.cboPriceGroup = Me.GComboPriceGroup
        cCD.lblVoucher = lblVoucher
        cCD.txtVoucher = txtVoucher
        cCD.lblLockVoucher = lblLockVoucher
        'Lock Control
        If GGCLientGGCGlobal_definst.GGC.IsConnected = True Then
            If Permission.IsKnownB2CCustomer = True Then
                cLC.B2C = GSDManageForm.FindB2C(Permission.B2CCustomerCompanyCode, Permission.B2CCustomerCode)
                cLC.IsLockedB2C = True
            End If
        End If
        If Permission.IsKnownB2BCustomer = True Then
            cLC.B2B = GSDManageForm.FindB2B(Permission.B2BCustomerCompanyCode, Permission.B2BCustomerCode)
            cLC.IsLockedB2B = True
        End If
        ' Price group and voucher are preset from the permission, but no lock flag is set for them
        ' here.
        If Permission.PriceGroupCode <> "" Then
            cLC.PriceGroup = GSDManageForm.FindPriceGroup(Permission.PriceGroupCompanyCode, Permission.PriceGroupCode)
        End If
        If Permission.Voucher <> "" Then
            cLC.Voucher = Permission.Voucher
        End If
        ' Must run before MF.MyColorPermission and MF.InitContext are used below.
        MF.Init(cCD, cLC)
        'Date
        Me.lblStartValidityDateValue.Visible = Permission.IsKnownStartValididityDate
        Me.mskStartValidityDate.Visible = Not Permission.IsKnownStartValididityDate
        Me.lblStartValidityDateValue.ForeColor = MF.MyColorPermission
        ' A known date is shown read-only in the label; otherwise the editable mask starts from
        ' SOperation's start validity date.
        If Permission.IsKnownStartValididityDate Then
            StartValidityDate.Value = Permission.StartValididityDate
            Me.lblStartValidityDateValue.Text = StartValidityDate.DateFormatString
        Else
            StartValidityDate.Value = SOperation.StartValidityDate.Value
            Me.mskStartValidityDate.Text = StartValidityDate.DateFormatString
        End If
        'Ticket
        bLockPrice = (Permission.IsKnownTicketPrice = True) And (Permission.PriceGroupCode <> "")
        Me.lblTicketPriceValue.Visible = bLockPrice
        Me.mskTicketPrice.Visible = Not bLockPrice
        If bLockPrice = True Then
            Me.lblTicketPriceValue.Text = GDataGDGlobal_definst.GD.MainCurrency.FormatCurr(Permission.TicketPrice)
            Me.lblTicketPriceValue.ForeColor = Me.MF.MyColorPermission
        Else
            Me.lblTicketPriceValue.ForeColor = Me.MF.MyColorSale
        End If
        Me.lblTicketCode.Text = Permission.Label
        ' A failed context setup only shows MF's error text; the dialog still opens.
        If MF.InitContext = False Then
            lblStatus.Text = MF.SC.ErrorMsg
        End If
    End Sub

    Private Sub UpdateContext()
        ' Static, so it keeps its value across calls. After one pass in price group mode it is
        ' True, so later passes stop overwriting the price the user types into mskTicketPrice. It
        ' returns to False when the mode changes or when the ticket or date is invalid.
        Static bUpdatingContext As Boolean = False
        Dim bTicketValid As Boolean
        Dim bLastTicketOk As Boolean
        Dim bDateOk As Boolean
        Dim bTicketPriceOk As Boolean
        Dim bAllOK As Boolean

        ' Change events can fire before Load has finished.
        If bLoaded = False Then Exit Sub
        Me.lblStatus.Text = ""
        ' Starts True so that the ticket label turns to the invalid colour only after a lookup
        ' that actually fails, not when the context itself is invalid.
        bLastTicketOk = True
        If MF.SC.IsValid = True Then
            ' On success, the lookup fills Ticket for the chosen price group.
            bLastTicketOk = GDataGDGlobal_definst.GD.FindTicketWithoutKeyInPG(MF.SC.PriceGroup.CompanyCode, MF.SC.PriceGroup.Code, New GBasic.GBString(Permission.TicketCompanyCode), New GBasic.GBString(Permission.TicketCode), Permission.TicketUsage, Ticket)
            If bLastTicketOk = False Then
                Me.lblStatus.Text = MMessage.FindMessage(74, EfrmSDCancel.EInvalidTicketInPG)
            End If
            bTicketValid = bLastTicketOk
        Else
            bTicketValid = False
            If MF.SC.ErrorMsg <> "" Then
                Me.lblStatus.Text = MF.SC.ErrorMsg
            End If
        End If
        If bLastTicketOk = True Then
            Me.lblTicketCode.ForeColor = MF.MyColorPermission
        Else
            Me.lblTicketCode.ForeColor = MF.MyColorInvalid
        End If
        bAllOK = bTicketValid
        If Permission.IsKnownStartValididityDate = True Then
            bDateOk = True
        Else
            bDateOk = IsDateOK()
            ' The validity date is taken from the mask only when it parses and lies inside the
            ' season.
            If bDateOk = True Then StartValidityDate.Value = Me.mskStartValidityDate.Text
            bAllOK = bAllOK And GUIGUIGlobal_definst.GU.IsFieldValid(bDateOk, lblStartValidityDate)
        End If
        'Calculer Price
        If bLockPrice Then
            'No price update
            'Check Voucher
            bAllOK = bAllOK And MF.SC.IsVoucherOK
        Else
            ' In price group mode the price is typed into mskTicketPrice and prefilled from the
            ' lookup. In any other mode it is shown read-only in the label and must be found.
            bTicketPriceOk = True
            Dim bIsPriceGroupMode As Boolean
            If bTicketValid And bDateOk Then
                bIsPriceGroupMode = (Ticket.PriceMode = GData.GDeclaration.ETicketPriceMode.PriceGroup)
                Me.lblTicketPriceValue.Visible = Not bIsPriceGroupMode
                Me.mskTicketPrice.Visible = bIsPriceGroupMode

                If MF.SC.PriceGroup.FindPriceWithDate(Ticket, Permission.TicketUsage, GDataGDGlobal_definst.GD.MainCurrency.Code, StartValidityDate, Price, False) Then
                    If bIsPriceGroupMode Then
                        If bUpdatingContext = False Then
                            Me.mskTicketPrice.Text = Price.Value
                        End If
                    Else
                        Me.lblTicketPriceValue.Text = GDataGDGlobal_definst.GD.MainCurrency.FormatCurr(Price.Value)
                    End If
                Else
                    ' A missing price blocks OK only outside price group mode, because there the
                    ' user cannot type one.
                    If Not bIsPriceGroupMode Then
                        'Price is needed but cannot be approximated
                        bTicketPriceOk = False
                        Me.lblTicketPriceValue.Text = ""
                        lblStatus.Text = GBasicGBGlobal_definst.GB.Error.message.Message
                    End If
                End If
                ' The mask text becomes Price. For example, "12.50" gives 12.5 and passes;
                ' non-numeric text marks the price field invalid and disables OK.
                If bIsPriceGroupMode Then
                    'Controle Price si besoin
                    If IsNumeric(Me.mskTicketPrice.Text) Then
                        Try
                            Price.Value = CDbl(Me.mskTicketPrice.Text)
                        Catch ex As Exception
                            'Not allowed
                            bTicketPriceOk = False
                        End Try
                    Else
                        'Not allowed
                        bTicketPriceOk = False
                    End If
                End If
                bUpdatingContext = bIsPriceGroupMode
            Else
                ' Neither price control is shown until both the ticket and the date are valid.
                Me.lblTicketPriceValue.Visible = False
                Me.mskTicketPrice.Visible = False
                bUpdatingContext = False
            End If
            'Check Voucher
            bAllOK = bAllOK And MF.SC.IsVoucherOK
            bAllOK = bAllOK And GUIGUIGlobal_definst.GU.IsFieldValid(bTicketPriceOk, Me.lblTicketPrice)
        End If
        Me.cmdOK.Enabled = bAllOK
    End Sub

    ''' <summary>
    ''' Checks the date format first, then checks the date against the season, inclusive at both
    ''' ends of GDConfig StartDate and EndDate. An out-of-season date also sets the status message.
    ''' </summary>
    Private Function IsDateOK() As Boolean
        Dim Date1 As New GBasic.GBDate
        IsDateOK = GUIGUIGlobal_definst.GU.IsDateFieldValid(Me.mskStartValidityDate.Text)
        If IsDateOK = True Then
            Date1.Value = Me.mskStartValidityDate.Text
            IsDateOK = (Date1.IsSupOrEgalTo(GDataGDGlobal_definst.GD.GDConfig.StartDate) And Date1.IsInfOrEgalTo(GDataGDGlobal_definst.GD.GDConfig.EndDate))
            If IsDateOK = False Then
                lblStatus.Text = GSDManageForm.FindMsg(GSDManageForm.MsgEnum.ErrDateOutOfSeason)
            End If
        End If
    End Function

    ''' <summary>
    ''' Order matters: captions and the price mask are set first, then LoadData fills the form, and
    ''' bLoaded is set before the first UpdateContext.
    ''' </summary>
    Private Sub frmSDCancel_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        LoadMessage()
        ' A negative price can be typed only if the cashier holds the "SSNegativeTariff" right.
        Me.mskTicketPrice.Negative = UI.Cashier.Allow("SSNegativeTariff")
        Me.mskTicketPrice.ViewFormat = GDataGDGlobal_definst.GD.MainCurrency.GetFormatCurr(True)
        Me.lblTicketCode.ForeColor = Me.MF.MyColorPermission
        LoadData()
        Me.bLoaded = True
        UpdateContext()
    End Sub
    Private Sub LoadMessage()
        Me.Text = MMessage.FindMessage(74, EfrmSDCancel.ETitle)
        Me.lblTicket.Text = MMessage.FindMessage(74, EfrmSDCancel.ElblTicket)
        Me.lblTicketPrice.Text = MMessage.FindMessage(74, EfrmSDCancel.ElblTicketPrice)
        Me.lblStartValidityDate.Text = MMessage.FindMessage(74, EfrmSDCancel.ElblStartValidityDate)
        cmdOK.Text = GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUIDOK)
        cmdCancel.Text = GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUIDCancel)
    End Sub

    Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click
        Me.Close()
    End Sub

    Private Sub cmdOk_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOK.Click
        ' The flag is set before Close so that ShowMe sees it once ShowDialog returns.
        bValidOk = True
        Me.Close()
    End Sub

    Private Sub mskTicketPrice_Change(ByVal eventSender As System.Object, ByVal eventArgs As GXNumeric.GNumeric.ChangeEventArgs) Handles mskTicketPrice.Change
        UpdateContext()
    End Sub

    Private Sub mskStartValidityDate_Change(ByVal Sender As System.Object, ByVal e As System.EventArgs) Handles mskStartValidityDate.Change
        UpdateContext()
    End Sub

    ''' <summary>
    ''' Any change in customer, B2B or price group can change the ticket and price lookups, so all
    ''' checks are rerun.
    ''' </summary>
    Private Sub MF_ContextChange() Handles MF.ContextChange
        UpdateContext()
    End Sub

    Private Sub MF_VoucherChange() Handles MF.VoucherChange
        UpdateContext()
    End Sub

End Class
