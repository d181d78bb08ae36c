' Presents a modal list of supports and runs one action on the chosen item, either recycling a
' contactless print support or viewing a support. The two shared entry points each gather their
' list, showing a configuration warning when it is empty, then set the mode before ShowDialog.
' Load reads that mode to caption the action button. Clicking the action button or double-clicking
' an item runs DoAction, which passes the selection to GGlobal.SMSDControl with the form disabled
' during the call. A shared field carries the last viewed support across dialog instances.
Option Strict Off
Option Explicit On


Imports GData

Friend Class frmGetSupport
    Inherits System.Windows.Forms.Form
    '-- Constantes ----------------------------------------------------------------
    Private Const MyDomain As GDeclaration.EUISaleDomain = GDeclaration.EUISaleDomain.EUISDGetSupport

    '-- Variables Form -------------------------------------------------------------
    Private Enum Label
        ''' <summary>
        ''' The values are message keys within MyDomain passed to FindMessage, so they must match
        ''' the message table rather than run consecutively.
        ''' </summary>
        ETitle = 0
        Ecmdview = 1
        EcmdRecycle = 4

        ErrNotAvailable = 5
        ErrSupportsNotConfigurated = 6

        ErrSaleNoCare = 7
    End Enum

    Private Enum modeEnum
        Recycle
        View
    End Enum
    Private _mode As modeEnum
    ''' <summary>
    ''' It is shared, so it outlives each dialog and preselects the previously viewed support the
    ''' next time ViewSupport opens the list.
    ''' </summary>
    Private Shared _lastViewSupportUsed As GData.GViewSupport


    '********************************************************
    '                EVENTS FORMS PROCEDURES
    '********************************************************

    Public Shared Sub RecycleSupport()
        ' Recyclage du support
        Dim RecycleArray As New List(Of GData.GPrintSupport)
        Dim Support As GData.GPrintSupport

        ' build GData.GPrintSupport array with Contactless only
        For Each Support In GData.GPrintSupport.GetSupports(GDevice.GDeclaration.SupportTypeEnum.Printer)
            ' Only printer supports whose source is contactless qualify for recycling.
            If Support.PrinterSource.IsContactless Then RecycleArray.Add(Support)
        Next

        ' if nothing to recycle
        If RecycleArray.Count = 0 Then
            DisplaySupportsNotConfigurated()
            Return
        End If

        Dim SFGetSupport As New frmGetSupport()

        SFGetSupport._mode = modeEnum.Recycle
        SFGetSupport.lstSupports.Items.AddRange(RecycleArray.ToArray)
        ' The list is known to be non-empty here, so the first item can always be selected.
        SFGetSupport.lstSupports.SelectedIndex = 0
        SFGetSupport.ShowDialog()
        SFGetSupport.Dispose()
    End Sub


    Public Shared Sub ViewSupport()
        'recup support from GData.GViewSupport.ViewPermissionSupports
        If GData.GViewSupport.ViewPermissionSupports.Length = 0 Then
            DisplaySupportsNotConfigurated()
            Exit Sub
        End If

        If _lastViewSupportUsed Is Nothing Then
            ' On first use the remembered support is seeded from the global default view support.
            _lastViewSupportUsed = GGlobal.MGUISale.DefaultViewSupport
        End If

        Dim SFGetSupport As frmGetSupport = New frmGetSupport()
        SFGetSupport._mode = modeEnum.View
        SFGetSupport.lstSupports.Items.AddRange(GData.GViewSupport.ViewPermissionSupports)

        If Not _lastViewSupportUsed Is Nothing Then
            SFGetSupport.lstSupports.SelectedItem = _lastViewSupportUsed
        End If

        SFGetSupport.ShowDialog()
        SFGetSupport.Dispose()
        SFGetSupport = Nothing
    End Sub

    ''' <summary>
    ''' This runs during ShowDialog, after the entry point has set _mode, so the action caption
    ''' matches the mode.
    ''' </summary>
    Private Sub frmGetSupport_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load

        '! Title of form
        '---------------
        Me.Text = GGlobal.MMessage.FindMessage(MyDomain, Label.ETitle)

        ' Command buttons
        '----------------
        cmdClose.Text = UpgradeSupport.GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGGUIDGlobalClose)

        '! Labels
        If _mode = modeEnum.View Then
            cmdAction.Text = GGlobal.MMessage.FindMessage(MyDomain, Label.Ecmdview)
        Else
            cmdAction.Text = GGlobal.MMessage.FindMessage(MyDomain, Label.EcmdRecycle)
        End If
    End Sub

    Private Sub frmGetSupport_Shown(sender As Object, e As System.EventArgs) Handles Me.Shown
        lstSupports.Focus()
    End Sub

    Private Sub cmdClose_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdClose.Click
        Me.Close()
    End Sub

    Private Sub cmdAction_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdAction.Click
        DoAction()
    End Sub

    Private Sub List_DoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lstSupports.DoubleClick
        DoAction()
    End Sub

    ''' <summary>
    ''' The item is cast according to the mode the entry point chose. The recycle call receives
    ''' Nothing for its other two arguments, and the view call receives this form.
    ''' </summary>
    Private Sub DoAction()
        SetEnabled(False)
        If _mode = modeEnum.Recycle Then
            GGlobal.SMSDControl.RecycleSupport(CType(Me.lstSupports.SelectedItem, GPrintSupport), Nothing, Nothing)
        Else
            ' The selection is stored before viewing so the next ViewSupport call preselects it.
            _lastViewSupportUsed = CType(Me.lstSupports.SelectedItem, GData.GViewSupport)
            GGlobal.SMSDControl.ViewSupport(_lastViewSupportUsed, Me)
        End If
        SetEnabled(True)
    End Sub

    Public Shared Sub DisplaySaleNoCare()
        GUI.GMessageBox.Exclamation(GGlobal.MMessage.FindMessage(MyDomain, Label.ErrSaleNoCare), GGlobal.MMessage.FindMessage(MyDomain, Label.ErrNotAvailable))
    End Sub

    Public Shared Sub DisplaySupportsNotConfigurated()
        GUI.GMessageBox.Exclamation(GGlobal.MMessage.FindMessage(MyDomain, Label.ErrSupportsNotConfigurated), GGlobal.MMessage.FindMessage(MyDomain, Label.ErrNotAvailable))
    End Sub

    ''' <summary>
    ''' The cursor shows a wait state while the buttons and the support frame are disabled, which
    ''' blocks further actions until the current one returns.
    ''' </summary>
    Private Sub SetEnabled(ByRef Enabled_Renamed As Boolean)
        Me.Cursor = CType(IIf(Enabled_Renamed, System.Windows.Forms.Cursors.Default, System.Windows.Forms.Cursors.WaitCursor), System.Windows.Forms.Cursor)
        Me.cmdAction.Enabled = Enabled_Renamed
        Me.cmdClose.Enabled = Enabled_Renamed
        Me.FraSupport.Enabled = Enabled_Renamed
    End Sub
End Class
