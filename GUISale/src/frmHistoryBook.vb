' A dialog that asks for a range of transaction codes and whether to show a history report on
' screen or print it; callers read its public fields after it closes. Load fills in default first
' and last codes and marks the dialog canceled. Show or Print clears that flag, parses both codes
' and sets the destination. Cancel closes the dialog with the flag left set.
Option Strict Off
Option Explicit On
Friend Class frmHistoryBook
	Inherits System.Windows.Forms.Form
	
	''' <summary>
	''' Load sets this True, so it stays True unless Show or Print was clicked.
	''' </summary>
	Public canceled As Boolean
	Public destination As GUI.GReportViewer.DestinationEnum
	Public firstTrans As Integer
	Public LastTrans As Integer
	
	Private Enum EfrmHistoryBook
		ETitle = 0
		ElblFirstTrans = 1
		ElblLastTrans = 2
		EcmdCancel = 3
		EcmdShow = 4
		EcmdPrint = 5
	End Enum
	
	Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click
		Me.Close()
	End Sub
	
	Private Sub cmdPrint_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdPrint.Click
		canceled = False
		
		' Only the first six characters are converted, so "1234567" gives 123456.
		firstTrans = CInt(Mid(GNumFirstTrans.Text, 1, 6))
		LastTrans = CInt(Mid(GNumLastTrans.Text, 1, 6))
		
		destination = GUI.GReportViewer.DestinationEnum.Printer
		
		Me.Close()
	End Sub
	
	Private Sub cmdShow_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdShow.Click
		canceled = False
		
		firstTrans = CInt(Mid(GNumFirstTrans.Text, 1, 6))
		LastTrans = CInt(Mid(GNumLastTrans.Text, 1, 6))
		
		destination = GUI.GReportViewer.DestinationEnum.Screen
		
		Me.Close()
	End Sub
	
	Private Sub frmHistoryBook_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
		Dim recExtract As DAO.Recordset
		Dim sSQL As String
		Dim doper As Integer
		
		' In adjustment mode the range starts at the cash state's first adjustment transaction;
		' otherwise it starts at 1.
		If GGlobal.UI.CurrentMode = GDeclaration.EUISaleMode.EUISMadj Then
			GNumFirstTrans.Text = GSaleGSLGlobal_definst.GSL.SCashState.FirstAdjustTransaction
		Else
			GNumFirstTrans.Text = 1
		End If
		
		sSQL = "SELECT Max(TransactionCode) as Last"
		sSQL = sSQL & " FROM Soperation"
		If GSaleGSLGlobal_definst.GSL.ExecuteQueryWithResult(sSQL, recExtract, doper) Then
			' One below the highest code, so a maximum of 500 yields 499.
			GNumLastTrans.Text = recExtract.Fields("Last").Value - 1
			recExtract.Close()
		End If
		
		' Clamps the last code to at least 1, so a maximum of 1 giving 0 becomes 1.
		If CDbl(GNumLastTrans.Text) < 1 Then
			GNumLastTrans.Text = 1
		End If
		
		canceled = True
		
		Call LoadMessage()
		
	End Sub
	
	Private Sub LoadMessage()
		
		' Captions and tooltips come from message group 65, indexed by the enum values.
		Me.Text = GGlobal.MMessage.FindMessage(65, EfrmHistoryBook.ETitle)
		lblFirstTrans.Text = GGlobal.MMessage.FindMessage(65, EfrmHistoryBook.ElblFirstTrans)
		lblLastTrans.Text = GGlobal.MMessage.FindMessage(65, EfrmHistoryBook.ElblLastTrans)
		cmdCancel.Text = GGlobal.MMessage.FindMessage(65, EfrmHistoryBook.EcmdCancel)
		
		ToolTip1.SetToolTip(cmdShow, GGlobal.MMessage.FindMessage(65, EfrmHistoryBook.EcmdShow))
		ToolTip1.SetToolTip(cmdPrint, GGlobal.MMessage.FindMessage(65, EfrmHistoryBook.EcmdPrint))
		
	End Sub
End Class
