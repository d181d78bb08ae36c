' A single-instance search window finds sale transactions by transaction reference, amount or
' both, and moves the sale grid on frmSale to each match in turn. Search sends the entered values
' to FindFirstTransaction, passing Nothing for an empty box, and gets back the result recordset
' and match count. Next then steps through that recordset one row at a time. Editing either box
' disables Next until a new search is run, and closing the form closes the recordset.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic.Compatibility
Friend Class frmSearchTransaction
	Inherits System.Windows.Forms.Form

	'--> Local variables declaration
	Private SearchResult As DAO.Recordset
	''' <summary>
	''' Number of matches returned by the last search; indice is the zero-based position of the
	''' current match within SearchResult.
	''' </summary>
	Private SearchNbr As Integer
	Private indice As Short
	''' <summary>
	''' These values are message numbers in the EUISaleDomain.EUISDfrmSearchTransaction table.
	''' </summary>
	Private Enum EfrmSearchTransaction
		ETitle = 0
		EcmdCancel = 1
		EcmdSearch = 2
		ElblTransaction = 3
		ElblAmount = 4
		EcmdNext = 5
	End Enum
	''' <summary>
	''' Captions come from the form's message table, keyed by the enum above; the help caption comes
	''' from the shared global messages instead.
	''' </summary>
	Private Sub LoadMessage()

		Text = GGlobal.MMessage.FindMessage(EUISaleDomain.EUISDfrmSearchTransaction, EfrmSearchTransaction.ETitle)
		cmdCancel.Text = GGlobal.MMessage.FindMessage(EUISaleDomain.EUISDfrmSearchTransaction, EfrmSearchTransaction.EcmdCancel)
		cmdSearch.Text = GGlobal.MMessage.FindMessage(EUISaleDomain.EUISDfrmSearchTransaction, EfrmSearchTransaction.EcmdSearch)
		lblTransaction.Text = GGlobal.MMessage.FindMessage(EUISaleDomain.EUISDfrmSearchTransaction, EfrmSearchTransaction.ElblTransaction)
		lblAmount.Text = GGlobal.MMessage.FindMessage(EUISaleDomain.EUISDfrmSearchTransaction, EfrmSearchTransaction.ElblAmount)

        cmdNext.Text = GGlobal.MMessage.FindMessage(EUISaleDomain.EUISDfrmSearchTransaction, EfrmSearchTransaction.EcmdNext)
        cmdHelp.Text = UpgradeSupport.GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.HLPLbl)

    End Sub


    Private Sub CmdHelp_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdHelp.Click

        GGlobal.UI.Help.DisplayTopic(Me.Handle.ToInt32, "GUISale_Search.htm")

    End Sub


    ''' <summary>
    ''' indice is advanced before the check, so with SearchNbr = 3 the first click moves to row 1
    ''' and the second moves to row 2 and then disables Next because 2 = SearchNbr - 1.
    ''' </summary>
    Private Sub cmdNext_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdNext.Click
        Dim InternalRef As Integer

        indice = indice + 1
        If indice < SearchNbr Then
            SearchResult.MoveNext()
            InternalRef = SearchResult.Fields("InternalRef").Value

            ' The highlight and selection text colours are reset to black and the grid refreshed
            ' before the grid is repositioned on the next match.
            frmSale.DefInstance.TDBGridSale.Styles("HighlightRow").ForeColor = System.Drawing.Color.Black
            frmSale.DefInstance.TDBGridSale.Styles("Selected").ForeColor = System.Drawing.Color.Black
            frmSale.DefInstance.TDBGridSale.Refresh()
            frmSale.DefInstance.GridPosition(InternalRef)

        End If

        If indice = SearchNbr - 1 Then
            cmdNext.Enabled = False
        End If

    End Sub

    Private Sub frmSearchTransaction_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load

        GnumAmount.ViewFormat = UpgradeSupport.GDataGDGlobal_definst.GD.MainCurrency.GetFormatCurr(True)
        LoadMessage()

    End Sub


    Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click

        Me.Close()
    End Sub

    Private Sub cmdSearch_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdSearch.Click
        Dim Sale As GSale.GSOperation
        Dim TransRef As GBasic.GBDouble
        Dim Amount As GBasic.GBDouble
        Dim Found As Boolean


        Sale = New GSale.GSOperation

        TransRef = Nothing
        Amount = Nothing


        ' On the first search there is no recordset yet, so any error from closing the previous
        ' result is ignored.
        On Error Resume Next

        SearchResult.Close()
        On Error GoTo 0
        ' An empty box leaves its criterion as Nothing, so a search can use the reference, the
        ' amount or both.
        If GnumAmount.Text <> "" Then
            Amount = New GBasic.GBDouble
            Amount.Value = CDbl(GnumAmount.Text)
        End If
        If GNumSearch.Text <> "" Then
            TransRef = New GBasic.GBDouble
            TransRef.Value = CDbl(GNumSearch.Text)
        End If

        Found = UpgradeSupport.GSaleGSLGlobal_definst.GSL.SCashState.FindFirstTransaction(TransRef, Amount, SearchResult, SearchNbr)
        ' Next is offered only when a search succeeded with more than one match.
        cmdNext.Enabled = SearchNbr > 1 And Found

        If Found = True Then
            indice = 0
            ' The recordset starts on its first match, which is why indice is reset to zero here.
            frmSale.DefInstance.GridPosition(SearchResult.Fields("InternalRef").Value)
        End If
    End Sub


    Private Sub frmSearchTransaction_Closed(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Closed
        ' Errors are ignored here because the recordset may never have been opened if no search
        ' was run.
        On Error Resume Next
        SearchResult.Close()

        MyBase.Dispose()

    End Sub

    Private Sub UpdateContext()


        ' Both buttons need at least one non-empty box; the change handlers then force Next off,
        ' so in practice only Search follows this rule.
        cmdNext.Enabled = (GnumAmount.Text <> "" Or GNumSearch.Text <> "")
        cmdSearch.Enabled = (GnumAmount.Text <> "" Or GNumSearch.Text <> "")

    End Sub


    Private Sub GNumSearch_Change(ByVal eventSender As System.Object, ByVal eventArgs As GXNumeric.GNumeric.ChangeEventArgs) Handles GNumSearch.Change

        UpdateContext()

        ' Results from the previous search no longer match the edited criteria.
        cmdNext.Enabled = False

    End Sub


    Private Sub GnumAmount_Change(ByVal eventSender As System.Object, ByVal eventArgs As GXNumeric.GNumeric.ChangeEventArgs) Handles GnumAmount.Change

        UpdateContext()

        cmdNext.Enabled = False

    End Sub

    ''' <summary>
    ''' Reuses the open instance by restoring and raising it, and creates a new one only when none
    ''' exists or it was disposed.
    ''' </summary>
    Public Shared Sub ShowMe()
        If frm Is Nothing OrElse frm.IsDisposed Then
            frm = New frmSearchTransaction
            frm.Show()
        Else
            With frm
                .WindowState = System.Windows.Forms.FormWindowState.Normal
                .BringToFront()
            End With
        End If
    End Sub

#Region "Window Control"

    ''' <summary>
    ''' The single shared instance used by ShowMe.
    ''' </summary>
    Private Shared frm As frmSearchTransaction

#End Region

End Class
