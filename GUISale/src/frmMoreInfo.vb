' Collects one extra piece of information for the current sale line and keeps it in
' frmSale.DefInstance.SSaleMoreInfo.Info, which serves as the shared working value. Load uses the
' MoreInfo settings to choose the editors: a database-bound list when an info list is configured,
' and a masked, numeric or multi-line editor when there is none or when FreeEdit is set. Each
' editor's change handler writes into Info and then goes through UpdateContextFromList or
' UpdateContextFromMask to copy the value into the other visible editors. UpdateContext then sets
' the OK buttons from that value. The OK, all-OK and cancel buttons return their result to frmSale
' by setting Info, AllMoreInfo or AddTicket before closing the form. For a non-standard process,
' OK first runs an in-use check with a retry loop.
Imports GBasic
Imports GSale
Imports GData

Friend Class frmMoreInfo
	Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Code for the first info-list entry, or the nearest period session, found in Load. It is the
    ''' fallback selection when no value or default is given.
    ''' </summary>
    Public FirstInfo As New GBasic.GBString
    ''' <summary>
    ''' Value of Info as it stood when the form loaded. On an update, cmdOk_Click compares against
    ''' it so the in-use check only runs when the user actually changed the value.
    ''' </summary>
    Public InitInfo As New GBasic.GBString
    ''' <summary>
    ''' Read in Load and cmdOk_Click, so IsUpdate and InternalRef must be set before the form is
    ''' shown.
    ''' </summary>
    Public IsUpdate As Boolean

    Public InternalRef As Double
    ''' <summary>
    ''' Stays Nothing until Load has built the list binding, which lets
    ''' lstMoreInfo_SelectedValueChanged ignore selection events raised while the list is being
    ''' filled.
    ''' </summary>
    Private GList As GUI.GDBList
		

    ''' <summary>
    ''' Set at the start of Load so txtMultiLine_TextChanged ignores text changes that occur before
    ''' loading has started.
    ''' </summary>
    Private bComponentsLoaded As Boolean


	''' <summary>
	''' Message indices passed with EUISDMoreInfo to MMessage.FindMessage for button captions and
	''' dialog texts.
	''' </summary>
	Private Enum ELabel 
		EmnuOk = 0
		EmnuAllOK = 1
		EmnuCancel = 2
		EcmdCancelOperation = 3
		EcmdAllCancel = 4
		EControlTitle = 5
		EControlNotOK = 6
	End Enum


	Private Sub cmdAllOK_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdAllOK.Click
		
        ' Keeps the current Info and tells frmSale to apply it to all remaining lines.
        frmSale.DefInstance.AllMoreInfo = True

        Me.Close()

	End Sub
Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click
		
        ' An empty Info tells frmSale that no information was entered.
        frmSale.DefInstance.SSaleMoreInfo.Info.Value = ""

        Me.Close()

	End Sub
	
	Private Sub cmdCancelOperation_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancelOperation.Click
        ' Besides clearing the value, AddTicket = False makes frmSale abandon adding the line.
        ' This button is only made visible when an obligatory list has no entries.
        frmSale.DefInstance.SSaleMoreInfo.Info.Value = ""
        frmSale.DefInstance.AddTicket = False
        Me.Close()
	End Sub
	
	Private Sub cmdOk_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOk.Click
        Dim bOK As Boolean
        Dim bInUse As Boolean
        Dim SOperation As New GSale.GSOperation
        Me.Cursor = Cursors.WaitCursor

        ' Runs until the in-use check passes, or until the user cancels the retry dialog. For the
        ' Standard process, bOK stays True and the loop exits on the first pass.
        While True
            bOK = True
            bInUse = False

            ' A new entry is checked against the global operation. An update is checked against
            ' the operation found by InternalRef, and only when the value differs from InitInfo.
            ' An unchanged update skips the check.
            If frmSale.DefInstance.MoreInfo.ProcessType <> EMoreInfoProcess.Standard Then
                If Not Me.IsUpdate Then
                    bOK = UpgradeSupport.GSaleGSLGlobal_definst.GSL.DoIsInUseChecking(GGlobal.SOperation, frmSale.DefInstance.MoreInfo, frmSale.DefInstance.SSaleMoreInfo.NumOrder, frmSale.DefInstance.SSaleMoreInfo.Info, bInUse)
                ElseIf InitInfo.Value <> frmSale.DefInstance.SSaleMoreInfo.Info.Value Then

                    UpgradeSupport.GSaleGSLGlobal_definst.GSL.FindSOperation(InternalRef, SOperation)
                    bOK = UpgradeSupport.GSaleGSLGlobal_definst.GSL.DoIsInUseChecking(SOperation, frmSale.DefInstance.MoreInfo, frmSale.DefInstance.SSaleMoreInfo.NumOrder, frmSale.DefInstance.SSaleMoreInfo.Info, bInUse)
                End If
            End If
            If bOK Then
                Exit While
            End If

            ' Retry reconnects first if the connection dropped, then checks again. Cancel closes
            ' the form without applying to all lines, and jumps past the in-use handling.
            If MsgBox(UpgradeSupport.GSaleGSLGlobal_definst.GSL.Error.message.Message, MsgBoxStyle.RetryCancel, GGlobal.MMessage.FindMessage(EUISaleDomain.EUISDMoreInfo, ELabel.EControlTitle) & " " & frmSale.DefInstance.MoreInfo.Label.Value) = MsgBoxResult.Retry Then
                If Not UpgradeSupport.GSaleGSLGlobal_definst.GSL.IsConnected Then
                    UpgradeSupport.GSaleGSLGlobal_definst.GSL.Reconnect()
                End If
            Else
                GGlobal.MGUISale.SetMenuSharedSalesVisible()
                frmSale.DefInstance.AllMoreInfo = False
                Me.Close()
                GoTo Fin
            End If
        End While

        ' The check succeeded but the value is already taken. The form stays open so the user can
        ' pick another value.
        If bInUse Then
            GUI.GMessageBox.Exclamation(GGlobal.MMessage.FindMessage(EUISaleDomain.EUISDMoreInfo, ELabel.EControlNotOK), GGlobal.MMessage.FindMessage(EUISaleDomain.EUISDMoreInfo, ELabel.EControlTitle) & " " & frmSale.DefInstance.MoreInfo.Label.Value)
        Else
            frmSale.DefInstance.AllMoreInfo = False

            Me.Close()

        End If

' Shared exit point, so the wait cursor is restored on every path.
Fin:

        Me.Cursor = Cursors.Default
    End Sub

    Private Sub lstMoreInfo_SelectedValueChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lstMoreInfo.SelectedValueChanged

        If Not GList Is Nothing Then
            ' The inequality guard stops recursion. UpdateContextFromList sets SelectedValue back
            ' to the same value, and by then Info already matches it. A Nothing selection is
            ' stored as an empty string.
            If frmSale.DefInstance.SSaleMoreInfo.Info.Value <> lstMoreInfo.SelectedValue Then
                If lstMoreInfo.SelectedValue Is Nothing Then
                    frmSale.DefInstance.SSaleMoreInfo.Info.Value = ""
                Else
                    frmSale.DefInstance.SSaleMoreInfo.Info.Value = lstMoreInfo.SelectedValue
                End If

                UpdateContextFromList()
            End If
        End If
    End Sub


	Private Sub lstMoreInfo_DblClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lstMoreInfo.DoubleClick
        ' A double-click accepts the selection and closes the form, except when the selection is
        ' empty and a value is obligatory.
        If Not (lstMoreInfo.SelectedValue = "" And frmSale.DefInstance.Obligatory.Value) Then
            frmSale.DefInstance.SSaleMoreInfo.Info.Value = lstMoreInfo.SelectedValue
            Me.Close()
        End If
	End Sub
	
	Private Sub lstMoreInfo_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lstMoreInfo.Enter
        ' When a free-edit mask is shown alongside the list and nothing is selected, entering the
        ' list seeds Info with FirstInfo and copies it to every editor.
        If GMskMoreInfo.Visible And lstMoreInfo.SelectedValue = "" Then
            frmSale.DefInstance.SSaleMoreInfo.Info.Value = FirstInfo.Value
            UpdateContextFromList()
        End If
	End Sub
	
    Private Sub frmMoreInfo_Activated(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Activated
        ' Static in an instance method, so this flag is per form instance. Initial focus and
        ' button state are set only on the first activation.
        Static bGotFocus As Boolean

        If bGotFocus Then
            Exit Sub
        End If
        bGotFocus = True

        ' Focus errors are ignored. Focus goes to the first visible editor in the order mask,
        ' numeric, multi-line, list.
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

    Private Sub frmMoreInfo_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        Dim rs As GMDBResultSet
        Dim i As Integer
        Dim SSaleMoreInfo As New GSale.GSSaleMoreInfo
        Dim sInfo As String
        Dim Req As String
        Dim GStartDate As GBasic.GBDate
        Dim GEndDate As GBasic.GBDate
        Dim GNow As GBasic.GBDate
        Dim ReqOnePeriod As String = ""

        ' Places the form just below frmSale's operation combo, 40 units lower.
        Me.Top = frmSale.DefInstance.Top + frmSale.DefInstance.GEcboOperation.Top + 40
        bComponentsLoaded = True

        sInfo = frmSale.DefInstance.SSaleMoreInfo.Info.Value
        InitInfo.Value = sInfo

        ' A new entry under a non-standard process starts with empty editors, even though InitInfo
        ' keeps the previous value.
        If Not Me.IsUpdate And frmSale.DefInstance.MoreInfo.ProcessType <> EMoreInfoProcess.Standard Then
            sInfo = ""
        End If

        Me.Text = frmSale.DefInstance.MoreInfo.Label.Value & " " & frmSale.DefInstance.TitleMoreInfo

        ' For an obligatory value, OK starts disabled until UpdateContext finds a valid value, and
        ' Cancel is hidden.
        If frmSale.DefInstance.Obligatory.Value Then
            cmdOk.Enabled = False
            cmdAllOK.Enabled = False
            cmdCancel.Visible = False
        Else
            cmdOk.Enabled = True
            cmdAllOK.Enabled = True
            cmdCancel.Visible = True
        End If

        ' All-OK is offered only when frmSale allows OKForAll and the process is Standard.
        ' Whichever OK button is visible becomes the default button.
        If (Not frmSale.DefInstance.OKForAll) Or (frmSale.DefInstance.MoreInfo.ProcessType <> EMoreInfoProcess.Standard) Then
            cmdAllOK.Visible = False
            Microsoft.VisualBasic.Compatibility.VB6.Support.SetDefault(cmdOk, True)
        Else
            Microsoft.VisualBasic.Compatibility.VB6.Support.SetDefault(cmdAllOK, True)
        End If

        ' Il faut initialiser ici le contrôle portant le focus en début d'ouverture de la fiche;

        If frmSale.DefInstance.MoreInfo.InfoList_CompanyCode.Value <> "" AndAlso frmSale.DefInstance.MoreInfo.InfoListCode.Value <> "" Then
            ' Both queries return tCode (the trimmed code, used as the list value) and CodeLabel
            ' (code plus label, used as the display text).
            lstMoreInfo.Visible = True

            Select Case frmSale.DefInstance.MoreInfo.MIType
                Case EMoreInfoType.Period
                    GStartDate = New GBasic.GBDate
                    GEndDate = New GBasic.GBDate


                    ' The search window covers the whole day of the operation's validity start
                    ' date, so only periods that start on that day are listed.
                    GStartDate.Value = GGlobal.SOperation.StartValidityDate.StartOfDay
                    GEndDate.Value = GGlobal.SOperation.StartValidityDate.EndOfDay

                    ' Différenciation sur la Date
                    Req = " SELECT LTRIM(rtrim(PT.Code)) AS tCode, PT.Code+' '+PT.Label AS CodeLabel"
                    Req = Req & " FROM PeriodType AS PT, Period AS P"
                    ' The period query filters on MoreInfo.CompanyCode, whereas the InfoListItem
                    ' query below filters on InfoList_CompanyCode.
                    Req = Req & " WHERE PT.CompanyCode" & frmSale.DefInstance.MoreInfo.CompanyCode.VBtoSQLEgal
                    Req = Req & " AND PT.Calendar_Type=" & GData.GDeclaration.ECalendarType.Session
                    Req = Req & " AND PT.Calendar_Code" & frmSale.DefInstance.MoreInfo.InfoListCode.VBtoSQLEgal
                    Req = Req & " AND P.CompanyCode = PT.CompanyCode"
                    Req = Req & " AND P.Calendar_Type = PT.Calendar_Type"
                    Req = Req & " AND P.Calendar_Code = PT.Calendar_Code"
                    Req = Req & " AND P.PeriodType_Code = PT.Code"
                    Req = Req & " AND P.StartDate>=" & GStartDate.DateTimeVBtoSQL(UpgradeSupport.GDataGDGlobal_definst.GD.BaseType)
                    Req = Req & " AND P.StartDate<=" & GEndDate.DateTimeVBtoSQL(UpgradeSupport.GDataGDGlobal_definst.GD.BaseType)
                    Req = Req & " ORDER BY PT.Code"

                    ' on effectue une recherche dans la base de la date la plus proche avec la fonction ReqOnePeriod
                    ReqOnePeriod = " SELECT LTRIM(rtrim(PT.Code)) AS tCode, P.StartDate AS StartDate"
                    ReqOnePeriod = ReqOnePeriod & " FROM PeriodType AS PT, Period AS P"
                    ReqOnePeriod = ReqOnePeriod & " WHERE PT.CompanyCode" & frmSale.DefInstance.MoreInfo.CompanyCode.VBtoSQLEgal
                    ReqOnePeriod = ReqOnePeriod & " AND PT.Calendar_Type=" & GData.GDeclaration.ECalendarType.Session
                    ReqOnePeriod = ReqOnePeriod & " AND PT.Calendar_Code" & frmSale.DefInstance.MoreInfo.InfoListCode.VBtoSQLEgal
                    ReqOnePeriod = ReqOnePeriod & " AND P.CompanyCode = PT.CompanyCode"
                    ReqOnePeriod = ReqOnePeriod & " AND P.Calendar_Type = PT.Calendar_Type"
                    ReqOnePeriod = ReqOnePeriod & " AND P.Calendar_Code = PT.Calendar_Code"
                    ReqOnePeriod = ReqOnePeriod & " AND P.PeriodType_Code = PT.Code"
                    ReqOnePeriod = ReqOnePeriod & " AND P.StartDate>=" & GStartDate.DateTimeVBtoSQL(UpgradeSupport.GDataGDGlobal_definst.GD.BaseType)
                    ReqOnePeriod = ReqOnePeriod & " AND P.StartDate<=" & GEndDate.DateTimeVBtoSQL(UpgradeSupport.GDataGDGlobal_definst.GD.BaseType)
                    ReqOnePeriod = ReqOnePeriod & " ORDER BY P.StartDate"

                Case Else
                    Req = " SELECT LTRIM(rtrim(Code)) AS tCode, Code+' '+Label AS CodeLabel"
                    Req = Req & " FROM InfoListItem"
                    Req = Req & " WHERE InfoList_Code" & frmSale.DefInstance.MoreInfo.InfoListCode.VBtoSQLEgal
                    Req = Req & " AND CompanyCode" & frmSale.DefInstance.MoreInfo.InfoList_CompanyCode.VBtoSQLEgal
                    Req = Req & " ORDER BY Code"
            End Select
            ' GList is assigned only after the list has been bound and filled.
            GList = New GUI.GDBList(lstMoreInfo, UpgradeSupport.GDataGDGlobal_definst.GD.DSN, Req, "CodeLabel", "tCode")
            PositionInfo()

            ' La requête pour recupérer la première information de l'infolist
            ' est différente suivant s'il s'agit d'une info Période ou non;
            Select Case frmSale.DefInstance.MoreInfo.MIType
                Case EMoreInfoType.Period
                    ' A period uses the date-ordered query so its first row is the earliest
                    ' session. Any other type reads the first row of the code-ordered list.
                    UpgradeSupport.GDataGDGlobal_definst.GD.ExecuteQueryWithResult(ReqOnePeriod, rs, i)
                Case Else
                    UpgradeSupport.GDataGDGlobal_definst.GD.ExecuteQueryWithResult(Req, rs, i)
            End Select

            ' récupération du résultat le plus proche de la date du jour pour la période
            If i Then
                Select Case frmSale.DefInstance.MoreInfo.MIType
                    Case EMoreInfoType.Period
                        GNow = New GBasic.GBDate
                        GNow.Value = Now

                        ' For today, the loop skips sessions that have already started. Example:
                        ' with sessions at 09:00 and 14:00 and a current time of 11:30, the 09:00
                        ' row is skipped and 14:00 becomes FirstInfo. If every session has
                        ' started, FirstInfo stays unset but the list stays usable.
                        If GGlobal.SOperation.StartValidityDate.IsToday Then
                            While Not rs.EOF
                                GStartDate.Value = rs.rdoColumns("StartDate").Value

                                If GStartDate.IsSupOrEgalTo(GNow) Then Exit While

                                rs.MoveNext()
                            End While

                            If Not rs.EOF Then
                                FirstInfo.SQLToVB(rs.rdoColumns("tCode").Value)
                                lstMoreInfo.Enabled = True
                                cmdOk.Visible = True
                            Else
                                lstMoreInfo.Enabled = True
                                cmdOk.Visible = True
                            End If

                        Else    ' prestation future
                            ' For a future date, the earliest session of that day is taken. For a
                            ' past date, the list and OK are disabled.
                            If GGlobal.SOperation.StartValidityDate.IsSupTo(GNow) Then
                                FirstInfo.SQLToVB(rs.rdoColumns("tCode").Value)
                                lstMoreInfo.Enabled = True
                                cmdOk.Visible = True
                            Else        ' prestation past
                                lstMoreInfo.Enabled = False
                                cmdOk.Visible = False
                            End If
                        End If
                    Case Else
                        FirstInfo.SQLToVB(rs.rdoColumns("tCode").Value)
                        lstMoreInfo.Enabled = True
                        cmdOk.Visible = True
                End Select     'End Select choix type InformationList
            Else
                ' With no entries, no free edit and an obligatory value, the only way out is to
                ' cancel the whole operation.
                If (Not frmSale.DefInstance.MoreInfo.FreeEdit.Value) And frmSale.DefInstance.Obligatory.Value Then
                    cmdOk.Enabled = False
                    cmdAllOK.Enabled = False
                    cmdCancel.Visible = False
                    cmdCancelOperation.Visible = True
                    cmdCancelOperation.Enabled = True
                End If
            End If


            If Not rs Is Nothing Then rs.Close()
            ' A configured default value wins for new entries. Otherwise the value loaded from
            ' Info is selected.
            If frmSale.DefInstance.MoreInfo.DefaultValue.Value <> "" And Not Me.IsUpdate Then
                lstMoreInfo.SelectedValue = frmSale.DefInstance.MoreInfo.DefaultValue.Value
            Else
                lstMoreInfo.SelectedValue = sInfo
            End If


        End If

        ' Free-text editors appear when no info list is configured, or alongside the list when
        ' FreeEdit is set. The string types use the mask, which PositionInfo swaps for the
        ' multi-line box when MultiLine is set. Every other type uses the numeric editor.
        If (frmSale.DefInstance.MoreInfo.InfoList_CompanyCode.Value = "" AndAlso frmSale.DefInstance.MoreInfo.InfoListCode.Value = "") Or frmSale.DefInstance.MoreInfo.FreeEdit.Value Then
            If frmSale.DefInstance.MoreInfo.MIType = EMoreInfoType.StringMultiLine OrElse frmSale.DefInstance.MoreInfo.MIType = EMoreInfoType.StringSingleLine Then
                GMskMoreInfo.Visible = True
                PositionInfo()
                ' An explicit Format mask takes precedence over MaxLength. A MaxLength of 0 leaves
                ' the editor's own limit in place.
                If frmSale.DefInstance.MoreInfo.Format.Value <> "" Then
                    GMskMoreInfo.Mask = frmSale.DefInstance.MoreInfo.Format.Value
                ElseIf frmSale.DefInstance.MoreInfo.MaxLength <> 0 Then
                    If frmSale.DefInstance.MoreInfo.MultiLine.Value Then
                        txtMultiLine.MaxLength = frmSale.DefInstance.MoreInfo.MaxLength
                    Else
                        GMskMoreInfo.MaxLength = frmSale.DefInstance.MoreInfo.MaxLength
                    End If
                End If
                If frmSale.DefInstance.MoreInfo.MultiLine.Value Then
                    If frmSale.DefInstance.MoreInfo.DefaultValue.Value <> "" And Not Me.IsUpdate Then
                        txtMultiLine.Text = frmSale.DefInstance.MoreInfo.DefaultValue.Value
                    Else
                        txtMultiLine.Text = sInfo
                    End If
                Else
                    If frmSale.DefInstance.MoreInfo.DefaultValue.Value <> "" And Not Me.IsUpdate Then
                        GMskMoreInfo.Text = frmSale.DefInstance.MoreInfo.DefaultValue.Value
                    Else
                        GMskMoreInfo.Text = sInfo
                    End If
                End If
            Else
                GNumMoreInfo.Visible = True
                PositionInfo()
                If frmSale.DefInstance.MoreInfo.MaxLength > 0 Then
                    GNumMoreInfo.MaxLength = frmSale.DefInstance.MoreInfo.MaxLength
                Else
                    ' Without MaxLength, the limit is 11. The default mask is one "9" per allowed
                    ' character, so a MaxLength of 4 gives "9999".
                    GNumMoreInfo.MaxLength = 11
                End If
                If frmSale.DefInstance.MoreInfo.Format.Value <> "" Then
                    GNumMoreInfo.Mask = frmSale.DefInstance.MoreInfo.Format.Value
                Else
                    GNumMoreInfo.Mask = New String("9"c, GNumMoreInfo.MaxLength)
                End If
                If frmSale.DefInstance.MoreInfo.DefaultValue.Value <> "" And Not Me.IsUpdate Then
                    GNumMoreInfo.Text = frmSale.DefInstance.MoreInfo.DefaultValue.Value
                Else
                    GNumMoreInfo.Text = sInfo
                End If
            End If
        End If
        ' On an update, Cancel is hidden.
        If IsUpdate Then
            cmdCancel.Visible = False
        End If
        LoadMessage()
        ' Sets the initial selection and the working value in the same order as above. For a new
        ' entry, the default is written into Info too. A non-period type keeps an existing Info.
        ' Otherwise FirstInfo replaces Info, which for a period means the nearest session even on
        ' an update.
        If frmSale.DefInstance.MoreInfo.DefaultValue.Value <> "" And Not Me.IsUpdate Then
            lstMoreInfo.SelectedValue = frmSale.DefInstance.MoreInfo.DefaultValue.Value
            frmSale.DefInstance.SSaleMoreInfo.Info.Value = frmSale.DefInstance.MoreInfo.DefaultValue.Value
        Else
            If frmSale.DefInstance.SSaleMoreInfo.Info.Value <> "" And frmSale.DefInstance.MoreInfo.MIType <> EMoreInfoType.Period Then
                lstMoreInfo.SelectedValue = frmSale.DefInstance.SSaleMoreInfo.Info.Value
            Else
                lstMoreInfo.SelectedValue = FirstInfo.Value
                frmSale.DefInstance.SSaleMoreInfo.Info.Value = FirstInfo.Value
            End If
        End If

    End Sub


	Private Sub LoadMessage()
		cmdOk.Text = GGlobal.MMessage.FindMessage(EUISaleDomain.EUISDMoreInfo, ELabel.EmnuOk)
		cmdAllOK.Text = GGlobal.MMessage.FindMessage(EUISaleDomain.EUISDMoreInfo, ELabel.EmnuAllOK)
		cmdCancel.Text = GGlobal.MMessage.FindMessage(EUISaleDomain.EUISDMoreInfo, ELabel.EmnuCancel)
		cmdCancelOperation.Text = GGlobal.MMessage.FindMessage(EUISaleDomain.EUISDMoreInfo, ELabel.EcmdCancelOperation)
	End Sub
	
	
	Private Sub GMskMoreInfo_Change(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles GMskMoreInfo.Change
		If frmSale.DefInstance.SSaleMoreInfo.Info.Value <> GMskMoreInfo.Text Then
			frmSale.DefInstance.SSaleMoreInfo.Info.Value = GMskMoreInfo.Text
			UpdateContextFromMask()
		End If
	End Sub


	
	''' <summary>
	''' Called after the list or a seeding step has changed Info. It pushes Info into every visible
	''' editor and then recomputes the buttons.
	''' </summary>
	Private Sub UpdateContextFromList()
		If GMskMoreInfo.Visible Then
			GMskMoreInfo.Text = frmSale.DefInstance.SSaleMoreInfo.Info.Value
		End If
		If GNumMoreInfo.Visible Then
			GNumMoreInfo.Text = frmSale.DefInstance.SSaleMoreInfo.Info.Value
		End If
		If txtMultiLine.Visible Then
			txtMultiLine.Text = frmSale.DefInstance.SSaleMoreInfo.Info.Value
		End If
		If lstMoreInfo.Visible Then
			lstMoreInfo.SelectedValue = frmSale.DefInstance.SSaleMoreInfo.Info.Value
		End If
		
		UpdateContext()
	End Sub
	
	
	''' <summary>
	''' Called after a text editor has changed Info. Only the list needs to follow, because the
	''' typing editor already shows the value.
	''' </summary>
	Private Sub UpdateContextFromMask()
		If lstMoreInfo.Visible Then
			lstMoreInfo.SelectedValue = frmSale.DefInstance.SSaleMoreInfo.Info.Value
		End If
		UpdateContext()
	End Sub
	
	
	Private Sub UpdateContext()
		Dim bOkButtonActive As Boolean
		
		' OK is enabled unless the trimmed value is blank while a value is obligatory.
		bOkButtonActive = Not (Trim(frmSale.DefInstance.SSaleMoreInfo.Info.Value) = "" And frmSale.DefInstance.Obligatory.Value)
		
		' For free or list-less entry, a minimum length also applies. Example: with MinLength 3,
		' "AB" keeps OK disabled and "ABC" enables it.
		If (frmSale.DefInstance.MoreInfo.InfoList_CompanyCode.Value = "" OrElse frmSale.DefInstance.MoreInfo.InfoListCode.Value = "") Or frmSale.DefInstance.MoreInfo.FreeEdit.Value Then
			bOkButtonActive = bOkButtonActive And (Len(frmSale.DefInstance.SSaleMoreInfo.Info.Value) >= frmSale.DefInstance.MoreInfo.MinLength)
		End If
		
		If bOkButtonActive Then
			cmdOk.Enabled = True
			cmdAllOK.Enabled = True
		Else
			cmdOk.Enabled = False
			cmdAllOK.Enabled = False
		End If
		
		' Recomputed here because it shares the same visibility rule used in Load.
		cmdAllOK.Visible = frmSale.DefInstance.OKForAll And frmSale.DefInstance.MoreInfo.ProcessType = EMoreInfoProcess.Standard
	End Sub
	
	
	
	''' <summary>
	''' Only ever switches to the multi-line box. When MultiLine is off, the visibility already set
	''' by the caller is left unchanged.
	''' </summary>
	Private Sub PositionInfo()
		
		If frmSale.DefInstance.MoreInfo.MultiLine.Value Then
			txtMultiLine.Visible = True
			GMskMoreInfo.Visible = False
			GNumMoreInfo.Visible = False
		End If
		
		
	End Sub
	
	
	Private Sub GNumMoreInfo_Change(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles GNumMoreInfo.Change
		' The comparison stops the echo from UpdateContextFromList setting the same text from
		' being handled again.
		If frmSale.DefInstance.SSaleMoreInfo.Info.Value <> GNumMoreInfo.Text Then
			frmSale.DefInstance.SSaleMoreInfo.Info.Value = GNumMoreInfo.Text
			UpdateContextFromMask()
		End If
	End Sub
	
	
    Private Sub txtMultiLine_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtMultiLine.TextChanged
        ' Ignores text set before Load has started. Apart from that, it mirrors the mask and
        ' numeric change handlers.
        If bComponentsLoaded Then
            If frmSale.DefInstance.SSaleMoreInfo.Info.Value <> txtMultiLine.Text Then
                frmSale.DefInstance.SSaleMoreInfo.Info.Value = txtMultiLine.Text
                UpdateContextFromMask()
            End If
        End If
    End Sub

	Private Sub txtMultiLine_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtMultiLine.Enter
        ' Selects all existing text on entry, so typing replaces the value.
        txtMultiLine.SelectionStart = 0
        txtMultiLine.SelectionLength = Len(txtMultiLine.Text)
    End Sub
End Class
