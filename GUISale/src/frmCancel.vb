' A modal dialog that collects the details for cancelling a sale operation: the first ticket
' number, cash desk, cash desk model, user and, when configured, a cancel date and time. ShowMe
' keeps the operation in m_SOpe, opens the form and returns bCancelOk. Load fills the model combo,
' pre-fills fields from the current session and hides or stacks the frames. Typing a ticket number
' recalculates the last ticket label and enables OK. cmdOk_Click writes fields into m_SOpe as it
' validates them, so values written before a failed check stay in m_SOpe.
Option Strict Off
Option Explicit On
Friend Class frmCancel
	Inherits System.Windows.Forms.Form
	
	''' <summary>
	''' The ordinal of each member is passed with group 37 to FindMessage as a message id, so
	''' inserting or reordering members shifts every id after it.
	''' </summary>
	Private Enum ELabel
		ETitle
		ElblNumFirstTicket
		ElblInterval
		ElblCashDesk
        ElblCashDeskModel
		ElblUser
		ElblDate
		ElblHour
		EcmdOK
		EcmdCancel
		EmsgBadTitle
		EmsgBadCD
		EmsgBadU
		EmsgCTimeTitle
		EmsgCTime
	End Enum

	''' <summary>
	''' Last value parsed from txtNumFirstTicket; reset to 0 on Load and copied into m_SOpe when OK
	''' is pressed.
	''' </summary>
	Private NumFirstTicket As Integer
	Private bCancelOk As Boolean
    Private m_SOpe As GSale.GSOperation
    ''' <summary>
    ''' Blocks until the dialog closes. Closing by Cancel or the title bar leaves bCancelOk at the
    ''' False set here.
    ''' </summary>
    Public Function ShowMe(ByRef SOpe As GSale.GSOperation) As Boolean
        bCancelOk = False
        m_SOpe = SOpe
        ShowDialog()
        frmSale.DefInstance.Refresh()
        ShowMe = bCancelOk
    End Function
    Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click
		Close()
	End Sub
    Private Sub cmdOk_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOK.Click
        Dim CD As New GData.GCashDesk
        Dim U As New GData.GCashier
        Dim CDC As New GBasic.GBString
        Dim UC As New GBasic.GBString
        Dim Ti As Date
        Dim Ok As Boolean
        Dim OKU As Boolean
        Dim OKCD As Boolean
        Dim OkT As Boolean = True
        Dim OkC As Boolean = True

        'Numéro de titre
        If UpgradeSupport.GDataGDGlobal_definst.GD.GDConfig.UseControlTicketNumber.Value Then
            m_SOpe.NumControlTicket = NumFirstTicket
        Else
            m_SOpe.NumFirstTicket = NumFirstTicket
        End If

        'Caisse
        If mskCashDesk.Text <> "" Then
            CDC.Value = Trim(mskCashDesk.Text)
            OKCD = UpgradeSupport.GDataGDGlobal_definst.GD.FindCashDesk(GGlobal.UI.CompanyCode, CDC, CD)
            If OKCD Then
                m_SOpe.CashDeskCode.Value = CD.Code.Value
            Else
                OkC = False
            End If
        End If

        If Not UpgradeSupport.GDataGDGlobal_definst.GD.GDConfig.UseControlTicketNumber.Value Then
            'Modèle de caisse
            If GcboCashDeskModel.BoundText <> "" Then
                m_SOpe.CashDeskModelCode.Value = Trim(GcboCashDeskModel.BoundText)
            End If

            'Utilisateur
            If Me.mskUser.Text <> "" Then
                UC.Value = Trim(Me.mskUser.Text)
                OKU = UpgradeSupport.GDataGDGlobal_definst.GD.FindCashier(GGlobal.UI.CompanyCode, UC, U)
                If OKU Then
                    m_SOpe.UserCode.Value = U.Code.Value
                Else
                    OkT = False
                End If
            End If
        End If

        ' Cash desk errors are reported before user errors; the faulty field gets focus and the
        ' dialog stays open.
        If Not OkC Then
            MsgBox(GGlobal.MMessage.FindMessage(37, ELabel.EmsgBadCD), MsgBoxStyle.OkOnly, GGlobal.MMessage.FindMessage(37, ELabel.EmsgBadTitle))
            mskCashDesk.Focus()
            Exit Sub
        End If
        If Not OkT Then
            MsgBox(GGlobal.MMessage.FindMessage(37, ELabel.EmsgBadU), MsgBoxStyle.OkOnly, GGlobal.MMessage.FindMessage(37, ELabel.EmsgBadTitle))
            mskUser.Focus()
            Exit Sub
        End If

        ' Set before the date check, so OK is accepted when no date and time were entered. A
        ' rejected date shows a message, and the form still closes with ShowMe returning False.
        bCancelOk = True
        ' The check needs both masks to differ from their placeholders. A date entered with a
        ' blank time skips it.
        If mskDate.Text <> UpgradeSupport.GUIGUIGlobal_definst.GU.NODATE And mskTime.Text <> UpgradeSupport.GUIGUIGlobal_definst.GU.NOHOURMINSEC Then
            Ti = CDate(mskDate.Text & " " & mskTime.Text)
            Ok = GGlobal.MGUISale.CancelDateOK(Ti)
            If Not Ok Then
                MsgBox(GGlobal.MMessage.FindMessage(37, ELabel.EmsgCTime), MsgBoxStyle.OkOnly, GGlobal.MMessage.FindMessage(37, ELabel.EmsgCTimeTitle))
                bCancelOk = False
            End If
        End If
        Close()
    End Sub
    Private Sub frmCancel_Activated(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Activated
        ' "00:00:00" is the same value that hides fraCancel in Load, so focus goes to the ticket
        ' number instead of the hidden date.
        If GGlobal.SConfig.CancelTime = "00:00:00" Then
            txtNumFirstTicket.Focus()
        Else
            mskDate.Focus()
        End If
    End Sub
    Private Sub frmCancel_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
		Dim D As New GBasic.GBDate
		Dim Y As Integer
        NumFirstTicket = 0

        LoadCombo()

        ' Abs makes a quantity of -1 also count as a single ticket, which has no range to display.
        If Math.Abs(m_SOpe.Quantity) = 1 Then
            lblInterval.Visible = False
            lblNumLastTicket.Visible = False
        Else
            lblInterval.Visible = True
            lblNumLastTicket.Visible = True
            lblNumLastTicket.Text = ""
            lblInterval.Text = GGlobal.MMessage.FindMessage(37, ELabel.ElblInterval)
        End If

        mskCashDesk.Text = GGlobal.UI.CashDesk.Code.Value
        GcboCashDeskModel.BoundText = GGlobal.UI.CashDeskModel.Code.Value
        mskUser.Text = GGlobal.UI.Cashier.Code.Value
        LoadMessage()
        UpdateContext()
        If GGlobal.SConfig.CancelTime = "00:00:00" Then
            fraCancel.Visible = False
            ' fraNumber moves up into the hidden frame's place.
            fraNumber.Top = fraCancel.Top
        Else
            fraCancel.Visible = True
        End If
        ' Y tracks the bottom of the last visible frame. The buttons go 13 below it, and the form
        ' ends 33 below the buttons.
        Y = fraNumber.Top + fraNumber.Height
        If UpgradeSupport.GDataGDGlobal_definst.GD.GDConfig.UseControlTicketNumber.Value Then
            fraUser.Visible = False
        Else
            fraUser.Visible = True
            fraUser.Top = Y
            Y = Y + fraUser.Height
        End If
        Y = Y + 13
        cmdOK.Top = Y
        cmdCancel.Top = Y
        Height = cmdCancel.Top + cmdCancel.Height + 33
        ' Hidden masks receive today's date and the current time instead of staying blank.
        If Not mskDate.Visible Then
            D.Value = Today
            mskDate.Text = D.DateFormatString
        End If
        If Not mskTime.Visible Then
            D.Value = TimeOfDay
            mskTime.Text = D.TimeFormatString
        End If
        GUI.GForm.CenterParent(Me, frmSale.DefInstance)
    End Sub

    Private Sub LoadMessage()
        ' The ticket code and usage are joined with no separator, e.g. code "T1" and usage 2 give
        ' "T12".
        Text = GGlobal.MMessage.FindMessage(37, ELabel.ETitle) & " " & m_SOpe.TicketCode.Value & CStr(m_SOpe.Usage)
        lblNumFirstTicket.Text = GGlobal.MMessage.FindMessage(37, ELabel.ElblNumFirstTicket)
        lblCashDesk.Text = GGlobal.MMessage.FindMessage(37, ELabel.ElblCashDesk)
        lblCashDeskModel.Text = GGlobal.MMessage.FindMessage(37, ELabel.ElblCashDeskModel)
        lblUser.Text = GGlobal.MMessage.FindMessage(37, ELabel.ElblUser)
        lblDate.Text = GGlobal.MMessage.FindMessage(37, ELabel.ElblDate)
        lblHour.Text = GGlobal.MMessage.FindMessage(37, ELabel.ElblHour)
        cmdOK.Text = GGlobal.MMessage.FindMessage(37, ELabel.EcmdOK)
        cmdCancel.Text = GGlobal.MMessage.FindMessage(37, ELabel.EcmdCancel)
    End Sub

    Private Sub LoadCombo()

        ' ****** GCombo caisses (GcboCashDeskModel) ******

        Dim SQL As String
        ' The trimmed code is the bound value and "code label" is shown. Rows are limited to the
        ' session company and ordered by code.
        SQL = "SELECT LTRIM(rtrim(Code)) AS CCode,Code+' '+Label AS CodeLabel"
        SQL = SQL & " FROM CashDeskModel"
        SQL = SQL & " WHERE CompanyCode" & GGlobal.UI.CompanyCode.VBtoSQLEgal
        SQL = SQL & " ORDER BY Code"
        GcboCashDeskModel.DSN = UpgradeSupport.GDataGDGlobal_definst.GD.DSN
        GcboCashDeskModel.SQL = SQL
        GcboCashDeskModel.BoundColumn = "CCode"
        GcboCashDeskModel.ListField = "CodeLabel"
    End Sub

    Private Sub UpdateContext()
        If txtNumFirstTicket.Text = "" Then
            cmdOK.Enabled = False
        Else
            cmdOK.Enabled = True
        End If
    End Sub
    ''' <summary>
    ''' Example: first ticket 100 with quantity -3 gives last ticket 100 + 3 - 1 = 102.
    ''' </summary>
    Private Sub txtNumFirstTicket_Change(ByVal eventSender As System.Object, ByVal eventArgs As GXNumeric.GNumeric.ChangeEventArgs) Handles txtNumFirstTicket.Change
        If txtNumFirstTicket.Text = "" Then
            lblNumLastTicket.Text = ""
        Else
            ' A value that cannot be converted jumps to Erreur, which clears the field.
            On Error GoTo Erreur
            NumFirstTicket = CInt(UpgradeSupport.GBasicGBGlobal_definst.GB.StringToDouble(txtNumFirstTicket.Text))
            On Error GoTo 0
            lblNumLastTicket.Text = Trim(Str(NumFirstTicket + Math.Abs(m_SOpe.Quantity) - 1))
        End If
        UpdateContext()
        Exit Sub
Erreur:
        txtNumFirstTicket.Text = ""
    End Sub
End Class
