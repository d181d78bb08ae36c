' Shows a modal dialog in which the user picks one GPrintSupport from a list. Each SelectSupport
' entry point creates the form, sets its title, candidate supports and default, then calls
' ShowDialog. Load fills the list and sets localized captions. Shown then arranges the buttons and
' makes the first selection. OK, All OK and a double-click close with OK, and the caller reads the
' list's SelectedItem before the Using block disposes the form. Cancel or closing returns Nothing.
' Only the operation-based overload shows All OK, and it hands back through ByRef whether that
' button was used.
#Region "Imports"
Imports System.Collections.Generic
Imports GData
Imports GData.GData
Imports GUI
Imports VB = Microsoft.VisualBasic
#End Region

Friend Class frmSupport
	Inherits System.Windows.Forms.Form

#Region "Enums"
  ''' <summary>
  ''' These values are also the message numbers looked up in group 20, so TitleIssuingMedium is 0.
  ''' </summary>
  Public Enum EELabel
    TitleIssuingMedium
    EcmdAllOK = 2
    TitleCancellationMedium = 4
  End Enum

#End Region


#Region "Attributes"
    ''' <summary>
    ''' Set only by the operation-based SelectSupport before ShowDialog, and read in Shown to decide
    ''' whether All OK appears.
    ''' </summary>
    Private _showAllOk As Boolean
    ''' <summary>
    ''' Becomes True only through cmdAllOK_Click and is copied to the caller's ByRef argument.
    ''' </summary>
    Private _allOkWasSelected As Boolean

    Private _defaultSupport As GPrintSupport
    Private _supports() As GPrintSupport
#End Region

#Region "SingleInstance"


    Private Shared Function FindMsg(ByVal num As EELabel) As String
        Return GGlobal.MMessage.FindMessage(20, num)
    End Function

    ' Select a Support 
    Public Shared Function SelectSupport(ByVal sope As GSale.GSOperation, ByVal Indicator As String, ByVal supports() As GPrintSupport, ByVal defaultSupport As GPrintSupport, _
                                         ByRef AllOkWasSelected As Boolean) As GPrintSupport
        ' Fields are assigned before ShowDialog because Load and Shown read them. The title
        ' depends on whether the operation type counts as a cancellation, and Indicator is
        ' appended to it.
        Using T As New frmSupport

        If GSaleGSLGlobal_definst.GSL.IsCancelOperation(sope.OperationType) Then
            T.Text = FindMsg(EELabel.TitleCancellationMedium) & Indicator
        Else
            T.Text = FindMsg(EELabel.TitleIssuingMedium) & Indicator
        End If

        T._supports = supports
        T._defaultSupport = defaultSupport
        T._showAllOk = True

        ' Any result other than OK returns Nothing and leaves the caller's AllOkWasSelected
        ' unchanged.
        If T.ShowDialog() <> Windows.Forms.DialogResult.OK Then

            Return Nothing
        Else
            frmSale.DefInstance.Refresh()
            AllOkWasSelected = T._allOkWasSelected
            Return DirectCast(T.lstSupport.SelectedItem, GData.GPrintSupport)
        End If
        End Using
    End Function

    ''' <summary>
    ''' This overload never shows All OK, and a null or empty title falls back to the issuing-medium
    ''' message.
    ''' </summary>
    Public Shared Function SelectSupport(ByVal title As String, _
                 ByVal supports() As GData.GPrintSupport, ByVal defaultSupport As GData.GPrintSupport) As GData.GPrintSupport
        If String.IsNullOrEmpty(title) Then
            title = GGlobal.MMessage.FindMessage(20, EELabel.TitleIssuingMedium)
        End If

        Using T As New frmSupport
        T.Text = title
        T._supports = supports
        T._defaultSupport = defaultSupport

        If T.ShowDialog() <> Windows.Forms.DialogResult.OK Then

            Return Nothing
        Else
            frmSale.DefInstance.Refresh()
            Return DirectCast(T.lstSupport.SelectedItem, GData.GPrintSupport)
        End If
        End Using
    End Function

#End Region

#Region "Functions"


    Private Sub LoadMessage()

        Me.cmdOK.Text = GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.GUI_OKButton)
        Me.cmdCancel.Text = GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.GUI_CancelCancelButton)
        Me.cmdAllOK.Text = GGlobal.MMessage.FindMessage(20, EELabel.EcmdAllOK)
    End Sub

    Private Sub cmdAllOK_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdAllOK.Click
        ' The flag is set before OK closes the form so that the caller sees it afterwards.
        _allOkWasSelected = True

        OK()
    End Sub
    Private Sub cmdOK_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOK.Click
        OK()

    End Sub

    Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel

        Me.Close()

    End Sub

    Private Sub OK()
        Me.DialogResult = System.Windows.Forms.DialogResult.OK

        Me.Close()
    End Sub

    ''' <summary>
    ''' A double-click behaves like OK, not All OK, so the All-OK flag stays False.
    ''' </summary>
    Private Sub lstSupport_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstSupport.DoubleClick
        OK()
    End Sub

    Private Sub frmSupport_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        LoadMessage()
        ' A Nothing array leaves the list empty, which Shown handles by disabling the accept
        ' buttons.
        If Not _supports Is Nothing Then
            Me.lstSupport.Items.AddRange(_supports)
        End If
    End Sub

#End Region
    Private Sub frmSupport_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        If _showAllOk Then
            Me.AcceptButton = Me.cmdAllOK
        Else
            ' With All OK hidden, cmdOK takes its place and becomes the Enter-key button.
            Me.cmdOK.Left = Me.cmdAllOK.Left
            Me.cmdAllOK.Visible = False
            Me.AcceptButton = Me.cmdOK
        End If

        If Me.lstSupport.Items.Count > 0 Then

            ' The default support is preferred; otherwise the first entry is selected, so OK
            ' always returns an item when the list is non-empty.
            If _defaultSupport IsNot Nothing Then
                lstSupport.SelectedItem = _defaultSupport
            Else
                lstSupport.SelectedIndex = 0
            End If
            lstSupport.Focus()
        Else
            ' With no supports only Cancel works, and Enter no longer accepts the dialog.
            Me.cmdOK.Enabled = False
            Me.cmdAllOK.Enabled = False
            Me.AcceptButton = Nothing
            Me.cmdCancel.Focus()
        End If
    End Sub
End Class
