' Runs a modal dialog where the operator picks a reload ticket for an existing permission, a start
' validity date and, for unit-priced tickets, a number of units, and hands the priced choice back
' to the caller. ShowMe seeds the date and permission, shows the form, and fills OutData only if
' OK was pressed. On load the captions are set, the sales-context controls are handed to MF, and
' UpdateContextPriceGroup fills the ticket combo. Picking a ticket runs TicketChangeEvent, and
' every edit ends in UpdateContext, which recomputes expiry date, price and field validity and
' enables OK only when all checks pass.
Option Strict Off
Option Explicit On

Friend Class frmSDReload
	Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Message domain passed with each EfrmSDReload value to FindMessage to fetch this form's
    ''' captions.
    ''' </summary>
    Const MyDomain As Integer = 76
    Private Enum EfrmSDReload
        ETitle = 0

        ElblTicket = 4
        ElblTicketPrice = 5
        ElblStartValidityDate = 6

        ElblReadedTicket = 9

        ElblPermissionTypeNonConsecutiveDays = 11
        ElblPermissionTypePoints = 12
        ElblPermissionTypeHour = 13
        ElblUnits = 14
    End Enum


    Dim Permission As GSDControl.PermissionView
    Dim StartValidityDate As New GBasic.GBDate
    Dim Price As Double
    Dim ReloadTicketUsage As Short
    Dim ReloadTicket As New GData.GTicket
    Dim NumberOfUnit As Integer

    Dim WithEvents MF As New GSDManageForm
    ''' <summary>
    ''' Set only by the OK button; ShowMe reads it after the dialog closes to decide whether OutData
    ''' is filled.
    ''' </summary>
    Dim bValidOK As Boolean
    ''' <summary>
    ''' UpdateContext does nothing until Load has finished LoadData, so change events raised during
    ''' setup do not validate half-initialised controls.
    ''' </summary>
    Dim bFormLoaded As Boolean


    ''' <summary>
    ''' Price-group copy of the permission's current ticket, used as the base when looking up which
    ''' tickets may reload it.
    ''' </summary>
    Dim ReadedTicket As New GData.GTicket

    ''' <summary>
    ''' On cancel OutData is left untouched and False is returned; on OK the sales context from MF
    ''' and the chosen ticket, usage, date, price and units are copied out.
    ''' </summary>
    Public Function ShowMe(ByVal Permission As GSDControl.PermissionView, ByRef OutData As GDeclaration.OutDataPermission) As Boolean

        Me.bValidOK = False
        Me.StartValidityDate.Value = GGlobal.SOperation.StartValidityDate.Value
        Me.Permission = Permission
        Me.mskUnitsValue.Negative = False
        Me.ShowDialog()
        If Me.bValidOK Then
            OutData.B2C = Me.MF.SC.B2C
            OutData.B2B = Me.MF.SC.B2B
            OutData.Voucher = Me.MF.SC.Voucher
            OutData.PriceGroup = Me.MF.SC.PriceGroup
            OutData.Ticket = ReloadTicket
            OutData.TicketUsage = ReloadTicketUsage
            OutData.StartValidityDate = StartValidityDate.Value
            OutData.Price = Price
            OutData.NumberOfUnit = NumberOfUnit
        End If
        ' MF is released only after its SC values were copied, so moving this above the copy would
        ' read from a disposed object.
        Me.MF.Dispose()
        MF = Nothing
        ShowMe = Me.bValidOK

    End Function

    ''' <summary>
    ''' The context controls are given to MF, which manages B2C, B2B, price group and voucher; Init
    ''' must come before InitContext.
    ''' </summary>
    Private Sub LoadData()
        With Me.MF
            Dim controlData As GSDManageForm.ControlData
            controlData.lblB2C = lblB2C
            controlData.lblLockB2C = lblLockB2C
            controlData.cmdB2C = cmdChangeB2C
            controlData.lblB2B = lblB2B
            controlData.lblLockB2B = lblLockB2B
            controlData.cboB2B = GComboB2B
            controlData.lblPriceGroup = lblPriceGroup
            controlData.lblLockPriceGroup = lblLockPriceGroup
            controlData.cboPriceGroup = GComboPriceGroup
            controlData.lblVoucher = lblVoucher
            controlData.txtVoucher = txtVoucher
            controlData.lblLockVoucher = lblLockVoucher
            Dim lockData As New GSDManageForm.LockContextData

            .Init(controlData, lockData)
            .InitContext()


        End With

        Me.mskUnitsValue.Text = ""
        Me.lblPermissionType.Text = ""

        ' Starts the date mask from the date ShowMe copied from the current sale operation.
        Me.mskStartValidityDate.Text = StartValidityDate.DateFormatString
        Me.lblReadedTicketCode.Text = Permission.Label

    End Sub

    ''' <summary>
    ''' When the sales context is invalid, the empty-ticket path of TicketChangeEvent resets units
    ''' and revalidates; otherwise the permission's ticket is found in the current price group and
    ''' the combo is refilled with the tickets that may reload it.
    ''' </summary>
    Private Sub UpdateContextPriceGroup()
        If Not MF.SC.IsValid() Then
            Me.TicketChangeEvent("", "")
            Exit Sub
        End If


        GDataGDGlobal_definst.GD.FindTicketWithoutKeyInPG(MF.SC.PriceGroup.CompanyCode, MF.SC.PriceGroup.Code, _
            New GBasic.GBString(Permission.TicketCompanyCode), New GBasic.GBString(Permission.TicketCode), Permission.TicketUsage, _
            ReadedTicket)

        With Me.GComboTicket
            .SetItemList(Permission.FindReloadTickets(GGlobal.UI.CompanyCode.Value, GGlobal.UI.CashDeskModel.Code.Value, Me.ReadedTicket, MF.SC.PriceGroup, Me.MF.SC.B2B))
            .SelectedIndex = 0
            ' If asking for the first item leaves nothing selected, the selection handler cannot
            ' clear the state, so the reset path is run directly.
            If .SelectedIndex < 0 Then
                Me.TicketChangeEvent("", "")
            End If
        End With
    End Sub

    ''' <summary>
    ''' Returns True only when the date and ticket are valid, a price is found for the ticket on the
    ''' start date in the main currency and, for unit pricing, units are non-zero. Example: unit
    ''' price 12.50 with 4 units gives Price 50.00; with 0 units the price label is cleared and
    ''' flagged invalid.
    ''' </summary>
    Private Function RefreshPrice() As Boolean
        Dim ErrMsg As New GUI.GErrorMessage

        ' And, not AndAlso, so IsDateOK still runs and updates StartValidityDate and the status
        ' text even when no ticket is selected.
        RefreshPrice = Me.IsDateOK() And Me.IsTicketOK()

        If RefreshPrice Then
            Me.StartValidityDate.Value = CDate(Me.mskStartValidityDate.Text)
            Dim prcDbl As New GBasic.GBDouble
            RefreshPrice = Me.MF.SC.PriceGroup.FindPriceWithDate(Me.ReloadTicket, Me.ReloadTicketUsage, _
                    GDataGDGlobal_definst.GD.MainCurrency.Code, Me.StartValidityDate, prcDbl, True)

            If RefreshPrice Then
                Me.Price = prcDbl.Value
            End If
        End If
        If RefreshPrice Then
            Select Case Me.ReloadTicket.PriceMode
                Case GData.GDeclaration.ETicketPriceMode.ppTicketPriceModeNumberOfUnits
                    If Me.NumberOfUnit <> 0 Then
                        Me.Price *= Me.NumberOfUnit
                    Else
                        RefreshPrice = False
                    End If
            End Select
        End If
        If RefreshPrice Then
            Me.lblTicketPriceValue.Text = GDataGDGlobal_definst.GD.MainCurrency.FormatCurrency(Me.Price, True)
            GUIGUIGlobal_definst.GU.IsFieldValid(True, lblTicketPrice)
        Else
            Me.lblTicketPriceValue.Text = ""
            GUIGUIGlobal_definst.GU.IsFieldValid(False, lblTicketPrice)
        End If

    End Function

    ''' <summary>
    ''' TicketCodeUsage is a three-character ticket code followed by the usage number, e.g. "ABC2"
    ''' gives code "ABC" and usage 2. An empty value means no ticket: units go to 0 and the form is
    ''' revalidated.
    ''' </summary>
    Private Sub TicketChangeEvent(ByVal TicketCompanyCode As String, ByVal TicketCodeUsage As String)
        If TicketCodeUsage = "" Then
            NumberOfUnit = 0
            SetMskUnitValue(NumberOfUnit)
            Me.UpdateContext()
            Exit Sub
        End If
        Dim TicketCode As New GBasic.GBString(TicketCodeUsage.Substring(0, 3))
        Me.ReloadTicketUsage = Short.Parse(TicketCodeUsage.Substring(3))

        ' If the ticket is not in the price group the global error is shown and UpdateContext is
        ' skipped, so the OK button keeps its previous state.
        If Not GDataGDGlobal_definst.GD.FindTicketWithoutKeyInPG(Me.MF.SC.PriceGroup.CompanyCode, Me.MF.SC.PriceGroup.Code, New GBasic.GBString(TicketCompanyCode), TicketCode, Me.ReloadTicketUsage, Me.ReloadTicket) Then
            GUI.GErrorMessage.Display(GBasicGBGlobal_definst.GB.Error, True, "", "", Nothing)
            Exit Sub
        End If

        ' Only hour-based access control shows a permission-type caption and takes its unit count
        ' from the ticket.
        If Permission.AccessControlType = GSDControl.GAccessControl.AccessControlTypeEnum.ACHour Then
            Select Case ReloadTicket.PermissionType
                Case GData.GDeclaration.ETicketPermissionType.ppTicketPermissionTypeConsecutiveDay
                    Me.lblPermissionType.Text = GGlobal.MMessage.FindMessage(MyDomain, EfrmSDReload.ElblPermissionTypeNonConsecutiveDays)
                Case GData.GDeclaration.ETicketPermissionType.ppTicketPermissionTypeHours
                    Me.lblPermissionType.Text = GGlobal.MMessage.FindMessage(MyDomain, EfrmSDReload.ElblPermissionTypeHour)
                Case GData.GDeclaration.ETicketPermissionType.ppTicketPermissionTypePoints
                    Me.lblPermissionType.Text = GGlobal.MMessage.FindMessage(MyDomain, EfrmSDReload.ElblPermissionTypePoints)
            End Select
            Me.NumberOfUnit = ReloadTicket.PermissionNumberOfUnits.Value
        Else
            Me.lblPermissionType.Text = ""
        End If

        ' Limited and unlimited pricing lock the unit field, and count-based access hides it by
        ' zeroing units; unit pricing unlocks it and starts at 1, overriding any count taken from
        ' the ticket above.
        Select Case Me.ReloadTicket.PriceMode
            Case GData.GDeclaration.ETicketPriceMode.ppTicketPriceModeLimited, _
                 GData.GDeclaration.ETicketPriceMode.ppTicketPriceModeUnLimited
                Me.mskUnitsValue.Enabled = False
                If Permission.AccessControlType = GSDControl.GAccessControl.AccessControlTypeEnum.ACCount Then
                    Me.NumberOfUnit = 0
                End If
            Case GData.GDeclaration.ETicketPriceMode.ppTicketPriceModeNumberOfUnits
                Me.mskUnitsValue.Enabled = True
                Me.NumberOfUnit = 1
        End Select

        SetMskUnitValue(Me.NumberOfUnit)

        UpdateContext()
    End Sub

    ''' <summary>
    ''' bError actually accumulates success: it starts True and ends as the OK button's enabled
    ''' state.
    ''' </summary>
    Private Sub UpdateContext()

        If bFormLoaded = False Then Exit Sub

        Dim bError As Boolean
        Dim StopValidityDate As New GBasic.GBDate

        bError = True

        Me.lblStatus.Text = ""

        If IsTicketOK() Then
            If IsDateOK() Then
                ' The expiry shown is computed from the start date using the ticket's minimum
                ' unit.
                If Me.ReloadTicket.CalculateStopValidityDateInPG(Me.MF.SC.PriceGroup, Me.StartValidityDate, Me.ReloadTicket.MinUnit, StopValidityDate) Then
                    Me.lblExpirationDate.Text = " -> " & StopValidityDate.DateFormatString
                Else
                    Me.lblExpirationDate.Text = ""
                End If
            Else
                Me.lblExpirationDate.Text = ""
            End If
        Else
            Me.lblExpirationDate.Text = ""
            Me.lblTicketPriceValue.Text = ""
        End If

        ' Each check uses And so every IsFieldValid call still runs and marks its label, even
        ' after an earlier failure.
        bError = bError And Me.RefreshPrice()

        bError = bError And Me.MF.SC.IsVoucherOK()

        bError = bError And GUIGUIGlobal_definst.GU.IsFieldValid(Me.IsTicketOK(), lblTicket)
        bError = bError And GUIGUIGlobal_definst.GU.IsFieldValid(Me.IsDateOK(), lblStartValidityDate)

        ' Units are valid when the field is locked or its text is numeric.
        bError = bError And GUIGUIGlobal_definst.GU.IsFieldValid(Not Me.mskUnitsValue.Enabled OrElse IsNumeric(Me.mskUnitsValue.Text), lblUnits)

        cmdOK.Enabled = bError


    End Sub

    ''' <summary>
    ''' A ticket counts as chosen only when the sales context is valid and the combo has a
    ''' selection.
    ''' </summary>
    Private Function IsTicketOK() As Boolean

        Return Me.MF.SC.IsValid() AndAlso Not Me.GComboTicket.SelectedIndex < 0

    End Function

    ''' <summary>
    ''' Accepts a parseable date within the configured start and end dates, both inclusive; out of
    ''' range it writes the season error to the status label, and in range it also stores the date
    ''' in StartValidityDate.
    ''' </summary>
    Private Function IsDateOK() As Boolean
        Dim dtToTest As New GBasic.GBDate
        IsDateOK = GUIGUIGlobal_definst.GU.IsDateFieldValid(Me.mskStartValidityDate.Text)
        If IsDateOK Then
            dtToTest.Value = CDate(Me.mskStartValidityDate.Text)
            IsDateOK = dtToTest.IsSupOrEgalTo(GDataGDGlobal_definst.GD.GDConfig.StartDate) And dtToTest.IsInfOrEgalTo(GDataGDGlobal_definst.GD.GDConfig.EndDate)
            If Not IsDateOK Then
                Me.lblStatus.Text = GSDManageForm.FindMsg(GSDManageForm.MsgEnum.ErrDateOutOfSeason)
            Else
                Me.StartValidityDate.Value = CDate(Me.mskStartValidityDate.Text)
            End If
        End If
    End Function

    ''' <summary>
    ''' bFormLoaded is set before the ticket list is built so the resulting TicketChangeEvent
    ''' reaches UpdateContext and validates the first selection.
    ''' </summary>
    Private Sub frmSDReload_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        LoadMessage()
        LoadData()
        bFormLoaded = True
        UpdateContextPriceGroup()
    End Sub

    Private Sub LoadMessage()
        Text = GGlobal.MMessage.FindMessage(MyDomain, EfrmSDReload.ETitle)

        lblTicket.Text = GGlobal.MMessage.FindMessage(MyDomain, EfrmSDReload.ElblTicket) & " :"
        lblTicketPrice.Text = GGlobal.MMessage.FindMessage(MyDomain, EfrmSDReload.ElblTicketPrice) & " :"
        lblStartValidityDate.Text = GGlobal.MMessage.FindMessage(MyDomain, EfrmSDReload.ElblStartValidityDate)

        fraReload.Text = ""

        lblReadedTicket.Text = GGlobal.MMessage.FindMessage(MyDomain, EfrmSDReload.ElblReadedTicket)
        Me.lblUnits.Text = GGlobal.MMessage.FindMessage(MyDomain, EfrmSDReload.ElblUnits)

        cmdOK.Text = GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGGDgOk)
        cmdCancel.Text = GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGGDgCancel)

    End Sub

    Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click
        Close()
    End Sub

    Private Sub cmdOk_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOK.Click
        Me.bValidOK = True
        Close()
    End Sub

    ''' <summary>
    ''' A count of zero hides the unit caption, field and permission type and leaves the field text
    ''' as it was.
    ''' </summary>
    Public Sub SetMskUnitValue(ByVal NumberOfUnit As Integer)
        Me.lblUnits.Visible = NumberOfUnit <> 0
        Me.mskUnitsValue.Visible = NumberOfUnit <> 0
        Me.lblPermissionType.Visible = NumberOfUnit <> 0

        If NumberOfUnit <> 0 Then Me.mskUnitsValue.Text = NumberOfUnit.ToString()

    End Sub


    ''' <summary>
    ''' An empty field counts as zero units, which makes RefreshPrice fail for unit-priced tickets
    ''' and keeps OK disabled.
    ''' </summary>
    Private Sub mskUnitsValue_Change(ByVal eventSender As System.Object, ByVal eventArgs As GXNumeric.GNumeric.ChangeEventArgs) Handles mskUnitsValue.Change
        If Me.mskUnitsValue.Text = "" Then
            Me.NumberOfUnit = 0
        Else
            Me.NumberOfUnit = CInt(Me.mskUnitsValue.Text())
        End If
        UpdateContext()
    End Sub

    Private Sub mskStartValidityDate_Change(ByVal Sender As System.Object, ByVal e As System.EventArgs) Handles mskStartValidityDate.Change
        UpdateContext()
    End Sub

    ''' <summary>
    ''' The combo's suffix is passed as the ticket company code and its code as the combined ticket
    ''' code and usage.
    ''' </summary>
    Private Sub GComboTicket_SelectedItemChanged(ByVal Sender As System.Object, ByVal e As System.EventArgs) Handles GComboTicket.SelectedItemChanged
        TicketChangeEvent(GComboTicket.GetSelectedSuffix, GComboTicket.GetSelectedCode)
    End Sub

    ''' <summary>
    ''' A sales-context change can alter the price group, so the ticket list is rebuilt; a voucher
    ''' change below only needs revalidation.
    ''' </summary>
    Private Sub MF_ContextChange() Handles MF.ContextChange
        UpdateContextPriceGroup()
    End Sub

    Private Sub MF_VoucherChange() Handles MF.VoucherChange
        UpdateContext()
    End Sub

End Class
