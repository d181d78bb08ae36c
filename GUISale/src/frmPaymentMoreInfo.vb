''' <summary>
''' Shows a dialog that collects one additional piece of information for a payment, described by the
''' GMoreInfo `mi`, and writes the answer into the GSPaymentMoreInfo `spmi` that the caller passed
''' in. On load it works out a starting value, fills a database-backed list when `mi` names an info
''' list, and shows a multi-line box, a masked text box or a numeric mask for free entry. Every edit
''' or list selection is copied into `spmi.Info`, mirrored into the other visible control, and then
''' UpdateContext decides whether OK is enabled. OK and Abort close the form and leave `spmi.Info`
''' unchanged, while Cancel empties it first.
''' </summary>
Friend Class frmPaymentMoreInfo
	Inherits System.Windows.Forms.Form

	''' <summary>
	''' True when an existing entry is being edited; the starting value then comes from `spmi`
	''' rather than from earlier payments.
	''' </summary>
	Private IsUpdate As Boolean
	Private TransactionCode As Integer
	Private Enum EPaymentMoreInfo
		EcmdAbort = 0
	End Enum
	
	Private Const NBLIGNES As Short = 4
	
	''' <summary>
	''' Stays Nothing until initRefList finishes, so list events raised while the list is being
	''' filled are ignored by lstMoreInfo_SelectedValueChanged.
	''' </summary>
	Private GList As GUI.GDBList
	
	''' <summary>
	''' Set at the start of Load so that TextChanged events raised by InitializeComponent do not
	''' overwrite `spmi.Info`.
	''' </summary>
	Private bComponentsLoaded As Boolean
	
	Private mi As GData.GMoreInfo
	''' <summary>
	''' Result object shared with the caller; its Info is read and written directly by the handlers.
	''' </summary>
	Private spmi As GSale.GSPaymentMoreInfo
	'*****************************************************
	'*****************************************************
	Public Sub New(ByVal TransactionCode As Integer, ByVal IsUpdate As Boolean, ByVal mi As GData.GMoreInfo, ByRef spmi As GSale.GSPaymentMoreInfo)
		' The constructor only stores its arguments; `spmi` is not filled until the Load event
		' runs.
		MyBase.New()
		Me.InitializeComponent()
		Me.mi = mi
		Me.IsUpdate = IsUpdate
		Me.TransactionCode = TransactionCode
		Me.spmi = spmi
	End Sub
    '*****************************************************
    '*****************************************************
    Private Sub LoadMessage()
        With GUIGUIGlobal_definst.GU.Translator
            Me.cmdOK.Text = .GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGcmdOK)
            Me.cmdCancel.Text = .GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGcmdCancel)
        End With
        Me.cmdAbort.Text = GGlobal.MMessage.FindMessage(59, 0)
    End Sub
    '*****************************************************
    '*****************************************************
    Private Sub cmdOk_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOK.Click
        Me.Close()
    End Sub
    '*****************************************************
    '*****************************************************
    Private Sub frmPaymentMoreInfo_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        Dim defaultValue As String
        Dim i, max As Short

        Me.bComponentsLoaded = True

        ' Places the dialog 40 pixels below the sale form's operation combo.
        Me.Top = frmSale.DefInstance.Top + frmSale.DefInstance.GEcboOperation.Top + 40

        ' This must run before `spmi.Info` is overwritten below, because in update mode
        ' findDefaultValue reads the existing `spmi.Info`.
        defaultValue = Me.findDefaultValue
        Call LoadMessage()
        Me.Text = mi.Label.Value + " - " + frmSale.DefInstance.TitleMoreInfo
        ' Cancel is hidden when the information is obligatory, so the user has to confirm a value.
        Me.cmdCancel.Visible = Not frmSale.DefInstance.Obligatory.Value
        spmi.Info.Value = mi.DefaultValue.Value
        spmi.Code.Value = mi.Code.Value

        If mi.InfoList_CompanyCode.Value <> "" AndAlso mi.InfoListCode.Value <> "" Then
            Call initRefList((defaultValue))
        End If

        ' The edit controls are shown when there is no list, and also alongside the list when
        ' FreeEdit is set.
        If (mi.InfoList_CompanyCode.Value = "" OrElse mi.InfoListCode.Value = "") Or mi.FreeEdit.Value Then

            If mi.MIType = GData.GDeclaration.EMoreInfoType.EMITtext OrElse mi.MIType = GData.GDeclaration.EMoreInfoType.EMITdate Then

                If mi.MultiLine.Value Then
                    txtMultiLine.Visible = True
                    ' A MaxLength of 0 means no limit is set on the control.
                    If mi.MaxLength <> 0 Then
                        txtMultiLine.MaxLength = mi.MaxLength
                    End If
                    txtMultiLine.Text = defaultValue
                Else
                    Me.GMskMoreInfo.Visible = True
                    ' A Format mask takes precedence over MaxLength; the two are not both applied.
                    If mi.Format.Value <> "" Then
                        Me.GMskMoreInfo.Mask = mi.Format.Value
                    ElseIf mi.MaxLength <> 0 Then 
                        Me.GMskMoreInfo.MaxLength = mi.MaxLength
                    End If
                    Me.GMskMoreInfo.Text = defaultValue
                End If
            Else
                Me.GNumMoreInfo.Visible = True
                ' The loop counts the values from MinLength to MaxLength inclusive, so `max` =
                ' MaxLength − MinLength + 1; for example, min 2 and max 5 give 4. If MaxLength <
                ' MinLength or either is negative, `max` stays 0 and no length is set.
                If mi.MinLength >= 0 And mi.MaxLength >= 0 Then
                    For i = mi.MinLength To mi.MaxLength
                        max = max + 1
                    Next 
                End If
                If max <> 0 Then Me.GNumMoreInfo.MaxLength = max
                If mi.Format.Value <> "" Then
                    Me.GNumMoreInfo.Mask = mi.Format.Value
                Else 
                    ' Without a Format the mask is `max` '9' characters, for example "9999" when
                    ' `max` is 4.
                    Me.GNumMoreInfo.Mask = New String("9"c, max)
                End If
                Me.GNumMoreInfo.Text = defaultValue
            End If
        End If

        Call PositionControls()
    End Sub
    '*****************************************************
    '*****************************************************
    Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click
        ' Emptying Info signals to the caller that no value was given; OK and Abort leave it as it
        ' is.
        spmi.Info.Value = ""
        Me.Close()
    End Sub
    '*****************************************************
    '*****************************************************
    Private Sub frmPaymentMoreInfo_Activated(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Activated
        ' The static flag limits focusing and the initial OK check to the first activation, not
        ' later re-activations.
        Static bFirstActivation As Boolean = True
        If Not bFirstActivation Then Exit Sub
        bFirstActivation = False
        ' Errors raised while setting focus are ignored so that UpdateContext still runs.
        On Error Resume Next

        If GMskMoreInfo.Visible Then
            GMskMoreInfo.Focus()
        ElseIf GNumMoreInfo.Visible Then 
            GNumMoreInfo.Focus()
        ElseIf txtMultiLine.Visible Then 
            txtMultiLine.Focus()
        ElseIf lstMoreInfo.Visible Then 
            lstMoreInfo.Focus()
        End If
        UpdateContext()
    End Sub
    '*****************************************************
    '*****************************************************
    Private Sub UpdateContextFromList()
        If GMskMoreInfo.Visible Then
            GMskMoreInfo.Text = spmi.Info.Value
        End If
        If GNumMoreInfo.Visible Then
            GNumMoreInfo.Text = spmi.Info.Value
        End If
        If txtMultiLine.Visible Then
            txtMultiLine.Text = spmi.Info.Value
        End If
        If lstMoreInfo.Visible Then
            lstMoreInfo.SelectedValue = spmi.Info.Value
        End If
        UpdateContext()
    End Sub
    '*****************************************************
    '*****************************************************
    Private Sub UpdateContextFromMask()
        If lstMoreInfo.Visible Then
            lstMoreInfo.SelectedValue = spmi.Info.Value
        End If
        UpdateContext()
    End Sub
    '*****************************************************
    '*****************************************************
    Private Sub UpdateContext()
        Dim InfoChanged As Boolean
        ' OK is refused only when the trimmed value is blank and the information is obligatory.
        InfoChanged = Not (Trim(spmi.Info.Value) = "" And frmSale.DefInstance.Obligatory.Value)

        If (mi.InfoList_CompanyCode.Value = "" OrElse mi.InfoListCode.Value = "") Or mi.FreeEdit.Value Then
            ' In free-entry mode the value must also reach MinLength; for example, with MinLength
            ' 3, "12" keeps OK disabled.
            InfoChanged = InfoChanged And Len(spmi.Info.Value) >= mi.MinLength
        End If

        '  Changer la valeur de l'information
        cmdOK.Enabled = InfoChanged
    End Sub
    '*****************************************************
    '*****************************************************
    Private Sub lstMoreInfo_DblClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lstMoreInfo.DoubleClick
        ' Double-clicking commits the selected item and closes the form, unless the selection is
        ' empty and a value is obligatory.
        If Not (lstMoreInfo.SelectedValue = "" And frmSale.DefInstance.Obligatory.Value) Then

            spmi.Info.Value = CStr(lstMoreInfo.SelectedValue)
            Me.Close()
        End If
    End Sub
    '**********************************************************************
    '**********************************************************************
    Private Sub lstMoreInfo_SelectedValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lstMoreInfo.SelectedValueChanged
        If Not GList Is Nothing AndAlso spmi.Info.Value <> lstMoreInfo.SelectedValue Then
            ' A missing selection is stored as an empty string so that Info never holds Nothing.
            If lstMoreInfo.SelectedValue Is Nothing Then
                spmi.Info.Value = ""
            Else
                spmi.Info.Value = CStr(lstMoreInfo.SelectedValue)
            End If
            UpdateContextFromList()
        End If

    End Sub
    '*****************************************************
    '*****************************************************
    Private Sub lstMoreInfo_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lstMoreInfo.Enter
        If GMskMoreInfo.Visible And (lstMoreInfo.SelectedValue = "") Then
            ' Concatenating with String.Empty gives a String even when SelectedValue is Nothing.
            spmi.Info.Value = lstMoreInfo.SelectedValue & String.Empty
            UpdateContextFromList()
        End If
    End Sub
    '*****************************************************
    ' Chargement des informations possibles du MoreInfo (cas des liste)
    '*****************************************************
    Private Sub initRefList(ByVal defaultValue As String)
        Dim mySQL As String

        lstMoreInfo.Visible = True
        ' The trimmed code is the value of each item and "code label" is its displayed text; items
        ' are ordered by code.
        mySQL = "SELECT LTRIM(rtrim(Code)) AS tCode, Code+' '+Label AS CodeLabel"
        mySQL = mySQL + " FROM InfoListItem"
        mySQL = mySQL + " WHERE InfoList_Code" & mi.InfoListCode.VBtoSQLEgal()
        mySQL = mySQL + " AND CompanyCode" & mi.InfoList_CompanyCode.VBtoSQLEgal
        mySQL = mySQL + " ORDER BY Code"

        ' GDBList fills `lstMoreInfo` from the query. GList is assigned only after this returns,
        ' which keeps the selection handler inactive during loading.
        GList = New GUI.GDBList(lstMoreInfo, GDataGDGlobal_definst.GD.DSN, mySQL, "CodeLabel", "tCode")

        ' An empty list with no free entry and an obligatory value leaves nothing valid to choose,
        ' so OK is disabled and Cancel is shown as the way out.
        If lstMoreInfo.Items.Count = 0 And Not mi.FreeEdit.Value And frmSale.DefInstance.Obligatory.Value Then
            Me.cmdOK.Enabled = False
            Me.cmdCancel.Visible = True
        Else
            ' Preselects the default value; if no item matches, the first item is selected
            ' instead.
            lstMoreInfo.SelectedValue = defaultValue
            If lstMoreInfo.SelectedIndex < 0 And lstMoreInfo.Items.Count > 0 Then
                lstMoreInfo.SelectedIndex = 0
            End If
        End If
    End Sub
    '*****************************************************
    '*****************************************************
    Private Sub txtMultiLine_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtMultiLine.TextChanged
        If bComponentsLoaded Then
            If spmi.Info.Value <> txtMultiLine.Text Then
                spmi.Info.Value = txtMultiLine.Text
                UpdateContextFromMask()
            End If
        End If
    End Sub
    '*****************************************************
    '*****************************************************
    Private Sub txtMultiLine_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtMultiLine.Enter
        ' Sélectionner tout le contenu de la zone de texte
        txtMultiLine.SelectionStart = 0
        ' Selects the whole text so that typing replaces it.
        txtMultiLine.SelectionLength = Len(txtMultiLine.Text) + 1
    End Sub
    '*****************************************************
    '*****************************************************
    Private Sub PositionControls()
        Dim CurrentHeight As Short

        If frmSale.DefInstance.Obligatory.Value Then Me.cmdOK.Left = (Me.Width - Me.cmdOK.Width) / 2
        'premier controle pour le choix du type d'infos obligatoires
        If mi.MIType = GData.GDeclaration.EMoreInfoType.EMITtext OrElse (mi.MIType = GData.GDeclaration.EMoreInfoType.EMITdate AndAlso mi.FreeEdit.Value) Then
            '	le MI est en texte

            If mi.MultiLine.Value Then
                ' The multi-line box is made four times its designer height.
                Me.txtMultiLine.Height = Me.txtMultiLine.Height * 4 '4 lignes
                CurrentHeight = Me.txtMultiLine.Top + Me.txtMultiLine.Height
            Else
                CurrentHeight = Me.GMskMoreInfo.Top + Me.GMskMoreInfo.Height
            End If
        Else
            CurrentHeight = Me.GNumMoreInfo.Top + Me.GNumMoreInfo.Height
        End If

        'deuxième controle pour voir s'il y a une liste déroulante
        If mi.InfoList_CompanyCode.Value <> "" AndAlso mi.InfoListCode.Value <> "" Then
            ' Controls are stacked top to bottom with 13-pixel gaps, and CurrentHeight tracks the
            ' bottom of the last placed control.
            Me.lstMoreInfo.Top = CurrentHeight + 13
            CurrentHeight = Me.lstMoreInfo.Top + Me.lstMoreInfo.Height
        End If
        'on positionne les autres controles en fonction des resultats precedent
        Me.cmdOK.Top = CurrentHeight + 13
        Me.cmdCancel.Top = Me.cmdOK.Top
        Me.cmdAbort.Top = Me.cmdOK.Top
        CurrentHeight = Me.cmdOK.Top + Me.cmdOK.Height

        ' Form height is the bottom of the buttons plus a 13-pixel margin and 27 more pixels.
        Me.Height = CurrentHeight + 13 + 27

        'Les positions sont fonction de la visibilitée du control
        Me.GMskMoreInfo.Width = Me.lstMoreInfo.Width
        Me.GMskMoreInfo.Left = Me.lstMoreInfo.Left

        ' When the masked box is hidden, the list moves up into its place and grows by two mask
        ' heights; otherwise it gets a fixed top of 80 and a fixed height of 132.
        If GMskMoreInfo.Visible = False Then
            Me.lstMoreInfo.Top = Me.GMskMoreInfo.Top
            Me.lstMoreInfo.Height = Me.lstMoreInfo.Height + 2 * Me.GMskMoreInfo.Height
        Else
            Me.lstMoreInfo.Top = 80
            Me.lstMoreInfo.Height = 132
        End If


        ' When Cancel is hidden or an existing entry is being updated, OK takes Cancel's
        ' horizontal position.
        If Not Me.cmdCancel.Visible OrElse Me.IsUpdate Then
            Me.cmdOK.Left = Me.cmdCancel.Left
        End If
    End Sub
    '*****************************************************
    '*****************************************************
    Private Sub GMskMoreInfo_Change(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles GMskMoreInfo.Change
        ' The equality test avoids a redundant update when the text already matches, for example
        ' after UpdateContextFromList set it.
        If spmi.Info.Value <> GMskMoreInfo.Text Then
            spmi.Info.Value = GMskMoreInfo.Text
            UpdateContextFromMask()
        End If
    End Sub
    '*****************************************************
    '*****************************************************
    Private Sub GNumMoreInfo_Change(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles GNumMoreInfo.Change
        If spmi.Info.Value <> GNumMoreInfo.Text Then
            spmi.Info.Value = GNumMoreInfo.Text
            UpdateContextFromMask()
        End If
    End Sub
    '*****************************************************
    '*****************************************************
    Private Function findDefaultValue() As String
        ' The value used is, in order of precedence: the current `spmi.Info` when updating, then
        ' the Info of the first payment operation in this transaction that has more-info with the
        ' same code, then `mi.DefaultValue`.
        Dim defaultValue As String
        Dim osOperation As GSale.GSOperation
        Dim myRes As Boolean
        Dim EndOfLoop As Boolean
        Dim osPreviousSPaymentMoreInfo As GSale.GSPaymentMoreInfo

        osOperation = New GSale.GSOperation
        osPreviousSPaymentMoreInfo = New GSale.GSPaymentMoreInfo
        If IsUpdate Then
            defaultValue = spmi.Info.Value
        Else
            ' Walks the transaction's payment operations, starting from the one returned by
            ' FindLastPaymentOperationFromTransaction and advancing with FindNext, until one has a
            ' matching more-info entry.
            myRes = GSaleGSLGlobal_definst.GSL.SCashState.FindLastPaymentOperationFromTransaction(TransactionCode, osOperation)
            Do While myRes

                EndOfLoop = osOperation.FindFirstSPaymentMoreInfo(osPreviousSPaymentMoreInfo, mi.Code)
                ' Each more-info lookup is ended before the loop moves on or exits.
                GSaleGSLGlobal_definst.GSL.EndFindSPaymentMoreInfo()
                If EndOfLoop Then
                    Exit Do
                End If
                myRes = GSaleGSLGlobal_definst.GSL.SCashState.FindNextPaymentOperationFromTransaction(osOperation)
            Loop 
            ' The operation search is ended even when the loop never ran.
            GSaleGSLGlobal_definst.GSL.EndFindPaymentOperationFromTransaction()

            If EndOfLoop Then
                defaultValue = osPreviousSPaymentMoreInfo.Info.Value
            Else
                defaultValue = mi.DefaultValue.Value
            End If
        End If
        findDefaultValue = defaultValue
    End Function

    ''' <summary>
    ''' Closes without touching `spmi`, so Info keeps whatever was last entered or selected.
    ''' </summary>
    Private Sub cmdAbort_Click(sender As Object, e As EventArgs) Handles cmdAbort.Click
        Close()
    End Sub
End Class
