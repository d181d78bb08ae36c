' Imports recorded sales from batch files that arrive in a wait folder, stores them, and prints
' their tickets. On the first timer tick the form runs a loop that moves each waiting file into an
' in-process folder and hands it to TreatAllFromFile. TreatAllFromFile replays the file's sale
' operations, extra info records and payments inside one transaction, then prints tickets for the
' stored sales. It uses TreatSaleOperation to renumber and store each operation, and
' GetOnePrinting to decide whether a linked ticket prints with its main ticket. The loop ends when
' the shared AutoPrint flag is cleared or, optionally, after NbFiles files. Callers set the public
' fields before showing the form, and closing it resets them.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports System.Windows.Forms
Imports GBasic
Imports GData
Imports GData.GDeclaration
Imports GSale
Imports GSale.GDeclaration
Friend Class frmAutoPrint
	Inherits System.Windows.Forms.Form
	''' <summary>
	''' When True, the timer loop ends once NbFiles files have been handled; when False, NbFiles is
	''' not checked.
	''' </summary>
	Public TreatNbFiles As Boolean
	''' <summary>
	''' Decremented once per file taken from the wait folder, whether or not the file had content.
	''' </summary>
	Public NbFiles As Short
	''' <summary>
	''' Copied into cmdStop.Enabled at load; the enabled button also allows DoEvents after each
	''' file's transaction.
	''' </summary>
	Public StopEnabled As Boolean
	Public WindowTitle As String
    ''' <summary>
    ''' Passed to ChooseSupport for every ticket printed in TreatAllFromFile.
    ''' </summary>
    Public SupportCode As String
	''' <summary>
	''' Values are message indexes for FindMessage in this form's domain, counted from ETitle = 0,
	''' so EmsgWaiting is 5; inserting a member shifts every later index.
	''' </summary>
	Private Enum EfrmAutoPrint
		ETitle = 0
		EcmdStop
		EmsgStopping
		EmsgWaitPlease
		EmsgWorking
        EmsgWaiting
    End Enum
	
    ''' <summary>
    ''' Set True at load and cleared by Stop, by a failed move out of the wait folder, or by a file
    ''' whose transaction failed or whose payments did not match its sales; the timer loop ends when
    ''' it is False.
    ''' </summary>
    Private AutoPrint As Boolean
    ''' <summary>
    ''' Lets the tick handler run its loop only once, even though each Activated event starts the
    ''' timer again.
    ''' </summary>
    Private FormActivated As Boolean

    Private msgStopping As String
    Private msgWaitPlease As String
    Private msgWorking As String
    Private msgWaiting As String
    Private formCaption As String

    ''' <summary>
    ''' Rebuilt for each file; both lists are keyed by the original cash-state ref followed by the
    ''' original operation ref, mapping each to the new internal ref and to the operation type of a
    ''' stored sale.
    ''' </summary>
    Dim InternalRefList As GCollectionDouble
    Dim OperationTypeList As GCollectionInteger
	
	Private Sub LoadMessage()
        ' IIf evaluates both branches, so the title message is looked up even when WindowTitle is
        ' set.
        formCaption = VB.IIf(WindowTitle = "", GGlobal.MMessage.FindMessage(EUISaleDomain.EUISDfrmAutoPrint, EfrmAutoPrint.ETitle), WindowTitle)
        Me.Text = formCaption
        Me.cmdStop.Text = GGlobal.MMessage.FindMessage(EUISaleDomain.EUISDfrmAutoPrint, EfrmAutoPrint.EcmdStop)

        msgStopping = GGlobal.MMessage.FindMessage(EUISaleDomain.EUISDfrmAutoPrint, EfrmAutoPrint.EmsgStopping)
        msgWaitPlease = GGlobal.MMessage.FindMessage(EUISaleDomain.EUISDfrmAutoPrint, EfrmAutoPrint.EmsgWaitPlease)
        msgWorking = GGlobal.MMessage.FindMessage(EUISaleDomain.EUISDfrmAutoPrint, EfrmAutoPrint.EmsgWorking)
        msgWaiting = GGlobal.MMessage.FindMessage(EUISaleDomain.EUISDfrmAutoPrint, EfrmAutoPrint.EmsgWaiting)
    End Sub


    ''' <summary>
    ''' Restores the public settings to their defaults (no file cap, Stop enabled, empty support
    ''' code and title), so the next caller starts clean, and removes the order photo.
    ''' </summary>
    Private Sub frmAutoPrint_Closed(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Me.Closed
        GGlobal.SMPhoto.DeleteOrderPhoto()
        NbFiles = 0
        TreatNbFiles = False
        StopEnabled = True
        SupportCode = ""
        WindowTitle = ""
    End Sub

    ''' <summary>
    ''' Only clears AutoPrint: the file in progress finishes and the loop stops before the next one.
    ''' Refresh paints the message while the loop keeps the UI thread busy.
    ''' </summary>
    Private Sub cmdStop_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdStop.Click
        lblStatus.Text = msgStopping & "..." & Chr(13) & Chr(10) & msgWaitPlease
        cmdStop.Enabled = False
        AutoPrint = False
        Me.Refresh()
    End Sub

    ''' <summary>
    ''' The tick handler does the work; later Activated events restart the timer, but FormActivated
    ''' makes those ticks do nothing.
    ''' </summary>
    Private Sub frmAutoPrint_Activated(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Me.Activated
        Timer1.Start()
    End Sub

    Private Sub frmAutoPrint_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Me.Load
        AutoPrint = True
        FormActivated = False
        cmdStop.Enabled = StopEnabled

        LoadMessage()
        lblStatus.Text = msgWaiting
    End Sub

    ''' <summary>
    ''' Does nothing for ticket-type files. Otherwise it runs three phases in one transaction
    ''' (sales, extra info, payments); a failure skips the remaining phases, and printing only
    ''' happens for a committed, balanced file.
    ''' </summary>
    Private Sub TreatAllFromFile(ByRef FilePath As String)
        Dim Found, InTransaction As Boolean
        Dim Key As Short
        Dim File As New GConfig
        Dim LocalSOperation As GSOperation
        Dim SaleAmount, PaymentAmount As Double
        Dim TMP As Double
        Dim LastMainInternalRef As Double
        Dim SaleOperationList As New Collection
        Dim LocalTicket As GTicket, MainTicket As New GTicket
        Dim LastSOperationInternalRef As Double
        Dim OnePrinting As New GBBoolean
        Dim PriceGroup As New GPriceGroup
        Dim MoreInfo As New GSSaleMoreInfo
        Dim UserNameCode, UserNameClient As New GBasic.GBString
        Dim AmountDone As Boolean
        Dim TmpAutoPrintType As EAutoPrintType
        Dim NumControlTicket As Integer
        Dim InternalRef As Double
        Dim NumFirstTicket As Integer
        Dim QuantityOrig As Short

        NumControlTicket = 0

        InternalRef = 0.0#

        NumFirstTicket = 0

        QuantityOrig = 0

        File.Init(FilePath)

        GGlobal.SMAutoPrint.ReadAutoPrintType(File, TmpAutoPrintType)
        If TmpAutoPrintType = EAutoPrintType.EAutoPrintTicket Then
            Exit Sub
        End If

        ' New refs continue from the global last ref; TreatSaleOperation increments this copy,
        ' which is written back only if the transaction succeeded.
        LastSOperationInternalRef = GGlobal.SOperation.InternalRef

        InternalRefList = New GCollectionDouble
        OperationTypeList = New GCollectionInteger

        ' Each phase loop also tests InTransaction, so the first failed store stops further
        ' imports.
        InTransaction = GSaleGSLGlobal_definst.GSL.BeginTransaction
        LocalSOperation = New GSOperation
        Found = GGlobal.SMAutoPrint.FindFirstSOperation(File, LocalSOperation)
        Do While Found And InTransaction
            LocalTicket = New GTicket
            ' The ticket and price group are needed by GetOnePrinting below and by the printable
            ' checks.
            Found = GDataGDGlobal_definst.GD.FindTicketInPG(LocalSOperation.PriceGroupCode, LocalSOperation.TicketCompanyCode, LocalSOperation.TicketCode, LocalSOperation.TicketMinUnit, LocalTicket)
            Found = GDataGDGlobal_definst.GD.FindPriceGroup(LocalSOperation.CompanyCode, LocalSOperation.PriceGroupCode, PriceGroup)
            ' TreatSaleOperation adds 1 before assigning, so the main operation's ref is predicted
            ' here: with last ref 40 the main gets 41, and the links that follow carry
            ' MainInternalRef 41.
            If GSaleGSLGlobal_definst.GSL.IsMainOperation(LocalSOperation.OperationType) Then
                LastMainInternalRef = LastSOperationInternalRef + 1.0#
                QuantityOrig = LocalSOperation.Quantity
                MainTicket = LocalTicket
            End If
            If GSaleGSLGlobal_definst.GSL.IsLinkOperation(LocalSOperation.OperationType) Then
                LocalSOperation.MainInternalRef = LastMainInternalRef
                ' A missing link quantity becomes a per-main ratio: 6 linked units under a main
                ' quantity of 2 give 3; with a main quantity of 0 or less, the quantity is used
                ' unchanged.
                If LocalSOperation.LinkQuantity = 0 Then
                    If QuantityOrig > 0 Then
                        LocalSOperation.LinkQuantity = LocalSOperation.Quantity / QuantityOrig
                    Else
                        LocalSOperation.LinkQuantity = LocalSOperation.Quantity
                    End If
                End If
                ' A link found on the main ticket that is not printed with it gets its own print
                ' mark (-1): cancellations when CRetraining is set, other operations when the
                ' ticket is printable.
                If GetOnePrinting(MainTicket, LocalTicket, PriceGroup, OnePrinting) Then
                    If Not OnePrinting.Value Then
                        If GSaleGSLGlobal_definst.GSL.IsCancelOperation(LocalSOperation.OperationType) Then
                            If LocalTicket.CRetraining.Value Then
                                LocalSOperation.NumberOfPrinted = -1
                            End If
                        Else
                            If LocalTicket.Printable.Value Then
                                LocalSOperation.NumberOfPrinted = -1
                            End If
                        End If
                    End If
                End If
            End If
            ' TMP receives amount plus difference; only successfully stored operations add to
            ' SaleAmount and are queued for printing.
            InTransaction = TreatSaleOperation(File, LocalSOperation, LastSOperationInternalRef, TMP)
            If InTransaction Then
                SaleAmount = SaleAmount + TMP
                SaleOperationList.Add(LocalSOperation)
            End If
            LocalSOperation = New GSOperation
            Found = GGlobal.SMAutoPrint.FindNextSOperation(File, LocalSOperation)
        Loop
        If InTransaction Then
            LocalSOperation = New GSOperation
            Found = GGlobal.SMAutoPrint.FindFirstMoreInfo(File, MoreInfo)
            Do While Found And InTransaction
                MoreInfo.Store.Value = True
                ' LocalSOperation serves only to carry company, cash state and the new ref that
                ' the extra info record is attached to.
                LocalSOperation.CompanyCode.Value = GGlobal.SOperation.CompanyCode.Value
                LocalSOperation.SCashState_InternalRef.Value = GGlobal.SOperation.SCashState_InternalRef.Value
                LocalSOperation.InternalRef = 0.0#
                ' If the lookup raises an error, InternalRef stays 0 and the record is skipped by
                ' the test below.
                On Error Resume Next
                LocalSOperation.InternalRef = InternalRefList(MoreInfo.SCashState_InternalRef.Value & MoreInfo.SOperation_InternalRef)
                On Error GoTo 0
                If LocalSOperation.InternalRef <> 0 Then
                    InTransaction = LocalSOperation.AddNewSSaleMoreInfo(MoreInfo, False)
                End If
                Found = GGlobal.SMAutoPrint.FindNextMoreInfo(File, MoreInfo)
            Loop
        End If

        ' Payments are stored like sales but are not queued for printing; their total is compared
        ' with SaleAmount below.
        LocalSOperation = New GSOperation
        Found = GGlobal.SMAutoPrint.FindFirstPaymentSOperation(File, LocalSOperation)
        Do While Found And InTransaction
            InTransaction = TreatSaleOperation(File, LocalSOperation, LastSOperationInternalRef, TMP)
            PaymentAmount = PaymentAmount + TMP
            LocalSOperation = New GSOperation
            Found = GGlobal.SMAutoPrint.FindNextPaymentSOperation(File, LocalSOperation)
        Loop

        ' The success flag is handed to EndTransaction; everything after this that changes global
        ' state depends on InTransaction still being True.
        Found = GSaleGSLGlobal_definst.GSL.EndTransaction(InTransaction)
        ' Gives a Stop click a chance to be processed between files, but only when Stop is
        ' enabled.
        If Me.cmdStop.Enabled Then Application.DoEvents()
        If InTransaction Then
            ' Moves the global ref past every operation stored from this file.
            GGlobal.SOperation.InternalRef = LastSOperationInternalRef

            ' The client and order of the last stored operation become the current ones on the
            ' sale screen; the GGC client and order are cleared once the screen is updated.
            Found = GSaleGSLGlobal_definst.GSL.FindLastOperation(LocalSOperation)
            If Found And LocalSOperation.ClientCode.Value <> "" Then
                GGCLientGGCGlobal_definst.GGC.Client = New GGCLient.GClient
                Found = GGCLientGGCGlobal_definst.GGC.FindClient(LocalSOperation.ClientCompanyCode, LocalSOperation.ClientCode, GGCLientGGCGlobal_definst.GGC.Client)
                GGlobal.SOperation.ClientCompanyCode.Value = LocalSOperation.ClientCompanyCode.Value
                GGlobal.SOperation.ClientCode.Value = LocalSOperation.ClientCode.Value
            End If
            If Found And LocalSOperation.OrderCode.Value <> "" Then
                Found = GGlobal.SMOrder.SetGGCOrder(LocalSOperation.OrderCompanyCode, LocalSOperation.OrderCode)
                GGlobal.SOperation.OrderCompanyCode.Value = LocalSOperation.OrderCompanyCode.Value
                GGlobal.SOperation.OrderCode.Value = LocalSOperation.OrderCode.Value
            End If
            frmSale.DefInstance.UpdateSOperationTransaction(True)
            GGCLientGGCGlobal_definst.GGC.Client = Nothing
            GGCLientGGCGlobal_definst.GGC.Order = Nothing
        End If

        ' Balanced means payments equal sales, or there are no sales: sales 25.00 with payments
        ' 25.00 closes the transaction and advances its code by 1, while payments of 20.00 clear
        ' AutoPrint and stop the loop after this file.
        AmountDone = (GBasicGBGlobal_definst.GB.IsDoubleEQ(PaymentAmount, SaleAmount) Or GBasicGBGlobal_definst.GB.IsDoubleEQ(SaleAmount, 0.0#))
        If InTransaction And AmountDone Then
            GGlobal.SOperation.OperationType = EOperation.EOPBalanceTicketSale
            frmSale.DefInstance.UpdateTransactionCode(GGlobal.SOperation.TransactionCode + 1, False)
        Else
            AutoPrint = False
        End If
        ' Printing needs a committed file with at least one recorded sale, sale mode, printing
        ' enabled and NoCare off.
        If InTransaction And SaleOperationList.Count > 0 And Not GGlobal.UI.NoCare And GGlobal.UI.CurrentMode = GDeclaration.EUISaleMode.EUISMSale And GGlobal.UI.PrintEnabled Then
	
            ' The collection is 1-based; the first operation's price group is reused for all later
            ' ones.
            For Key = 1 To SaleOperationList.Count
                LocalSOperation = CType(SaleOperationList.Item(Key), GSOperation)
                If Key = 1 Then
                    Found = GDataGDGlobal_definst.GD.FindPriceGroup(LocalSOperation.CompanyCode, LocalSOperation.PriceGroupCode, PriceGroup)
                End If
                LocalTicket = New GTicket
                Found = GDataGDGlobal_definst.GD.FindTicketInPG(LocalSOperation.PriceGroupCode, LocalSOperation.TicketCompanyCode, LocalSOperation.TicketCode, LocalSOperation.TicketMinUnit, LocalTicket)
                ' A main operation becomes the reference for the links after it; for links,
                ' OnePrinting is looked up again before the print marks are set.
                If GSaleGSLGlobal_definst.GSL.IsMainOperation(LocalSOperation.OperationType) Then
                    MainTicket = LocalTicket
                Else
                    Found = GetOnePrinting(MainTicket, LocalTicket, PriceGroup, OnePrinting)
                End If
                
                If Not OnePrinting.Value Or Not GSaleGSLGlobal_definst.GSL.IsLinkOperation(LocalSOperation.OperationType) Then

                    If GSaleGSLGlobal_definst.GSL.IsCancelOperation(LocalSOperation.OperationType) Then
                        If LocalTicket.CRetraining.Value Then
                            LocalSOperation.NumberOfPrinted = -1
                        End If
                    Else
                        If LocalTicket.Printable.Value Then
                            LocalSOperation.NumberOfPrinted = -1
                        End If
	                End If
                End If

                'Check if print ticket is possible
	            If LocalSOperation.NumberOfPrinted <> -2 Then

                    If frmSale.DefInstance.ChooseSupport(LocalSOperation, SupportCode, False, False, False, Nothing, Nothing, True) Then
                        GGlobal.MGUISale.EditTicket(LocalSOperation, "", Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
                        InternalRef = LocalSOperation.InternalRef
                        NumControlTicket = LocalSOperation.NumControlTicket
                        NumFirstTicket = LocalSOperation.NumFirstTicket
                    End If
                ElseIf InternalRef = LocalSOperation.MainInternalRef Then
                    LocalSOperation.NumControlTicket = NumControlTicket
                    LocalSOperation.NumFirstTicket = NumFirstTicket
                    InTransaction = GGlobal.MGUISale.AddNewUpdateSOperation(LocalSOperation, EAddNewUpdateSOperation.EUpdateMode, True)
                End If

            Next Key
            ' Waits for pending requests before EndPrint is called with the file's path.
            GGlobal.MGUISale.WaitUntilRequestsInProcess(True, 0.0#)
            GGlobal.SMAutoPrint.EndPrint(FilePath)
        End If

    End Sub

    ''' <summary>
    ''' Returns False, with InternalRef unchanged, when the currency is unknown; otherwise it
    ''' assigns the next ref, rebinds the operation to the current transaction and stores it as new.
    ''' </summary>
    Private Function TreatSaleOperation(ByRef File As GConfig, ByRef TmpSOperation As GSOperation, ByRef InternalRef As Double, ByRef Amount As Double) As String

        Dim Found As Boolean
        Dim Currency As New GCurrency
        Dim OldTransaction, OldOperation As String

        Found = GDataGDGlobal_definst.GD.FindCurrency(TmpSOperation.CurrencyCode, Currency)
        If Found Then
            InternalRef = InternalRef + 1.0#
            OldTransaction = TmpSOperation.SCashState_InternalRef.Value
            OldOperation = TmpSOperation.InternalRef
            TmpSOperation.InternalRef = InternalRef
            ' Amount is taken before the sign flip: a cancellation of 10 with no difference
            ' reports 10 while storing -10.
            Amount = TmpSOperation.Amount.Value + TmpSOperation.Difference.Value
            If GSaleGSLGlobal_definst.GSL.IsCancelOperation(TmpSOperation.OperationType) Then
                TmpSOperation.Amount.Value = -TmpSOperation.Amount.Value
                TmpSOperation.CurrencyAmount.Value = -TmpSOperation.CurrencyAmount.Value
                TmpSOperation.Difference.Value = -TmpSOperation.Difference.Value
                TmpSOperation.Quantity = -TmpSOperation.Quantity
            End If
            ' Imported operations join the current transaction and cash state and are dated now.
            TmpSOperation.TransactionCode = GGlobal.SOperation.TransactionCode
            TmpSOperation.SCashState_InternalRef.Value = GGlobal.SOperation.SCashState_InternalRef.Value
            TmpSOperation.OperationDate.Value = Now

            ' The label shows the main-currency amount when the currency is the main one,
            ' otherwise the foreign amount.
            If Currency.Code.Value = GDataGDGlobal_definst.GD.GDConfig.MainCurrency_Code.Value Then
                TmpSOperation.Amountlabel.Value = Currency.FormatCurr(TmpSOperation.Amount.Value)
            Else
                TmpSOperation.Amountlabel.Value = Currency.FormatCurr(TmpSOperation.CurrencyAmount.Value)
            End If
            TmpSOperation.Label.Value = Chr(13) & Chr(10) & TmpSOperation.TicketLabel.Value
            ' Only sales are registered, keyed by their original refs, for example cash state "7"
            ' and operation "12" give "712"; extra info records are matched with the same key.
            If GSaleGSLGlobal_definst.GSL.IsSaleOperation(TmpSOperation.OperationType) Then
                InternalRefList.Add(InternalRef, OldTransaction & OldOperation, Nothing, Nothing)
                OperationTypeList.Add(TmpSOperation.OperationType, OldTransaction & OldOperation, Nothing, Nothing)
            End If
            ' A client or order without a company code takes the operation's company.
            If TmpSOperation.ClientCode.Value <> "" And TmpSOperation.ClientCompanyCode.Value = "" Then
                TmpSOperation.ClientCompanyCode.Value = TmpSOperation.CompanyCode.Value
            End If
	        If TmpSOperation.OrderCode.Value <> "" And TmpSOperation.OrderCompanyCode.Value = "" Then
		        TmpSOperation.OrderCompanyCode.Value = TmpSOperation.CompanyCode.Value
	        End If
            ' In the main currency, the currency amount is forced equal to the amount.
            If TmpSOperation.CurrencyCode.Value = TmpSOperation.MainCurrencyCode.Value Then
                TmpSOperation.CurrencyAmount.Value = TmpSOperation.Amount.Value
            End If
            Found = GGlobal.MGUISale.AddNewUpdateSOperation(TmpSOperation, EAddNewUpdateSOperation.EAddNewMode, False)
        End If

        TreatSaleOperation = Found
	
    End Function
	
	''' <summary>
	''' Clears the in-process folder first so it holds at most one file, then moves the first entry
	''' Dir returns; it returns False when the wait folder is empty, and a failed move also clears
	''' AutoPrint.
	''' </summary>
	Public Function GetFileFromWait(ByRef BasicFile As GBasic.GBasicFile) As Boolean
        ' Find a file in the waiting folder to process
		Dim Found As Boolean
        Dim FileFound As String
		
        FileFound = Dir(GGlobal.SMAutoPrint.GetWaitPath & "\*.*")
        
        Found = FileFound <> ""
        If Found Then
            GBasicGBGlobal_definst.GB.DeleteFilesInDirectory(GGlobal.SMAutoPrint.GetInProcessPath, "*.*", Nothing)
            BasicFile.Path = GGlobal.SMAutoPrint.GetWaitPath & "\" & FileFound
            Found = BasicFile.Move(GGlobal.SMAutoPrint.GetInProcessPath & "\" & BasicFile.GetName)
            If Not Found Then
                AutoPrint = False
            End If
        End If
        GetFileFromWait = Found

    End Function

    ''' <summary>
    ''' Walks the main ticket's link tickets in the price group until one matches both code and min
    ''' unit; each find call writes that link's print-together setting into OnePrinting. It returns
    ''' False when the ticket is not linked, and OnePrinting then holds whatever the search last
    ''' wrote.
    ''' </summary>
    Private Function GetOnePrinting(ByRef MainTicket As GData.GTicket, ByRef Ticket As GData.GTicket, ByRef PriceGroup As GData.GPriceGroup, ByRef OnePrinting As GBBoolean) As Boolean
        Dim LocalTicket As New GTicket
        Dim LinkTicketType As ELinkTicketType = ELinkTicketType.EPrintedOrNothing
        Dim Cancellable, CRetraining As New GBBoolean
        Dim Number1Day, AddTicket As New GBBoolean
        Dim Found As Boolean


        OnePrinting.Value = True

        Found = MainTicket.FindFirstLinkTicketInPG(PriceGroup, LocalTicket, LinkTicketType, OnePrinting, Cancellable, CRetraining, 0, Number1Day, AddTicket)
        Do While Found And (LocalTicket.Code.Value <> Ticket.Code.Value Or LocalTicket.MinUnit <> Ticket.MinUnit)

            Found = MainTicket.FindNextLinkTicketInPG(LocalTicket, LinkTicketType, OnePrinting, Cancellable, CRetraining, 0, Number1Day, AddTicket)
        Loop
        GetOnePrinting = Found
    End Function
	
	''' <summary>
	''' The first tick stops the timer and runs the whole processing loop on the UI thread, with
	''' DoEvents keeping the form responsive; the form closes when the loop ends.
	''' </summary>
	Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick
		Dim File As GBasic.GBasicFile
		Dim Found As Boolean
		
		File = New GBasic.GBasicFile
		If Not FormActivated Then
			
            Timer1.Stop()
            FormActivated = True
            Me.Refresh()
			' An empty wait folder only updates the status and polls again; NbFiles counts down
			' only for files found, so with TreatNbFiles True and NbFiles 3 the loop ends after
			' three files.
			Do While AutoPrint And (Not TreatNbFiles Or NbFiles > 0)
				Found = GetFileFromWait(File)
                Application.DoEvents()
				If Found Then
                    Me.Text = formCaption & " - " & File.GetPrefix
                    lblStatus.Text = msgWorking & "..." & Chr(13) & Chr(10) & msgWaitPlease
                    lblStatus.Refresh()
					' A zero-length file is not treated but is still deleted and counted.
					If File.GetSize() Then
						' The extra parentheses pass a copy, so the ByRef parameter cannot change
						' File.Path.
						TreatAllFromFile((File.Path))
					End If
					Found = File.Delete()
					NbFiles = NbFiles - 1
                    Me.Text = formCaption
				Else
                    lblStatus.Text = msgWaiting & "..."
                End If
            Loop
            Me.Close()
			
		End If
		
	End Sub
End Class
