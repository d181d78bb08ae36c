' Lets the user review and rewrite paper stock for each paper, in one of two modes chosen by
' GGlobal.PaperAppro. Without it, the first tab edits SStock number ranges in the List grid. With
' it, the second tab edits supply operations (SPaperOperation) in the TDBStock grid. At load, one
' GXArray per paper is built from the database and stored in Xs or Ys under the paper's company
' code joined to its paper code, while DPapers maps each combo index, as a string, to its paper.
' Selecting a paper looks up its array into the shared field X or Y and binds it to the grid, so
' edits land directly in the stored array. OK validates every row through ControlPaperUsage or
' ControlPaperStock and, inside one GSL transaction, deletes and re-adds the stored rows; a
' success flag is carried through every step, so the first failure skips the rest.
Option Strict Off
Option Explicit On

Imports GGCLient.GUUser
Imports GUI

''' <summary>
''' Callers can set PaperConsoListIndex before showing the form and read bShowControlStock after it
''' closes.
''' </summary>
Friend Class frmStock
	Inherits System.Windows.Forms.Form
	
	''' <summary>
	''' Indexes of the form's texts, each passed with the same group number to
	''' GGlobal.MMessage.FindMessage, mostly in loadMessage; the values must line up with the
	''' entries of the message table.
	''' </summary>
	Private Enum ELabel
		ETitle = 0
		ELHelp = 1
		ELCancel = 2
		ELOK = 3
		ELlblPaper = 4
		ELfraStock = 5
		EColStartDate = 6
		EColEndDate = 7
		ELcmdNew = 8
		ELcmdDel = 9
        ELCmndAddPap = 10
		ELCmndDelPap = 11
        ELFraAppro = 12
        ELTabNum = 13
        ELTabStk = 14
		ELe1 = 15
		ELe2 = 16
        ELTDStNum = 17
        ELTDEndNum = 18
        ELTDQty = 19
        ELTDPaper = 20
		EColNoPrint = 21
        ELe3 = 22
        EColComments = 23
	End Enum
	
	''' <summary>
	''' Combo index preselected in stock mode; Load falls back to index 0 when the value is not
	''' below the number of listed papers.
	''' </summary>
	Public PaperConsoListIndex As Short
	
	Private Const NBSPACE1 As Short = 8
	Private Const NBSPACE2 As Short = 25
	
	''' <summary>
	''' Papers in combo order, keyed by the combo index as a trimmed string ("0", "1", ...), so
	''' Trim(Str(SelectedIndex)) finds the selected paper; the positions used by DPapers.Item(i) run
	''' from 1.
	''' </summary>
	Private DPapers As New GDevice.GCollectionGDevPaper
	''' <summary>
	''' SStock arrays, one per paper, keyed by company code followed directly by paper code; filled
	''' by LoadGrid.
	''' </summary>
	Private Xs As New GCollectionGXArray
	''' <summary>
	''' Supply operation arrays, one per paper, with the same key as Xs; filled by LoadStock.
	''' </summary>
	Private Ys As New GCollectionGXArray
	Private Modify As Boolean
	''' <summary>
	''' True only after Cancel, which makes frmStock_Closing ask for confirmation; OK closes while
	''' it is False and so without a prompt.
	''' </summary>
	Private cal As Boolean

    ''' <summary>
    ''' Column indexes. CREF, CSTART, CEND, CNPQ, CQTY and CCOM address the SStock array X
    ''' (reference, StartNum, EndNum, NoPrintedPaperQty, Quantity, NPPQRemark). CSTNUM, CENNUM and
    ''' CQUATY address the operation array Y (start, end, quantity), and List_BeforeColUpdate also
    ''' uses CSTNUM and CENNUM on List since they equal CSTART and CEND.
    ''' </summary>
    Private Const CREF As Short = 0
    Private Const CSTART As Short = 1
    Private Const CEND As Short = 2
    Private Const CSTNUM As Short = 1
    Private Const CENNUM As Short = 2
    Private Const CQUATY As Short = 3
    Private Const CNPQ As Short = 3
    Private Const CQTY As Short = 4
    Private Const CCOM As Short = 5

	''' <summary>
	''' Row count shared by two methods: LoadStock receives the query count in it, and
	''' CmndDelPap_Click stores the number of rows left after a delete.
	''' </summary>
	Private NbrP As Integer
	''' <summary>
	''' Array currently bound to List or being checked in cmdOk_Click; FindX replaces it, and sets
	''' it to Nothing when the key is missing.
	''' </summary>
	Private X As GXArray
	''' <summary>
	''' Paper selected in the visible combo; ControlPaperStock compares it with the checked paper to
	''' decide whether visible cells must be cleared too.
	''' </summary>
	Private CurPaper As GDevice.GDevPaper
	''' <summary>
	''' Operation array bound to TDBStock or being checked; FindY replaces it the same way FindX
	''' replaces X.
	''' </summary>
	Private Y As New GUI.GXArray
	''' <summary>
	''' Messages from loadMessage. e1 is shown for rows whose numbers and quantity don't fit
	''' together, and e2 for rows refused by the model or operation data or for edits to rows of
	''' another cash state. e3 is shown when deleting a row with no reference.
	''' </summary>
	Private e1, e2, e3 As String

    ''' <summary>
    ''' Set to True after a successful save in stock mode, for the caller to read once the form is
    ''' closed.
    ''' </summary>
    Public bShowControlStock As Boolean

    ''' <summary>
    ''' Switches the List grid to the newly selected paper's SStock array.
    ''' </summary>
    Private Sub CboPaper_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CboPaper.SelectedIndexChanged

        CurPaper = DPapers.FindItem(Trim(Str(Me.CboPaper.SelectedIndex)))
        If Not CurPaper Is Nothing Then
            ' Commits pending cell edits into the array still bound, before X is replaced by the
            ' new paper's array.
            Me.List.UpdateData()
            ' FindX stores the found array in the field X (passed ByRef) and moves List to row 0;
            ' if the key is missing, the grid keeps its old binding.
            If FindX(CurPaper.CompanyCode.Value & CurPaper.PaperCode.Value, X) Then
                X.BindToGrid(Me.List)
                Me.CmdDelete.Enabled = (X.NumberOfRows > 0)
            End If
        End If

    End Sub
	
	''' <summary>
	''' Same switch for the supply tab, using TDBStock, Y and FindY.
	''' </summary>
	Private Sub CboPaperS_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CboPaperS.SelectedIndexChanged
		
		CurPaper = DPapers.FindItem(Trim(Str(Me.CboPaperS.SelectedIndex)))
		If Not CurPaper Is Nothing Then
			Me.TDBStock.Update()
			If FindY(CurPaper.CompanyCode.Value & CurPaper.PaperCode.Value, Y) Then
				Y.BindToGrid(Me.TDBStock)
				Me.TDBStock.Refresh()
				Me.CmndDelPap.Enabled = (Y.NumberOfRows > 0)
			End If
		End If
		
	End Sub
	
	Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click
		' Makes frmStock_Closing ask for confirmation before this close completes.
		cal = True
		Me.Close()
	End Sub
	
	''' <summary>
	''' Deletes the bookmarked SStock row from X after confirmation; the database changes only when
	''' OK rewrites all rows.
	''' </summary>
	Private Sub CmdDelete_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CmdDelete.Click
		
		Dim number As Short
		Dim reply As MsgBoxResult
		Dim Index As Integer
		
		number = Me.List.Bookmark
		If number >= 0 Then
			reply = GMessageBox.Display
			If reply = MsgBoxResult.Yes Then
				Me.List.UpdateData()
				X.RemoveRowAt(number)
				Index = X.NumberOfRows
				' Keeps the cursor on the row before the deleted one: deleting row 3 of 5 leaves 4
				' rows and bookmark 2, while deleting row 0 stays on 0.
				If Index > 0 Then
					If number > 0 Then
                        Me.List.Bookmark = number - 1
					Else
                        Me.List.Bookmark = 0
					End If
				End If
                Me.List.Refresh()
				If Index = 0 Then Me.CmdDelete.Enabled = False
			End If
		End If
	End Sub
	
	Private Sub CmdHelp_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdHelp.Click
		GGlobal.UI.Help.DisplayTopic(Me.Handle.ToInt32, "GUISale_Paper.htm")
	End Sub
	
	''' <summary>
	''' Appends a blank SStock row for the current paper, prefilled with the number after the last
	''' one recorded in SLastPaperNumber.
	''' </summary>
	Private Sub CmdNew_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CmdNew.Click
		Dim rs As DAO.Recordset = Nothing
		Dim sql As String
		Dim r As Integer
		Dim NbP As Integer
		
        List.UpdateData()

		' NbP is the old row count and so the index of the appended row: with 4 rows, the new row
		' is row 4.
		NbP = X.NumberOfRows
		X.NumberOfRows = X.NumberOfRows + 1
		
		sql = "SELECT LNumber FROM SLastPaperNumber"
		sql = sql & " WHERE PaperCompanyCode" & CurPaper.CompanyCode.VBtoSQLEgal
		sql = sql & " AND PaperCode" & CurPaper.PaperCode.VBtoSQLEgal
		
		' The start number is LNumber + 1, for example 1500 gives "1501"; if the query fails or
		' finds no row, the start stays blank.
		If GGlobal.MDB.ExecuteQueryWithResult(sql, rs, r) And r > 0 Then
			X.Value(NbP, 1) = CStr(rs.Fields("LNumber").Value + 1)
		Else
			X.Value(NbP, 1) = ""
		End If
		
		' Reference 0 keeps column 0 non-blank, which ControlPaperUsage requires before it
		' validates the row.
		X.Value(NbP, 0) = 0
		X.Value(NbP, 2) = ""
		X.Value(NbP, 4) = ""
		X.Value(NbP, 3) = ""
		X.Value(NbP, 5) = ""
		
		Me.List.Bookmark = NbP
        Call UpdateContext()
		Me.List.Refresh()
		Me.CmdDelete.Enabled = True
		
		' The recordset is closed only when the query returned one.
		If Not rs Is Nothing Then rs.Close()
		List.Focus()
		
	End Sub
	
	''' <summary>
	''' Validates and saves the rows of every paper, not only the displayed one, in a single
	''' transaction. Error_Renamed holds True while all steps succeed, and each step runs only if it
	''' is still True, so after the first failure no further rows are checked or written.
	''' </summary>
	Private Sub cmdOk_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOK.Click
		Dim i As Short
		Dim Qty, cii, cij As String
		Dim aux1 As String
		Dim Pap As GDevice.GDevPaper
		Dim NbP As Integer
		Dim LineOK As Boolean
		Dim r As Integer
		Dim SStock As GSale.GSStock
		Dim SSPaperManagement As GSale.GSPaperManagement
		Dim SSPaperOperation As GSPaperOperation
		Dim Error_Renamed As Boolean
		Dim amessage As New GBasic.GBString
		Dim rs As DAO.Recordset = Nothing
		Dim Number As Integer
		Dim LSNumber As GSLastPaperNumber
		Dim sql As String
		
		Error_Renamed = True
		LineOK = True
		' Commits grid edits into X and Y before they are read.
		Me.List.Update()
		Me.TDBStock.Update()
		' If the transaction cannot begin, the flag is False and every step below is skipped.
		Error_Renamed = UpgradeSupport.GSaleGSLGlobal_definst.GSL.BeginTransaction()
		
		Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
		
		If Not GGlobal.PaperAppro Then
			
			'~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~
			''On efface la gestion actuelle : SPaperManagement
			'        SPaperManagement Gestion de stock par caisse
			'~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~
			
			For i = 1 To DPapers.Count
				'~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~
				''On efface la gestion actuelle : SStock -- SPaperManagement
				'        SStock Gestion de stock globale
				'~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~
				
				Pap = DPapers.Item(i)
				' Removes all SStock rows of the paper; the rows in X are then added back one by
				' one.
				If Error_Renamed Then Error_Renamed = UpgradeSupport.GSaleGSLGlobal_definst.GSL.DeleteAllSStock(Pap.CompanyCode, Pap.PaperCode, False)
				If Error_Renamed Then
					' FindX puts this paper's array into X and also moves List's bookmark to row
					' 0.
					Error_Renamed = FindX(Pap.CompanyCode.Value & Pap.PaperCode.Value, X)
					If Error_Renamed Then
						For Number = X.LowerBound(1) To X.UpperBound(1)
							
							' May fill in a blank end number or quantity in X before the values
							' are copied, and sets LineOK to False when the row itself is
							' rejected.
							If Error_Renamed Then Error_Renamed = ControlPaperUsage(Number, Pap.CompanyCode, Pap.PaperCode, LineOK)
							
							If Error_Renamed Then
								SStock = New GSale.GSStock
								SStock.PaperCompanyCode.Value = Pap.CompanyCode.Value
								SStock.PaperCode.Value = Pap.PaperCode.Value
								' Errors from assigning blank or non-numeric cells are ignored, so
								' those properties are not set and the save goes on.
								On Error Resume Next
								SStock.StartNum = X.Value(Number, 1)
								SStock.EndNum = X.Value(Number, 2)
								SStock.Quantity = X.Value(Number, 4)
								SStock.NoPrintedPaperQty = X.Value(Number, 3)
								SStock.NPPQRemark.Value = X.Value(Number, 5)
								On Error GoTo 0
								
								Error_Renamed = SStock.AddNew(False)
								' Once the row is added, outside adjustment mode SLastPaperNumber is
								' always written. In adjustment mode it is written only when the UI
								' cash desk is the one of the current cash state.
								If Error_Renamed AndAlso (UI.CurrentMode <> GDeclaration.EUISaleMode.EUISMadj Or UI.CashDesk.Code.Value = UpgradeSupport.GSaleGSLGlobal_definst.GSL.SCashState.CashDeskCode.Value) Then
									
									sql = "SELECT LNumber FROM SLastPaperNumber"
									sql = sql & " WHERE PaperCompanyCode" & Pap.CompanyCode.VBtoSQLEgal
									sql = sql & " AND PaperCode" & Pap.PaperCode.VBtoSQLEgal
									
									Error_Renamed = GGlobal.MDB.ExecuteQueryWithResult(sql, rs, r)
									If Error_Renamed Then
										LSNumber = New GSLastPaperNumber
										LSNumber.PaperCode.Value = Pap.PaperCode.Value
										LSNumber.PaperCompanyCode.Value = Pap.CompanyCode.Value
										' The row's end number becomes the last used number; each
										' row overwrites it, so the value kept is the end number
										' of the last row in grid order.
										LSNumber.Number = X.Value(Number, 2)
										
										' An existing SLastPaperNumber row for the paper is
										' updated, otherwise one is added.
										If Not rs.EOF Then
											Error_Renamed = LSNumber.Update(False)
										Else
											Error_Renamed = LSNumber.AddNew(False)
										End If
										rs.Close()
									End If
								End If
							End If
						Next Number
					End If
				End If
			Next i
			
		Else
			
			'~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~
			''On efface tous les mouvements de stock rattachés à l'affaiblage
			'        SPaperOperation Mouvements de stock / distribution
			'        des papiers
			'        où on peut retirer déa vendu
			'~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~
			If Error_Renamed Then
				' The delete is given the current cash state reference; the rows rebuilt below are
				' only those with a filled reference column, which LoadStock gives only to that
				' cash state's operations.
				Error_Renamed = GGlobal.MSCashDesk.DeleteAllSPaperOperation(UI.CompanyCode, UpgradeSupport.GSaleGSLGlobal_definst.GSL.SCashState.InternalRef, False)
				For i = 1 To DPapers.Count
					'~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~
					''On efface la gestion actuelle : SPaperManagement
					'        SPaperManagement Gestion de stock par caisse
					'~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~
					
					Pap = DPapers.Item(i)
					' SPaperManagement is cleared per paper and rebuilt from the same rows as the
					' operations.
					If Error_Renamed Then Error_Renamed = UpgradeSupport.GSaleGSLGlobal_definst.GSL.DeleteAllSPaperManagement(Pap.CompanyCode, Pap.PaperCode, False)
					If Error_Renamed Then Error_Renamed = FindY(Pap.CompanyCode.Value & Pap.PaperCode.Value, Y)
					If Error_Renamed Then
						
						For Number = Y.LowerBound(1) To Y.UpperBound(1)
							
							' Rows with a blank reference belong to another cash state and are
							' neither checked nor written.
							If Not CStr(Y.Value(Number, 0)) = "" Then
								If Error_Renamed Then Error_Renamed = ControlPaperStock(Number, Pap.PaperCode, LineOK)
								If Error_Renamed Then
									
									SSPaperOperation = New GSPaperOperation
									SSPaperOperation.EndNum = Y.Value(Number, 2)
									SSPaperOperation.PaperCode.Value = Pap.PaperCode.Value
									SSPaperOperation.PaperCompanyCode.Value = UI.CompanyCode.Value
									SSPaperOperation.Quantity = Y.Value(Number, 3)
									SSPaperOperation.StartNum = Y.Value(Number, 1)
									SSPaperOperation.SCashStateInternalRef.Value = UpgradeSupport.GSaleGSLGlobal_definst.GSL.SCashState.InternalRef.Value
									Error_Renamed = SSPaperOperation.AddNew(False)
								End If
								' The management row is added only if the operation row was added.
								If Error_Renamed Then
									
									SSPaperManagement = New GSale.GSPaperManagement
									SSPaperManagement.EndNum = Y.Value(Number, 2)
									SSPaperManagement.PaperCode.Value = Pap.PaperCode.Value
									SSPaperManagement.PaperCompanyCode.Value = UI.CompanyCode.Value
									SSPaperManagement.Quantity = Y.Value(Number, 3)
									SSPaperManagement.StartNum = Y.Value(Number, 1)
									Error_Renamed = SSPaperManagement.AddNew(False)
									
								End If
							End If
							
						Next Number
						
					End If
					
				Next i
			End If
			
		End If
		
		Me.Cursor = System.Windows.Forms.Cursors.Default
		
		' The success flag is passed to end the transaction, so all changes made above, in either
		' branch, are handled as one unit.
		UpgradeSupport.GSaleGSLGlobal_definst.GSL.EndTransaction(Error_Renamed)
		If Error_Renamed Then
			Me.Close()
			' Stock mode tells the caller through bShowControlStock that a save happened.
			If Not GGlobal.PaperAppro Then
				bShowControlStock = True
			End If
		Else
			' When LineOK is False, the control functions have already shown a message for the
			' rejected row. Otherwise the failure came from a database step or from
			' BeginTransaction, and the data layer's error is shown.
			If LineOK Then GErrorMessage.Display(UpgradeSupport.GDataGDGlobal_definst.GD.Error, True)
		End If
		
	End Sub
	
	''' <summary>
	''' Inserts a new operation at the top, matching LoadStock's newest-first order.
	''' </summary>
	Private Sub CmndAddPap_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CmndAddPap.Click
		
		Me.TDBStock.UpdateData()
		Y.InsertRowAt(0)
		' A non-blank reference marks the row as one of the current cash state, so it is not
		' greyed, can be edited and deleted, and is saved by OK.
		Y.Value(0, 0) = "11"
		Y.Value(0, 1) = ""
		Y.Value(0, 2) = ""
		Y.Value(0, 3) = ""
		Me.TDBStock.Bookmark = 0
		Modify = True
		Me.TDBStock.Refresh()
		Me.CmndDelPap.Enabled = True
		TDBStock.Focus()
		
	End Sub
	
	''' <summary>
	''' Removes the bookmarked operation row from Y; rows of other cash states (blank reference) are
	''' refused with e3.
	''' </summary>
	Private Sub CmndDelPap_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CmndDelPap.Click
		
		Dim number As Short
		Dim reply As MsgBoxResult
		Dim temp_1 As Integer
		
		number = Me.TDBStock.Bookmark
		If number >= 0 Then
			If CStr(Y.Value(number, 0)) = "" Then
				GMessageBox.Exclamation(e3, GGlobal.MMessage.FindMessage(46, 0))
			Else
				reply = GMessageBox.Display
				If reply = MsgBoxResult.Yes Then
					' NbrP counts the remaining supply rows and drives the bookmark and button
					' state. It is set from the current rows before the row is removed.
					NbrP = Y.NumberOfRows - 1
					' Commits the pending edit unless the last remaining row is being removed.
					If NbrP <> 0 Then Me.TDBStock.Update()
					Y.Delete(1, number)
					temp_1 = NbrP
					' The bookmark goes to the previous row, or stays on 0 for the first; with no
					' rows left, the delete button is disabled.
					If temp_1 > 0 Then
						If number > 0 Then
							Me.TDBStock.Bookmark = number - 1
						Else
							Me.TDBStock.Bookmark = 0
						End If
					End If
					Me.TDBStock.Refresh()
					Modify = True
					If NbrP = 0 Then Me.CmndDelPap.Enabled = False
				End If
			End If
		End If
		
	End Sub
	
	''' <summary>
	''' Moves both grids to their first row each time the form is activated; any error here is
	''' ignored.
	''' </summary>
	Private Sub frmStock_Activated(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Activated
		On Error Resume Next
		If Me.List.VisibleRows > 0 Then
			Me.List.Bookmark = 0
			Me.List.Refresh()
		End If
		
		If Me.TDBStock.VisibleRows > 0 Then
			Me.TDBStock.Bookmark = 0
			Me.TDBStock.Refresh()
		End If
	End Sub
	
	''' <summary>
	''' Loads texts and data for the mode given by GGlobal.PaperAppro and removes the tab page of
	''' the other mode.
	''' </summary>
	Private Sub frmStock_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
		Dim aux_label As String
		
        Call GTDBGrid.SetFlatStyle(List)
        Call GTDBGrid.SetFlatStyle(TDBStock)

        Me.Cursor = System.Windows.Forms.Cursors.WaitCursor

        Call loadMessage()

        If GGlobal.PaperAppro Then

            SSTabPaper.TabPages.Remove(_SSTabPaper_TabPage0)
            ' Mono leaves the remaining page hidden when the selected one is removed.
            _SSTabPaper_TabPage1.Show()
            ' LoadComboPaper must run before LoadStock, which iterates DPapers to build Ys.
            Call LoadComboPaper()
            Call LoadStock()

            If DPapers.Count > 0 Then
                ' Setting the index also raises CboPaperS_SelectedIndexChanged; the lines below
                ' bind the same array again and also enable the add button.
                CboPaperS.SelectedIndex = 0
                CurPaper = DPapers.FindItem(Trim(Str(Me.CboPaperS.SelectedIndex)))
                If Not CurPaper Is Nothing Then
                    If FindY(CurPaper.CompanyCode.Value & CurPaper.PaperCode.Value, Y) Then
                        Y.BindToGrid(Me.TDBStock)
                        Me.CmndAddPap.Enabled = True
                        Me.CmndDelPap.Enabled = (Y.NumberOfRows > 0)
                    End If
                End If
            Else
                Me.CmndAddPap.Enabled = False
                Me.CmndDelPap.Enabled = False
            End If

        Else

            ' LoadPaper fills DPapers before LoadGrid builds one array per paper.
            Call LoadPaper()
            Call LoadGrid()
            SSTabPaper.TabPages.Remove(_SSTabPaper_TabPage1)

            If DPapers.Count > 0 Then

                ' Example: with three papers listed, an index of 5 falls back to 0.
                If Me.PaperConsoListIndex < CboPaper.Items.Count Then
                    CboPaper.SelectedIndex = Me.PaperConsoListIndex
                Else
                    CboPaper.SelectedIndex = 0
                End If

                CurPaper = DPapers.FindItem(Trim(Str(Me.CboPaper.SelectedIndex)))

                If Not CurPaper Is Nothing Then

                    If FindX(CurPaper.CompanyCode.Value & CurPaper.PaperCode.Value, X) Then

                        X.BindToGrid(Me.List)
                        Me.List.Refresh()
                        Me.CmdNew.Enabled = True
                        Me.CmdDelete.Enabled = (X.NumberOfRows > 0)

                    End If

                End If

            Else
                Me.CmdNew.Enabled = False
                Me.CmdDelete.Enabled = False
            End If

        End If

        Me.picStock.BackColor = System.Drawing.SystemColors.Control
        ' Reset so that only a later Cancel leads to the closing prompt.
        cal = False

        Me.Cursor = System.Windows.Forms.Cursors.Default
        ' OK is enabled only if the cashier has the SGDStock right.
        Call UpdateContext()

	End Sub

    ''' <summary>
    ''' Asks for confirmation only after Cancel and only for a cashier with the SGDStockUpd right.
    ''' Answering No keeps the form open and resets cal, so a later close without Cancel doesn't ask
    ''' again.
    ''' </summary>
    Private Sub frmStock_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        If cal And UI.Cashier.Allow("SGDStockUpd") Then
            If GMessageBox.Display(GUI.GDeclaration.ETypeMessageBox.EYesNo) = MsgBoxResult.No Then
                e.Cancel = True
                cal = False
            End If
        End If
    End Sub

    ''' <summary>
    ''' Fills CboPaper and DPapers with the papers of the stock tab. Outside adjustment mode they
    ''' come from the paper-type print supports; in adjustment mode they are every paper code of the
    ''' UI company.
    ''' </summary>
    Private Sub LoadPaper()
        Dim p As New GData.GPaper
        Dim s As New GBasic.GBString
        Dim Pap As GDevice.GDevPaper
        Dim str As String
        Dim Pos, i As Short
        Dim NbP As Integer
        Dim eof As Boolean
        Dim rs As GBasic.GMDBResultSet = Nothing

        Pos = 0
        Dim supports() As GData.GPrintSupport = GData.GPrintSupport.GetSupports(GDevice.GDeclaration.SupportTypeEnum.EPaper)

        ' NbP is the number of candidates: either the support count or the number of rows the
        ' query returned.
        If UI.CurrentMode <> GDeclaration.EUISaleMode.EUISMadj Then
            NbP = supports.Length
        Else
            Dim sql As String = "SELECT DISTINCT Code , Label"
            sql = sql & " FROM Paper"
            sql = sql & " WHERE Paper.CompanyCode" & UI.CompanyCode.VBtoSQLEgal
            UpgradeSupport.GDataGDGlobal_definst.GD.ExecuteQueryWithResult(sql, rs, NbP)
        End If

        For i = 1 To NbP
            If UI.CurrentMode <> GDeclaration.EUISaleMode.EUISMadj Then
                Pap = supports(i - 1).DevPaper
                ' Supports with no paper are skipped.
                If Pap Is Nothing Then Continue For
            Else
                Pap = New GDevice.GDevPaper()
                Pap.CompanyCode.Value = UI.CompanyCode.Value
                Pap.PaperCode.SQLToVB(rs.rdoColumns("code").Value)
            End If
            ' A paper already listed is skipped, and a paper that GD.FindPaper doesn't find is not
            ' listed.
            If Not FindDPaperWithCode(Pap.CompanyCode.Value, Pap.PaperCode.Value) Then
                If UpgradeSupport.GDataGDGlobal_definst.GD.FindPaper(Pap.CompanyCode, Pap.PaperCode, p) Then

                    ' Combo text: the code padded by Tabul to width 8, the label to width 25, then
                    ' the company code in brackets.
                    str = UpgradeSupport.GBasicGBGlobal_definst.GB.Tabul(p.Code.Value, 8) & UpgradeSupport.GBasicGBGlobal_definst.GB.Tabul(p.Label.Value, 25) & "(" & p.CompanyCode.Value & ")"
                    Me.CboPaper.Items.Insert(Pos, str)
                    Me.DPapers.Add(Pap, Trim(Pos))
                    ' Pos grows only for listed papers, so the combo index and the DPapers key
                    ' stay equal.
                    Pos = Pos + 1
                End If
            End If
            ' In adjustment mode the recordset advances on every pass, including passes for
            ' skipped papers.
            If UI.CurrentMode = GDeclaration.EUISaleMode.EUISMadj Then
                rs.MoveNext()
            End If

        Next i

        If Not rs Is Nothing Then rs.Close()


    End Sub

    ''' <summary>
    ''' Sets all captions and the e1 to e3 messages from the message table.
    ''' </summary>
    Private Sub loadMessage()
        Me.Text = GGlobal.MMessage.FindMessage(46, ELabel.ETitle)
        Me.cmdHelp.Text = GGlobal.MMessage.FindMessage(46, ELabel.ELHelp)
        Me.cmdCancel.Text = GGlobal.MMessage.FindMessage(46, ELabel.ELCancel)
        Me.cmdOK.Text = GGlobal.MMessage.FindMessage(46, ELabel.ELOK)
        Me.FraStock.Text = GGlobal.MMessage.FindMessage(46, ELabel.ELfraStock)
        Me.lblPaper.Text = GGlobal.MMessage.FindMessage(46, ELabel.ELlblPaper)
        Me.List.Columns(1).Caption = GGlobal.MMessage.FindMessage(46, ELabel.EColStartDate)
        Me.List.Columns(2).Caption = GGlobal.MMessage.FindMessage(46, ELabel.EColEndDate)
        Me.List.Columns(3).Caption = GGlobal.MMessage.FindMessage(46, ELabel.EColNoPrint)
        ' List column 4 reuses the quantity text also used for TDBStock.
        Me.List.Columns(4).Caption = GGlobal.MMessage.FindMessage(46, ELabel.ELTDQty)
        Me.List.Columns(5).Caption = GGlobal.MMessage.FindMessage(46, ELabel.EColComments)

        Me.CmdDelete.Text = GGlobal.MMessage.FindMessage(46, ELabel.ELcmdDel)
        Me.CmdNew.Text = GGlobal.MMessage.FindMessage(46, ELabel.ELcmdNew)
        Me.CmndAddPap.Text = GGlobal.MMessage.FindMessage(46, ELabel.ELCmndAddPap)
        Me.CmndDelPap.Text = GGlobal.MMessage.FindMessage(46, ELabel.ELCmndDelPap)

        Me.FraAppro.Text = GGlobal.MMessage.FindMessage(46, ELabel.ELFraAppro)
        Me.SSTabPaper.TabPages(0).Text = GGlobal.MMessage.FindMessage(46, ELabel.ELTabNum)
        Me.SSTabPaper.TabPages(1).Text = GGlobal.MMessage.FindMessage(46, ELabel.ELTabStk)

        e1 = GGlobal.MMessage.FindMessage(46, ELabel.ELe1)
        e2 = GGlobal.MMessage.FindMessage(46, ELabel.ELe2)

        Me.TDBStock.Columns(CSTNUM).Caption = GGlobal.MMessage.FindMessage(46, ELabel.ELTDStNum)
        Me.TDBStock.Columns(CENNUM).Caption = GGlobal.MMessage.FindMessage(46, ELabel.ELTDEndNum)
        Me.TDBStock.Columns(CQUATY).Caption = GGlobal.MMessage.FindMessage(46, ELabel.ELTDQty)

        Me.LblPaperS.Text = GGlobal.MMessage.FindMessage(46, ELabel.ELlblPaper)

        e3 = GGlobal.MMessage.FindMessage(46, ELabel.ELe3)
    End Sub

    Private Sub UpdateContext()
        If UI.Cashier.Allow("SGDStock") Then
            Me.cmdOK.Enabled = True
        Else
            Me.cmdOK.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Builds one SStock array per paper, ordered by start number. Columns are 0 InternalRef, 1
    ''' StartNum, 2 EndNum, 3 NoPrintedPaperQty, 4 Quantity and 5 NPPQRemark; the numbers are stored
    ''' as strings.
    ''' </summary>
    Private Sub LoadGrid()
        Dim str As String
        Dim xc As Double
        Dim rs2 As DAO.Recordset = Nothing
        Dim CompanyCode As New GBasic.GBString
        Dim r As Integer
        Dim inf, sup As Integer
        Dim i As Object
        Dim j As Short

        For j = 1 To DPapers.Count

            str = "SELECT InternalRef, StartNum, EndNum, Quantity, NoPrintedPaperQty, NPPQRemark "
            str = str & " FROM SStock "
            str = str & " WHERE PaperCompanyCode" & DPapers.Item(j).CompanyCode.VBtoSQLEgal
            str = str & " AND PaperCode" & DPapers.Item(j).PaperCode.VBtoSQLEgal
            str = str & " ORDER BY StartNum "

            ' A failed query stops the loop, so later papers get no array and FindX won't find
            ' them.
            If Not UpgradeSupport.GSaleGSLGlobal_definst.GSL.ExecuteQueryWithResult(str, rs2, r) Then Exit For

            X = New GUI.GXArray
            X.AddColumn(GetType(System.Object), 6)
            X.NumberOfRows = r

            For i = X.LowerBound(1) To X.UpperBound(1)

                xc = rs2.Fields("InternalRef").Value
                X.Value(i, 0) = xc

                inf = rs2.Fields("StartNum").Value
                ' For an Integer, Nothing equals 0, so a stored 0 shows as a blank cell: StartNum
                ' 0 gives "".
                If Not inf = Nothing Then
                    X.Value(i, 1) = CStr(inf)
                Else
                    X.Value(i, 1) = ""
                End If
                sup = rs2.Fields("EndNum").Value
                If Not sup = Nothing Then
                    X.Value(i, 2) = CStr(sup)
                Else
                    X.Value(i, 2) = ""
                End If

                sup = rs2.Fields("Quantity").Value
                If Not sup = Nothing Then
                    X.Value(i, 4) = CStr(sup)
                Else
                    X.Value(i, 4) = ""
                End If

                sup = rs2.Fields("NoPrintedPaperQty").Value
                If Not sup = Nothing Then
                    X.Value(i, 3) = CStr(sup)
                Else
                    X.Value(i, 3) = ""
                End If

                ' CompanyCode is only a GBString used here to convert the remark from its SQL
                ' form.
                Call CompanyCode.SQLToVB(rs2.Fields("NPPQRemark").Value)
                X.Value(i, 5) = CompanyCode.Value

                rs2.MoveNext()

            Next i

            rs2.Close()
            ' The key matches the one built by callers of FindX: company code, then paper code,
            ' without separator.
            Xs.Add(X, DPapers.Item(j).CompanyCode.Value & DPapers.Item(j).PaperCode.Value)

        Next j

    End Sub

    ''' <summary>
    ''' Checks a List cell before it is committed, and puts the old value back in both the grid and
    ''' X when the new value breaks the numbering. Blank values and remarks are always accepted, and
    ''' any conversion error, such as text in a number column, jumps to the revert at L1.
    ''' </summary>
    Private Sub List_BeforeColUpdate(ByVal eventSender As System.Object, ByVal eventArgs As C1.Win.C1TrueDBGrid.BeforeColUpdateEventArgs) Handles List.BeforeColUpdate
        On Error GoTo L1
        Dim c As Integer
        Dim row As Short
        Dim OldValue As Object
        Dim Pap As GData.GPaper
        Dim err1 As Boolean

        row = Me.List.Bookmark

        If Trim(Me.List.Columns(eventArgs.ColIndex).Value) = "" Then
            Exit Sub
        ElseIf eventArgs.ColIndex = CCOM Then
            Exit Sub
        Else
            c = Me.List.Columns(eventArgs.ColIndex).Value
        End If

        ' A start is accepted if no end is set or if start <= end; start 120 against end 100 falls
        ' through to L1.
        If eventArgs.ColIndex = CSTNUM Then

            If Not CStr(Me.List.Columns(CENNUM).Value) = "" Then
                If c <= CInt(Me.List.Columns(CENNUM).Value) Then Exit Sub
            Else
                Exit Sub
            End If

        ElseIf eventArgs.ColIndex = CENNUM Then

            If CStr(Me.List.Columns(CSTNUM).Value) = "" Then
                Exit Sub
            ElseIf c >= CInt(Me.List.Columns(CSTNUM).Value) Then
                ' A changed valid end clears the quantity, so ControlPaperUsage recomputes it at
                ' OK; for example, with start 1 and a quantity of 50, changing the end to 60
                ' clears the quantity.
                If Not CStr(Me.List.Columns(CQTY).Value) = "" Then
                    Me.List.Columns(CQTY).Value = ""
                    X.Value(row, CQTY) = ""
                End If
                Exit Sub
            Else
                GoTo L1
            End If

        ElseIf eventArgs.ColIndex = CQTY Then

            ' The quantity must equal end - start + 1 when both are set: start 1 and end 50 accept
            ' only 50.
            If CStr(Me.List.Columns(CSTNUM).Value) = "" OrElse CStr(Me.List.Columns(CENNUM).Value) = "" OrElse CInt(Me.List.Columns(CENNUM).Value) - CInt(Me.List.Columns(CSTNUM).Value) = c - 1 Then Exit Sub
        Else
            ' Other columns, such as the unprinted quantity, are not checked.
            Exit Sub
        End If

L1:
        row = Me.List.Bookmark
        Me.List.Columns(eventArgs.ColIndex).Value = eventArgs.OldValue
        OldValue = eventArgs.OldValue
        X.Value(row, eventArgs.ColIndex) = OldValue

	End Sub
	
	''' <summary>
	''' Linear scan of DPapers for a paper with the same company code and paper code.
	''' </summary>
	Public Function FindDPaperWithCode(ByVal CompanyCode As String, ByVal Code As String) As Boolean
		Dim i As Short
		Dim Paper As GDevice.GDevPaper
		
		For i = 1 To Me.DPapers.Count
			Paper = DPapers.Item(i)
			If (CompanyCode = Paper.CompanyCode.Value) And (Code = Paper.PaperCode.Value) Then
				FindDPaperWithCode = True
				Exit Function
			End If
		Next i
		
		FindDPaperWithCode = False
		
	End Function
	
	''' <summary>
	''' Looks up the array for a key into X, moving List to row 0 when the array has rows. Any error
	''' from the lookup counts as not found: X is set to Nothing and False is returned.
	''' </summary>
	Function FindX(ByRef Key As String, ByRef X As GXArray) As Boolean
		
		On Error GoTo L0
		X = Xs.Item(Key)
		If X.NumberOfRows > 0 Then Me.List.Bookmark = 0
		FindX = True
		Exit Function
		
L0: 
		FindX = False
		X = Nothing
		
	End Function
	
	''' <summary>
	''' Same as FindX, but for Ys and moving TDBStock.
	''' </summary>
	Function FindY(ByRef Key As String, ByRef Y As GXArray) As Boolean
		On Error GoTo L0
		Y = Ys.Item(Key)
        If Y.NumberOfRows > 0 Then Me.TDBStock.Bookmark = 0
		FindY = True
		Exit Function
		
L0: 
		FindY = False
		Y = Nothing
		
	End Function
	
	''' <summary>
	''' Validates one operation row of Y for a paper of the UI company, completing a blank end or
	''' quantity when possible, then checks the row against the cash desk model's CashDeskModelPaper
	''' data. On failure the cells are cleared in Y and, when the row is the one shown, in TDBStock.
	''' Returns True only when the paper was found and the row passed both checks; linkok receives
	''' the row's result.
	''' </summary>
	Private Function ControlPaperStock(ByVal StRow As Short, ByRef Code As GBasic.GBString, ByRef linkok As Boolean) As Boolean
        Dim error_renamed As Boolean

        Dim Pap As New GData.GPaper
		Dim sqlI As String
		Dim n As Integer
		
		' Rows of other cash states are rejected without a message.
		If CStr(Y.Value(StRow, 0)) = "" Then
			ControlPaperStock = False
		Else
			'-----------------------------------------------------------------------
			linkok = False
			error_renamed = UpgradeSupport.GDataGDGlobal_definst.GD.FindPaper(UI.CompanyCode, Code, Pap)
			
			If error_renamed Then
				
				' A sequential paper needs a start number plus either an end or a quantity; the
				' missing one is derived.
				If Pap.SequentialPaper.Value Then
					
					If Not CStr(Y.Value(StRow, CQUATY)) = "" Then
						
						If Not CStr(Y.Value(StRow, CSTNUM)) = "" Then
							
							If Not CStr(Y.Value(StRow, CENNUM)) = "" Then
								' Example: start 101 and end 150 need a quantity of 50.
								If (CInt(Y.Value(StRow, CENNUM)) - CInt(Y.Value(StRow, CSTNUM)) + 1 = CInt(Y.Value(StRow, CQUATY))) Then
									linkok = True
								Else
									linkok = False
								End If
							Else
								' Example: start 101 and quantity 50 give end 150.
								Y.Value(StRow, CENNUM) = CStr(CInt(Y.Value(StRow, CSTNUM)) - 1 + CInt(Y.Value(StRow, CQUATY)))
								linkok = True
							End If 
						Else
							linkok = False
						End If 
					Else
						
						If Not CStr(Y.Value(StRow, CSTNUM)) = "" Then
							
							If Not CStr(Y.Value(StRow, CENNUM)) = "" Then
								' Example: start 101 and end 150 give quantity 50.
								Y.Value(StRow, CQUATY) = CStr(CInt(Y.Value(StRow, CENNUM)) - CInt(Y.Value(StRow, CSTNUM)) + 1)
								linkok = True
							Else
								linkok = False
							End If 
						Else
							linkok = False
						End If 
					End If 
				Else ' Pap.SequentialPaper.Value = False
					' A non-sequential paper needs only a quantity; start and end are set to "0".
					If Not CStr(Y.Value(StRow, CQUATY)) = "" Then
						Y.Value(StRow, CENNUM) = "0"
						Y.Value(StRow, CSTNUM) = "0"
						linkok = True
					Else
						linkok = False
					End If 
				End If 
			End If 
			
			' Visible cells are cleared only if TDBStock shows this row of this paper; otherwise
			' only Y is cleared.
			Dim shownRow As Boolean = (TDBStock.Bookmark = StRow) AndAlso Not CurPaper Is Nothing AndAlso CurPaper.PaperCode.Value = Code.Value
			If Not linkok Then
				GMessageBox.Exclamation(e1 & " (" & Pap.Label.Value & ")", GGlobal.MMessage.FindMessage(46, 0))
				Y.Value(StRow, CSTNUM) = ""
				If shownRow Then TDBStock.Columns(CSTNUM).Value = ""
				Y.Value(StRow, CENNUM) = ""
				If shownRow Then TDBStock.Columns(CENNUM).Value = ""
				Y.Value(StRow, CQUATY) = ""
				If shownRow Then TDBStock.Columns(CQUATY).Value = ""
				TDBStock.Refresh()
			End If
		
			If error_renamed And linkok Then
				
				If Pap.SequentialPaper.Value Then
					' Test if the paper is referenced in the control devices
					sqlI = "SELECT StartNum,EndNum FROM CashDeskModelPaper "
					sqlI = sqlI & " WHERE CompanyCode" & UI.CompanyCode.VBtoSQLEgal
					sqlI = sqlI & " AND Paper_Code" & Code.VBtoSQLEgal
					sqlI = sqlI & " AND CashDeskModel_Code" & UI.CashDeskModel.Code.VBtoSQLEgal 
					' The row range must lie inside one model range: with a model range of 1 to
					' 1000, the range 101 to 150 passes and 950 to 1050 fails because 1050 is
					' above 1000.
					sqlI = sqlI & " AND StartNum <=" & CInt(Y.Value(StRow, CSTNUM))
					sqlI = sqlI & " AND EndNum >" & CInt(Y.Value(StRow, CSTNUM))
					sqlI = sqlI & " AND StartNum <" & CInt(Y.Value(StRow, CENNUM))
					sqlI = sqlI & " AND EndNum >=" & CInt(Y.Value(StRow, CENNUM))
					
					Dim rs_Renamed As GBasic.GMDBResultSet = Nothing
					error_renamed = UpgradeSupport.GDataGDGlobal_definst.GD.ExecuteQueryWithResult(sqlI, rs_Renamed, n)
	                If error_renamed Then
	                    If n > 0 Then
	                        linkok = True
	                    Else
	                        linkok = False
	                    End If
	                    rs_Renamed.Close()
	                End If
				Else
					
					sqlI = "SELECT Quantity FROM CashDeskModelPaper "
					sqlI = sqlI & " WHERE CompanyCode" & UI.CompanyCode.VBtoSQLEgal
					sqlI = sqlI & " AND Paper_Code" & Code.VBtoSQLEgal
					sqlI = sqlI & " AND CashDeskModel_Code" & UI.CashDeskModel.Code.VBtoSQLEgal
					
					Dim rs_Renamed As GBasic.GMDBResultSet = Nothing
					error_renamed = UpgradeSupport.GDataGDGlobal_definst.GD.ExecuteQueryWithResult(sqlI, rs_Renamed, n)
	                If error_renamed Then
	                    ' For a non-sequential paper, the quantity of the first returned model row
	                    ' must be at least the row quantity: 100 allows 80 but not 120.
	                    If CInt(rs_Renamed.rdoColumns("Quantity").Value) >= CInt(Y.Value(StRow, CQUATY)) Then
	                        linkok = True
	                    Else
	                        linkok = False
	                    End If
	                    rs_Renamed.Close()
	                End If
				End If
				
				If Not linkok Then
					GMessageBox.Exclamation(e2 & " (" & Pap.Label.Value & ")", GGlobal.MMessage.FindMessage(46, 0))
					Y.Value(StRow, CSTNUM) = ""
					If shownRow Then TDBStock.Columns(CSTNUM).Value = ""
					Y.Value(StRow, CENNUM) = ""
					If shownRow Then TDBStock.Columns(CENNUM).Value = ""
					Y.Value(StRow, CQUATY) = ""
					If shownRow Then TDBStock.Columns(CQUATY).Value = ""
					TDBStock.Refresh()
	            End If
	        End If

	        ControlPaperStock = error_renamed And linkok
		End If

    End Function

    ''' <summary>
    ''' Validates one SStock row of X. Start, end and quantity are completed and checked as in
    ''' ControlPaperStock, and the unprinted quantity may not exceed the quantity. The row is then
    ''' checked against SPaperOperation for papers with cash desk stock, and against
    ''' CashDeskModelPaper otherwise. Messages are shown, but cells are not cleared.
    ''' </summary>
    Private Function ControlPaperUsage(ByVal StRow As Short, ByRef CompanyCode As GBasic.GBString, ByRef Code As GBasic.GBString, ByRef linkok As Boolean) As Boolean
		' Initial values
		'-----------------------------------------------------------------------
		Dim error_renamed As Boolean
		Dim Pap As New GData.GPaper
		'-----------------------------------------------------------------------
		linkok = False
		
		If CStr(X.Value(StRow, CNPQ)) = "" Then
			X.Value(StRow, CNPQ) = "0"
		End If
		
		' A blank reference skips all checks, so linkok stays False and the row fails.
		If Not CStr(X.Value(StRow, 0)) = "" Then
			
			error_renamed = UpgradeSupport.GDataGDGlobal_definst.GD.FindPaper(CompanyCode, Code, Pap)
			
			If error_renamed Then
				
				If Pap.SequentialPaper.Value Then
					
					If Not CStr(X.Value(StRow, CQTY)) = "" Then 
						
						If Not CStr(X.Value(StRow, CSTART)) = "" Then 
							
							If Not CStr(X.Value(StRow, CEND)) = "" Then 
								If (CInt(X.Value(StRow, CEND)) - CInt(X.Value(StRow, CSTART)) + 1 = CInt(X.Value(StRow, CQTY))) Then
									linkok = True
								Else
									linkok = False
								End If
							Else
								Me.X.Value(StRow, CEND) = CStr(CInt(Me.X.Value(StRow, CSTART)) - 1 + CInt(Me.X.Value(StRow, CQTY)))
								linkok = True
							End If 
						Else
							linkok = False
						End If 
					Else
						If Not CStr(Me.X.Value(StRow, CSTART)) = "" Then
							If Not CStr(Me.X.Value(StRow, CEND)) = "" Then
								Me.X.Value(StRow, CQTY) = CStr(CInt(Me.X.Value(StRow, CEND)) - CInt(Me.X.Value(StRow, CSTART)) + 1)
								linkok = True
							Else
								linkok = False
							End If 
						Else
							linkok = False
						End If 
					End If 
				Else ' Pap.SequentialPaper.Value = False
					If Not CStr(Me.X.Value(StRow, CQTY)) = "" Then
						Me.X.Value(StRow, CEND) = "0"
						Me.X.Value(StRow, CSTART) = "0"
						linkok = True
					Else
						linkok = False
					End If 
				End If 

			End If
				
			' Example: a quantity of 50 with 60 unprinted is rejected.
			If linkok Then
				If CInt(Me.X.Value(StRow, CNPQ)) > CInt(Me.X.Value(StRow, CQTY)) Then
					'       Pour qu'il corresponde obligatoirement à un retour de marchandise
					'       et non à une variation de stock
                    linkok = False
                End If
			End If
			
			'----- LECTURE SUR BASE -----
			
		End If
		
		If Not linkok Then
			
			GMessageBox.Exclamation(e1 & " (" & Pap.Label.Value & ")", GGlobal.MMessage.FindMessage(46, 0))
			
		End If
		
		If error_renamed And linkok Then
			
			If Pap.CashDeskStock.Value Then
				' In adjustment mode on a cash desk other than the current cash state's, the
				' operation data is not consulted.
				If UI.CurrentMode = GDeclaration.EUISaleMode.EUISMadj And (UI.CashDesk.Code.Value <> UpgradeSupport.GSaleGSLGlobal_definst.GSL.SCashState.CashDeskCode.Value) Then
                    linkok = True
                Else
                    If Pap.SequentialPaper.Value Then
                        Dim sqlI As String
                        sqlI = "SELECT StartNum,EndNum FROM SPaperOperation "
                        sqlI = sqlI & " WHERE PaperCompanyCode" & UI.CompanyCode.VBtoSQLEgal
                        sqlI = sqlI & " AND PaperCode" & Pap.Code.VBtoSQLEgal
                        ' Same containment rule as for model ranges, applied to operation ranges
                        ' of the company and paper from any cash state.
                        sqlI = sqlI & " AND StartNum <=" & CInt(Me.X.Value(StRow, CSTART))
                        sqlI = sqlI & " AND EndNum >" & CInt(Me.X.Value(StRow, CSTART))
                        sqlI = sqlI & " AND StartNum <" & CInt(Me.X.Value(StRow, CEND))
                        sqlI = sqlI & " AND EndNum >=" & CInt(Me.X.Value(StRow, CEND))

                        Dim n As Integer
                        Dim rs As DAO.Recordset = Nothing
                        error_renamed = MDB.ExecuteQueryWithResult(sqlI, rs, n)
                        If error_renamed Then
                            If n > 0 Then
                                linkok = True
                            Else
                                linkok = False
                            End If
                            rs.Close()
                        End If
                    Else
                        Dim sqlI As String = "SELECT Quantity FROM SPaperOperation "
                        sqlI = sqlI & " WHERE PaperCompanyCode" & UI.CompanyCode.VBtoSQLEgal
                        sqlI = sqlI & " AND PaperCode" & Pap.Code.VBtoSQLEgal

                        Dim n As Integer
                        Dim rs As DAO.Recordset = Nothing
                        error_renamed = MDB.ExecuteQueryWithResult(sqlI, rs, n)
                        If error_renamed Then
                            ' With no operation row at all, the row is refused.
                            If n > 0 AndAlso CInt(rs.Fields("Quantity").Value) >= CInt(Me.X.Value(StRow, CQTY)) Then
                                linkok = True
                            Else
                                linkok = False
                            End If
                            rs.Close()
                        End If
                    End If
                End If
            Else
                ' Papers without cash desk stock are checked against the model limits, as
                ' ControlPaperStock does.
                If Pap.SequentialPaper.Value Then
                    Dim sqlI As String
                    sqlI = "SELECT StartNum,EndNum FROM CashDeskModelPaper "
                    sqlI = sqlI & " WHERE CompanyCode" & UI.CompanyCode.VBtoSQLEgal
                    sqlI = sqlI & " AND Paper_Code" & Pap.Code.VBtoSQLEgal
                    sqlI = sqlI & " AND CashDeskModel_Code" & UI.CashDeskModel.Code.VBtoSQLEgal
                    sqlI = sqlI & " AND StartNum <=" & CInt(Me.X.Value(StRow, CSTART))
                    sqlI = sqlI & " AND EndNum >" & CInt(Me.X.Value(StRow, CSTART))
                    sqlI = sqlI & " AND StartNum <" & CInt(Me.X.Value(StRow, CEND))
                    sqlI = sqlI & " AND EndNum >=" & CInt(Me.X.Value(StRow, CEND))

                    Dim n As Integer
                    Dim rs As GBasic.GMDBResultSet = Nothing
                    error_renamed = UpgradeSupport.GDataGDGlobal_definst.GD.ExecuteQueryWithResult(sqlI, rs, n)
                    If error_renamed Then
                        If n > 0 Then
                            linkok = True
                        Else
                            linkok = False
                        End If
                        rs.Close()
                    End If
                Else
                    Dim sqlI As String
                    Dim n As Integer
                    sqlI = "SELECT Quantity FROM CashDeskModelPaper "
                    sqlI = sqlI & " WHERE CompanyCode" & UI.CompanyCode.VBtoSQLEgal
                    sqlI = sqlI & " AND Paper_Code" & Pap.Code.VBtoSQLEgal
                    sqlI = sqlI & " AND CashDeskModel_Code=" & UI.CashDeskModel.Code.VBtoSQL
                    Dim rs As GBasic.GMDBResultSet = Nothing
                    error_renamed = UpgradeSupport.GDataGDGlobal_definst.GD.ExecuteQueryWithResult(sqlI, rs, n)
                    If error_renamed Then
                        If n > 0 Then
                            If CInt(rs.rdoColumns("Quantity").Value) >= CInt(Me.X.Value(StRow, CQTY)) Then
                                linkok = True
                            Else
                                linkok = False
                            End If
                        Else
                            linkok = False
                        End If
                        rs.Close()
                    End If
                End If
            End If

            If Not linkok Then

                GMessageBox.Exclamation(e2 & " (" & Pap.Label.Value & ")", GGlobal.MMessage.FindMessage(46, 0))

            End If
        End If

        ' True only if the paper was found, the row passed and every query ran.
        ControlPaperUsage = error_renamed And linkok

    End Function
	
	''' <summary>
	''' Focuses the paper combo matching the selected tab index; any error from focusing is ignored.
	''' </summary>
	Private Sub SSTabPaper_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles SSTabPaper.Enter
		On Error Resume Next
		If Me.SSTabPaper.SelectedIndex = 0 Then
			Me.CboPaper.Focus()
		End If

		If Me.SSTabPaper.SelectedIndex = 1 Then
			Me.CboPaperS.Focus()
		End If
    End Sub
	
	''' <summary>
	''' Builds one operation array per paper from SPaperOperation, newest accounting date first.
	''' Columns are 0 reference, 1 start, 2 end and 3 quantity, with numbers stored as strings.
	''' </summary>
	Private Sub LoadStock()
		Dim Date_Renamed As New GBasic.GBDate
		Dim sql As String
		Dim rs1 As DAO.Recordset = Nothing
		Dim Number As Double
		Dim s As New GBasic.GBString
		Dim j As Short
        Dim CompteurDates As Integer

		For j = 1 To DPapers.Count
			
			sql = "SELECT PO.InternalRef, PO.StartNum, PO.EndNum, PO.Quantity, PO.SCashStateInternalRef "
			sql = sql & " FROM SPaperOperation PO,SCashStateControl SC"
            ' Filtering on the UI company agrees with the key built below, since LoadComboPaper
            ' lists only papers of that company.
            sql = sql & " WHERE PO.PaperCompanyCode" & UI.CompanyCode.VBtoSQLEgal
            sql = sql & " AND PO.PaperCode" & DPapers.Item(j).PaperCode.VBtoSQLEgal
            sql = sql & " AND PO.SCashStateInternalRef=SC.InternalRef"
            sql = sql & " ORDER BY SC.AccountingDate DESC "
			
			' A failed query stops the loop, leaving later papers without an array.
			If Not GGlobal.MDB.ExecuteQueryWithResult(sql, rs1, NbrP) Then Exit For
			
			Y = New GXArray
			Y.AddColumn(GetType(System.Object), 4)
			Y.NumberOfRows = NbrP
			
            Dim i As Integer

			For i = Y.LowerBound(1) To Y.UpperBound(1)
				
				s.SQLToVB(rs1.Fields("SCashStateInternalRef").Value)
				' Only operations of the current cash state keep their reference. The others get a
				' blank one, which greys the row, blocks edits and deletion, and keeps OK from
				' rewriting it.
				If s.Value = UpgradeSupport.GSaleGSLGlobal_definst.GSL.SCashState.InternalRef.Value Then
					Number = rs1.Fields("InternalRef").Value
					Y.Value(i, 0) = Number
				Else
					Y.Value(i, 0) = ""
				End If
				Y.Value(i, 1) = CStr(rs1.Fields("StartNum").Value)
				Y.Value(i, 2) = CStr(rs1.Fields("EndNum").Value)
				Y.Value(i, 3) = CStr(rs1.Fields("Quantity").Value)
				
				rs1.MoveNext()
				
			Next i
            rs1.Close()
			' Same key form as Xs: company code, then paper code.
			Ys.Add(Y, DPapers.Item(j).CompanyCode.Value & DPapers.Item(j).PaperCode.Value)

		Next j
	End Sub
	
	Private Sub TDBStock_Change(ByVal sender As Object, ByVal e As System.EventArgs) Handles TDBStock.Change
		Modify = True
	End Sub
	
	''' <summary>
	''' Checks a TDBStock cell before commit against the values already in Y, and restores the old
	''' value on failure or on any conversion error.
	''' </summary>
	Private Sub TDBStock_BeforeColUpdate(ByVal eventSender As System.Object, ByVal eventArgs As C1.Win.C1TrueDBGrid.BeforeColUpdateEventArgs) Handles TDBStock.BeforeColUpdate
		Dim c As Integer
		Dim row As Short
		Dim OldValue As Object
		Dim Pap As New GData.GPaper
		Dim xmod As New GBasic.GBString
		On Error GoTo L1

		row = Me.TDBStock.Bookmark

		' Rows with a blank reference belong to another cash state and cannot be changed.
		If CStr(Me.TDBStock.Columns(0).Value) = "" Then
            GMessageBox.Exclamation(e2 & " (" & Pap.Label.Value & ")", GGlobal.MMessage.FindMessage(46, 0))
            GoTo L1

        End If

        If eventArgs.ColIndex = CSTNUM Then

            c = Me.TDBStock.Columns(eventArgs.ColIndex).Value

        End If

        If eventArgs.ColIndex = CENNUM Then

            c = Me.TDBStock.Columns(eventArgs.ColIndex).Value
            ' The end must not be below the stored start: start 101 with end 100 is reverted.
            If (Not CStr(Y.Value(row, 1)) = "") AndAlso (c < CInt(Y.Value(row, 1))) Then
                GMessageBox.Exclamation(e1 & " (" & Pap.Label.Value & ")", GGlobal.MMessage.FindMessage(46, 0))
                GoTo L1
            End If

        End If

        If eventArgs.ColIndex = CQUATY Then

            c = Me.TDBStock.Columns(eventArgs.ColIndex).Value
            ' The quantity must equal end - start + 1 when both are stored: 101 to 150 accepts
            ' only 50.
            If Not ((CStr(Y.Value(row, 1)) = "") OrElse (CStr(Y.Value(row, 2)) = "") OrElse (c = CInt(Y.Value(row, 2)) - CInt(Y.Value(row, 1)) + 1)) Then
                GMessageBox.Exclamation(e1 & " (" & Pap.Label.Value & ")", GGlobal.MMessage.FindMessage(46, 0))
                GoTo L1
            End If
        End If

        ' Skips the revert below when the value is accepted.
        Exit Sub

L1:
        row = Me.TDBStock.Bookmark
        Me.TDBStock.Columns(eventArgs.ColIndex).Value = eventArgs.OldValue
        OldValue = eventArgs.OldValue
		Y.Value(row, eventArgs.ColIndex) = OldValue
		
	End Sub

    ''' <summary>
    ''' Fills CboPaperS and DPapers with the UI company's papers that have cash desk stock and are
    ''' linked to the current cash desk model, keyed by combo index as LoadPaper does.
    ''' </summary>
    Public Sub LoadComboPaper()
        Dim str As String
        Dim i As Short
        Dim sql As String
        Dim rs As GBasic.GMDBResultSet = Nothing
        Dim r As Integer
        Dim Itrue As New GBasic.GBBoolean

        Itrue.Value = True

        i = 0
        sql = "SELECT DISTINCT CashDeskModelPaper.Paper_Code as Cde, Paper.Label,Paper.CompanyCode"
        sql = sql & " FROM Paper,CashDeskModelPaper"
        ' The true literal is formatted for the database type given by GD.BaseType.
        sql = sql & " WHERE Paper.CashDeskStock=" & Itrue.VBtoSQL(UpgradeSupport.GDataGDGlobal_definst.GD.BaseType)
        sql = sql & " AND Paper.CompanyCode" & UI.CompanyCode.VBtoSQLEgal
        sql = sql & " AND CashDeskModelPaper.CompanyCode=Paper.CompanyCode"
        sql = sql & " AND CashDeskModelPaper.CashDeskModel_Code" & UI.CashDeskModel.Code.VBtoSQLEgal
        sql = sql & " AND CashDeskModelPaper.Paper_Code=Paper.Code"

        If UpgradeSupport.GDataGDGlobal_definst.GD.ExecuteQueryWithResult(sql, rs, r) Then

            While Not rs.EOF

                Dim Pap As New GDevice.GDevPaper
                Pap.CompanyCode.Value = rs.rdoColumns("CompanyCode").Value
                ' The code is trimmed here, and LoadStock builds the Ys key from this trimmed
                ' value.
                Pap.PaperCode.Value = Trim(rs.rdoColumns("Cde").Value)
                str = UpgradeSupport.GBasicGBGlobal_definst.GB.Tabul(Trim(rs.rdoColumns("Cde").Value), 8) & UpgradeSupport.GBasicGBGlobal_definst.GB.Tabul(rs.rdoColumns("Label").Value, 25) & "(" & rs.rdoColumns("CompanyCode").Value & ")"
                Me.CboPaperS.Items.Insert(i, str)
                Me.DPapers.Add(Pap, Trim(i))
                i = i + 1
                rs.MoveNext()

            End While
            rs.Close()

        End If

    End Sub
    ''' <summary>
    ''' Greys every cell of a row whose reference column is blank, which marks an operation of
    ''' another cash state.
    ''' </summary>
    Private Sub TDBStock_FetchCellStyle(ByVal eventSender As System.Object, ByVal eventArgs As C1.Win.C1TrueDBGrid.FetchCellStyleEventArgs) Handles TDBStock.FetchCellStyle

        If Me.TDBStock.Columns(CREF).CellText(eventArgs.Row) = "" Then

            eventArgs.CellStyle.BackColor = UpgradeSupport.GUIGUIGlobal_definst.GU.GGrey

        End If

    End Sub
End Class
