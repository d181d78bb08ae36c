' Hidden tray form that polls for print requests on a timer and treats at most one at a time. Its
' notify icon and context menu let the user configure each printer, toggle saving, pause and quit.
' Pause comes from three flags, for menu, config and file, while SetPause sets the icon and
' tooltip for a mode. The bTreatRequest flag blocks re-entrant ticks and also disables the menu
' while a request is in progress.
Option Explicit On

Imports GDevice
Imports GPLApplication

Partial Friend Class frmGTSKPrinting
   Inherits System.Windows.Forms.Form

   ''' <summary>
   ''' Counts treated requests so that the memory check runs only on every hundredth one.
   ''' </summary>
   Private counterGarbageCollector As Integer = 0
   Private Const MyDomain As Integer = 0
   ''' <summary>
   ''' Set for the length of a tick's work; RefreshContextMenu also reads it.
   ''' </summary>
   Private bTreatRequest As Boolean

   Enum ELabel
      ECantLoadTwice
      EmnuOpen
      EmnuConfig
      EmnuSave
      EmnuPause
      EmnuQuit
      EPause
   End Enum

   ''' <summary>
   ''' Handle click on balloon.
   ''' It's the same that the commande Pause.
   ''' </summary>
   Private Sub NotifyIcon1_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs)
      mnuPause_Click(Nothing, New System.EventArgs())
   End Sub
   Public Sub mnuPause_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
      ' Clearing a menu pause is always allowed, but setting one is refused while a config or file
      ' pause is active.
      If bPausedByMenu Then
         bPausedByMenu = False
         UpdateContext()
      Else
         If Not (bPausedByConfig Or bPausedByFile) Then
            bPausedByMenu = True
            UpdateContext()
         End If
      End If
   End Sub

   Public Sub mnuPrinter_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
      Dim MenuItem As System.Windows.Forms.MenuItem = eventSender
      Dim lPrinter As GPrinterDriver
      ' Printer items are added first and in _printers order by BuildContextMenu, so the item's
      ' Index is also the printer's position.
      lPrinter = _printers.Item(MenuItem.Index)
      ' The task shows as paused while the printer is configured and tested, then returns to its
      ' previous state.
      bPausedByConfig = True
      UpdateContext()
      lPrinter.ConfigureAndTest(False)
      bPausedByConfig = False
      UpdateContext()
   End Sub

   Public Sub mnuQuit_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
      ExitTask()
   End Sub

   Public Sub mnuSave_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
      ' The flag and the check mark flip separately and stay in step because BuildContextMenu sets
      ' Checked from bSaveRequest.
      bSaveRequest = Not bSaveRequest
      mnuSave.Checked = Not mnuSave.Checked
   End Sub


   Private Sub tmrGTSKPrinting_Tick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles tmrGTSKPrinting.Tick
      Dim GreqReading As GRequest

      ' A tick that fires while a request is still being treated is skipped; Finally clears the
      ' flag even if treatment throws.
      If Not bTreatRequest Then
         bTreatRequest = True
         Try
            GreqReading = FindRequest()
            If Not GreqReading Is Nothing Then
               TreatRequest(GreqReading)
               HandleGarbageCollector()
            End If
         Finally
            bTreatRequest = False
         End Try
      End If

   End Sub

   Private Sub HandleGarbageCollector()

      counterGarbageCollector += 1
      Dim lMemoryBeforeGC As Double
      ' Example: 262,144,000 bytes / 1,048,576 = 250 MB, which is above 200, so a full collection
      ' runs and the after-size is measured with a forced collection.
      If counterGarbageCollector >= 100 Then
         counterGarbageCollector = 0
         lMemoryBeforeGC = GC.GetTotalMemory(False) / (1024 * 1024) 'convert to MB

         If lMemoryBeforeGC > 200 Then 'If too much memory is used, call the GC
            GC.Collect()
            GC.WaitForPendingFinalizers()
            Dim lMemoryAfterGC As Double
            lMemoryAfterGC = GC.GetTotalMemory(True) / (1024 * 1024) 'convert to MB
            Trace(GBasicCS.TraceLevel.TLDetailed, "GarbageCollector - Before:{0:F0}MB - After:{1:F0}MB", lMemoryBeforeGC, lMemoryAfterGC)
         End If

      End If

   End Sub

   Private Sub frmGTSKPrinting_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
      StartIcon()
      ' A TimerValue of zero or less falls back to 100 ms.
      tmrGTSKPrinting.Interval = IIf(TimerValue > 0, TimerValue, 100)
      tmrGTSKPrinting.Enabled = True
      UpdateContext()
      ' The form stays hidden; the user works only through the tray icon.
      Me.Hide()
   End Sub

   Public Sub SetPause(ByVal mode As TskModeEnum)
      Dim lPreviousIcon As System.Drawing.Icon
      ' Only a menu pause checks the item, so config or file pauses show the pause icon with the
      ' item unchecked.
      mnuPause.Checked = (mode = TskModeEnum.PausedByMenu)
      With MyNotifyIcon
         'Get previous icon
         lPreviousIcon = .Icon
         .Text = GGPLApplication_definst.GetApplicationName(ApplicationEnum.APPLI_GTSKPrinting)
         Select Case mode
            Case TskModeEnum.Run
               .Icon = GGPLApplication_definst.GetApplicationIcon(ApplicationEnum.APPLI_GTSKPrinting)
            Case Else
               .Text &= " - " & MMessage.FindMessage(EUITSKPDomain.EUITDfrmGTSKP, ELabel.EPause)
               .Icon = GUI.GGUI.LoadIconFromAssembly("Printer_Pause.ico", Me.GetType.Assembly)
         End Select
         ' The replaced icon is disposed so that repeated mode changes do not leak icon handles.
         If Not lPreviousIcon Is Nothing Then
            lPreviousIcon.Dispose()
            lPreviousIcon = Nothing
         End If
      End With
   End Sub

   Private Sub StartIcon()
      Dim lPreviousIcon As System.Drawing.Icon
      ' Assigning the WithEvents field connects its Popup event to mnuContextMain_Popup.
      mnuContextMain = Me.BuildContextMenu
      With MyNotifyIcon
         'Get previous icon
         lPreviousIcon = .Icon

         .Icon = GGPLApplication_definst.GetApplicationIcon(ApplicationEnum.APPLI_GTSKPrinting)

         .Visible = True
         .ContextMenu = mnuContextMain
         .Text = GGPLApplication_definst.GetApplicationName(ApplicationEnum.APPLI_GTSKPrinting)
         'Dispose previous icon if not done
         If Not lPreviousIcon Is Nothing Then
            lPreviousIcon.Dispose()
            lPreviousIcon = Nothing
         End If
      End With
      'Event to handle user's click on the balloon
      AddHandler MyNotifyIcon.DoubleClick, AddressOf NotifyIcon1_DoubleClick
   End Sub


   Private Function BuildContextMenu() As ContextMenu
      Dim Menu As ContextMenu
      Dim MenuItem As MenuItem
      'Create a new (empty) menu:
      Menu = New ContextMenu
      'Add some menu items:
      For Each lPrinter As GPrinterDriver In _printers
         Dim lInternal As New GBasic.GBString
         Dim lBefore, lAfter As String
         lBefore = ""
         lAfter = ""
         lInternal.Value = lPrinter.Printer.Param
         lInternal.Separate(",", lBefore, lAfter, CompareMethod.Binary)
         ' Examples: "KB,5" shows "5", "_LPT1,x" shows "LPT1", "3" or "A" show as they are, and
         ' "A,B" shows in full.
         If lBefore = "DISC" Or lBefore = "KB" Then
            lInternal.Value = lAfter
         ElseIf lBefore.StartsWith("_") Then
            lInternal.Value = Mid(lBefore, 2)
         ElseIf IsNumeric(lBefore) And lAfter = "" Then
            lInternal.Value = lBefore
         ElseIf lAfter = "" Then
            lInternal.Value = lBefore
         Else
            lInternal.Value = lPrinter.Printer.Param
         End If
         Dim lText As String = CStr(lPrinter.Printer.LocalPrinterCode) & " - " & lPrinter.Printer.PrinterName
         ' Example: code 2, name "Label" and Param "DISC,7" give "2 - Label (7)"; an empty value
         ' adds no brackets.
         If Not String.IsNullOrEmpty(lInternal.Value) Then lText &= " (" & lInternal.Value & ")"
         MenuItem = New MenuItem(lText, AddressOf mnuPrinter_Click)
         Menu.MenuItems.Add(MenuItem)
      Next
      ' Fixed items follow the printers so that the printer indices stay 0 to n-1.
      Menu.MenuItems.Add("-")
      ' Save appears only when bShowMenuAdmin is set.
      If bShowMenuAdmin Then
         mnuSave = New MenuItem(MMessage.FindMessage(EUITSKPDomain.EUITDfrmGTSKP, ELabel.EmnuSave), AddressOf mnuSave_Click)
         mnuSave.Checked = bSaveRequest
         Menu.MenuItems.Add(mnuSave)
      End If
      mnuPause = New MenuItem(MMessage.FindMessage(EUITSKPDomain.EUITDfrmGTSKP, ELabel.EmnuPause), AddressOf mnuPause_Click)
      ' Pause is the default item, the same action the icon's double-click triggers.
      mnuPause.DefaultItem = True
      Menu.MenuItems.Add(mnuPause)
      Menu.MenuItems.Add("-")
      mnuQuit = New MenuItem(MMessage.FindMessage(EUITSKPDomain.EUITDfrmGTSKP, ELabel.EmnuQuit), AddressOf mnuQuit_Click)
      Menu.MenuItems.Add(mnuQuit)
      Return Menu
   End Function

   Private Sub mnuContextMain_Popup(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuContextMain.Popup
      RefreshContextMenu()
   End Sub

   Private Sub RefreshContextMenu()
      For Each lMenu As MenuItem In MyNotifyIcon.ContextMenu.MenuItems
         ' Every item, Pause and Quit included, is disabled during a config or file pause or while
         ' a request runs; a menu pause keeps them enabled so the user can resume.
         lMenu.Enabled = Not bPausedByConfig And Not bPausedByFile And Not bTreatRequest
      Next
   End Sub

End Class
