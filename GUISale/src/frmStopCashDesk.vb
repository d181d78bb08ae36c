' Dialog for closing the cash desk: it shows a date taken from d, validates the user's date
' against the configured start and end dates and writes it back into d. It also has start-cash
' fields in the main and second currency that convert into each other. The fields cal and d must
' be read after the dialog closes, and d must be set before it loads.
Imports System.Windows.Forms
Imports Torvozo.Internationalization
Friend Class frmStopCashDesk
	Inherits System.Windows.Forms.Form
	
       ''' <summary>
       ''' Each value is a message index within group 48 passed to FindMessage; 6 and 7 match the
       ''' literal indices used for the bad-date box.
       ''' </summary>
       Private Enum ELabel
           ETitle = 0 'le titre de la fenetre
           ELHelp = 1  'le label associé au bouton Aide
           ELCancel = 2
           ELOK = 3
           ELlblDate = 4
           ELlblStartCash = 5
           ETitleBadDate = 6
           EBadDate = 7
       End Enum

       ''' <summary>
       ''' True only after Cancel; reset to False on each load, so closing via OK leaves it False.
       ''' </summary>
       Public cal As Boolean
       Public d As GBasic.GBDate 'la date saisie par l'utilisateur
       Public StartCashMonitoring As GBasic.GBBoolean
       Public ActualStartCash As GBasic.GBDouble
       Public Remark As GBasic.GBString
	
       ''' <summary>
       ''' When one amount field is written by code, its flag is cleared so its Change handler does
       ''' not convert back into the other field.
       ''' </summary>
       Public raiseMainChangeEvt As Boolean
       Public raiseSecondChangeEvt As Boolean

       Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click
           cal = True

           Me.Close()
       End Sub

       Private Sub CmdHelp_Click()
       End Sub

       Private Sub cmdOk_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOK.Click

           ' On unparsable text, the last accepted date is restored and the dialog stays open.
           If IsDate(mskDate.Text) Then 'test de validité
               d.Value = CDate(mskDate.Text)
               ' An out-of-range date shows the bad-date message and keeps the dialog open, though
               ' d already holds the rejected value.
               If d.IsInfTo(GDataGDGlobal_definst.GD.GDConfig.StartDate) Or d.IsSupTo(GDataGDGlobal_definst.GD.GDConfig.EndDate) Then
                   MsgBox(GGlobal.MMessage.FindMessage(48, 7), MsgBoxStyle.OkOnly, GGlobal.MMessage.FindMessage(48, 6))
                   Exit Sub
               End If
               Me.Close()
           Else
               mskDate.Text = d.DateFormatString
               mskDate.Focus()
           End If
       End Sub

       Private Sub LoadMessage()
           Me.Text = GGlobal.MMessage.FindMessage(48, ELabel.ETitle)

           cmdCancel.Text = GGlobal.MMessage.FindMessage(48, ELabel.ELCancel)
           cmdOK.Text = GGlobal.MMessage.FindMessage(48, ELabel.ELOK)

           lbl.Text = GGlobal.MMessage.FindMessage(48, ELabel.ELlblDate)
           LblStartCash.Text = GGlobal.MMessage.FindMessage(48, ELabel.ELlblStartCash)
       End Sub

       Private Sub frmStopCashDesk_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
           cal = False

           raiseMainChangeEvt = True
           raiseSecondChangeEvt = True

           ' The date can be edited only if the cashier holds this right.
           mskDate.GEnabled = GGlobal.UI.Cashier.Allow("SSChangeAccountDate")

           LoadMessage()
           mskDate.Text = d.DateFormatString

           ' The start-cash controls are hidden, so ResizeWindow places the buttons directly under
           ' the date field.
           mskSecondStartCash.Visible = False
           mskMainStartCash.Visible = False
           LblStartCash.Visible = False

           ResizeWindow()
       End Sub

       Private Sub UpdateSecondStartCash()
           Dim cal As Double

           ' The local cal shadows the form's field. The result lands in the second field while
           ' its flag is False, which breaks the Change loop.
           GDataGDGlobal_definst.GD.MainCurrency.Convert(GBasicGBGlobal_definst.GB.StringToDouble(mskMainStartCash.Text), GDataGDGlobal_definst.GD.SecondCurrency, cal)
           raiseSecondChangeEvt = False
           mskSecondStartCash.Text = GDataGDGlobal_definst.GD.SecondCurrency.FormatCurrWithPointDouble(cal)
           raiseSecondChangeEvt = True
       End Sub

       Private Sub UpdateMainStartCash()
           Dim cal As Double

           GDataGDGlobal_definst.GD.SecondCurrency.Convert(GBasicGBGlobal_definst.GB.StringToDouble(mskSecondStartCash.Text), GDataGDGlobal_definst.GD.MainCurrency, cal)
           raiseMainChangeEvt = False
           mskMainStartCash.Text = GDataGDGlobal_definst.GD.MainCurrency.FormatCurrWithPointDouble(cal)
           raiseMainChangeEvt = True
       End Sub


       Private Sub mskMainStartCash_Change(ByVal eventSender As System.Object, ByVal eventArgs As GXNumeric.GNumeric.ChangeEventArgs) Handles mskMainStartCash.Change
           ' Conversion is skipped when no second currency is defined.
           If raiseMainChangeEvt And GDataGDGlobal_definst.GD.SecondCurrency IsNot Nothing Then
               UpdateSecondStartCash()
           End If
       End Sub


       Private Sub mskSecondStartCash_Change(ByVal eventSender As System.Object, ByVal eventArgs As GXNumeric.GNumeric.ChangeEventArgs) Handles mskSecondStartCash.Change
           If raiseSecondChangeEvt Then
               UpdateMainStartCash()
           End If
       End Sub

       Private Sub ResizeWindow()
           Dim TopCommonPart As Single

           ' Example: date field top 40 and height 20 puts the buttons at 86 and sets the form
           ' height to 86 plus the button height plus 40.
           TopCommonPart = Me.mskDate.Top + Me.mskDate.Height

           Me.cmdOK.Top = TopCommonPart + 26
           Me.cmdCancel.Top = Me.cmdOK.Top
           Me.Height = Me.cmdOK.Top + Me.cmdOK.Height + 27 + 13
       End Sub
   End Class
