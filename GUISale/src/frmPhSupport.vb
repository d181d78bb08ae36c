' Shows a small choice list of photo support kinds (an automat entry and a camera entry) on behalf
' of frmSale, and writes the outcome back both to its own public fields and to frmSale's shared
' state. Load clears frmSale's AllMoreInfo, fills the list with localized labels tagged "#A" or
' "#C", and sets captions; Activated then preselects the first entry. OK sets AddTicket and stores
' the selected index and tag letter. Cancel only clears the pending more-info value, while the
' cancel-operation button also sets AddTicket to False.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Friend Class frmPhSupport
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Values are message indexes within message group 54, so they must match that group's entries.
    ''' </summary>
    Private Enum ELabel
        EfrmPhSupport = 0
        EcmdOK = 1
        EcmdCancel = 2
        EcmdCancelOp = 3

        EAutomat = 4
        ECamera = 5
    End Enum

    'Photo Support choice screen
    Const NBSPACE As Short = 35
    ''' <summary>
    ''' Results the caller reads after the form closes: Indicator is True only after OK, and
    ''' PhSupport holds the tag letter of the chosen entry.
    ''' </summary>
    Public PhSupport As String
    Public Indicator As Boolean
    Public IndexList As Short

    Private Sub cmdCancel_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles cmdCancel.Click
        frmSale.DefInstance.SSaleMoreInfo.Info.Value = ""
        Me.Indicator = False
        Me.Close()
    End Sub
    Private Sub cmdOK_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles cmdOK.Click
        Me.Indicator = True
        OK()
    End Sub
    Private Sub cmdCancelOperation_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles cmdCancelOperation.Click
        'CancelAddTicket
        frmSale.DefInstance.AddTicket = False
        frmSale.DefInstance.SSaleMoreInfo.Info.Value = ""
        Me.Indicator = False
        Me.Close()
    End Sub
    Private Sub OK()
        Dim Index As Short
        frmSale.DefInstance.AddTicket = True
        Me.IndexList = lstPhSupport.SelectedIndex
        ' InStr is 1-based and returns 0 when there is no "#".
        Index = InStr(lstPhSupport.Text, "#")
        ' Takes the characters after the first "#". For example, with a 38-character entry whose
        ' "#" sits at position 37, Right(text, 1) gives "A". With no "#", Index is 0 and the whole
        ' text is kept.
        Me.PhSupport = Trim(VB.Right(lstPhSupport.Text, Len(lstPhSupport.Text) - Index))
        Me.Close()
    End Sub
    Private Sub LoadMessage()
        Me.Text = frmSale.DefInstance.MoreInfo.Label.Value & " " & frmSale.DefInstance.TitleMoreInfo

        Me.cmdOK.Text = MMessage.FindMessage(54, ELabel.EcmdOK)
        Me.cmdCancel.Text = MMessage.FindMessage(54, ELabel.EcmdCancel)
        Me.cmdCancelOperation.Text = MMessage.FindMessage(54, ELabel.EcmdCancelOp)
    End Sub
    '-----------------------------------------------------------
    ' frmPhSupport_Activated
    '   but : trigger lors de l'activation de l'objet
    '-----------------------------------------------------------
    Private Sub frmPhSupport_Activated(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles Me.Activated

        ' Preselecting the first entry means OK has a selection even if the user clicks nothing.
        If lstPhSupport.Items.Count > 0 Then
            lstPhSupport.SelectedIndex = 0
        End If

    End Sub
    Private Sub frmPhSupport_Load(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles Me.Load
        frmSale.DefInstance.AllMoreInfo = False

        'Affichage de avec control de font , similaire a l': Camera
        lstPhSupport.Items.Add(GB.Tabul(MMessage.FindMessage(54, ELabel.EAutomat), NBSPACE) & "#A")
        lstPhSupport.Items.Add(GB.Tabul(MMessage.FindMessage(54, ELabel.ECamera), NBSPACE) & "#C")

        lstPhSupport.Refresh()

        LoadMessage()
    End Sub
End Class
