' Drives the till end to end under xUnit, which builds a new instance for each test. Its
' constructor loads the example data into a fresh root, and the test then changes rows, settings
' files or device folders. It runs the till through StartTill, SignIn and OnTheSaleScreen, and
' checks the session database and the files written. Modal windows are answered in order by the
' actions passed to OnTheSaleScreen. The print task runs either in-process through PrintTheQueue
' or as a separate process from StartPrintTask, killed in a Finally. The till's state sits in
' shared globals, so m_Command and m_LoyaltyCardAllowed must be set before OnTheSaleScreen reads
' them.
Imports GUISale
Imports EUISaleMode = GUISale.GDeclaration.EUISaleMode

''' <summary>The till's start-up, sign-in and adjustment jobs, on a fresh root holding the README's example data.</summary>
Public Class GUISaleTests
    ''' <summary>
    ''' A new root for each test instance, so no test sees another's files or databases.
    ''' </summary>
    Private ReadOnly m_Root As New TestRoot()
    ''' <summary>
    ''' The day's folder name, used where sessions are filed under DB/1/&lt;yyyyMMdd&gt;.
    ''' </summary>
    Private ReadOnly m_Today As String = Date.Today.ToString("yyyyMMdd")
    ''' <summary>The session of the day that AA opens at PV on the desk C1.</summary>
    Private ReadOnly m_Session As String = m_Root.Combine("DB", "1", "1-AA-PV-C1.mdb")
    ''' <summary>The tests of the loyalty card begin behind the company's option: the till starts with it allowed.</summary>
    Private m_LoyaltyCardAllowed As Boolean
    ''' <summary>The command the till is started with on the sale screen (sale when empty).</summary>
    Private m_Command As String = ""

    ''' <summary>
    ''' Each test starts with the example script run against GData.MDB; tests then add or change
    ''' rows on top of it.
    ''' </summary>
    Public Sub New()
        m_Root.Execute("DB/GData.MDB", File.ReadAllText(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "GUISale-data.sql")))
    End Sub

    ''' <summary>The engines and settings of the till started as Sub main starts them, in a mode.</summary>
    Private Shared Function StartTill(ByVal mode As EUISaleMode, Optional ByVal command As String = "") As Boolean
        ' The steps mirror the start-up in order: support layer, a fresh tape, the UI object with
        ' its mode and rental flags, then Init. The readers start only when Init succeeds, since
        ' AndAlso stops at the first False.
        UpgradeSupport.InitUpgradeSupport()
        ' The tape object is replaced on each start so that keys configured by an earlier run are
        ' gone.
        GGlobal.MTape = New GMTape() ' a new process starts with no function keys
        GGlobal.UI = New GGUISale()
        GGlobal.UI.CurrentMode = mode
        ' "directrental" and "queryrental" both end with "rental"; an empty command leaves rental
        ' off.
        GGlobal.UI.Rental = command.EndsWith("rental") ' directrental, queryrental
        ' Only "queryrental" sets the query flag; "directrental" rents without it.
        GGlobal.UI.SQuery = command = "queryrental"
        ' In sale mode Sub main then starts the card readers.
        Return GGlobal.UI.Init(True) AndAlso (mode <> EUISaleMode.EUISMSale OrElse GDriverFactory.GReaderFactory.InitReaders())
    End Function

    ''' <summary>
    ''' Closes a window without choosing anything; for a message box, that counts as no answer
    ''' given.
    ''' </summary>
    Private Shared ReadOnly CloseBox As Action(Of Form) = Sub(box) box.Close()
    ''' <summary>
    ''' Looks only at the box's direct controls, for exactly one button captioned "No"; Single
    ''' throws if there is none or more than one.
    ''' </summary>
    Friend Shared ReadOnly AnswerNo As Action(Of Form) = Sub(box) box.Controls.OfType(Of Button)().Single(Function(b) b.Text = "No").PerformClick()
    ''' <summary>
    ''' Like AnswerNo, but clicks the button captioned "Yes".
    ''' </summary>
    Friend Shared ReadOnly AnswerYes As Action(Of Form) = Sub(box) box.Controls.OfType(Of Button)().Single(Function(b) b.Text = "Yes").PerformClick()

    ''' <summary>
    ''' Signs in through frmConnect as a cashier types it. A message box that follows is closed and a
    ''' sign-in left open is then cancelled.
    ''' </summary>
    Private Shared Function SignIn(ByVal form As frmConnect, ByVal show As Func(Of DialogResult), ByVal model As String, ByVal modelPassword As String, ByVal user As String, ByVal password As String) As DialogResult
        ' Filled inside the action, because the modal call returns only once the sign-in window is
        ' closed.
        Dim result As DialogResult
        ' The answers, in order: the first fills in the form and clicks OK; a message box that
        ' follows a refusal is closed; the form, still open after a refusal, is cancelled, so the
        ' result is Cancel.
        TestRoot.Answering(Sub() result = show(),
                           Sub(f)
                               ' BoundText selects the cash desk model by its code, not by its
                               ' label.
                               form.GComboCashDeskModel.BoundText = model
                               form.mskPassSalePoint.Text = modelPassword
                               form.mskUserCode.Text = user
                               form.mskPassword.Text = password
                               ' OK runs the checks; on success the form closes and the next two
                               ' answers go unused.
                               form.cmdOK.PerformClick()
                           End Sub, CloseBox, Sub(f) form.cmdCancel.PerformClick())
        ' OK on a successful sign-in, Cancel when any check refused it.
        Return result
    End Function

    Private Function SignIn(ByVal model As String, ByVal modelPassword As String, ByVal user As String, ByVal password As String) As DialogResult
        ' A new form for each sign-in, so nothing typed earlier is left in its fields.
        Dim form As New frmConnect()
        ' ShowConnect is the form's own show method; it is passed as the call that SignIn runs
        ' under the answers.
        Return SignIn(form, AddressOf form.ShowConnect, model, modelPassword, user, password)
    End Function

    ''' <summary>A click of the user on the first row of a grid.</summary>
    Private Shared Sub ClickOn(ByVal grid As C1.Win.C1TrueDBGrid.C1TrueDBGrid)
        ' The row is set first, so the click acts on the first row.
        grid.Row = 0
        ' OnClick is protected, so it is invoked by reflection. Control.OnClick raises the Click
        ' event as a user's click would.
        GetType(Control).GetMethod("OnClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(grid, {EventArgs.Empty})
    End Sub

    Private ReadOnly Property ErrorText As String
        Get
            ' The message of the last error the basic engine recorded; the sign-in test reads it
            ' after each refusal.
            Return UpgradeSupport.GD.Error.message.Message
        End Get
    End Property

    <Fact>
    Public Sub TestPerformanceModeSignsInOpensTheSaleScreenAndCloses()
        ' The test's output folder, where GUISale.exe and its settings are deployed.
        Dim folder As String = AppDomain.CurrentDomain.BaseDirectory
        ' As the start command runs it: under a copy of Mono named after the till.
        Dim host As String = Path.Combine(folder, "GUISale")
        ' The runtime is copied only once; later runs reuse the copy. WaitForExit makes sure the
        ' copy is complete before it is started.
        If Not File.Exists(host) Then Process.Start("cp", Process.GetCurrentProcess().MainModule.FileName & " " & host).WaitForExit()
        ' Runs the till in its test-performance mode from its own folder, so it finds its files as
        ' when started normally.
        Dim till As Process = Process.Start(New ProcessStartInfo(host, "GUISale.exe testperf") With {.WorkingDirectory = folder, .UseShellExecute = False})
        ' 90 seconds for the whole run: sign-in, sale screen and close.
        Dim ended As Boolean = till.WaitForExit(90000)
        ' A till still running is killed, so it outlives neither the test nor its locks on the
        ' root.
        If Not ended Then till.Kill()
        Assert.True(ended)
        ' An exit code of 0 means the run went through.
        Assert.Equal(0, till.ExitCode)
        ' The session of the day was created under DB/1.
        Assert.True(File.Exists(m_Root.Combine("DB", "1", "1-AA-PV-C1.mdb")))
        ' One cash state control row for AA at desk C1 in the station's local database.
        Assert.Equal(1L, m_Root.Scalar("LocalDB/S1/GUISale.MDB", "SELECT COUNT(*) FROM SCashStateControl WHERE UserCode = 'AA' AND CashDeskCode = 'C1'"))
        ' No connection row is left, so the till disconnected the desk when it closed.
        Assert.Equal(0L, m_Root.Scalar("DB/GData.MDB", "SELECT COUNT(*) FROM CashDeskConnection"))
    End Sub

    <Fact>
    Public Sub SignInOpensTheSessionAndRefusesWhatTheCodeChecks()
        ' Passwords for the model and the cashier, and a season that has already ended.
        m_Root.Execute("DB/GData.MDB", "UPDATE CashDeskModel SET Password = 'PW'; UPDATE Cashier SET Password = 'AAPW'; UPDATE Config SET EndDate = '2001-01-01 00:00:00'")
        ' With the season over the start fails; one message box is shown, and it is the only
        ' answer taken.
        Assert.Equal(1, TestRoot.Answering(Sub() Assert.False(StartTill(EUISaleMode.EUISMSale)), CloseBox))
        ' The season is put back in force, so the start now succeeds.
        m_Root.Execute("DB/GData.MDB", "UPDATE Config SET EndDate = '2099-12-31 23:59:59'")
        Assert.True(StartTill(EUISaleMode.EUISMSale))

        ' The model's password is wrong, so the sign-in ends in Cancel.
        Assert.Equal(DialogResult.Cancel, SignIn("PV", "XX", "AA", "AAPW"))
        ' The engine records why the sign-in was refused; each refusal below is checked the same
        ' way.
        Assert.Equal("Wrong password of the point of sale PV", ErrorText)
        ' Right model password, wrong user password.
        Assert.Equal(DialogResult.Cancel, SignIn("PV", "PW", "AA", "XX"))
        Assert.Equal("Wrong password of user AA", ErrorText)
        ' The desk is no longer allowed to sell.
        m_Root.Execute("DB/GData.MDB", "UPDATE CashDesk SET Sale = 0")
        Assert.Equal(DialogResult.Cancel, SignIn("PV", "PW", "AA", "AAPW"))
        ' The message is looked up by its number, so the check holds in any language.
        Assert.Equal(GGlobal.MMessage.FindMessage(14, 10), ErrorText)
        ' Selling is allowed again, but AA loses the sale right.
        m_Root.Execute("DB/GData.MDB", "UPDATE CashDesk SET Sale = 1; DELETE FROM CashierRight WHERE RightCode = 'SSale'")
        Assert.Equal(DialogResult.Cancel, SignIn("PV", "PW", "AA", "AAPW"))
        Assert.Equal(GGlobal.MMessage.FindMessage(14, 11), ErrorText)
        ' The dongle stays in force: a company that needs one refuses a cashier who is not an admin.
        m_Root.Execute("DB/GData.MDB", "INSERT INTO CashierRight VALUES ('1', 'AA', 'SSale'); UPDATE Company SET WithDongle = 1")
        ' The right is back, but the company now requires a dongle.
        Assert.Equal(DialogResult.Cancel, SignIn("PV", "PW", "AA", "AAPW"))
        ' None of the refused sign-ins created the session file.
        Assert.False(File.Exists(m_Root.Combine("DB", "1", "1-AA-PV-C1.mdb")))

        ' With no dongle required, every check passes.
        m_Root.Execute("DB/GData.MDB", "UPDATE Company SET WithDongle = 0")
        ' Right model password, right user password, sale allowed, sale right granted.
        Assert.Equal(DialogResult.OK, SignIn("PV", "PW", "AA", "AAPW"))
        ' The sign-in creates the session of the day for AA at PV on C1.
        Assert.True(File.Exists(m_Root.Combine("DB", "1", "1-AA-PV-C1.mdb")))
        ' The cash state now in memory is that of desk C1.
        Assert.Equal("C1", UpgradeSupport.GSL.SCashState.CashDeskCode.Value)
        ' One connection row for AA holds the desk until it is disconnected.
        Assert.Equal(1L, m_Root.Scalar("DB/GData.MDB", "SELECT COUNT(*) FROM CashDeskConnection WHERE Cashier_Code = 'AA'"))
        ' The desk is disconnected, so the row doesn't outlive the test.
        GGlobal.UI.CashDesk.Disconnect(1)
    End Sub

    ''' <summary>
    ''' Signs in at PV as AA and takes the cashier's steps on the sale screen, each modal window on
    ''' top answered by the next answer; the screen is then closed and the desk disconnected.
    ''' Returns the number of answers taken.
    ''' </summary>
    Private Function OnTheSaleScreen(ByVal steps As Action(Of frmSale), ByVal ParamArray answers() As Action(Of Form)) As Integer
        ' m_Command is empty for a sale; the rental tests set it beforehand.
        Assert.True(StartTill(EUISaleMode.EUISMSale, m_Command))
        ' Set only after the start, and only when Badges() asked for it.
        If m_LoyaltyCardAllowed Then GGlobal.SMClient.IsLoyaltyCardAllowed = True
        ' Every step needs a signed-in desk, so a refused sign-in fails the test here.
        Assert.Equal(DialogResult.OK, SignIn("PV", "", "AA", ""))
        ' DefInstance is the form's default instance, the one the till's own code reaches.
        Dim sale As frmSale = frmSale.DefInstance
        Try
            ' Answering runs the steps and hands each modal window, in turn, to the next answer;
            ' its result is the number of answers taken.
            Return TestRoot.Answering(Sub()
                                          ' Shown modeless; DoEvents lets its load and first paint
                                          ' run before the steps.
                                          sale.Show()
                                          Application.DoEvents()
                                          ' The steps run while the screen is shown, so a modal
                                          ' window they open is answered in order.
                                          steps(sale)
                                          ' The timer is turned off after the steps, so it doesn't
                                          ' act on the screen while the screen is closed and
                                          ' disposed.
                                          sale.tmrSale.Enabled = False
                                      End Sub, answers)
        Finally
            ' The screen is disposed and the desk disconnected even when a step failed, so the
            ' next start begins from a free desk.
            sale.Dispose()
            GGlobal.UI.CashDesk.Disconnect(1)
        End Try
    End Function

    ''' <summary>The text of Mono's message box.</summary>
    Friend Shared Function MessageBoxText(ByVal box As Form) As String
        ' Mono's message box form keeps its text in the private field msgbox_text, read here by
        ' reflection. Any other form type has no such field, and GetValue then fails on Nothing.
        Return CStr(box.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(box))
    End Function

    ''' <summary>
    ''' The print task (part 002) prints what the till has queued, and the till follows its queue until
    ''' the screen is free again.
    ''' </summary>
    Private Shared Sub PrintTheQueue(ByVal sale As frmSale)
        ' Automatic mode: the task treats the requests without waiting for an operator.
        GTSKPrinting.DMain.TskStartMode = GDevice.GTskPrinting.StartModeEnum.automatic
        ' The printers are cleared on each call, so LoadPrinters loads them afresh and doesn't add
        ' them a second time.
        GTSKPrinting.DMain._printers.Clear()
        ' A new task object is made on each call, so nothing is left from an earlier printing.
        GTSKPrinting.DMain.TSK = New GTSKPrinting.GGTSKPrinting()
        ' The task must start before it can load printers or look for requests.
        Assert.True(GTSKPrinting.DMain.TSK.Init())
        Dim message As String = Nothing
        ' On failure, message holds why, and the assertion shows it.
        Assert.True(GTSKPrinting.DMain.LoadPrinters(message), message)
        ' FindRequest gives the next waiting request, or Nothing once the queue is empty.
        Dim request As GDevice.GRequest = GTSKPrinting.DMain.FindRequest()
        While request IsNot Nothing
            ' Each request is printed in turn, in the order FindRequest gives them.
            GTSKPrinting.DMain.TreatRequest(request)
            request = GTSKPrinting.DMain.FindRequest()
        End While
        ' The timer is turned back on, so the screen reads the results of printing.
        sale.tmrSale.Enabled = True
        ' The call returns once the screen takes input again, or at the time limit.
        FollowTheQueue(sale)
    End Sub

    ''' <summary>The till follows its print queue until the screen is free again.</summary>
    Private Shared Sub FollowTheQueue(ByVal sale As frmSale)
        ' At most 20 seconds; at the limit the call just returns, and the caller's assertions show
        ' what is missing.
        Dim limit As Date = Now.AddSeconds(20)
        ' The ticket code field is enabled again when the screen is free for the next sale.
        While Not sale.txtTicketCode.Enabled AndAlso Now < limit
            ' DoEvents lets the timer's ticks run on this thread while it waits.
            Application.DoEvents()
        End While
    End Sub

    ''' <summary>The print task of part 002 started beside the till, as the till starts it (mode auto).</summary>
    Private Shared Function StartPrintTask() As Process
        ' Runs the printing task as its own process under mono, in mode auto. The path is quoted
        ' so that spaces don't split it.
        Dim task As Process = Process.Start(New ProcessStartInfo("mono", """" & Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "GTSKPrinting.exe") & """ auto") With {.UseShellExecute = False})
        ' Once it has loaded its printers it says so; a till asking before would wait for it in vain.
        TestRoot.WaitFor(Function() File.Exists(Path.Combine(Environment.GetEnvironmentVariable("G7ROOT"), "PRINT", "TSKPRINTING.STATUS")), 60)
        ' The caller kills the task in a Finally, so it doesn't outlive the test.
        Return task
    End Function

    ''' <summary>A key pressed on the sale screen.</summary>
    Private Shared Sub Press(ByVal sale As frmSale, ByVal key As Keys)
        ' OnKeyDown is protected, so it is invoked by reflection. The KeyEventArgs carries
        ' modifiers too, e.g. Keys.Shift Or Keys.B.
        sale.GetType().GetMethod("OnKeyDown", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(sale, {New KeyEventArgs(key)})
    End Sub

    ''' <summary>An answer that notes the text of a message box and closes it.</summary>
    Private Shared Function Noting(ByVal messages As List(Of String)) As Action(Of Form)
        ' Used for any window that must be noted and closed; the text is read with MessageBoxText.
        Return Sub(box)
                   ' The text is taken before Close, while the form still exists.
                   messages.Add(MessageBoxText(box))
                   box.Close()
               End Sub
    End Function

    ''' <summary>A row of the sale grid chosen by the cashier.</summary>
    Private Shared Sub ChooseRow(ByVal sale As frmSale, ByVal row As Integer)
        ' The grid is made active first, as when the cashier clicks into it; a key or tape
        ' function then acts on the chosen row.
        sale.ActiveControl = sale.TDBGridSale
        ' Row numbers count every operation row. After SellAndPay of a first pass: row 0 is its
        ' header, row 1 the pass, row 2 the payment, row 3 the next transaction's header.
        sale.TDBGridSale.Row = row
    End Sub

    ''' <summary>A ticket sold, then paid in cash (the amount due), which closes the transaction.</summary>
    Private Shared Sub SellAndPay(ByVal sale As frmSale, ByVal code As String)
        ' Leaves the line on the tape before Payment switches to payment entry.
        Sell(sale, code)
        ' Payment opens payment entry with the amount due already typed.
        sale.TapeProcess("Payment")
        ' Add takes that amount, which pays the sale and closes the transaction.
        sale.cmdAdd.PerformClick()
    End Sub

    ''' <summary>A ticket typed in by its code, then Add.</summary>
    Private Shared Sub Sell(ByVal sale As frmSale, ByVal code As String)
        ' Focus comes first, so the code is handled as text typed into the field.
        sale.ActiveControl = sale.txtTicketCode ' as the cashier types it
        sale.txtTicketCode.Text = code
        ' Add turns the code into a line at the quantity then shown in mskQuantity.
        sale.cmdAdd.PerformClick()
    End Sub

    <Fact>
    Public Sub ASaleLineIsModifiedAnotherDeletedTheRestPaidClosedAndItsTicketsQueuedForThePrintTask()
        ' The count of answers taken; three CloseBox answers are offered in case message boxes
        ' open.
        Dim boxes As Integer = OnTheSaleScreen(
            Sub(sale)
                Sell(sale, "DAY")
                ' Two lines of one pass each; neither is printed yet.
                Sell(sale, "DAY")
                ' The second line, not printed yet, is chosen in the grid and deleted.
                ChooseRow(sale, 2)
                ' Only a line not yet printed can be deleted before the payment.
                sale.cmdDelete.PerformClick()
                ' The first one is taken back and added again for two.
                ChooseRow(sale, 1)
                ' Modify takes the line back into the entry fields.
                sale.cmdModify.PerformClick()
                ' The quantity is changed before the line is added again.
                sale.mskQuantity.Text = "2"
                ' The line is added again, now for two: 2 x 45.00 = 90.00.
                sale.cmdAdd.PerformClick()
                sale.TapeProcess("Payment")
                ' Pays the 90.00 due and closes the transaction.
                sale.cmdAdd.PerformClick()
            End Sub, CloseBox, CloseBox, CloseBox)
        ' The header, two day passes at 90.00, the cash payment, and the header of the next transaction.
        Assert.Equal(4L, m_Root.Scalar(m_Session, "SELECT COUNT(*) FROM SOperation"))
        ' The remaining line: 2 x 45.00 = 90.00, in transaction 1.
        Assert.Equal(90.0, m_Root.Scalar(m_Session, "SELECT Amount FROM SOperation WHERE TicketCode = 'DAY' AND TransactionCode = 1"))
        ' OperationType 2 is the payment, 90.00 in cash.
        Assert.Equal(90.0, m_Root.Scalar(m_Session, "SELECT Amount FROM SOperation WHERE OperationType = 2"))
        ' One request a ticket.
        Dim requests As String() = Directory.GetFiles(m_Root.Combine("PRINT", "WAIT"))
        ' A quantity of 2 gives two requests in PRINT/WAIT.
        Assert.Equal(2, requests.Length)
        ' Every request names DAY as its main ticket.
        Assert.All(requests, Sub(request) Assert.Contains("MainTicketCode=DAY", File.ReadAllText(request)))
        ' No message box opened during the whole sale.
        Assert.Equal(0, boxes)
    End Sub

    <Fact>
    Public Sub StopPrintingTakesBackTheQueuedTicketAndMarksItsLine()
        ' The question is answered Yes, the reason asked next is left empty.
        OnTheSaleScreen(Sub(sale)
                            ' SellAndPay queues the ticket in PRINT/WAIT.
                            SellAndPay(sale, "DAY")
                            ' With the timer off, the screen doesn't follow its queue, so the
                            ' request is still waiting when StopPrint comes.
                            sale.tmrSale.Enabled = False
                            ' StopPrint asks a question, then a reason; both are answered with the
                            ' accept button.
                            sale.TapeProcess("StopPrint")
                        End Sub, Sub(box) box.AcceptButton.PerformClick(), Sub(box) box.AcceptButton.PerformClick())
        ' The request is taken back out of the waiting folder.
        Assert.Empty(Directory.GetFiles(m_Root.Combine("PRINT", "WAIT")))
        ' The label of a line whose printing was stopped ends with " *".
        Assert.EndsWith("Day pass *", CStr(m_Root.Scalar(m_Session, "SELECT Label FROM SOperation WHERE TicketCode = 'DAY'")))
        ' One error row records the stop.
        Assert.Equal(1L, m_Root.Scalar(m_Session, "SELECT COUNT(*) FROM SError"))
    End Sub

    <Fact>
    Public Sub ASaleRefusesATicketWithoutPrintingFormatOrPrintSupportAndALineWithoutVoucher()
        ' WEK has no printing format; SEA has a format but no support.
        m_Root.Execute("DB/GData.MDB", "INSERT INTO Ticket (CompanyCode, Code, MinUnit, MaxUnit, Label, Printable) VALUES ('1', 'WEK', 1, 1, 'Week pass', 1), ('1', 'SEA', 1, 1, 'Season pass', 1);" &
            "INSERT INTO TicketPrintingFormat VALUES ('1', 'SEA', 1, '', '', 0, 0, '1', 'DAYPASS');" &
            "INSERT INTO ContractCustomer (CompanyCode, Code, Name, CashDeskPayment, NumberOfVoucher, OrderEntry, ContractType) VALUES ('1', 'CC', 'Hotel', 1, 1, 0, 0)")
        ' One list gathers the messages in the order they were shown.
        Dim messages As New List(Of String)
        ' The same action serves the four answers; the last is there in case another box opens.
        Dim note As Action(Of Form) = Noting(messages)
        ' Only the last sale, for a contract customer, gets past the checks, and it is refused for
        ' want of a voucher.
        OnTheSaleScreen(Sub(sale)
                            ' Refused for want of a printing format.
                            Sell(sale, "WEK")
                            ' Refused for want of a print support.
                            Sell(sale, "SEA")
                            ' Sold to a contract customer that needs voucher numbers, with none typed.
                            sale.GComboContractCustomer.BoundText = "CC"
                            ' The contract customer needs a voucher and none was typed, so the
                            ' line is refused.
                            Sell(sale, "DAY")
                        End Sub, note, note, note, note)
        ' The first two messages carry the ticket's code and usage before the text, e.g. "WEK1 ";
        ' the third has no prefix.
        Assert.Equal({"WEK1 " & GGlobal.MMessage.FindMessage(12, 41), "SEA1 " & GGlobal.MMessage.FindMessage(12, 56), GGlobal.MMessage.FindMessage(12, 24)}, messages)
        ' Only the transaction's header is left: every line was refused.
        Assert.Equal(1L, m_Root.Scalar(m_Session, "SELECT COUNT(*) FROM SOperation"))
    End Sub

    <Fact>
    Public Sub EachPriceModeGivesTheLinePriceFromWhatTheCashierTypes()
        ' FRE is priced by the cashier, UNI by its number of units at 10.00, and DAY in the
        ' discount price group DIS at 40.00 less the percentage typed (25 by default).
        m_Root.Execute("DB/GData.MDB", "INSERT INTO Ticket (CompanyCode, Code, MinUnit, MaxUnit, Label, PriceMode, Printable) VALUES ('1', 'FRE', 1, 1, 'Free price', 1, 0), ('1', 'UNI', 1, 1, 'Units', 4, 0);" &
            "INSERT INTO PriceGroup VALUES ('1', 'DIS', 'Discount', 1, 1, 0, '', '', '1', 'SEASON');" &
            "UPDATE Ticket SET PriceMode = 1 WHERE Code = 'DAY';" &
            "INSERT INTO Price VALUES ('1', 'PUB', '1', 'UNI', 1, 0, '1', 0, 'SEASON', 'ALL', '1', 'EUR', 10, NULL), ('1', 'DIS', '1', 'DAY', 1, 0, '1', 0, 'SEASON', 'ALL', '1', 'EUR', 40, 25)")
        ' One line for each price mode, each in its own price group.
        OnTheSaleScreen(Sub(sale)
                            ' Each entry gives a price group, a ticket code and what the cashier
                            ' types in the price field.
                            For Each line As String() In {({"PUB", "FRE", "12.5"}), ({"PUB", "UNI", "3"}), ({"DIS", "DAY", "50"})}
                                ' The price group is chosen before the ticket, so the price is
                                ' read in that group.
                                sale.GComboPriceGroup.BoundText = line(0)
                                sale.ActiveControl = sale.txtTicketCode
                                sale.txtTicketCode.Text = line(1)
                                ' FRE takes 12.5 as its price; UNI takes 3 as its number of units;
                                ' DAY in DIS takes 50 as its percentage.
                                sale.mskTicketPrice.Text = line(2)
                                ' Add makes the line from the three values typed.
                                sale.cmdAdd.PerformClick()
                            Next
                        End Sub)
        ' FRE 12.50 as typed; UNI 3 x 10.00 = 30.00; DAY 40.00 less 50% = 20.00.
        Assert.Equal({12.5, 30.0, 20.0}, {"FRE", "UNI", "DAY"}.Select(Function(code) CDbl(m_Root.Scalar(m_Session, "SELECT Amount FROM SOperation WHERE TicketCode = '" & code & "'"))))
    End Sub

    <Fact>
    Public Sub ALineTakesItsLinkTicketsAndTheSupportTheCashierChooses()
        ' DAY goes with the insurance INS (mandatory, 3.00) and the lunch LUN (optional, 12.00),
        ' may be printed on the ticket TKT or the card KEY, and asks the skier's level from a list.
        m_Root.Execute("DB/GData.MDB", "INSERT INTO Ticket (CompanyCode, Code, MinUnit, MaxUnit, Label, PriceMode, Printable) VALUES ('1', 'INS', 1, 1, 'Insurance', 0, 0), ('1', 'LUN', 1, 1, 'Lunch', 0, 0);" &
            "INSERT INTO Price VALUES ('1', 'PUB', '1', 'INS', 1, 0, '1', 0, 'SEASON', 'ALL', '1', 'EUR', 3, NULL), ('1', 'PUB', '1', 'LUN', 1, 0, '1', 0, 'SEASON', 'ALL', '1', 'EUR', 12, NULL);" &
            "INSERT INTO LinkTicket VALUES ('1', 'DAY', 1, 'PUB', 1, '1', 'INS', 1, 0, 0, 1, 0, 0), ('1', 'DAY', 1, 'PUB', 2, '1', 'LUN', 1, 1, 0, 1, 0, 0);" &
            "UPDATE Ticket SET VariableSupport = 1 WHERE Code = 'DAY';" &
            "INSERT INTO Support (CompanyCode, Code, Label, Duplicate) VALUES ('1', 'KEY', 'Card', 0);" &
            "INSERT INTO PrintSupport (LockKey, Support_CompanyCode, Support_Code, SupportType, LocalPrinterCode, PaperSource) VALUES ('STATION1', '1', 'KEY', 0, 1, 0);" &
            "INSERT INTO TicketSupport VALUES ('1', 'DAY', 1, 'PUB', 0, '1', 'KEY');" &
            "INSERT INTO MoreInfo (CompanyCode, Code, Label, MIType, InfoList_CompanyCode, InfoList_Code, ProcessType, Visible) VALUES ('1', 'LVL', 'Level', 0, '1', 'LEVELS', 0, 1);" &
            "INSERT INTO InfoListItem VALUES ('1', 'LEVELS', 'A', 'Beginner'), ('1', 'LEVELS', 'B', 'Expert');" &
            "INSERT INTO LinkMoreInfo VALUES ('1', 'DAY', 1, 'PUB', 1, '1', 'LVL', 1, 0, NULL, NULL, 0, 99, 0)")
        ' The labels of the supports offered, read from their list.
        Dim offered As New List(Of String)
        ' Ctrl+Enter offers the supports.
        OnTheSaleScreen(Sub(sale)
                            ' The code is typed as a cashier would type it, in the ticket code
                            ' field.
                            sale.ActiveControl = sale.txtTicketCode
                            sale.txtTicketCode.Text = "DAY"
                            ' CTRLENTER adds the line through the link tickets, then the supports,
                            ' then the extra information.
                            sale.TapeProcess("CTRLENTER")
                        End Sub,
                        Sub(links)
                            ' Three lunches typed where one is offered: AA may not raise the quantity.
                            Dim grid As C1.Win.C1TrueDBGrid.C1TrueDBGrid = DirectCast(links, frmLinkTicket).TDBGridLinkTicket
                            ' Cell 2 of the first row is the lunch's quantity.
                            grid.CurrentCell = grid.Rows(0).Cells(2)
                            ' BeginEdit(True) selects the cell's text, so the editing control is
                            ' created before its text is set.
                            grid.BeginEdit(True)
                            ' Three is typed where one is offered; the line stays at one lunch, as
                            ' the total shows.
                            grid.EditingControl.Text = "3"
                            ' OK keeps the mandatory insurance and the optional lunch.
                            DirectCast(links, frmLinkTicket).cmdOk.PerformClick()
                        End Sub,
                        Sub(supports)
                            ' The list of the supports DAY may be printed on.
                            Dim list As ListBox = DirectCast(supports, frmSupport).lstSupport
                            ' Labels are read with GetItemText, since an item itself may be a data
                            ' row.
                            offered.AddRange(list.Items.Cast(Of Object).Select(Function(item) list.GetItemText(item)))
                            ' The card support is chosen by the start of its label.
                            list.SelectedIndex = offered.FindIndex(Function(text) text.StartsWith("Card"))
                            DirectCast(supports, frmSupport).cmdOK.PerformClick()
                        End Sub,
                        Sub(info)
                            ' SelectedValue picks the level by its code: B, not A.
                            DirectCast(info, frmMoreInfo).lstMoreInfo.SelectedValue = "B"
                            DirectCast(info, frmMoreInfo).cmdOk.PerformClick()
                        End Sub)
        ' Two supports: the ticket TKT and the card KEY.
        Assert.Equal(2, offered.Count)
        ' 45.00 + 3.00 + 12.00 = 60.00: one pass, one insurance and a single lunch.
        Assert.Equal(60.0, m_Root.Scalar(m_Session, "SELECT SUM(Amount) FROM SOperation WHERE TicketCode IN ('DAY', 'INS', 'LUN')"))
        ' The support chosen is recorded for the line.
        Assert.Equal("KEY", m_Root.Scalar(m_Session, "SELECT SupportCode FROM SSaleSupport"))
        ' The level chosen in the list is stored under LVL.
        Assert.Equal("B", m_Root.Scalar(m_Session, "SELECT Info FROM SSaleMoreInfo WHERE Code = 'LVL'"))
    End Sub

    <Fact>
    Public Sub AQuantityAndValidityDateOutOfBoundsAreRefusedAndTheLineTakesTheOnesTyped()
        ' The season ends in 30 days; AA may sell deposits.
        m_Root.Execute("DB/GData.MDB", "UPDATE Config SET EndDate = '" & Date.Today.AddDays(30).ToString("yyyy-MM-dd") & " 23:59:59';" &
            "INSERT INTO CashierRight VALUES ('1', 'AA', 'SSDeposit')")
        ' The question and the message, in the order shown.
        Dim messages As New List(Of String)
        ' Tomorrow lies within the 30 days before the season ends.
        Dim tomorrow As Date = Date.Today.AddDays(1)
        OnTheSaleScreen(Sub(sale)
                            ' A quantity of 0 is refused at once.
                            sale.mskQuantity.Text = "0"
                            ' The field is put back to 1 as soon as 0 is typed.
                            Assert.Equal("1", sale.mskQuantity.Text)
                            ' More than the ticket quantity of the settings (10) asks, and No keeps the line out.
                            sale.mskQuantity.Text = "12"
                            ' Twelve passes, over the limit: the question is answered No, so no
                            ' line is added.
                            Sell(sale, "DAY")
                            ' A start 40 days away is after the season's end, 30 days away: the
                            ' message is noted and closed.
                            sale.mskStartValidityDate.Text = Date.Today.AddDays(40).ToShortDateString()
                            ' Tomorrow is within the season and is kept.
                            sale.mskStartValidityDate.Text = tomorrow.ToShortDateString()
                            ' Two passes: below the limit, so no question is asked.
                            sale.mskQuantity.Text = "2"
                            ' The line is sold as a deposit, which AA's new right allows.
                            sale.chkDeposit.Checked = True
                            ' This is the only DAY line sold.
                            Sell(sale, "DAY")
                        End Sub,
                        Sub(question)
                            messages.Add(MessageBoxText(question))
                            AnswerNo(question)
                        End Sub,
                        Noting(messages))
        ' The quantity question first, then the message about the start of validity.
        Assert.Equal({GGlobal.MMessage.FindMessage(1, 12), GGlobal.MMessage.FindMessage(12, frmSale.EMsgBox.EMBStartValidityDateSup)}, messages)
        ' The line for 12 was kept out, so only one DAY line exists.
        Assert.Equal(1L, m_Root.Scalar(m_Session, "SELECT COUNT(*) FROM SOperation WHERE TicketCode = 'DAY'"))
        ' Quantity 2, amount 2 x 45 = 90, sold as a deposit, valid from tomorrow.
        Assert.Equal({"2", "90", "True", tomorrow.ToString("yyyy-MM-dd")}, {"Quantity", "Amount", "Deposit", "date(StartValidityDate)"}.Select(Function(column) CStr(m_Root.Scalar(m_Session, "SELECT " & column & " FROM SOperation WHERE TicketCode = 'DAY'"))))
    End Sub

    <Fact>
    Public Sub VouchersOfAnOrderArePaidOnlyOnceCopiedIntoTheSale()
        ' TO takes orders (OrderEntry 1) and needs no voucher numbers.
        m_Root.Execute("DB/GData.MDB", "INSERT INTO ContractCustomer (CompanyCode, Code, Name, CashDeskPayment, NumberOfVoucher, OrderEntry, ContractType) VALUES ('1', 'TO', 'Tour operator', 1, 0, 1, 0)")
        Dim messages As New List(Of String)
        OnTheSaleScreen(Sub(sale)
                            sale.GComboContractCustomer.BoundText = "TO"
                            ' The tour operator's voucher V1 for a day pass; paying it as it stands is refused.
                            sale.GEcboOperation.BoundText = "4"
                            ' The voucher number is typed before the ticket.
                            sale.mskVoucher.Text = "V1"
                            ' The voucher line holds the day pass at 45.00.
                            Sell(sale, "DAY")
                            ' A payment of the voucher as it stands is refused with the message
                            ' below.
                            sale.TapeProcess("Payment")
                            ' The voucher's lines are copied into the sale as ordinary lines (type
                            ' 0).
                            sale.TapeProcess("CopyAllVoucherIntoSale")
                            sale.TapeProcess("Payment")
                            ' The copy is paid in cash, and the transaction closes.
                            sale.cmdAdd.PerformClick()
                        End Sub, Noting(messages))
        ' Only the payment of the uncopied voucher was refused.
        Assert.Equal({GGlobal.MMessage.FindMessage(12, 52)}, messages)
        ' The voucher, the sale copied from it, its payment, and the header of the next transaction.
        Assert.Equal("4 DAY 45.0|0 DAY 45.0|2  45.0|6  0.0", String.Join("|", {2, 3, 4, 5}.Select(Function(ref) CStr(m_Root.Scalar(m_Session, "SELECT OperationType || ' ' || TicketCode || ' ' || Amount FROM SOperation WHERE InternalRef = " & ref)))))
    End Sub

    <Fact>
    Public Sub ATicketIsChosenByKeyOnScreenKeyAndListAndTheStandardPriceGroupKeyComesBack()
        ' F1 is the day pass and F2 the price group DIS (DAY at 40.00); the standard one is PUB.
        Dim settings As String = m_Root.Combine("LocalIni", "GUISale.ini")
        ' DefaultPriceGroup=PUB is put right after [Sale]. The section [1] gives 112 (the key code
        ' of F1) to DAY1 (code and usage) and 113 (F2) to the price group DIS.
        File.WriteAllText(settings, File.ReadAllText(settings).Replace("[Sale]" & vbLf, "[Sale]" & vbLf & "DefaultPriceGroup=PUB" & vbLf) & "[1]" & vbLf & "T DAY1=(0,112)" & vbLf & "PG DIS=(0,113)" & vbLf)
        ' DIS sells DAY at 40.00.
        m_Root.Execute("DB/GData.MDB", "INSERT INTO PriceGroup VALUES ('1', 'DIS', 'Discount', 0, 1, 0, '', '', '1', 'SEASON');" &
            "INSERT INTO Price VALUES ('1', 'DIS', '1', 'DAY', 1, 0, '1', 0, 'SEASON', 'ALL', '1', 'EUR', 40, NULL)")
        OnTheSaleScreen(Sub(sale)
                            ' F2, then F1 twice: two day passes in DIS.
                            Press(sale, Keys.F2)
                            ' F1 puts the day pass in the entry fields.
                            Press(sale, Keys.F1)
                            ' F1 pressed again raises the quantity to two.
                            Press(sale, Keys.F1)
                            ' One line: 2 x 40.00 = 80.00 in DIS.
                            sale.cmdAdd.PerformClick()
                            ' GrpStd returns the screen to the standard group, PUB.
                            sale.TapeProcess("GrpStd")
                            ' The on-screen keys shown, and F1 clicked with the mouse (the keys are off while the
                            ' ticket code is typed).
                            sale.TapeProcess("Keyboard")
                            ' The quantity field is focused, as the on-screen keys don't act while
                            ' the ticket code is being typed.
                            sale.ActiveControl = sale.mskQuantity
                            ' The on-screen keys are indexed by key code; 112 is F1.
                            Dim key As Button = sale.cmdF(112)
                            ' OnMouseDown is protected and is invoked by reflection first, as a
                            ' real click presses the key before releasing it.
                            key.GetType().GetMethod("OnMouseDown", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(key, {New MouseEventArgs(MouseButtons.Left, 1, 0, 0, 0)})
                            key.PerformClick()
                            ' The pass chosen by the on-screen key is added in PUB.
                            sale.cmdAdd.PerformClick()
                            ' The day pass chosen in the list of tickets.
                            sale.cboTicket.SelectedIndex = sale.cboTicket.FindString("Day pass")
                            sale.cmdAdd.PerformClick()
                        End Sub)
        ' InternalRef 2 is the two passes of F1 in DIS; 3 and 4 are the single passes in PUB at
        ' 45.00.
        Assert.Equal({"DIS 2 80.0", "PUB 1 45.0", "PUB 1 45.0"}, {2, 3, 4}.Select(Function(ref) CStr(m_Root.Scalar(m_Session, "SELECT PriceGroupCode || ' ' || Quantity || ' ' || Amount FROM SOperation WHERE InternalRef = " & ref))))
    End Sub

    <Fact>
    Public Sub OfTwoEntriesOnOneKeyTheFirstIsKept()
        Dim settings As String = m_Root.Combine("LocalIni", "GUISale.ini")
        ' Both entries take F1 (112); the ticket comes first in the file.
        File.WriteAllText(settings, File.ReadAllText(settings) & "[1]" & vbLf & "T DAY1=(0,112)" & vbLf & "PG PUB=(0,112)" & vbLf)
        OnTheSaleScreen(Sub(sale)
                            ' F1 gives the ticket, the first entry; the price group entry on the
                            ' same key goes unused.
                            Press(sale, Keys.F1)
                            sale.cmdAdd.PerformClick()
                        End Sub)
        ' The pass sold in PUB shows that the second entry was not applied.
        Assert.Equal("DAY 45.0", m_Root.Scalar(m_Session, "SELECT TicketCode || ' ' || Amount FROM SOperation WHERE TicketCode <> ''"))
    End Sub

    <Fact>
    Public Sub EscStepsBackThroughTheCustomerTheEntryTheLinesAndThePaymentsAndQuitIsRefused()
        ' A contract customer to set and then drop.
        m_Root.Execute("DB/GData.MDB", "INSERT INTO ContractCustomer (CompanyCode, Code, Name, CashDeskPayment, NumberOfVoucher, OrderEntry, ContractType) VALUES ('1', 'HC', 'Hotel', 1, 0, 0, 0)")
        ' The session's rows, each as its operation type and amount.
        Dim lines As Func(Of String) = Function() CStr(m_Root.Scalar(m_Session, "SELECT group_concat(OperationType || ' ' || Amount, '|') FROM SOperation"))
        OnTheSaleScreen(Sub(sale)
                            ' At the header, Esc drops the contract customer.
                            sale.GComboContractCustomer.BoundText = "HC"
                            sale.TapeProcess("ESC")
                            ' The customer field is emptied.
                            Assert.Equal("", sale.GComboContractCustomer.BoundText)
                            ' A ticket typed in but not added is cleared; then the last line goes.
                            Sell(sale, "DAY")
                            Sell(sale, "DAY")
                            sale.ActiveControl = sale.txtTicketCode
                            sale.txtTicketCode.Text = "DAY"
                            ' The ticket typed but not added is cleared.
                            sale.TapeProcess("ESC")
                            Assert.Equal("", sale.txtTicketCode.Text)
                            ' This Esc drops the last line; what remains is the header (type 6)
                            ' with 45.00 and the first pass.
                            sale.TapeProcess("ESC")
                            Assert.Equal("6 45.0|0 45.0", lines())
                            ' 20.00 paid; 10 typed is put back to the 25.00 due, then the payment goes.
                            sale.TapeProcess("Payment")
                            ' 20.00 is paid, leaving 25.00 due.
                            sale.mskAmountPay.Text = "20"
                            sale.cmdAdd.PerformClick()
                            ' 10 is typed but not added.
                            sale.mskAmountPay.Text = "10"
                            ' Esc puts the field back to the amount due, 45.00 - 20.00 = 25.00.
                            sale.TapeProcess("ESC")
                            Assert.Equal(25.0, UpgradeSupport.GB.StringToDouble(sale.mskAmountPay.Text))
                            ' This Esc drops the 20.00 payment; the rows are as they were before
                            ' it.
                            sale.TapeProcess("ESC")
                            Assert.Equal("6 45.0|0 45.0", lines())
                            ' Back to the sale, quitting is refused while the line is there; then the line goes,
                            ' and on the empty tape Esc asks to leave (answered No).
                            sale.TapeProcess("ESC")
                            ' Close is refused while the line is on the tape, so the screen stays
                            ' shown.
                            sale.Close()
                            Assert.True(sale.Visible)
                            ' The line is dropped; the header, now at 0.00, remains.
                            sale.TapeProcess("ESC")
                            Assert.Equal("6 0.0", lines())
                            ' On the empty tape Esc asks to leave, and AnswerNo keeps the screen
                            ' open.
                            sale.TapeProcess("ESC")
                            Assert.True(sale.Visible)
                        End Sub, AnswerNo)
    End Sub

    <Fact>
    Public Sub TwoPaymentTypesPayTheSaleAndWhatIsPaidOverIsGivenBack()
        ' The bank card is chosen by its key, Shift+B.
        m_Root.Execute("DB/GData.MDB", "INSERT INTO PaymentType (CompanyCode, Code, Label, Cash, PrincipalCurrency, SelectCurrency, Tape, Sale, DisplayOrder) VALUES ('1', 'CARD', 'Bank card', 0, 1, 0, 66, 1, 3)")
        ' Two passes, 90.00 due.
        OnTheSaleScreen(Sub(sale)
                            Sell(sale, "DAY")
                            Sell(sale, "DAY")
                            ' 40.00 by card, then 60.00 in cash for the 50.00 left: 10.00 is given back.
                            Press(sale, Keys.Shift Or Keys.B)
                            ' 40.00 by card, leaving 50.00.
                            sale.mskAmountPay.Text = "40"
                            sale.cmdAdd.PerformClick()
                            ' The payment type goes back to cash for the rest.
                            sale.cboPaymentType.SelectedIndex = sale.cboPaymentType.FindString("Cash")
                            ' 60.00 in cash for the 50.00 left.
                            sale.mskAmountPay.Text = "60"
                            sale.cmdAdd.PerformClick()
                            ' The change field appears once more than the amount due is paid.
                            Assert.True(sale.mskAmountRePay.Visible)
                            ' 60.00 - 50.00 = 10.00 to give back.
                            Assert.Equal(10.0, UpgradeSupport.GB.StringToDouble(sale.mskAmountRePay.Text))
                            ' Add confirms the change and closes the transaction.
                            sale.cmdAdd.PerformClick()
                        End Sub)
        ' After row 3: card 40, cash 60, change given back as type 3 at -10, then the next header.
        ' The header has no payment type, hence the double space.
        Assert.Equal("2 CARD 40.0|2 CASH 60.0|3 CASH -10.0|6  0.0", CStr(m_Root.Scalar(m_Session, "SELECT group_concat(OperationType || ' ' || PaymentTypeCode || ' ' || Amount, '|') FROM SOperation WHERE InternalRef > 3")))
    End Sub

    <Fact>
    Public Sub APaymentTypeInForeignCurrencyAsksWhichOneAndTakesItsAmountAtTheRate()
        ' Francs and dollars are taken by the foreign currency payment type FX.
        m_Root.Execute("DB/GData.MDB", "INSERT INTO TCurrency VALUES ('1', 'CHF', 'Franc', 'CHF', '#,##0.00', 0, 0.01, 0.01, 0.05, 0, 0, 1), ('1', 'USD', 'Dollar', 'USD', '#,##0.00', 0, 0.01, 0.01, 0.05, 0, 0, 1);" &
            "INSERT INTO ExchangeRate VALUES ('EUR', 'CHF', 0.9), ('EUR', 'USD', 1.1);" &
            "INSERT INTO PaymentType (CompanyCode, Code, Label, Cash, PrincipalCurrency, SelectCurrency, Tape, Sale, DisplayOrder) VALUES ('1', 'FX', 'Foreign', 1, 0, 1, 0, 1, 3)")
        ' The currencies offered, read from the list of the currency window.
        Dim offered As New List(Of String)
        ' The amount shown after the foreign type is chosen.
        Dim due As String = Nothing
        OnTheSaleScreen(Sub(sale)
                            Sell(sale, "DAY")
                            sale.TapeProcess("Payment")
                            ' Choosing FX brings up the currency window, answered first, before
                            ' the next step runs.
                            sale.cboPaymentType.SelectedIndex = sale.cboPaymentType.FindString("Foreign")
                            ' Read once USD is chosen: 45.00 x 1.1 = 49.50.
                            due = sale.mskAmountPay.Text
                            ' The further currency window that Add brings up is cancelled by the
                            ' last answer.
                            sale.cmdAdd.PerformClick()
                        End Sub, Sub(form)
                                     Dim currency As frmCurrency = DirectCast(form, frmCurrency)
                                     ' Only the currencies taken by FX are offered, ordered by
                                     ' label.
                                     offered.AddRange(currency.lstCurrency.Items.Cast(Of Object).Select(Function(item) currency.lstCurrency.GetItemText(item)))
                                     ' USD is chosen by its code.
                                     currency.lstCurrency.SelectedValue = "USD"
                                     currency.cmdOK.PerformClick()
                                 End Sub, Sub(form) DirectCast(form, frmCurrency).cmdCancel.PerformClick())
        ' The list offers both currencies, dollar first.
        Assert.Equal({"Dollar", "Franc"}, offered)
        ' 45.00 EUR is 49.50 USD.
        Assert.Equal(49.5, UpgradeSupport.GB.StringToDouble(due))
        ' The payment keeps both amounts: 45.0 in euros and 49.5 in dollars.
        Assert.Equal("FX USD 45.0 49.5", m_Root.Scalar(m_Session, "SELECT PaymentTypeCode || ' ' || CurrencyCode || ' ' || Amount || ' ' || CurrencyAmount FROM SOperation WHERE OperationType = 2"))
    End Sub

    <Fact>
    Public Sub ACancelLineTakesBackAPrintedLineOfAnEarlierTransactionOnlyWithinTheCancelTime()
        ' Ten minutes to cancel a line.
        Dim settings As String = m_Root.Combine("LocalIni", "GUISale.ini")
        ' The cancel time in the settings goes from zero to ten minutes.
        File.WriteAllText(settings, File.ReadAllText(settings).Replace("CancelTime=00:00:00", "CancelTime=00:10:00"))
        ' Sets when the first pass, InternalRef 2, was sold.
        Dim soldAt As Action(Of Date) = Sub(time) m_Root.Execute(m_Session, "UPDATE SOperation SET OperationDate = '" & time.ToString("yyyy-MM-dd HH:mm:ss") & "' WHERE InternalRef = 2")
        ' The refusals shown, in the order they came.
        Dim messages As New List(Of String)
        OnTheSaleScreen(Sub(sale)
                            ' A day pass sold, paid and printed; the next transaction begins with another.
                            SellAndPay(sale, "DAY")
                            ' Printing closes the first transaction's tickets.
                            PrintTheQueue(sale)
                            ' A pass in the next transaction, so the first pass is now an earlier
                            ' one.
                            Sell(sale, "DAY")
                            ' The first pass, chosen in the grid: an hour old it is refused, just sold it is cancelled.
                            For Each time As Date In {Now.AddHours(-1), Now}
                                ' The sale time is changed before each try.
                                soldAt(time)
                                ' Row 1 is the first pass.
                                ChooseRow(sale, 1)
                                ' Refused for the hour-old sale, with the message below; accepted
                                ' for the sale made now.
                                sale.TapeProcess("Cancel")
                            Next
                            ' The cancel line itself can't be cancelled.
                            ChooseRow(sale, 5)
                            ' This is refused with no message box, since only one message was
                            ' noted.
                            sale.TapeProcess("Cancel")
                        End Sub, Noting(messages))
        ' A single message: the one for the sale outside the cancel time.
        Assert.Equal({GGlobal.MMessage.FindMessage(1, 108)}, messages)
        ' Only the two DAY sale lines (type 0) remain, the printed one first.
        Assert.Equal("1 DAY 45.0|-1 DAY 45.0", CStr(m_Root.Scalar(m_Session, "SELECT group_concat(NumberOfPrinted || ' ' || TicketCode || ' ' || Amount, '|') FROM SOperation WHERE TicketCode = 'DAY' AND OperationType = 0")))
        ' One cancel line for the first pass, in transaction 2.
        Assert.Equal("2 DAY 45.0", CStr(m_Root.Scalar(m_Session, "SELECT group_concat(TransactionCode || ' ' || TicketCode || ' ' || Amount, '|') FROM SOperation WHERE OperationType = 8")))
    End Sub

    <Fact>
    Public Sub TheCancelOperationTypeTakesBackATicketWithTheDetailsOfItsSaleAndRefusesAnUnknownCashDesk()
        Dim messages As New List(Of String)
        ' Builds an answer for frmCancel that types ticket 7, the given desk and AA, then OK.
        Dim details As Func(Of String, Action(Of Form)) = Function(desk) Sub(form)
                                                                             Dim cancel As frmCancel = DirectCast(form, frmCancel)
                                                                             ' The number of the first ticket of the sale being
                                                                             ' taken back.
                                                                             cancel.txtNumFirstTicket.Text = "7"
                                                                             cancel.mskCashDesk.Text = desk
                                                                             cancel.mskUser.Text = "AA"
                                                                             cancel.cmdOK.PerformClick()
                                                                         End Sub
        OnTheSaleScreen(Sub(sale)
                            ' No line chosen: the Cancel key turns the screen to the cancel operation type.
                            sale.ActiveControl = sale.txtTicketCode
                            ' With no line chosen, Cancel switches the screen to the cancel
                            ' operation type.
                            sale.TapeProcess("Cancel")
                            ' Selling DAY now opens frmCancel: ZZ is refused and noted, then C1 is
                            ' accepted.
                            Sell(sale, "DAY")
                        End Sub, details("ZZ"), Noting(messages), details("C1"))
        ' The single refusal is the one for the unknown desk.
        Assert.Equal({GGlobal.MMessage.FindMessage(37, 11)}, messages)
        ' The cancel line keeps the details typed: type 8, ticket 7, desk C1, user AA.
        Assert.Equal("8 DAY 7 C1 AA", CStr(m_Root.Scalar(m_Session, "SELECT OperationType || ' ' || TicketCode || ' ' || NumFirstTicket || ' ' || CashDeskCode || ' ' || UserCode FROM SOperation WHERE OperationType <> 6")))
    End Sub

    <Fact>
    Public Sub ASupervisorWithTheCancelRightLetsACashierWithoutItCancel()
        ' AA may not cancel; BB is no supervisor, CC is.
        m_Root.Execute("DB/GData.MDB", "DELETE FROM CashierRight WHERE RightCode = 'SSCancel';" &
            "INSERT INTO Cashier VALUES ('1', 'BB', 'Clerk', 'B', 'B', 0), ('1', 'CC', 'Chief', 'C', 'C', 0);" &
            "INSERT INTO CashierRight VALUES ('1', 'CC', 'SSCancel')")
        ' The refusals, in order.
        Dim messages As New List(Of String)
        ' Builds an answer for frmConnectSuper that types a code and password, then OK.
        Dim signIn As Func(Of String, String, Action(Of Form)) = Function(user, password) Sub(form)
                                                                                             DirectCast(form, frmConnectSuper).mskUserCode.Text = user
                                                                                             DirectCast(form, frmConnectSuper).mskPassword.Text = password
                                                                                             DirectCast(form, frmConnectSuper).cmdOK.PerformClick()
                                                                                         End Sub
        OnTheSaleScreen(Sub(sale)
                            ' The pass to cancel is sold and paid in a first transaction.
                            SellAndPay(sale, "DAY")
                            ' It is printed, so it can be cancelled only by a cancel line.
                            PrintTheQueue(sale)
                            Sell(sale, "DAY")
                            ' The first pass, refused, then taken back once the supervisor has signed in.
                            For Each supervisor As Boolean In {False, True}
                                ' On the second pass the supervisor signs in first; CC's wrong
                                ' password is noted, then CC signs in again.
                                If supervisor Then sale.mnuConnectSuper.PerformClick()
                                ' Row 1 is the first transaction's pass.
                                ChooseRow(sale, 1)
                                ' AA alone can't cancel: BB, who is no supervisor, is asked and
                                ' refused. After CC's sign-in the cancel goes through.
                                sale.TapeProcess("Cancel")
                            Next
                        End Sub, signIn("BB", "B"), Noting(messages), signIn("CC", "X"), Noting(messages), signIn("CC", "C"))
        ' BB's refusal and CC's wrong password.
        Assert.Equal(2, messages.Count)
        ' The first refusal is that of BB, who is not a supervisor.
        Assert.Equal(GGlobal.MMessage.FindMessage(77, 4), messages(0))
        ' Only one cancel line was made, after CC signed in.
        Assert.Equal(1L, m_Root.Scalar(m_Session, "SELECT COUNT(*) FROM SOperation WHERE OperationType = 8"))
    End Sub

    <Fact>
    Public Sub AnEarlierTransactionIsCancelledWholeButNotTheCurrentOne()
        ' How many cancel windows opened.
        Dim opened As Integer = 0
        OnTheSaleScreen(Sub(sale)
                            ' One paid transaction, printed, so it is an earlier one.
                            SellAndPay(sale, "DAY")
                            PrintTheQueue(sale)
                            ' The header of the current transaction (row 3) opens nothing; that of the first (row 0)
                            ' opens the cancel, confirmed with its payment.
                            For Each row As Integer In {3, 0}
                                ' Row 3 is the current transaction's header, and row 0 the first
                                ' one's.
                                ChooseRow(sale, row)
                                ' The whole transaction is taken back from its header row.
                                sale.TapeProcess("CancelTransaction")
                            Next
                        End Sub, Sub(form)
                                     ' Counted each time the cancel window opens.
                                     opened += 1
                                     ' OK confirms with the payment as offered.
                                     DirectCast(form, frmCancelTransaction).cmdOk.PerformClick()
                                 End Sub)
        ' Only row 0 opened the window.
        Assert.Equal(1, opened)
        ' The second transaction takes back the day pass and refunds its payment.
        Assert.Equal("8 DAY 45.0|3  -45.0", CStr(m_Root.Scalar(m_Session, "SELECT group_concat(OperationType || ' ' || TicketCode || ' ' || Amount, '|') FROM SOperation WHERE TransactionCode = 2 AND OperationType <> 6")))
    End Sub

    <Fact>
    Public Sub TheDetailsOfALineAndTheLinkTicketsOfATicketAreShown()
        ' DAY goes with the insurance INS (mandatory, 3.00).
        m_Root.Execute("DB/GData.MDB", "INSERT INTO Ticket (CompanyCode, Code, MinUnit, MaxUnit, Label, PriceMode, Printable) VALUES ('1', 'INS', 1, 1, 'Insurance', 0, 0);" &
            "INSERT INTO Price VALUES ('1', 'PUB', '1', 'INS', 1, 0, '1', 0, 'SEASON', 'ALL', '1', 'EUR', 3, NULL);" &
            "INSERT INTO LinkTicket VALUES ('1', 'DAY', 1, 'PUB', 1, '1', 'INS', 1, 0, 0, 1, 0, 0)")
        Dim detail As String = Nothing
        Dim links As String = Nothing
        OnTheSaleScreen(Sub(sale)
                            ' DAY takes its mandatory insurance, so the line comes to 48.00.
                            Sell(sale, "DAY")
                            ChooseRow(sale, 1)
                            ' Detail opens the details of row 1, the pass.
                            sale.TapeProcess("Detail")
                            sale.ActiveControl = sale.txtTicketCode
                            sale.txtTicketCode.Text = "DAY"
                            ' LinkTicket shows the link tickets of the code typed, DAY, rather
                            ' than of a line.
                            sale.TapeProcess("LinkTicket")
                        End Sub, Sub(form)
                                     ' The details as text, as the window shows them.
                                     detail = DirectCast(form, frmDetail).txtDetail.Text
                                     form.Close()
                                 End Sub, Sub(form)
                                     ' The list of the link tickets.
                                     Dim list As DataGridView = DirectCast(form, frmDetailLinkTicket).List
                                     ' The first column of each row holds the linked ticket's code
                                     ' and usage.
                                     links = String.Join("|", list.Rows.Cast(Of DataGridViewRow).Select(Function(r) CStr(r.Cells(0).Value)))
                                     form.Close()
                                 End Sub)
        ' The pass is named with its code and usage.
        Assert.Contains("Day pass (DAY1)", detail)
        ' 45.00 for the pass plus 3.00 for the insurance.
        Assert.Contains("48.00 EUR", detail)
        ' The insurance, INS with usage 1, is the link ticket.
        Assert.Contains("INS1", links)
    End Sub

    <Fact>
    Public Sub TheContractCustomerVoucherAndPriceGroupOfAnEarlierTransactionAreChangedButNotThoseOfTheCurrentOne()
        ' Two hotels, and the group GRP that sells DAY at 30.00.
        m_Root.Execute("DB/GData.MDB", "INSERT INTO ContractCustomer (CompanyCode, Code, Name, CashDeskPayment, NumberOfVoucher, OrderEntry, ContractType) VALUES ('1', 'HC', 'Hotel', 1, 0, 0, 0), ('1', 'HD', 'Hostel', 1, 0, 0, 0);" &
            "INSERT INTO PriceGroup VALUES ('1', 'GRP', 'Groups', 0, 1, 0, '', '', '1', 'SEASON');" &
            "INSERT INTO Price VALUES ('1', 'GRP', '1', 'DAY', 1, 0, '1', 0, 'SEASON', 'ALL', '1', 'EUR', 30, NULL)")
        Dim messages As New List(Of String)
        ' A message list for the refusal on the current transaction.
        OnTheSaleScreen(Sub(sale)
                            sale.GComboContractCustomer.BoundText = "HC"
                            ' Paid on account: the price group may be changed afterwards.
                            Sell(sale, "DAY")
                            sale.TapeProcess("Payment")
                            ' On account: the price group may still be changed after the sale.
                            sale.cboPaymentType.SelectedIndex = sale.cboPaymentType.FindString("On account")
                            sale.cmdAdd.PerformClick()
                            ' Printing closes the first transaction, so it is an earlier one.
                            PrintTheQueue(sale)
                            ' The header of the current transaction (row 3) is refused; that of the first (row 0)
                            ' goes to the hostel, with a voucher and the group price, confirmed.
                            For Each row As Integer In {3, 0}
                                ' Row 3 is refused with message 1,90; row 0 opens frmChange.
                                ChooseRow(sale, row)
                                sale.TapeProcess("ContractCustomer")
                            Next
                        End Sub, Noting(messages), Sub(form)
                                                       Dim change As frmChange = DirectCast(form, frmChange)
                                                       ' The new customer, voucher and price group are
                                                       ' typed as text in their fields.
                                                       change.GComboCC.Text = "HD"
                                                       change.GMaskVoucher.Text = "V9"
                                                       change.GComboPG.Text = "GRP"
                                                       ' OK leads to two questions, both answered Yes.
                                                       change.cmdOk.PerformClick()
                                                   End Sub, AnswerYes, AnswerYes)
        ' Only the current transaction's row was refused.
        Assert.Equal({GGlobal.MMessage.FindMessage(1, 90)}, messages)
        ' The line moved to HD with voucher V9 and the group price of 30.00.
        Assert.Equal("HD V9 GRP 30.0", m_Root.Scalar(m_Session, "SELECT ContractCustomerCode || ' ' || Voucher || ' ' || PriceGroupCode || ' ' || Amount FROM SOperation WHERE TransactionCode = 1 AND TicketCode = 'DAY'"))
    End Sub

    <Fact>
    Public Sub TheExtraInformationOfALineIsEditedAfterTheSale()
        ' DAY asks the skier's level from a list.
        m_Root.Execute("DB/GData.MDB", "INSERT INTO MoreInfo (CompanyCode, Code, Label, MIType, InfoList_CompanyCode, InfoList_Code, ProcessType, Visible) VALUES ('1', 'LVL', 'Level', 0, '1', 'LEVELS', 0, 1);" &
            "INSERT INTO InfoListItem VALUES ('1', 'LEVELS', 'A', 'Beginner'), ('1', 'LEVELS', 'B', 'Expert');" &
            "INSERT INTO LinkMoreInfo VALUES ('1', 'DAY', 1, 'PUB', 1, '1', 'LVL', 1, 0, NULL, NULL, 0, 99, 0)")
        ' Builds an answer that picks a level by its code, then OK.
        Dim choose As Func(Of String, Action(Of Form)) = Function(level) Sub(info)
                                                                             DirectCast(info, frmMoreInfo).lstMoreInfo.SelectedValue = level
                                                                             DirectCast(info, frmMoreInfo).cmdOk.PerformClick()
                                                                         End Sub
        OnTheSaleScreen(Sub(sale)
                            ' The sale asks the level: A is chosen.
                            Sell(sale, "DAY")
                            ChooseRow(sale, 1)
                            ' MoreInfo on row 1 asks it again: B is chosen.
                            sale.TapeProcess("MoreInfo")
                        End Sub, choose("A"), choose("B"))
        ' Only B is left: the edit replaced the value rather than adding a row.
        Assert.Equal("B", CStr(m_Root.Scalar(m_Session, "SELECT group_concat(Info) FROM SSaleMoreInfo WHERE Code = 'LVL'")))
    End Sub

    <Theory, InlineData("1"), InlineData("2")>
    Public Sub APaymentTakesTheExtraInformationOfItsType(ByVal listCompany As String)
        ' A cash payment asks the till drawer, from a list kept by company listCompany.
        m_Root.Execute("DB/GData.MDB", "INSERT INTO MoreInfo (CompanyCode, Code, Label, MIType, InfoList_CompanyCode, InfoList_Code, ProcessType, Visible) VALUES ('1', 'DRW', 'Drawer', 0, '" & listCompany & "', 'DRAWERS', 0, 1);" &
            "INSERT INTO InfoListItem VALUES ('" & listCompany & "', 'DRAWERS', '6', 'Left'), ('" & listCompany & "', 'DRAWERS', '7', 'Right');" &
            "INSERT INTO PaymentTypeMoreInfo VALUES ('1', 'CASH', 1, '1', 'DRW', 0)")
        ' The cash payment asks the drawer before the transaction closes.
        OnTheSaleScreen(Sub(sale)
                            SellAndPay(sale, "DAY")
                        End Sub, Sub(info)
                                     ' The answer for the payment's extra-information window.
                                     Dim form As frmPaymentMoreInfo = DirectCast(info, frmPaymentMoreInfo)
                                     ' Drawer 7 is picked by its code, whichever company keeps the
                                     ' list.
                                     form.lstMoreInfo.SelectedValue = "7"
                                     form.cmdOK.PerformClick()
                                 End Sub)
        ' The drawer is stored with the payment.
        Assert.Equal("DRW 7", CStr(m_Root.Scalar(m_Session, "SELECT Code || ' ' || Info FROM SPaymentMoreInfo")))
    End Sub

    <Fact>
    Public Sub TheReceiptOfAnEarlierTransactionIsPrintedByThePrintTaskButNotThatOfTheCurrentOne()
        ' The receipts of company 1 are printed on the ticket support (printer 1, of type 1) with the format RECEIPT.
        m_Root.Execute("DB/GData.MDB", "UPDATE Company SET ReceiptSupport_Code = 'TKT';" &
            "INSERT INTO CompanyPrintingFormat VALUES ('1', 'R', 0, 1, 'RECEIPT');" &
            "INSERT INTO PrintingFormat VALUES ('1', 'RECEIPT');" &
            "INSERT INTO PrintingFormatLine VALUES ('1', 'RECEIPT', 1, 'Receipt')")
        ' Noted refusals.
        Dim messages As New List(Of String)
        ' Started before the till, so the task is ready when the till queues its tickets.
        Dim task As Process = StartPrintTask()
        Try
            OnTheSaleScreen(Sub(sale)
                                SellAndPay(sale, "DAY")
                                ' The task in its own process prints the pass; the screen is
                                ' waited for.
                                FollowTheQueue(sale)
                                ' The header of the current transaction (row 3) is refused; that of the first (row 0)
                                ' is printed, confirmed.
                                For Each row As Integer In {3, 0}
                                    ' Row 3 is refused with message 1,62; row 0 is confirmed with
                                    ' Yes.
                                    ChooseRow(sale, row)
                                    ' The receipt is queued for the print task.
                                    sale.TapeProcess("Receipt")
                                Next
                            End Sub, Noting(messages), AnswerYes)
        Finally
            ' The task is killed even when a step failed.
            task.Kill()
        End Try
        ' The single refusal came from the current transaction.
        Assert.Equal({GGlobal.MMessage.FindMessage(1, 62)}, messages)
        ' One printed output holds the receipt format's line.
        Assert.Contains(Directory.GetFiles(m_Root.Combine("DEVICE", "PRINTER1", "OUT")), Function(f) File.ReadAllText(f).Contains("Receipt"))
    End Sub

    <Fact>
    Public Sub TheInvoiceOfAnEarlierTransactionNamesTheCustomerTypedButThatOfTheCurrentOneIsRefused()
        ' Noted refusals.
        Dim messages As New List(Of String)
        OnTheSaleScreen(Sub(sale)
                            ' One transaction sold and paid.
                            SellAndPay(sale, "DAY")
                            ' Printed, so it becomes an earlier one.
                            PrintTheQueue(sale)
                            ' Row 3 is refused; row 0 is confirmed and asks for the customer.
                            For Each row As Integer In {3, 0}
                                ChooseRow(sale, row)
                                ' Invoicing makes the invoice of the chosen row's transaction.
                                sale.TapeProcess("Invoicing")
                            Next
                        End Sub, Noting(messages), AnswerYes, Sub(form)
                                                                  Dim customer As frmCustomerCapture = DirectCast(form, frmCustomerCapture)
                                                                  customer.mskName.Text = "Hotel du Lac"
                                                                  customer.cmdOK.PerformClick()
                                                              End Sub)
        ' Only the current transaction was refused.
        Assert.Equal({GGlobal.MMessage.FindMessage(1, 93)}, messages)
        ' The invoice is the only report written.
        Dim invoice As String = File.ReadAllText(Directory.GetFiles(m_Root.Combine("REPORT")).Single())
        ' The customer typed is named on the invoice.
        Assert.Contains("Hotel du Lac", invoice)
        ' The invoice lists the pass.
        Assert.Contains("DAY", invoice)
    End Sub

    <Fact>
    Public Sub AFunctionKeyIsGivenATicketInTheConfigurationAndSellsIt()
        OnTheSaleScreen(Sub(sale)
                            ' The configuration window opens, and the answers below run until it
                            ' is saved.
                            sale.mnuCashDeskConfig_Click(Nothing, Nothing)
                            ' F1 now sells the ticket given to it.
                            Press(sale, Keys.F1)
                            ' The pass is added.
                            sale.cmdAdd.PerformClick()
                        End Sub, Sub(form)
                                     Dim config As frmConfig = DirectCast(form, frmConfig)
                                     ' The key buttons sit on tab page 1.
                                     config.SSTabConfig.SelectedTab = config._SSTabConfig_TabPage1
                                     ' The configuration keys are indexed by key code, so Keys.F1
                                     ' finds the F1 button.
                                     config.cmdF(Keys.F1).PerformClick()
                                 End Sub, Sub(form)
                                              ' DAY1, the code and usage of the day pass.
                                              DirectCast(form, frmListTicket).GComboTicket.BoundText = "DAY1"
                                              ' Back in the configuration, the next answer saves
                                              ' it.
                                              DirectCast(form, frmListTicket).cmdOK.PerformClick()
                                          End Sub, Sub(form) DirectCast(form, frmConfig).cmdSave.PerformClick(),
                        Sub(form)
                            ' Saved for the cash desk rather than for a user.
                            DirectCast(form, frmSaveConfig).optCashDesk.Checked = True
                            DirectCast(form, frmSaveConfig).cmdOK.PerformClick()
                        End Sub)
        ' The screen keeps its price group through the configuration.
        Assert.Equal("PUB", m_Root.Scalar(m_Session, "SELECT PriceGroupCode FROM SOperation WHERE TicketCode = 'DAY'"))
    End Sub

    <Fact>
    Public Sub AFunctionOfTheTillIsMovedToAFreeKeyInTheConfiguration()
        Dim messages As New List(Of String)
        ' The refusal noted.
        OnTheSaleScreen(Sub(sale)
                            ' The configuration is answered, then saved for the desk.
                            sale.mnuCashDeskConfig_Click(Nothing, Nothing)
                            ' Ctrl+A now reprints the receipt: the current transaction's is refused.
                            ChooseRow(sale, 0)
                            ' Ctrl+A runs the receipt function, which is refused for the current
                            ' transaction.
                            Press(sale, Keys.Control Or Keys.A)
                        End Sub, Sub(form)
                                     Dim config As frmConfig = DirectCast(form, frmConfig)
                                     ' The function is picked from the list by its own label,
                                     ' taken from the message table.
                                     config.lstTapeOther.SelectedIndex = config.lstTapeOther.FindString(GGlobal.MMessage.FindMessage(EUISaleDomain.EUISDListTapeOther, 8))
                                     ' The free key the function moves to.
                                     config.cboNewTape.SelectedIndex = config.cboNewTape.FindString("CTRL+A")
                                     ' Setting SelectedIndex from code doesn't raise
                                     ' SelectionChangeCommitted in Windows Forms, so the protected
                                     ' method is invoked as a user's pick would raise it.
                                     config.cboNewTape.GetType().GetMethod("OnSelectionChangeCommitted", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(config.cboNewTape, {EventArgs.Empty})
                                     ' Save leads to the choice of where to save, answered next.
                                     config.cmdSave.PerformClick()
                                 End Sub, Sub(form)
                                              DirectCast(form, frmSaveConfig).optCashDesk.Checked = True
                                              ' The desk-level save is confirmed.
                                              DirectCast(form, frmSaveConfig).cmdOK.PerformClick()
                                          End Sub, Noting(messages))
        ' The receipt function was reached through the new key and refused.
        Assert.Equal({GGlobal.MMessage.FindMessage(1, 62)}, messages)
        ' The desk's settings file holds the move. 65 is the key code of A.
        Assert.Contains("Receipt=(2,65)", File.ReadAllText(m_Root.Combine("LocalIni", "S1", "GUISale", "1", "GUISale.ini")))
    End Sub

    <Fact>
    Public Sub ASettingSavedForTheCashierIsReadBackOnTheNextStartUntilReset()
        ' AA's own settings file in the desk's User folder.
        Dim own As String = m_Root.Combine("LocalIni", "S1", "GUISale", "1", "User", "AA.ini")
        ' Whether the turnover frame was visible, at each check.
        Dim shown As New List(Of Boolean)
        ' The turnover shown, saved for AA alone.
        OnTheSaleScreen(Sub(sale)
                            ' The configuration opens, the turnover is ticked, and the setting is
                            ' saved for AA alone.
                            sale.mnuCashDeskConfig_Click(Nothing, Nothing)
                            ' Read once the configuration has closed: now shown.
                            shown.Add(sale.fraCA.Visible)
                        End Sub, Sub(form)
                                     ' The turnover option is ticked.
                                     DirectCast(form, frmConfig).chkCA.Checked = True
                                     DirectCast(form, frmConfig).cmdSave.PerformClick()
                                 End Sub, Sub(form)
                                              ' Saved for the user rather than for the desk.
                                              DirectCast(form, frmSaveConfig).optUser.Checked = True
                                              DirectCast(form, frmSaveConfig).cmdOK.PerformClick()
                                          End Sub)
        ' The user's file is written.
        Assert.True(File.Exists(own))
        ' Next start: AA's file is read; the reset takes it away.
        OnTheSaleScreen(Sub(sale)
                            ' At the next start, AA's file shows the turnover again.
                            shown.Add(sale.fraCA.Visible)
                            ' The configuration opens, Delete resets it, and Yes confirms.
                            sale.mnuCashDeskConfig_Click(Nothing, Nothing)
                            ' Read once the reset is done.
                            shown.Add(sale.fraCA.Visible)
                        End Sub, Sub(form) DirectCast(form, frmConfig).cmdDelete.PerformClick(), AnswerYes)
        ' Shown after the save, shown again at the new start, hidden after the reset.
        Assert.Equal({True, True, False}, shown)
        ' The reset removes AA's file.
        Assert.False(File.Exists(own))
    End Sub

    <Fact>
    Public Sub TheHelpTheAboutBoxAndTheCalculatorOpenFromTheSaleScreen()
        ' The help's message, then the about box.
        Dim messages As New List(Of String)
        Dim calculator As Boolean
        OnTheSaleScreen(Sub(sale)
                            ' The help shows a message naming the help file, which is noted.
                            sale.mnuHelpDoc_Click(Nothing, Nothing)
                            ' The about box is a message that holds the application's title.
                            sale.mnuAbout_Click(Nothing, Nothing)
                            ' The calculator is at hand while paying.
                            Sell(sale, "DAY")
                            ' In payment entry, where the calculator is at hand.
                            sale.TapeProcess("Payment")
                            ' The visible windows are counted before the calculator.
                            Dim shown As Integer = Application.OpenForms.Cast(Of Form)().Count(Function(f) f.Visible)
                            sale.TapeProcess("Calc")
                            ' The calculator adds exactly one visible window.
                            calculator = Application.OpenForms.Cast(Of Form)().Count(Function(f) f.Visible) = shown + 1
                            GUI.GCalculate.Hide() ' as the sale screen does when it closes
                        End Sub, Noting(messages), Noting(messages))
        ' The help message ends with the help file's name.
        Assert.EndsWith("GUISale.chm", messages(0))
        ' The about box names the sale application.
        Assert.Contains(GGPLApplication_definst.GetApplicationTitle(GPLApplication.ApplicationEnum.Sale), messages(1))
        Assert.True(calculator)
    End Sub

    <Fact>
    Public Sub ADuplicateOfAPrintedTicketIsPrintedByThePrintTask()
        ' AA may print duplicates on demand, on the ticket support with the format DUP (printer 1, of type 1).
        m_Root.Execute("DB/GData.MDB", "INSERT INTO CashierRight VALUES ('1', 'AA', 'SSDuplicateOnDemand');" &
            "UPDATE Company SET DuplicateSupport_Code = 'TKT';" &
            "INSERT INTO CompanyPrintingFormat VALUES ('1', 'D', 0, 1, 'DUP');" &
            "INSERT INTO PrintingFormat VALUES ('1', 'DUP');" &
            "INSERT INTO PrintingFormatLine VALUES ('1', 'DUP', 1, 'Duplicate {Ticket}')")
        ' The range offered, as first-last.
        Dim range As String = Nothing
        ' Whether OK was enabled for a range past the line.
        Dim outside As Boolean = True
        ' The task prints the line's two tickets first.
        Dim task As Process = StartPrintTask()
        Try
            OnTheSaleScreen(Sub(sale)
                                ' Two passes: tickets 1 and 2.
                                sale.mskQuantity.Text = "2"
                                SellAndPay(sale, "DAY")
                                ' The tickets are printed before the duplicate is asked.
                                FollowTheQueue(sale)
                                ' Row 1 is the line of the two passes.
                                ChooseRow(sale, 1)
                                ' Duplicate opens the duplicate window for that line.
                                sale.TapeProcess("Duplicate")
                            End Sub, Sub(form)
                                         Dim duplicate As frmDuplicate = DirectCast(form, frmDuplicate)
                                         ' The range offered, read before any change.
                                         range = duplicate.gnumFirstTicket.Text & "-" & duplicate.gnumLastTicket.Text
                                         ' A range past the line's tickets can't be printed.
                                         duplicate.gnumLastTicket.Text = "3"
                                         ' A last ticket of 3 is past the line's two tickets, so
                                         ' OK is disabled.
                                         outside = duplicate.cmdOK.Enabled
                                         ' Back within the line.
                                         duplicate.gnumLastTicket.Text = "2"
                                         ' The second ticket only.
                                         duplicate.gnumFirstTicket.Text = duplicate.gnumLastTicket.Text
                                         ' Prints the duplicate of ticket 2 only.
                                         duplicate.cmdOK.PerformClick()
                                     End Sub)
        Finally
            task.Kill()
        End Try
        ' The range offered is the line's two tickets; one duplicate, of the second, is printed.
        Assert.Equal("1-2", range)
        ' OK was disabled for the range past the line.
        Assert.False(outside)
        ' The printed outputs that carry the duplicate format's text.
        Dim duplicates As String() = Directory.GetFiles(m_Root.Combine("DEVICE", "PRINTER1", "OUT")).Select(Function(f) File.ReadAllText(f)).Where(Function(text) text.Contains("Duplicate")).ToArray()
        ' Exactly one duplicate, and it is of ticket 2.
        Assert.Contains("No 2", duplicates.Single())
    End Sub

    <Fact>
    Public Sub ASaleTakesItsArticlesOutOfTheStockAndTheServersWindowReconnectsTheStockServer()
        ' A day pass takes a cap out of the stock CAPS; AA keeps the stock.
        m_Root.Execute("DB/GData.MDB", "INSERT INTO CashierRight VALUES ('1', 'AA', 'SSTK')")
        ' CAPS holds 10 caps; each day pass takes one; CAPS is the company's preferred stock.
        m_Root.Execute("DB/GStock.MDB", "INSERT INTO Stock VALUES ('1', 'CAPS', 'Caps', '1', 'CAP', 10);" &
            "INSERT INTO ArticleTicket VALUES ('1', 'DAY', 1, 'CAP', 1);" &
            "INSERT INTO PreferedStock (Stock_CompanyCode, Stock_Code, CompanyCode) VALUES ('1', 'CAPS', '1')")
        ' Moving this file away makes the stock server stop answering.
        Dim stock As String = m_Root.Combine("DB", "GStock.MDB")
        ' The state of the stock server, each time it is noted.
        Dim states As New List(Of String)
        ' The second column of the stock server's row holds its state.
        Dim noteStockServer As Action(Of frmServers) = Sub(servers) states.Add(servers.listViewServers.Items.Cast(Of ListViewItem)().Single(Function(item) item.Text = "Stock server").SubItems(1).Text)
        OnTheSaleScreen(Sub(sale)
                            ' The pass takes one cap out: 10 - 1 = 9.
                            SellAndPay(sale, "DAY")
                            ' The stock server lost, then back.
                            File.Move(stock, stock & ".away")
                            ' The servers window opens and is answered below.
                            sale.mnuServers.PerformClick()
                            ' Printing follows, so the first transaction is printed before the
                            ' right is taken away.
                            PrintTheQueue(sale)
                            ' Asked again once AA has lost the right, the stock is no longer kept.
                            m_Root.Execute("DB/GData.MDB", "DELETE FROM CashierRight WHERE RightCode = 'SSTK'")
                            ' Without the right, the till no longer keeps the stock.
                            Assert.False(GGlobal.SMStock.AllowStock())
                            ' This pass takes nothing out of the stock.
                            SellAndPay(sale, "DAY")
                        End Sub, Sub(form)
                                     ' The answer for the servers window.
                                     Dim servers As frmServers = DirectCast(form, frmServers)
                                     ' The stock server's row is selected, so Reconnect acts on
                                     ' it.
                                     servers.listViewServers.Items.Cast(Of ListViewItem)().Single(Function(item) item.Text = "Stock server").Selected = True
                                     ' First state, with the database away.
                                     noteStockServer(servers)
                                     ' Reconnecting while the database is away.
                                     servers.cmdReconnect.PerformClick()
                                     ' The state is still the same.
                                     noteStockServer(servers)
                                     ' The database is moved back, so the next reconnect succeeds.
                                     File.Move(stock & ".away", stock)
                                     servers.cmdReconnect.PerformClick()
                                     ' The state changes once the database is back.
                                     noteStockServer(servers)
                                     servers.cmdClose.PerformClick()
                                 End Sub)
        ' Down, still down after the failed reconnect, then up.
        Assert.Equal({3, 3, 2}.Select(Function(number) GGlobal.MMessage.FindMessage(18, number)), states)
        ' 10 - 1 = 9: only the first pass took a cap.
        Assert.Equal(9L, m_Root.Scalar("DB/GStock.MDB", "SELECT Quantity FROM Stock"))
        ' The first pass is marked as already stored.
        Assert.True(CBool(m_Root.Scalar(m_Session, "SELECT IsAlreadyStored FROM SOperation WHERE TicketCode = 'DAY'")))
    End Sub

    <Fact>
    Public Sub ThePaperUsedIsEnteredWithinThePointOfSalesAllotmentAndComparedWithWhatWasPrinted()
        ' The tickets print on the paper PAP, numbered; the point of sale holds its numbers 1 to 1000.
        m_Root.Execute("DB/GData.MDB", "INSERT INTO Paper VALUES ('1', 'PAP', 'Ticket paper', 0, 1);" &
            "UPDATE PrintSupport SET Paper_CompanyCode = '1', Paper_Code = 'PAP' WHERE Support_Code = 'TKT';" &
            "INSERT INTO CashDeskModelPaper VALUES ('1', 'PV', 'PAP', 1, 1000, 1000)")
        ' Refusals noted.
        Dim messages As New List(Of String)
        ' The text of the check window.
        Dim control As String = Nothing
        ' Builds an answer that enters a range of paper used in the stock window, with no comment.
        Dim used As Func(Of String, String, Action(Of Form)) = Function(first, last) Sub(form)
                                                                                       Dim stock As frmStock = DirectCast(form, frmStock)
                                                                                       ' A new row is added only when the grid has none
                                                                                       ' yet; otherwise the row is reused.
                                                                                       If CStr(stock.List.Columns(0).Value) = "" Then stock.CmdNew.PerformClick()
                                                                                       stock.List.Columns(1).Value = first
                                                                                       stock.List.Columns(2).Value = last
                                                                                       ' Column 4 is emptied.
                                                                                       stock.List.Columns(4).Value = ""
                                                                                       ' OK checks the range against the point of sale's
                                                                                       ' numbers.
                                                                                       stock.cmdOK.PerformClick()
                                                                                   End Sub
        OnTheSaleScreen(Sub(sale)
                            ' Two passes, printed on two sheets of PAP.
                            sale.mskQuantity.Text = "2"
                            SellAndPay(sale, "DAY")
                            PrintTheQueue(sale)
                            ' The stock window: 995 to 1010 goes past 1000 and is refused, then 1
                            ' to 3 is accepted.
                            sale.mnuStock_Click(Nothing, Nothing)
                        End Sub, used("995", "1010"), Noting(messages), used("1", "3"), Sub(form)
                                                                                          control = DirectCast(form, frmControlStock).txtDisplay.Text
                                                                                          DirectCast(form, frmControlStock).cmdIgnore.PerformClick()
                                                                                      End Sub)
        ' Past the allotment is refused; three used for two printed leaves one lost.
        Assert.Equal({GGlobal.MMessage.FindMessage(46, 16) & " (Ticket paper)"}, messages)
        ' The range kept is 1 to 3, a quantity of 3 = 3 - 1 + 1.
        Assert.Equal("PAP 1 3 3", m_Root.Scalar(m_Session, "SELECT PaperCode || ' ' || StartNum || ' ' || EndNum || ' ' || Quantity FROM SStock"))
        ' 3 used against 2 printed: one is lost.
        Assert.Matches("PAP +Ticket paper +3 +2 +0 +1", control)
    End Sub

    ''' <summary>The point of sale is geographic and keeps its own stock of the paper PAPS, numbers 1 to 500.</summary>
    Private Sub DeskPaper()
        ' A geographic desk keeps its own paper stock.
        m_Root.Execute("DB/GData.MDB", "UPDATE CashDeskModel SET Geographic = 1;" &
            "INSERT INTO Paper VALUES ('1', 'PAPS', 'Desk paper', 1, 1);" &
            "UPDATE PrintSupport SET Paper_CompanyCode = '1', Paper_Code = 'PAPS' WHERE Support_Code = 'TKT';" &
            "INSERT INTO CashDeskModelPaper VALUES ('1', 'PV', 'PAPS', 1, 500, 500)")
    End Sub

    <Fact>
    Public Sub ASupplyOfPaperToTheCashDeskIsEnteredWithinItsAllotmentAndReported()
        DeskPaper()
        OnTheSaleScreen(Sub(sale)
                            ' Only a geographic desk can take a paper supply.
                            Assert.True(sale.mnuAppro.Enabled)
                            ' The supply window is answered with a range of 101 to 200.
                            sale.mnuAppro_Click(Nothing, Nothing)
                            ' The report of the paper sent to the desk.
                            sale.mnuReportStockSendCashState_Click(Nothing, Nothing)
                        End Sub, Sub(form)
                                     Dim stock As frmStock = DirectCast(form, frmStock)
                                     ' Adds a range row to the supply.
                                     stock.CmndAddPap.PerformClick()
                                     stock.TDBStock.Columns(1).Value = "101"
                                     stock.TDBStock.Columns(2).Value = "200"
                                     ' OK checks the range against the allotment, 1 to 500.
                                     stock.cmdOK.PerformClick()
                                 End Sub)
        ' The station's local database, where supplies are recorded.
        Dim local As String = m_Root.Combine("LocalDB", "S1", "GUISale.MDB")
        ' 200 - 101 + 1 = 100 sheets.
        Assert.Equal("PAPS 101 200 100", m_Root.Scalar(local, "SELECT PaperCode || ' ' || StartNum || ' ' || EndNum || ' ' || Quantity FROM SPaperOperation"))
        ' The session records the 100 sheets.
        Assert.Equal(100L, m_Root.Scalar(m_Session, "SELECT Quantity FROM SPaperManagement"))
        ' The report shows the range and its quantity.
        Assert.Matches("PAPS +101 +200 +100", File.ReadAllText(Directory.GetFiles(m_Root.Combine("REPORT"), "SStockSendOnDesk*").Single()))
    End Sub

    <Fact>
    Public Sub ASupplyOfPaperWithARangeOutsideItsAllotmentIsRefusedWhole()
        DeskPaper()
        ' One refusal noted.
        Dim messages As New List(Of String)
        ' The range added last, 450-600, is checked first.
        OnTheSaleScreen(Sub(sale) sale.mnuAppro_Click(Nothing, Nothing),
                        Sub(form)
                            ' Two ranges are added: 101 to 200 fits, 450 to 600 goes past 500.
                            Dim stock As frmStock = DirectCast(form, frmStock)
                            stock.CmndAddPap.PerformClick()
                            stock.TDBStock.Columns(1).Value = "101"
                            stock.TDBStock.Columns(2).Value = "200"
                            stock.CmndAddPap.PerformClick()
                            stock.TDBStock.Columns(1).Value = "450"
                            stock.TDBStock.Columns(2).Value = "600"
                            ' OK is refused, a message is noted, and the window shown again is
                            ' closed.
                            stock.cmdOK.PerformClick()
                        End Sub, Noting(messages), Sub(form) form.Close())
        ' A single refusal for the whole supply.
        Assert.Single(messages)
        ' Not even the range within the allotment is recorded.
        Assert.Equal(0L, m_Root.Scalar(m_Root.Combine("LocalDB", "S1", "GUISale.MDB"), "SELECT COUNT(*) FROM SPaperOperation"))
    End Sub

    <Fact>
    Public Sub TheDeskCounterFollowsThePrintedTicketsAndACounterBehindTheStationsIsTakenForACopy()
        OnTheSaleScreen(Sub(sale)
                            ' Two passes, tickets 1 and 2.
                            sale.mskQuantity.Text = "2"
                            SellAndPay(sale, "DAY")
                            ' Both tickets are printed.
                            PrintTheQueue(sale)
                            ' Two tickets printed: the station and the desk agree.
                            Assert.Equal(3, GGlobal.SCashDesk.NumTicket)
                            ' The station's counter and the desk's agree.
                            Assert.True(GGlobal.SCashDesk.CheckAgainstPiracy())
                            ' The station has printed further than this desk's counter: the desk's data is an old copy.
                            UpgradeSupport.GB.LastTicketProducedStore(10)
                            ' The station's counter is set to 10, past the desk's 3, so the check
                            ' fails.
                            Assert.False(GGlobal.SCashDesk.CheckAgainstPiracy())
                        End Sub)
    End Sub

    <Fact>
    Public Sub AutoPrintSellsAndPrintsASaleFileDroppedInItsWaitingFolderAndWritesBackItsTicketNumbers()
        ' The folder auto print reads orders from.
        Dim wait As String = m_Root.Combine("AutoPrint", "Wait")
        Directory.CreateDirectory(wait)
        ' Sections [Head], [Sale_Operation1] and [Payment_Operation1]. Culture=en-US matches the
        ' dates written as MM/dd/yyyy.
        File.WriteAllText(Path.Combine(wait, "ORDER1.TXT"), String.Join(vbLf, "[Head]", "AutoPrintType=1", "Culture=en-US",
            "[Sale_Operation1]", "SCashState_InternalRef=X", "InternalRef=1", "OperationType=0", "TicketCode=DAY", "TicketMinUnit=1", "Usage=1", "TicketLabel=Day pass", "PriceGroupCode=PUB",
            "Quantity=1", "TicketPrice=45", "Amount=45", "CurrencyAmount=45", "StartValidityDate=" & Date.Today.ToString("MM/dd/yyyy"), "EndValidityDate=" & Date.Today.ToString("MM/dd/yyyy"),
            "[Payment_Operation1]", "OperationType=2", "PaymentTypeCode=CASH", "Amount=45", "CurrencyAmount=45"))
        ' The folder the order is written back to, with its ticket numbers.
        Dim out As String = m_Root.Combine("AutoPrint", "Out")
        ' The task prints what auto print sells.
        Dim task As Process = StartPrintTask()
        Try
            ' One file, as the orders to encash are printed.
            OnTheSaleScreen(Sub(sale) GGlobal.SMAutoPrint.Run(True, 1, "", ""))
        Finally
            task.Kill()
        End Try
        ' The line is printed once and the payment not at all. TicketCode and PaymentTypeCode are
        ' joined without a space, since one of them is always empty.
        Assert.Equal("0 DAY 45.0 1|2 CASH 45.0 0", CStr(m_Root.Scalar(m_Session, "SELECT group_concat(OperationType || ' ' || TicketCode || PaymentTypeCode || ' ' || Amount || ' ' || NumberOfPrinted, '|') FROM SOperation WHERE OperationType <> 6")))
        ' The order leaves the waiting folder.
        Assert.Empty(Directory.GetFiles(wait))
        ' Carriage returns are removed, so the match holds whatever line endings were written; the
        ' ticket numbers come right before the payment section.
        Assert.Contains("NumFirstTicket=1" & vbLf & "RealNumberOfPrinted=1" & vbLf & "[Payment_Operation1]", File.ReadAllText(Path.Combine(out, "ORDER1.TXT")).Replace(vbCr, ""))
    End Sub

    <Fact>
    Public Sub TheCashDeskStopsOnTheDateTypedWithinTheSeasonOnceNoTransactionIsOpenAndSendsItsSession()
        ' The desk sends each closed session (bit 2 of its authorization).
        m_Root.Execute("DB/GData.MDB", "UPDATE CashDesk SET AutoSendShift = 1, Authorization = 2")
        ' Messages noted.
        Dim messages As New List(Of String)
        ' A date within the season.
        Dim yesterday As Date = Date.Today.AddDays(-1)
        ' Builds an answer that types a stop date and confirms it.
        Dim typed As Func(Of Date, Action(Of Form)) = Function(day) Sub(form)
                                                                        DirectCast(form, frmStopCashDesk).mskDate.Text = day.ToString("d")
                                                                        DirectCast(form, frmStopCashDesk).cmdOK.PerformClick()
                                                                    End Sub
        OnTheSaleScreen(Sub(sale)
                            ' A transaction open: the stop asks nothing and the screen stays.
                            Sell(sale, "DAY")
                            ' With a transaction open, the stop asks nothing and the screen stays.
                            sale.mnuCashDeskStop_Click(Nothing, Nothing)
                            Assert.True(sale.Visible)
                            sale.TapeProcess("Payment")
                            ' Pays and closes the transaction.
                            sale.cmdAdd.PerformClick()
                            ' Printed, so no transaction is left open.
                            PrintTheQueue(sale)
                            ' A date after the season is refused and noted; yesterday is confirmed
                            ' with Yes, and the final message is noted.
                            sale.mnuCashDeskStop_Click(Nothing, Nothing)
                        End Sub, typed(New Date(2100, 1, 1)), Noting(messages), typed(yesterday), AnswerYes, Noting(messages))
        ' The refusal of the date, then the message at the end of the stop.
        Assert.Equal({GGlobal.MMessage.FindMessage(48, 7), GGlobal.MMessage.FindMessage(12, 31)}, messages)
        ' The session's accounting date is the date typed.
        Assert.Equal(yesterday.ToString("yyyy-MM-dd"), CStr(m_Root.Scalar("DB/GSale.MDB", "SELECT date(AccountingDate) FROM SCashState")))
        ' The supervision file of the session tells its turnover.
        Assert.Contains("Turnover=45", File.ReadAllText(Directory.GetFiles(m_Root.Combine("Supervision")).Single()))
        ' The transmission log that records the sending of the session.
        Dim sent As String = m_Root.Combine("LOG", "GuiTransmission.txt")
        ' Waited for up to 10 seconds, as it may appear after the stop returns.
        Assert.True(TestRoot.WaitFor(Function() File.Exists(sent), 10))
        ' The log starts with the company, the send, and the session's date as yyyyMMdd.
        Assert.StartsWith("Company:1 ShowError Auto:#CASH,Send,Network," & yesterday.ToString("yyyyMMdd") & "-", File.ReadAllText(sent))
    End Sub

    <Fact>
    Public Sub EachReportOfTheSessionIsWrittenOutAndAnEmptyBookSaysSo()
        ' Messages of the empty reports.
        Dim messages As New List(Of String)
        ' The balance shown.
        Dim balance As String = Nothing
        ' One paid pass and one open pass.
        OnTheSaleScreen(Sub(sale)
                            SellAndPay(sale, "DAY")
                            PrintTheQueue(sale)
                            Sell(sale, "DAY")
                            ' The balance window is answered first.
                            sale.mnuReportBalance_Click(Nothing, Nothing)
                            ' Each report item is clicked in turn; the empty ones show a message.
                            For Each report As MenuItem In {sale.mnuReportSaleBook, sale.mnuReportCancelBook, sale.mnuReportListPayment, sale.mnuReportListTerm, sale.mnuReportTermBook, sale.mnuReportPosition, sale.mnuReportFreeBook, sale.mnuReportRecycledKeycard}
                                ' PerformClick raises the item's Click, as a menu choice does.
                                report.PerformClick()
                            Next
                        End Sub, Sub(form)
                                     ' The balance as text.
                                     balance = DirectCast(form, frmBalance).LblValueBalance.Text
                                     form.Close()
                                 End Sub, Noting(messages), Noting(messages), Noting(messages), Noting(messages), Noting(messages))
        ' Two passes sold, one paid.
        Assert.Equal(UpgradeSupport.GD.MainCurrency.FormatCurr(-45), balance)
        ' Five reports had nothing to write, in the order they were clicked.
        Assert.Equal({20, 18, 36, 46, 53}.Select(Function(number) GGlobal.MMessage.FindMessage(12, number)), messages)
        ' The report name is the part of the file name before the first underscore; the names are
        ' sorted.
        Dim reports As String() = Directory.GetFiles(m_Root.Combine("REPORT")).Select(Function(f) Path.GetFileName(f).Split("_"c)(0)).OrderBy(Function(name) name).ToArray()
        ' Only three reports were written.
        Assert.Equal({"SCashState", "SListPayment", "SSaleBook"}, reports)
        ' The sale book counts both passes: 2 x 45.00 = 90.00.
        Assert.Contains("Total: " & UpgradeSupport.GD.MainCurrency.FormatCurr(90), File.ReadAllText(Directory.GetFiles(m_Root.Combine("REPORT"), "SSaleBook*").Single()))
    End Sub

    <Fact>
    Public Sub TheHistoryBookCoversTheRangeChosenAndThePaperReportsAreWrittenOut()
        ' The transactions offered.
        Dim proposed As String = Nothing
        OnTheSaleScreen(Sub(sale)
                            ' Three transactions, each sold, paid and printed.
                            For Each pass As Integer In {1, 2, 3}
                                SellAndPay(sale, "DAY")
                                PrintTheQueue(sale)
                            Next
                            ' The history book window is answered with a range of 2 to 3.
                            sale.mnuReportHistoryBook_Click(Nothing, Nothing)
                            ' The report of the printed paper.
                            sale.mnuReportStockPrinted_Click(Nothing, Nothing)
                            ' The report of the paper sent.
                            sale.mnuReportStockSendCashState_Click(Nothing, Nothing)
                        End Sub, Sub(form)
                                     ' The range window.
                                     Dim range As frmHistoryBook = DirectCast(form, frmHistoryBook)
                                     ' The offer, before the first transaction is changed.
                                     proposed = range.GNumFirstTrans.Text & "-" & range.GNumLastTrans.Text
                                     ' The range now starts at the second transaction.
                                     range.GNumFirstTrans.Text = "2"
                                     range.cmdShow.PerformClick()
                                 End Sub)
        ' The transactions closed are offered; the book covers the second and third.
        Assert.Equal("1-3", proposed)
        ' The single history book file.
        Dim book As String = File.ReadAllText(Directory.GetFiles(m_Root.Combine("REPORT"), "SHistoryBook*").Single())
        ' Lines that begin with a number and a space belong to a transaction, two for each: 2, 2,
        ' 3, 3.
        Assert.Equal({"2", "2", "3", "3"}, book.Split({vbCr, vbLf}, StringSplitOptions.RemoveEmptyEntries).Where(Function(line) Text.RegularExpressions.Regex.IsMatch(line, "^\d+ ")).Select(Function(line) line.Split(" "c)(0)))
        ' Both paper reports are written.
        Assert.Equal(2, Directory.GetFiles(m_Root.Combine("REPORT"), "SStock*").Length)
    End Sub

    ''' <summary>The search window of that kind that the menu opened.</summary>
    Private Shared Function Opened(Of T As Form)() As T
        ' The search windows are modeless, so the steps keep running and find them among the open
        ' forms. Single fails on none or several.
        Return Application.OpenForms.OfType(Of T)().Single()
    End Function

    ''' <summary>The InternalRef of the row the sale grid is on.</summary>
    Private Shared Function RowRef(ByVal sale As frmSale) As Integer
        ' Column 0 is read at the grid's current row, so this tells where a search left the grid.
        Return CInt(sale.TDBGridSale.Columns(0).CellValue(sale.TDBGridSale.Row))
    End Function

    ''' <summary>Three transactions of a day pass each, paid and printed (tickets 1 to 3, lines 2, 5 and 8).</summary>
    Private Shared Sub ThreeSales(ByVal sale As frmSale)
        ' InternalRefs: 1, 2, 3 for the first transaction's header, pass and payment; 4 to 6 for
        ' the second; 7 to 9 for the third.
        For Each pass As Integer In {1, 2, 3}
            SellAndPay(sale, "DAY")
            PrintTheQueue(sale)
        Next
    End Sub

    <Fact>
    Public Sub TheSearchByTicketNumberMovesTheGridToTheLineOfThatTicket()
        ' The row after each search.
        Dim found As New List(Of Integer)
        OnTheSaleScreen(Sub(sale)
                            ThreeSales(sale)
                            ' The search by ticket number opens modeless.
                            sale.mnuSearchNumTicket_Click(Nothing, Nothing)
                            ' Opened finds the window among the open forms.
                            Dim search As frmSearchTicketNumber = Opened(Of frmSearchTicketNumber)()
                            ' A ticket sold, one never sold and a word: only the first moves the grid.
                            For Each typed As String In {"2", "9", "two"}
                                ' 2 was sold, 9 was not, and "two" is not a number.
                                search.CmbValue.Text = typed
                                ' A search that finds nothing leaves the grid where it was.
                                search.CmdSearch.PerformClick()
                                ' Where the search left the grid.
                                found.Add(RowRef(sale))
                            Next
                        End Sub)
        Assert.Equal({5, 5, 5}, found)
    End Sub

    <Fact>
    Public Sub TheSearchByTransactionOrAmountStepsThroughTheTransactionsFound()
        ' The row after each search.
        Dim found As New List(Of Integer)
        ' Whether Next was still enabled after the last match.
        Dim nextShown As Boolean = True
        OnTheSaleScreen(Sub(sale)
                            ' The headers are at 1, 4 and 7.
                            ThreeSales(sale)
                            ' The search by transaction or amount opens modeless.
                            sale.mnuSearchTransaction_Click(Nothing, Nothing)
                            Dim search As frmSearchTransaction = Opened(Of frmSearchTransaction)()
                            ' Transaction 3.
                            search.GNumSearch.Text = "3"
                            ' Moves to transaction 3's header, 7.
                            search.cmdSearch.PerformClick()
                            ' The header of transaction 3.
                            found.Add(RowRef(sale))
                            ' The three transactions of 45.00, one after the other.
                            search.GNumSearch.Text = ""
                            ' 45.00 matches all three transactions.
                            search.GnumAmount.Text = "45"
                            ' The first match is transaction 1.
                            search.cmdSearch.PerformClick()
                            found.Add(RowRef(sale))
                            ' Next goes to transaction 2.
                            search.cmdNext.PerformClick()
                            found.Add(RowRef(sale))
                            ' Then to transaction 3, the last.
                            search.cmdNext.PerformClick()
                            found.Add(RowRef(sale))
                            ' Past the last match, Next is disabled.
                            nextShown = search.cmdNext.Enabled
                            ' Nothing typed: nothing to search.
                            search.GnumAmount.Text = ""
                            ' With both fields empty, there is nothing to search.
                            Assert.False(search.cmdSearch.Enabled)
                        End Sub)
        ' 7, then 1, 4 and 7 for the amount.
        Assert.Equal({7, 1, 4, 7}, found)
        ' Next was off after the last match.
        Assert.False(nextShown)
    End Sub

    <Fact>
    Public Sub TheSearchesByExtraInformationAndByVoucherFindTheLinesWithThatValue()
        ' DAY asks the skier's level from a list.
        m_Root.Execute("DB/GData.MDB", "INSERT INTO MoreInfo (CompanyCode, Code, Label, MIType, InfoList_CompanyCode, InfoList_Code, ProcessType, Visible) VALUES ('1', 'LVL', 'Level', 0, '1', 'LEVELS', 0, 1);" &
            "INSERT INTO InfoListItem VALUES ('1', 'LEVELS', 'A', 'Beginner'), ('1', 'LEVELS', 'B', 'Expert');" &
            "INSERT INTO LinkMoreInfo VALUES ('1', 'DAY', 1, 'PUB', 1, '1', 'LVL', 1, 0, NULL, NULL, 0, 99, 0)")
        ' Builds an answer that picks a level by its code, then OK.
        Dim level As Func(Of String, Action(Of Form)) = Function(code) Sub(info)
                                                                            DirectCast(info, frmMoreInfo).lstMoreInfo.SelectedValue = code
                                                                            DirectCast(info, frmMoreInfo).cmdOk.PerformClick()
                                                                        End Sub
        ' The row after each search.
        Dim found As New List(Of Integer)
        OnTheSaleScreen(Sub(sale)
                            ' The first pass takes A, the second B.
                            Sell(sale, "DAY")
                            Sell(sale, "DAY")
                            ' The search by extra information opens modeless.
                            sale.mnuSearchMoreInfo_Click(Nothing, Nothing)
                            Dim search As frmSearchMoreInfo = Opened(Of frmSearchMoreInfo)()
                            ' The information's code.
                            search.GComboMoreInfo.Text = "LVL"
                            ' The value B, the second pass's.
                            search.CmbValue.Text = "B"
                            ' Moves to the second pass.
                            search.CmdSearch.PerformClick()
                            ' InternalRef 3, the second pass; the first is 2.
                            found.Add(RowRef(sale))
                            ' The search by voucher looks through the same information.
                            ChooseRow(sale, 0)
                            ' The voucher search opens modeless.
                            sale.mnuSearchVoucher.PerformClick()
                            ' The voucher window.
                            Dim byVoucher As frmSearchVoucher = Opened(Of frmSearchVoucher)()
                            byVoucher.GComboMoreInfo.Text = "LVL"
                            byVoucher.CmbValue.Text = "B"
                            ' It finds the same line.
                            byVoucher.CmdSearch.PerformClick()
                            ' The voucher search found the same line.
                            found.Add(RowRef(sale))
                        End Sub, level("A"), level("B"))
        ' The second pass, the expert's.
        Assert.Equal({3, 3}, found)
    End Sub

    <Fact>
    Public Sub TheSearchByContractCustomerAndVoucherFindsTheirLines()
        ' The hotel, whose transaction is searched for.
        m_Root.Execute("DB/GData.MDB", "INSERT INTO ContractCustomer (CompanyCode, Code, Name, CashDeskPayment, NumberOfVoucher, OrderEntry, ContractType) VALUES ('1', 'HC', 'Hotel', 1, 0, 0, 0)")
        ' The row after each search.
        Dim found As New List(Of Integer)
        OnTheSaleScreen(Sub(sale)
                            ' A first transaction without the hotel.
                            SellAndPay(sale, "DAY")
                            PrintTheQueue(sale)
                            ' The second transaction is for the hotel, with voucher V9.
                            sale.GComboContractCustomer.BoundText = "HC"
                            sale.mskVoucher.Text = "V9"
                            SellAndPay(sale, "DAY")
                            PrintTheQueue(sale)
                            ' The search by customer opens modeless.
                            sale.mnuSearchContractCustomer_Click(Nothing, Nothing)
                            ' The customer search window.
                            Dim search As frmSearchCustomer = Opened(Of frmSearchCustomer)()
                            ' The hotel's transaction, by its code, then by its voucher alone.
                            For Each typed As String() In {({"HC", ""}), ({"", "V9"})}
                                ' The grid is put back on row 0 before each search, so a match
                                ' shows as a move.
                                ChooseRow(sale, 0)
                                ' The customer code, or nothing.
                                search.GComboCustomer.Text = typed(0)
                                ' The voucher, or nothing.
                                search.CmbVoucher.Text = typed(1)
                                ' Each search finds the second transaction.
                                search.CmdSearch.PerformClick()
                                ' Its header, InternalRef 4.
                                found.Add(RowRef(sale))
                            Next
                        End Sub)
        ' Found by code, then by voucher alone.
        Assert.Equal({4, 4}, found)
    End Sub

    <Fact>
    Public Sub TheSearchByPaymentFindsThePaymentsOfThatTypeAndAmount()
        ' CARD is chosen by Shift+B (Tape 66, the key code of B).
        m_Root.Execute("DB/GData.MDB", "INSERT INTO PaymentType (CompanyCode, Code, Label, Cash, PrincipalCurrency, SelectCurrency, Tape, Sale, DisplayOrder) VALUES ('1', 'CARD', 'Bank card', 0, 1, 0, 66, 1, 3)")
        ' The row after each search.
        Dim found As New List(Of Integer)
        OnTheSaleScreen(Sub(sale)
                            ' A cash transaction at 1 to 3.
                            SellAndPay(sale, "DAY")
                            PrintTheQueue(sale)
                            ' Header 4, pass 5.
                            Sell(sale, "DAY")
                            ' Shift+B chooses the card, with the 45.00 due already typed.
                            Press(sale, Keys.Shift Or Keys.B)
                            ' Payment 6: 45.00 by card.
                            sale.cmdAdd.PerformClick()
                            PrintTheQueue(sale)
                            ' The search by payment opens modeless.
                            sale.mnuSearchPayment_Click(Nothing, Nothing)
                            ' The payment search window.
                            Dim search As frmSearchPayment = Opened(Of frmSearchPayment)()
                            ' The card payment of 45.00; no card payment of 10.00 leaves the grid where it is.
                            For Each amount As String In {"45", "10"}
                                ' Searched by payment type and amount.
                                search.GComboPayment.Text = "CARD"
                                search.GnumAmount.Text = amount
                                ' 45 finds payment 6; 10 finds nothing and leaves the grid.
                                search.CmdSearch.PerformClick()
                                ' Where the grid is.
                                found.Add(RowRef(sale))
                            Next
                        End Sub)
        ' Both on payment 6.
        Assert.Equal({6, 6}, found)
    End Sub

    ''' <summary>An answer that finds a client in the client window by what is typed and chooses him.</summary>
    Private Shared Function ChoosingClient(ByVal typed As String) As Action(Of Form)
        Return Sub(window)
                   ' The window's controls at every depth.
                   Dim all As List(Of Control) = AllControls(window)
                   ' The first editable box is the search field; read-only boxes show the chosen
                   ' client.
                   all.OfType(Of TextBox)().First(Function(box) Not box.ReadOnly).Text = typed
                   ' Search fills the list with the clients found.
                   all.OfType(Of Button)().Single(Function(b) b.Text = "Search").PerformClick()
                   ' OK chooses the client found.
                   all.OfType(Of Button)().Single(Function(b) b.Text = "OK").PerformClick()
               End Sub
    End Function

    Friend Shared Function AllControls(ByVal parent As Control) As List(Of Control)
        ' Depth-first: each child comes just before its own children, so First, Last and index
        ' lookups follow the form's nesting order.
        Dim found As New List(Of Control)
        For Each child As Control In parent.Controls
            found.Add(child)
            ' The call recurses into every container.
            found.AddRange(AllControls(child))
        Next
        Return found
    End Function

    <Fact>
    Public Sub AClientChosenInTheClientWindowGoesOnTheSaleAndIsFoundByTheSearchByClient()
        ' The right to open the client window.
        m_Root.Execute("DB/GData.MDB", "INSERT INTO CashierRight VALUES ('1', 'AA', 'SCRMClientManagement')")
        ' Two clients; only the first is chosen.
        m_Root.Execute("DB/GGCLient.MDB", "INSERT INTO Client (CompanyCode, Code, Name, SurName, Town, Valid, NPAI) VALUES ('1', 'DUP', 'Jean', 'Dupont', 'Lyon', 1, 0), ('1', 'MAR', 'Anne', 'Martin', 'Nice', 1, 0)")
        ' The refusal noted.
        Dim messages As New List(Of String)
        ' Where the search left the grid.
        Dim found As Integer
        OnTheSaleScreen(Sub(sale)
                            ' A first transaction without a client.
                            SellAndPay(sale, "DAY")
                            PrintTheQueue(sale)
                            ' The client window: the client found by search is chosen for the next
                            ' sale.
                            sale.cmdFidelity.PerformClick()
                            ' The second transaction, for that client.
                            SellAndPay(sale, "DAY")
                            PrintTheQueue(sale)
                            ' The search by client opens modeless.
                            sale.mnuSearchClient_Click(Nothing, Nothing)
                            Dim search As frmSearchClient = Opened(Of frmSearchClient)()
                            ' Row 0, so a match shows as a move.
                            ChooseRow(sale, 0)
                            ' No client chosen, then Dupont.
                            search.cmdClient.PerformClick()
                            ' The second try chooses the client.
                            search.cmdClient.PerformClick()
                            ' Finds the client's transaction.
                            search.CmdSearch.PerformClick()
                            ' Its header.
                            found = RowRef(sale)
                        End Sub, ChoosingClient("Dupont"), Sub(window) window.CancelButton.PerformClick(), Noting(messages), ChoosingClient("Dupont"))
        ' The message shown when no client was chosen.
        Assert.Equal({GGlobal.MMessage.FindMessage(67, 7)}, messages)
        ' The client is on both rows of the second transaction, its pass and its payment.
        Assert.Equal("DUP DUP", CStr(m_Root.Scalar(m_Session, "SELECT group_concat(ClientCode, ' ') FROM SOperation WHERE TransactionCode = 2 AND OperationType <> 6")))
        ' The second transaction's header.
        Assert.Equal(4, found)
    End Sub

    <Fact>
    Public Sub TheInvoiceOfATransactionWithTwoClientsIsMadeOutToTheOneChosen()
        ' The right to open the client window.
        m_Root.Execute("DB/GData.MDB", "INSERT INTO CashierRight VALUES ('1', 'AA', 'SCRMClientManagement')")
        ' Two clients with different addresses.
        m_Root.Execute("DB/GGCLient.MDB", "INSERT INTO Client (CompanyCode, Code, Name, SurName, Address1, Town, Valid, NPAI) VALUES ('1', '010000001', 'Jean', 'Dupont', '1 rue Haute', 'Lyon', 1, 0), ('1', '010000002', 'Anne', 'Martin', '2 rue Basse', 'Nice', 1, 0)")
        ' The clients offered.
        Dim offered As New List(Of String)
        OnTheSaleScreen(Sub(sale)
                            ' Two passes for Dupont's group, the second of them Martin's (as the lines of an order can be).
                            sale.cmdFidelity.PerformClick()
                            Sell(sale, "DAY")
                            SellAndPay(sale, "DAY")
                            PrintTheQueue(sale)
                            ' The second pass, InternalRef 3, is given to the other client.
                            m_Root.Execute(m_Session, "UPDATE SOperation SET ClientCode = '010000002' WHERE InternalRef = 3")
                            ' Row 0 is the paid transaction's header.
                            ChooseRow(sale, 0)
                            ' Invoicing: Yes, then the choice between the two clients.
                            sale.TapeProcess("Invoicing")
                        End Sub, ChoosingClient("Dupont"), AnswerYes, Sub(form)
                                                                          ' The window offering the transaction's clients.
                                                                          Dim choice As frmChoiceClient = DirectCast(form, frmChoiceClient)
                                                                          ' Labels read with GetItemText.
                                                                          offered.AddRange(choice.ListClient.Items.Cast(Of Object).Select(Function(item) choice.ListClient.GetItemText(item)))
                                                                          ' The second client is chosen.
                                                                          choice.ListClient.SelectedIndex = offered.FindIndex(Function(text) text.Contains("Martin"))
                                                                          choice.cmdOK.PerformClick()
                                                                      End Sub)
        ' Both clients are offered.
        Assert.Equal(2, offered.Count)
        ' Client codes are nine characters, as the till makes them; the invoice goes to Martin's address.
        Assert.Contains("FCCAdress1: 2 rue Basse", File.ReadAllText(Directory.GetFiles(m_Root.Combine("REPORT")).Single()))
    End Sub

    <Fact>
    Public Sub AWaitingOrderTakenIntoTheSaleIsChangedThereAndSavedBack()
        ' The order is waiting (work table 0).
        AnOrder(0)
        ' Whether the orders button was shown.
        Dim shown As Boolean
        ' The line that the order put into the sale.
        Dim taken As String = Nothing
        ' Whether the list opened again after the sale.
        Dim listedAgain As Boolean
        OnTheSaleScreen(Sub(sale)
                            ' Shown because the desk takes orders and AA manages them.
                            shown = sale.cmdOrder.Visible
                            ' The orders menu, then the list: O1 is found and taken into the sale.
                            sale.cmdOrder.PerformClick()
                            ' The order's line as taken into the session.
                            taken = CStr(m_Root.Scalar(m_Session, "SELECT TicketCode || ' ' || Quantity || ' ' || OrderCode || ' ' || ClientCode FROM SOperation WHERE OperationType = 0"))
                            ' One more pass, and the order is done: it goes back to the order, whose list opens again.
                            SellAndPay(sale, "DAY")
                        End Sub, Sub(form) DirectCast(form, frmMainOrder).cmdOrder.PerformClick(),
                        Sub(list)
                            ' The list's controls.
                            Dim all As List(Of Control) = AllControls(list)
                            ' The first box takes the order code.
                            all.OfType(Of TextBox)().First().Text = "O1"
                            ' Find lists the order.
                            all.OfType(Of Button)().Single(Function(b) b.Text = "Find").PerformClick()
                            ' Takes it into the sale.
                            all.OfType(Of Button)().Single(Function(b) b.Text = "Take into the sale").PerformClick()
                        End Sub, Sub(list)
                                     ' The list shown again after the order is done.
                                     listedAgain = True
                                     list.Close()
                                 End Sub)
        Assert.True(shown)
        ' Two passes of O1 for its client.
        Assert.Equal("DAY 2 O1 010000001", taken)
        ' The pass sold in the sale is saved back as a second line.
        Assert.Equal("DAY 2|DAY 1", CStr(m_Root.Scalar("DB/GGCLient.MDB", "SELECT group_concat(TicketCode || ' ' || Quantity, '|') FROM SOOrder WHERE Order_Code = 'O1'")))
        ' 90.00 + 45.00 = 135.00.
        Assert.Equal(135.0, m_Root.Scalar("DB/GGCLient.MDB", "SELECT TotalAmount FROM ClientOrder"))
        ' The list opened again once the sale was done.
        Assert.True(listedAgain)
    End Sub

    <Fact>
    Public Sub TheOrderOfAnOpenTransactionIsBackWhenTheTillStartsAgainAndTakesTheSale()
        ' The order is waiting.
        AnOrder(0)
        ' The first run ends with the order in an open transaction.
        OnTheSaleScreen(Sub(sale) sale.cmdOrder.PerformClick(),
                        Sub(form) DirectCast(form, frmMainOrder).cmdOrder.PerformClick(),
                        Sub(list)
                            ' The list's controls.
                            Dim all As List(Of Control) = AllControls(list)
                            ' O1 is found and taken, as before.
                            all.OfType(Of TextBox)().First().Text = "O1"
                            all.OfType(Of Button)().Single(Function(b) b.Text = "Find").PerformClick()
                            all.OfType(Of Button)().Single(Function(b) b.Text = "Take into the sale").PerformClick()
                        End Sub)
        ' The order is back when the till starts again; the sale closes, and the list that opens
        ' again is closed.
        OnTheSaleScreen(Sub(sale) SellAndPay(sale, "DAY"), CloseBox)
        ' The pass is saved back into the order.
        Assert.Equal("DAY 2|DAY 1", CStr(m_Root.Scalar("DB/GGCLient.MDB", "SELECT group_concat(TicketCode || ' ' || Quantity, '|') FROM SOOrder WHERE Order_Code = 'O1'")))
    End Sub

    <Fact>
    Public Sub AnOrderPrintedElsewhereMeanwhileIsNotTakenBackWhenTheTillStartsAgain()
        ' The order is waiting.
        AnOrder(0)
        ' The first run leaves the order in an open transaction.
        OnTheSaleScreen(Sub(sale) sale.cmdOrder.PerformClick(),
                        Sub(form) DirectCast(form, frmMainOrder).cmdOrder.PerformClick(),
                        Sub(list)
                            ' The list's controls.
                            Dim all As List(Of Control) = AllControls(list)
                            all.OfType(Of TextBox)().First().Text = "O1"
                            all.OfType(Of Button)().Single(Function(b) b.Text = "Find").PerformClick()
                            all.OfType(Of Button)().Single(Function(b) b.Text = "Take into the sale").PerformClick()
                        End Sub)
        ' Meanwhile the order is printed elsewhere (work table 1).
        m_Root.Execute("DB/GGCLient.MDB", "UPDATE ClientOrder SET WorkTable = 1; UPDATE SOOrder SET WorkTable = 1")
        Dim listed As Boolean
        ' The second run pays, and any list that opens is noted.
        OnTheSaleScreen(Sub(sale) SellAndPay(sale, "DAY"), Sub(list)
                                                               ' Set only if a list opens again.
                                                               listed = True
                                                               list.Close()
                                                           End Sub)
        ' The sale stays a sale: the order keeps its lines and no list opens again.
        Assert.Equal("DAY 2", CStr(m_Root.Scalar("DB/GGCLient.MDB", "SELECT group_concat(TicketCode || ' ' || Quantity, '|') FROM SOOrder WHERE Order_Code = 'O1'")))
        ' No list opened.
        Assert.False(listed)
    End Sub

    ''' <summary>
    ''' From the orders button: a choice of the orders menu, then in the list that opens its first
    ''' row ticked and a button clicked, and the answers that follow. Auto print is then left to
    ''' work, and the list, when it opens again, closed. True when it opened again.
    ''' </summary>
    Private Function ActingOnTheOrders(ByVal choice As Func(Of frmMainOrder, Button), ByVal action As String, ByVal ParamArray confirmations() As Action(Of Form)) As Boolean
        ' The last window closed after the action: True if it was the list again.
        Dim listedAgain As Boolean
        ' The kind of the list that first opened.
        Dim listKind As Type = Nothing
        ' Answers every window after the confirmations.
        Dim closingTheList As Action(Of Form) = Sub(f)
                                                     ' The auto print window is left to work; it isn't
                                                     ' closed.
                                                     If TypeOf f Is frmAutoPrint Then Return
                                                     ' True when the window closed is the same kind as
                                                     ' the list.
                                                     listedAgain = f.GetType() Is listKind
                                                     f.Close()
                                                 End Sub
        ' The orders button opens the menu.
        OnTheSaleScreen(Sub(sale) sale.cmdOrder.PerformClick(),
                        New Action(Of Form)() {Sub(form) choice(DirectCast(form, frmMainOrder)).PerformClick(),
                         Sub(list)
                             ' The list's kind, for the check above.
                             listKind = list.GetType()
                             ' Ticks the first row.
                             AllControls(list).OfType(Of ListView)().Single().Items(0).Checked = True
                             ' The action is chosen by its button's caption.
                             AllControls(list).OfType(Of Button)().Single(Function(b) b.Text = action).PerformClick()
                         End Sub}.Concat(confirmations).Concat(Enumerable.Repeat(closingTheList, 60)).ToArray())
        ' From the last window closed.
        Return listedAgain
    End Function

    <Fact>
    Public Sub AWaitingOrderTickedIsPrintedByAutoPrintAndBecomesPrinted()
        ' A waiting order.
        AnOrder(0)
        Dim listedAgain As Boolean
        ' The task prints what auto print sells.
        Dim task As Process = StartPrintTask()
        Try
            ' Print from the order list.
            listedAgain = ActingOnTheOrders(Function(menu) menu.cmdOrder, "Print")
        Finally
            task.Kill()
        End Try
        ' The list opened again after the print.
        Assert.True(listedAgain)
        ' Sold on the order's credit payment type and printed; the order is now a printed one, with its ticket numbers.
        Assert.Equal("0 DAY 2 2|2 TERM 90.0", CStr(m_Root.Scalar(m_Session, "SELECT group_concat(OperationType || ' ' || TicketCode || PaymentTypeCode || ' ' || CASE OperationType WHEN 0 THEN Quantity || ' ' || NumberOfPrinted ELSE Amount END, '|') FROM SOperation WHERE OrderCode = 'O1' AND OperationType <> 6")))
        ' The order is now printed (work table 1), and its line has its first ticket number, 1.
        Assert.Equal("1 1", CStr(m_Root.Scalar("DB/GGCLient.MDB", "SELECT O.WorkTable || ' ' || L.NumFirstTicket FROM ClientOrder O, SOOrder L WHERE L.Order_Code = O.Code")))
    End Sub

    <Fact>
    Public Sub APrintedOrderPrintedAgainStaysPrinted()
        ' An order already printed.
        AnOrder(1)
        Dim listedAgain As Boolean
        ' The task prints again.
        Dim task As Process = StartPrintTask()
        Try
            ' Print again from the list.
            listedAgain = ActingOnTheOrders(Function(menu) menu.cmdOrder, "Print again")
        Finally
            task.Kill()
        End Try
        ' The list opened again.
        Assert.True(listedAgain)
        ' Two passes, both printed again.
        Assert.Equal("DAY 2 2", CStr(m_Root.Scalar(m_Session, "SELECT TicketCode || ' ' || Quantity || ' ' || NumberOfPrinted FROM SOperation WHERE OrderCode = 'O1' AND OperationType = 0")))
        ' The order stays printed.
        Assert.Equal(1L, m_Root.Scalar("DB/GGCLient.MDB", "SELECT WorkTable FROM ClientOrder"))
    End Sub

    ''' <summary>Dupont's order O1 of two day passes (90.00), in a work table (0 waiting, 1 printed); orders are paid on account.</summary>
    Private Sub AnOrder(ByVal workTable As Integer)
        ' Rights for clients and orders; "Order" is quoted, as it is an SQL keyword.
        m_Root.Execute("DB/GData.MDB", "INSERT INTO CashierRight VALUES ('1', 'AA', 'SCRMClientManagement'), ('1', 'AA', 'SCRMOrderManagement'); UPDATE CashDesk SET ""Order"" = 1")
        ' Today's date, for the order and its validity.
        Dim today As String = Date.Today.ToString("yyyy-MM-dd")
        ' TERM is the credit payment type of orders. O1 totals 90.00 = 2 x 45.00 for one line of
        ' two passes, in the work table given.
        m_Root.Execute("DB/GGCLient.MDB", "INSERT INTO Client (CompanyCode, Code, Name, SurName, Valid, NPAI) VALUES ('1', '010000001', 'Jean', 'Dupont', 1, 0);" &
            "INSERT INTO Config (CompanyCode, OrderCreditPaymentType, OCreditPayment_CompanyCode) VALUES ('1', 'TERM', '1');" &
            "INSERT INTO ClientOrder VALUES ('1', 'O1', " & workTable & ", '010000001', '', '', '', '" & today & "', 90);" &
            "INSERT INTO SOOrder (WorkTable, CompanyCode, OrderCompanyCode, Order_Code, InternalRef, MainInternalRef, InsertNum, TicketCompanyCode, TicketCode, TicketMinUnit, TicketUsage, TicketLabel, Quantity, LinkQuantity, NumberOfUnit, MainCurrencyCode, TicketPrice, Amount, TaxRate, PriceGroupCode, ClientCompanyCode, Client_Code, StartValidityDate, EndValidityDate, Deposit)" &
            " VALUES (" & workTable & ", '1', '1', 'O1', 1, 0, 1, '1', 'DAY', 1, 1, 'Day pass', 2, 1, 1, 'EUR', 45, 90, 20, 'PUB', '1', '010000001', '" & today & "', '" & today & "', 0)")
    End Sub

    <Fact>
    Public Sub APrintedOrderIsCancelledOnceConfirmed()
        ' A printed order.
        AnOrder(1)
        ' Cancel the order, confirmed with Yes.
        Dim listedAgain As Boolean = ActingOnTheOrders(Function(menu) menu.cmdOrder, "Cancel orders", AnswerYes)
        ' The passes taken back and the payment on account refunded; the order is a cancelled one.
        Assert.Equal("8 DAY 90.0|3 TERM -90.0", CStr(m_Root.Scalar(m_Session, "SELECT group_concat(OperationType || ' ' || TicketCode || PaymentTypeCode || ' ' || Amount, '|') FROM SOperation WHERE OrderCode = 'O1' AND OperationType <> 6")))
        ' The order is now cancelled (work table 2).
        Assert.Equal(2L, m_Root.Scalar("DB/GGCLient.MDB", "SELECT WorkTable FROM ClientOrder"))
        ' The list opened again.
        Assert.True(listedAgain)
    End Sub

    <Fact>
    Public Sub AWaitingPaymentOrderIsEncashedOnceConfirmed()
        ' A printed order.
        AnOrder(1)
        ' A waiting payment order P1 of 90.00 in cash.
        m_Root.Execute("DB/GGCLient.MDB", "INSERT INTO PaymentOrder VALUES ('1', 'P1', 0, '010000001', '', '1', 'CASH', '1', 'EUR', 90, 90, 0, '" & Date.Today.ToString("yyyy-MM-dd") & "')")
        ' Encash from the payment list, confirmed with Yes.
        Dim listedAgain As Boolean = ActingOnTheOrders(Function(menu) menu.cmdPayment, "Encash", AnswerYes)
        ' The cash paid comes in and the account is credited back; the payment order is an encashed one.
        Assert.Equal("TERM -90.0|CASH 90.0", CStr(m_Root.Scalar(m_Session, "SELECT group_concat(PaymentTypeCode || ' ' || Amount, '|') FROM SOperation WHERE OperationType = 2")))
        ' Encashed (work table 1).
        Assert.Equal(1L, m_Root.Scalar("DB/GGCLient.MDB", "SELECT WorkTable FROM PaymentOrder"))
        ' The list opened again.
        Assert.True(listedAgain)
    End Sub

    <Fact>
    Public Sub AnEncashedPaymentOrderIsCancelledOnceConfirmed()
        ' A printed order.
        AnOrder(1)
        ' The payment order already encashed (1).
        m_Root.Execute("DB/GGCLient.MDB", "INSERT INTO PaymentOrder VALUES ('1', 'P1', 1, '010000001', '', '1', 'CASH', '1', 'EUR', 90, 90, 0, '" & Date.Today.ToString("yyyy-MM-dd") & "')")
        ' Cancel the encashment, confirmed with Yes.
        Dim listedAgain As Boolean = ActingOnTheOrders(Function(menu) menu.cmdPayment, "Cancel encashment", AnswerYes)
        ' The cash goes back out and the account is debited again; the payment order is a cancelled one.
        Assert.Equal("TERM 90.0|CASH -90.0", CStr(m_Root.Scalar(m_Session, "SELECT group_concat(PaymentTypeCode || ' ' || Amount, '|') FROM SOperation WHERE OperationType = 2")))
        ' Cancelled (work table 2).
        Assert.Equal(2L, m_Root.Scalar("DB/GGCLient.MDB", "SELECT WorkTable FROM PaymentOrder"))
        ' The list opened again.
        Assert.True(listedAgain)
    End Sub

    <Fact>
    Public Sub TheFollowUpOfTheClientChosenIsWrittenOut()
        ' A waiting order.
        AnOrder(0)
        ' The follow-up of the client chosen is written as a report.
        OnTheSaleScreen(Sub(sale) sale.cmdOrder.PerformClick(),
                        Sub(form) DirectCast(form, frmMainOrder).cmdFollowUp.PerformClick(), ChoosingClient("Dupont"))
        ' The single follow-up report.
        Dim followUp As String = File.ReadAllText(Directory.GetFiles(m_Root.Combine("REPORT"), "CClientFollowup*").Single())
        ' Names the client.
        Assert.Contains("FClient: 010000001 Jean Dupont", followUp)
        ' O1, in work table 0, for that client.
        Assert.Matches("O1 +0 +010000001", followUp)
    End Sub

    <Fact>
    Public Sub TheClientOfTheSaleIsOpenedFromTheOpenClientKey()
        ' The right to open the client window.
        m_Root.Execute("DB/GData.MDB", "INSERT INTO CashierRight VALUES ('1', 'AA', 'SCRMClientManagement')")
        ' One client.
        m_Root.Execute("DB/GGCLient.MDB", "INSERT INTO Client (CompanyCode, Code, Name, SurName, Town, Valid, NPAI) VALUES ('1', '010000001', 'Jean', 'Dupont', 'Lyon', 1, 0)")
        ' What the client window shows.
        Dim shown As String = Nothing
        OnTheSaleScreen(Sub(sale)
                            ' The client is chosen before the sale.
                            sale.cmdFidelity.PerformClick()
                            Sell(sale, "DAY")
                            ' OpenCurrentClient opens the window of the sale's client.
                            sale.TapeProcess("OpenCurrentClient")
                        End Sub, ChoosingClient("Dupont"), Sub(window)
                                                               ' Its read-only boxes joined by spaces: only the
                                                               ' client code is shown.
                                                               shown = String.Join(" ", AllControls(window).OfType(Of TextBox)().Where(Function(box) box.ReadOnly).Select(Function(box) box.Text))
                                                               ' Cancel closes the window.
                                                               window.CancelButton.PerformClick()
                                                           End Sub)
        ' The sale's client.
        Assert.Equal("010000001", shown)
    End Sub

    <Fact>
    Public Sub ACardHandedToTheClientAddsItsDepositToTheSale()
        ' The company charges the ticket CARDDEP (5.00) as the deposit of a card.
        m_Root.Execute("DB/GData.MDB", "INSERT INTO CashierRight VALUES ('1', 'AA', 'SCRMClientManagement'), ('1', 'AA', 'SCRMCMUpdateLoyalty');" &
            "INSERT INTO Ticket (CompanyCode, Code, MinUnit, MaxUnit, Label, PriceMode, Printable) VALUES ('1', 'CARDDEP', 1, 1, 'Card deposit', 0, 0);" &
            "INSERT INTO Price VALUES ('1', 'PUB', '1', 'CARDDEP', 1, 0, '1', 0, 'SEASON', 'ALL', '1', 'EUR', 5, NULL)")
        ' CARDDEP1 is the deposit ticket's code and usage.
        m_Root.Execute("DB/GGCLient.MDB", "INSERT INTO Client (CompanyCode, Code, Name, SurName, Valid, NPAI) VALUES ('1', '010000001', 'Jean', 'Dupont', 1, 0);" &
            "INSERT INTO Config (CompanyCode, CautionTicketCode) VALUES ('1', 'CARDDEP1')") ' code and usage
        ' The till lets the clients be updated.
        Dim settings As String = m_Root.Combine("LocalIni", "GUISale.ini")
        ' AllowUpdateClient=1 is put after [Sale], so new cards are allowed.
        File.WriteAllText(settings, File.ReadAllText(settings).Replace("[Sale]" & vbLf, "[Sale]" & vbLf & "AllowUpdateClient=1" & vbLf))
        ' The client window: found, a new card, then OK.
        OnTheSaleScreen(Sub(sale) sale.cmdFidelity.PerformClick(),
                        Sub(window)
                            ' The window's controls.
                            Dim all As List(Of Control) = AllControls(window)
                            ' The first editable box is the search field.
                            all.OfType(Of TextBox)().First(Function(box) Not box.ReadOnly).Text = "Dupont"
                            all.OfType(Of Button)().Single(Function(b) b.Text = "Search").PerformClick()
                            ' New card asks for a card number next.
                            all.OfType(Of Button)().Single(Function(b) b.Text = "New card").PerformClick()
                            all.OfType(Of Button)().Single(Function(b) b.Text = "OK").PerformClick()
                        End Sub, Sub(card)
                                     ' The card window's only box.
                                     AllControls(card).OfType(Of TextBox)().Single().Text = "K1"
                                     ' K1 is confirmed.
                                     AllControls(card).OfType(Of Button)().Single(Function(b) b.Text = "OK").PerformClick()
                                 End Sub)
        ' The deposit is sold to the client, and his card is no longer unpaid.
        Assert.Equal("CARDDEP 5.0 010000001", m_Root.Scalar(m_Session, "SELECT TicketCode || ' ' || Amount || ' ' || ClientCode FROM SOperation WHERE OperationType = 0"))
        ' K1, and the card is not unpaid.
        Assert.Equal("K1 0", CStr(m_Root.Scalar("DB/GGCLient.MDB", "SELECT NumBadge || ' ' || UnpaidCard FROM BadgeHisto")))
    End Sub

    <Fact>
    Public Sub TheClientWindowSaysSoWhenTheClientServerNoLongerAnswers()
        ' The right to open the client window.
        m_Root.Execute("DB/GData.MDB", "INSERT INTO CashierRight VALUES ('1', 'AA', 'SCRMClientManagement')")
        ' Moving this file away makes the client server stop answering.
        Dim clients As String = m_Root.Combine("DB", "GGCLient.MDB")
        ' The message noted.
        Dim messages As New List(Of String)
        OnTheSaleScreen(Sub(sale)
                            ' The server is gone before the window opens.
                            File.Move(clients, clients & ".away")
                            ' The window says so instead of opening.
                            sale.cmdFidelity.PerformClick()
                        End Sub, Noting(messages))
        ' The message for a server that doesn't answer.
        Assert.Equal({GGlobal.MMessage.FindMessage(72, 4)}, messages)
    End Sub

    ''' <summary>
    ''' Dupont's keycards, K1 valid under the loyalty contract LOY (whose privileged price group MEM
    ''' sells the day pass at 40.00), K2 blocked and K3 expired; the till behind the company's
    ''' loyalty-card option (the check that lets the card systems serve the cashier).
    ''' </summary>
    Private Sub Badges()
        ' Read by OnTheSaleScreen after the start.
        m_LoyaltyCardAllowed = True
        ' LOY's privileged group is MEM, which sells DAY at 40.00.
        m_Root.Execute("DB/GData.MDB", "INSERT INTO CashierRight VALUES ('1', 'AA', 'SCRMClientManagement');" &
            "INSERT INTO Contract VALUES ('1', 'LOY', 'Members', 'MEM', '');" &
            "INSERT INTO PriceGroup VALUES ('1', 'MEM', 'Members', 0, 1, 1, '', '', '1', 'SEASON');" &
            "INSERT INTO Price VALUES ('1', 'MEM', '1', 'DAY', 1, 0, '1', 0, 'SEASON', 'ALL', '1', 'EUR', 40, NULL)")
        ' Card system 2, the keycard.
        m_Root.Execute("DB/GGCardSystem.MDB", "INSERT INTO CardSystem VALUES ('1', 2, 'Keycard', 2, '', '', 0, '')")
        ' Card type 2 is served by the loyalty component.
        m_Root.Execute("DB/GCard.MDB", "INSERT INTO CardComponent VALUES (2, 'GLoyaltyCard.GGLoyaltyCard')")
        ' K1 valid with no end, K2 not valid, K3 ended long ago.
        m_Root.Execute("DB/GGCLient.MDB", "INSERT INTO Client (CompanyCode, Code, Name, SurName, Valid, NPAI) VALUES ('1', '010000001', 'Jean', 'Dupont', 1, 0);" &
            "INSERT INTO Config (CompanyCode, WarnIfNotValid, NVCClientSelection) VALUES ('1', 1, 0);" &
            "INSERT INTO BadgeHisto (CompanyCode, NumBadge, Client_Code, CardSystemCode, CardType, ContractCode, EndValidityDate, Valid, UnpaidCard) VALUES" &
            " ('1', 'K1', '010000001', 2, 2, 'LOY', NULL, 1, 0), ('1', 'K2', '010000001', 2, 2, 'LOY', NULL, 0, 0), ('1', 'K3', '010000001', 2, 2, 'LOY', '2001-01-01 00:00:00', 1, 0)")
    End Sub

    ''' <summary>The keycard window, answered with a badge number.</summary>
    Private Shared Function Reading(ByVal badge As String) As Action(Of Form)
        ' The keycard window.
        Return Sub(card)
                   ' Its only box.
                   AllControls(card).OfType(Of TextBox)().Single().Text = badge
                   ' OK confirms the badge.
                   AllControls(card).OfType(Of Button)().Single(Function(b) b.Text = "OK").PerformClick()
               End Sub
    End Function

    <Fact>
    Public Sub TheClientOfABadgeIsShownAndHisLoyaltyCardSellsInItsPrivilegedPriceGroup()
        ' The badge data.
        Badges()
        OnTheSaleScreen(Sub(sale)
                            ' DisplayClient: K1 is read and its client's window is confirmed.
                            sale.TapeProcess("DisplayClient")
                            ' The pass is sold in MEM.
                            Sell(sale, "DAY")
                        End Sub, Reading("K1"), Sub(window) AllControls(window).OfType(Of Button)().Single(Function(b) b.Text = "OK").PerformClick())
        ' MEM at 40.00, for the badge's client.
        Assert.Equal("MEM 40.0 010000001", m_Root.Scalar(m_Session, "SELECT PriceGroupCode || ' ' || Amount || ' ' || ClientCode FROM SOperation WHERE OperationType = 0"))
        ' The pass carries the card's number.
        Assert.Equal("K1", m_Root.Scalar(m_Session, "SELECT Info FROM SSaleMoreInfo WHERE Code = 'LCARD'"))
    End Sub

    <Fact>
    Public Sub WithOneOperationByClientTheBadgesClientAndPriceGroupGoAfterOneLine()
        Badges()
        Dim settings As String = m_Root.Combine("LocalIni", "GUISale.ini")
        ' NumOperationByClient=1 is put after [Sale].
        File.WriteAllText(settings, File.ReadAllText(settings).Replace("[Sale]" & vbLf, "[Sale]" & vbLf & "NumOperationByClient=1" & vbLf))
        OnTheSaleScreen(Sub(sale)
                            ' K1 is read.
                            sale.TapeProcess("OpenClient")
                            ' The first pass is sold in MEM with the client.
                            Sell(sale, "DAY")
                            ' The second is back in PUB with no client.
                            Sell(sale, "DAY")
                        End Sub, Reading("K1"))
        ' The empty client code leaves a trailing space.
        Assert.Equal("MEM 010000001|PUB ", m_Root.Scalar(m_Session, "SELECT group_concat(PriceGroupCode || ' ' || ClientCode, '|') FROM SOperation WHERE OperationType = 0"))
    End Sub

    <Fact>
    Public Sub ABadgeReadByTheContactlessReaderOfTheKeycardPrinterShowsItsClient()
        ' The badge data.
        Badges()
        ' The keycard system is the contactless one, read by printer 1's external token zone, where K1 lies.
        m_Root.Execute("DB/GGCardSystem.MDB", "UPDATE CardSystem SET Code = 3")
        ' PaperSource 3 gives printer 1's token zone.
        m_Root.Execute("DB/GData.MDB", "INSERT INTO PrintSupport (LockKey, Support_CompanyCode, Support_Code, SupportType, LocalPrinterCode, PaperSource) VALUES ('STATION1', '1', 'TKT', 0, 1, 3)")
        ' The printer's IN folder.
        Directory.CreateDirectory(m_Root.Combine("DEVICE", "PRINTER1", "IN"))
        ' K1 lies in the zone.
        File.WriteAllText(m_Root.Combine("DEVICE", "PRINTER1", "IN", "CARD.TXT"), "K1")
        ' The task reads the card.
        Dim task As Process = StartPrintTask()
        Try
            OnTheSaleScreen(Sub(sale)
                                ' No keycard window is answered: the badge is read from the
                                ' printer.
                                sale.TapeProcess("DisplayClient")
                                ' The pass is sold in MEM.
                                Sell(sale, "DAY")
                            End Sub, Sub(window) AllControls(window).OfType(Of Button)().Single(Function(b) b.Text = "OK").PerformClick())
        Finally
            task.Kill()
        End Try
        ' The badge's client and group.
        Assert.Equal("MEM 010000001", m_Root.Scalar(m_Session, "SELECT PriceGroupCode || ' ' || ClientCode FROM SOperation WHERE OperationType = 0"))
    End Sub

    <Fact>
    Public Sub ABadgeIdentifiesItsClientSilentlyButAnUnknownBlockedOrExpiredOneOrAnotherContractCustomersDoesNot()
        ' The badge data.
        Badges()
        ' Martin's card K4; he is a client of the hostel.
        m_Root.Execute("DB/GData.MDB", "INSERT INTO ContractCustomer (CompanyCode, Code, Name, CashDeskPayment, NumberOfVoucher, OrderEntry, ContractType) VALUES ('1', 'HD', 'Hostel', 1, 0, 0, 0)")
        ' The hostel's client, with K4.
        m_Root.Execute("DB/GGCLient.MDB", "INSERT INTO Client (CompanyCode, Code, Name, SurName, Valid, NPAI, ContractCustomer_CompanyCode, ContractCustomer_Code) VALUES ('1', '010000002', 'Anne', 'Martin', 1, 0, '1', 'HD');" &
            "INSERT INTO BadgeHisto (CompanyCode, NumBadge, Client_Code, CardSystemCode, CardType, ContractCode, Valid, UnpaidCard) VALUES ('1', 'K4', '010000002', 2, 2, 'LOY', 1, 0)")
        ' The till lets the client change within a transaction.
        Dim settings As String = m_Root.Combine("LocalIni", "GUISale.ini")
        ' Change=1 is put after [Sale].
        File.WriteAllText(settings, File.ReadAllText(settings).Replace("[Sale]" & vbLf, "[Sale]" & vbLf & "Change=1" & vbLf))
        ' The refusals noted.
        Dim messages As New List(Of String)
        OnTheSaleScreen(Sub(sale)
                            ' K9 is unknown and refused silently; K2 is blocked and K3 expired,
                            ' each with a message.
                            For Each badge As String In {"K9", "K2", "K3"}
                                sale.TapeProcess("OpenClient")
                            Next
                            ' Once a line is sold outside the hostel's contract, Martin's card is refused; Dupont's is not.
                            Sell(sale, "DAY")
                            ' K4 is refused silently, as the sale isn't under the hostel.
                            sale.TapeProcess("OpenClient")
                            ' K1 identifies its client.
                            sale.TapeProcess("OpenClient")
                            ' The second pass, in MEM.
                            Sell(sale, "DAY")
                        End Sub, Reading("K9"), Reading("K2"), Noting(messages), Reading("K3"), Noting(messages), Reading("K4"), Reading("K1"))
        ' Blocked, then expired. The expired message ends with three spaces and the end date in
        ' parentheses.
        Assert.Equal({GGlobal.MMessage.FindMessage(72, 1), GGlobal.MMessage.FindMessage(72, 2) & "   (" & New GBasic.GBDate With {.Value = #1/1/2001#}.DateFormatString() & ")"}, messages)
        ' First pass: PUB, no customer, no client. Second: MEM and the client; the empty customer
        ' code gives two spaces.
        Assert.Equal("PUB  |MEM  010000001", m_Root.Scalar(m_Session, "SELECT group_concat(PriceGroupCode || ' ' || ContractCustomerCode || ' ' || ClientCode, '|') FROM SOperation WHERE OperationType = 0"))
    End Sub

    <Fact>
    Public Sub TheExtraInformationThatTheClientServerFillsFromTheClientIsTakenFromTheClientOfTheSale()
        ' DAY asks the skier's town, which the client server fills from the client's.
        m_Root.Execute("DB/GData.MDB", "INSERT INTO CashierRight VALUES ('1', 'AA', 'SCRMClientManagement');" &
            "INSERT INTO MoreInfo (CompanyCode, Code, Label, MIType, ProcessType, Visible) VALUES ('1', 'TWN', 'Town', 0, 0, 1);" &
            "INSERT INTO LinkMoreInfo VALUES ('1', 'DAY', 1, 'PUB', 1, '1', 'TWN', 1, 0, NULL, NULL, 0, 99, 0)")
        ' The client's town is filled into TWN by the server.
        m_Root.Execute("DB/GGCLient.MDB", "INSERT INTO Client (CompanyCode, Code, Name, SurName, Town, Valid, NPAI) VALUES ('1', '010000001', 'Jean', 'Dupont', 'Lyon', 1, 0);" &
            "INSERT INTO MoreInfoAutorised VALUES ('1', 'TWN', 6)")
        ' The client is chosen, then the pass asks for the town.
        OnTheSaleScreen(Sub(sale)
                            ' The client window.
                            sale.cmdFidelity.PerformClick()
                            ' The town is taken from the client.
                            Sell(sale, "DAY")
                        End Sub, ChoosingClient("Dupont"))
        ' The client's town.
        Assert.Equal("Lyon", m_Root.Scalar(m_Session, "SELECT Info FROM SSaleMoreInfo WHERE Code = 'TWN'"))
    End Sub

    <Fact>
    Public Sub TheClientOfAnOpenTransactionIsBackWhenTheTillStartsAgainButNotInTheNextTransaction()
        ' The right to open the client window.
        m_Root.Execute("DB/GData.MDB", "INSERT INTO CashierRight VALUES ('1', 'AA', 'SCRMClientManagement')")
        ' One client.
        m_Root.Execute("DB/GGCLient.MDB", "INSERT INTO Client (CompanyCode, Code, Name, SurName, Valid, NPAI) VALUES ('1', '010000001', 'Jean', 'Dupont', 1, 0)")
        ' The first run leaves transaction 1 open with the client.
        OnTheSaleScreen(Sub(sale)
                            sale.cmdFidelity.PerformClick()
                            Sell(sale, "DAY")
                        End Sub, ChoosingClient("Dupont"))
        ' The second run pays it, then starts transaction 2.
        OnTheSaleScreen(Sub(sale)
                            SellAndPay(sale, "DAY")
                            PrintTheQueue(sale)
                            ' Transaction 2 has no client.
                            Sell(sale, "DAY")
                        End Sub)
        ' Both passes of transaction 1 for the client, and none in transaction 2.
        Assert.Equal("1 010000001|1 010000001|2 ", CStr(m_Root.Scalar(m_Session, "SELECT group_concat(TransactionCode || ' ' || ClientCode, '|') FROM SOperation WHERE OperationType = 0")))
    End Sub

    ''' <summary>
    ''' The rental of the till: AA may rent and manage the clients, the client server's card system
    ''' is the rental one (4), Dupont is a client, and the support RENT of the station codes the
    ''' rental badges on printer 1 (a Pistonero CF), whose reader (Onit contactless) is the support RENTR.
    ''' </summary>
    Private Sub RentalData(Optional ByVal cardSystem As String = "4")
        ' SKI costs 10.00 for one day, 18.00 for two and 25.00 for three, at up to 10 units.
        m_Root.Execute("DB/GData.MDB", "INSERT INTO CashierRight VALUES ('1', 'AA', 'SCRMClientManagement'), ('1', 'AA', 'SRental');" &
            "INSERT INTO Support (CompanyCode, Code, Label, Duplicate) VALUES ('1', 'RENT', 'Rental badge', 0), ('1', 'RENTR', 'Rental reader', 0);" &
            "INSERT INTO PrintSupport (LockKey, Support_CompanyCode, Support_Code, SupportType, LocalPrinterCode, PaperSource) VALUES ('STATION1', '1', 'RENT', 3, 1, 5), ('STATION1', '1', 'RENTR', 3, 1, 4);" &
            "INSERT INTO Ticket (CompanyCode, Code, MinUnit, MaxUnit, Label, Unit_Code, TaxCode, PriceMode, Printable) VALUES ('1', 'SKI', 1, 10, 'Skis', 'DAY', 'T1', 0, 0);" &
            "INSERT INTO Price VALUES ('1', 'PUB', '1', 'SKI', 1, 1, '1', 0, 'SEASON', 'ALL', '1', 'EUR', 10, NULL), ('1', 'PUB', '1', 'SKI', 1, 2, '1', 0, 'SEASON', 'ALL', '1', 'EUR', 18, NULL), ('1', 'PUB', '1', 'SKI', 1, 3, '1', 0, 'SEASON', 'ALL', '1', 'EUR', 25, NULL)")
        ' The card system given; the default, 4, is the rental one.
        m_Root.Execute("DB/GGCLient.MDB", "INSERT INTO Config (CompanyCode, CardSystemCode) VALUES ('1', '" & cardSystem & "');" &
            "INSERT INTO Client (CompanyCode, Code, Name, SurName, Address1, Town, Valid, NPAI) VALUES ('1', '010000001', 'Jean', 'Dupont', '1 rue Haute', 'Lyon', 1, 0)")
    End Sub

    ''' <summary>The till of a rental run: started for rental, it codes the badges as it goes (Print AuFilDeLEau), on the badge SN1 in the reader of printer 1.</summary>
    Private Sub ARentalTill()
        ' The rental data.
        RentalData()
        ' The till starts for direct rental.
        m_Command = "directrental"
        ' The station's settings file.
        Dim settings As String = m_Root.Combine("LocalIni", "GUISale.ini")
        ' AuFilDeLEau=1 is put after [Print].
        File.WriteAllText(settings, File.ReadAllText(settings).Replace("[Print]" & vbLf, "[Print]" & vbLf & "AuFilDeLEau=1" & vbLf))
        ' The printer's IN folder.
        Directory.CreateDirectory(m_Root.Combine("DEVICE", "PRINTER1", "IN"))
        ' Badge SN1 in the reader.
        File.WriteAllText(m_Root.Combine("DEVICE", "PRINTER1", "IN", "CARD.TXT"), "SN1")
    End Sub

    ''' <summary>An answer that rents Dupont an article with skis for some days in the rental window, for a guarantee in cash when one is given.</summary>
    Private Shared Function Renting(ByVal article As String, ByVal days As String, Optional ByVal guarantee As String = "") As Action(Of Form)
        Return Sub(window)
                   ' The window's controls.
                   Dim all As List(Of Control) = AllControls(window)
                   ' Indexed by the order AllControls gives.
                   Dim boxes As List(Of TextBox) = all.OfType(Of TextBox)().ToList() ' client, badge, article, ticket, days, guarantee
                   ' The client code.
                   boxes(0).Text = "010000001"
                   ' Find fetches the client.
                   all.OfType(Of Button)().Single(Function(b) b.Text = "&Find").PerformClick()
                   ' The article.
                   boxes(2).Text = article
                   ' The rental ticket.
                   boxes(3).Text = "SKI"
                   ' The number of days.
                   boxes(4).Text = days
                   If guarantee <> "" Then
                       ' The last combo is the guarantee's payment type.
                       Dim types As ComboBox = all.OfType(Of ComboBox)().Last()
                       ' Cash is picked by its exact label.
                       types.SelectedIndex = types.FindStringExact("Cash")
                       ' The guarantee amount.
                       boxes(5).Text = guarantee
                   End If
                   ' Add puts the article on the rental.
                   all.OfType(Of Button)().Single(Function(b) b.Text = "&Add").PerformClick()
                   ' OK confirms.
                   all.OfType(Of Button)().Single(Function(b) b.Text = "OK").PerformClick()
               End Sub
    End Function

    <Fact>
    Public Sub ARentalIsCodedOnANewBadgeSavedAndSoldAtItsEstimate()
        ' The rental till.
        ARentalTill()
        ' The task codes the badge.
        Dim task As Process = StartPrintTask()
        Try
            ' The rental window opens from the client button; the support question is accepted.
            OnTheSaleScreen(Sub(sale) sale.cmdFidelity.PerformClick(), Renting("S170", "2"), Sub(support) support.AcceptButton.PerformClick())
        Finally
            task.Kill()
        End Try
        ' Two days at 18.00, paid (1), state 0.
        Assert.Equal("010000001 SN1 S170 18.0 1 0", CStr(m_Root.Scalar("DB/GGRental.MDB", "SELECT ClientCode || ' ' || BadgeNumber || ' ' || ArticleCode || ' ' || EstimatePrice || ' ' || EstimatePayed || ' ' || State FROM Rental")))
        ' The badge's line is followed by the article's line.
        Assert.StartsWith("SN1" & vbLf & "S170;SKI;", File.ReadAllText(m_Root.Combine("DEVICE", "PRINTER1", "IN", "CARD.TXT")))
        ' The rental sold at 18.00 to the client.
        Assert.Equal("SKI 18.0 010000001", CStr(m_Root.Scalar(m_Session, "SELECT TicketCode || ' ' || Amount || ' ' || ClientCode FROM SOperation WHERE OperationType = 0")))
        ' The badge number is recorded under CTNUM.
        Assert.Equal("SN1", CStr(m_Root.Scalar(m_Session, "SELECT Info FROM SSaleMoreInfo WHERE Code = 'CTNUM'")))
    End Sub

    ''' <summary>
    ''' Dupont's skis S170, rented two days ago for two days (18.00, paid) on the badge SN1, which
    ''' holds them.
    ''' </summary>
    Private Sub SkisOut()
        ' Two days ago.
        Dim start As String = Date.Today.AddDays(-2).ToString("yyyy-MM-dd")
        ' Paid 18.00 for two days, ending yesterday.
        m_Root.Execute("DB/GGRental.MDB", "INSERT INTO Rental (InternalRef, CompanyCode, ClientCode, BadgeNumber, ArticleCode, TicketCode, TicketMinUnit, TicketLabel, PackagePriceGroup, StartDate, EstimateEndDate, EstimatePrice, RealPrice, EstimatePayed, RealPayed, Calculate, State)" &
            " VALUES ('R1', '1', '010000001', 'SN1', 'S170', 'SKI', 1, 'Skis', 'PUB', '" & start & " 09:00:00', '" & Date.Today.AddDays(-1).ToString("yyyy-MM-dd") & " 23:59:59', 18, 0, 1, 0, 0, 0)")
        ' The card holds the badge, then the article's line.
        File.WriteAllText(m_Root.Combine("DEVICE", "PRINTER1", "IN", "CARD.TXT"), "SN1" & vbLf & "S170;SKI;" & start)
    End Sub

    ''' <summary>An answer that reads the badge in the rental window's Return, does a choice on its articles, then OK.</summary>
    Private Shared Function Returning(ByVal choice As Action(Of ListView, List(Of Button))) As Action(Of Form)
        ' The rental window.
        Return Sub(window)
                   ' Its controls.
                   Dim all As List(Of Control) = AllControls(window)
                   ' Its buttons.
                   Dim buttons As List(Of Button) = all.OfType(Of Button)().ToList()
                   ' Return mode.
                   all.OfType(Of RadioButton)().Single(Function(b) b.Text = "Re&turn").Checked = True
                   ' Reads the badge's articles.
                   buttons.Single(Function(b) b.Text = "Read &badge").PerformClick()
                   ' The list of articles, for the choice.
                   choice(all.OfType(Of ListView)().Single(), buttons)
                   ' OK confirms.
                   buttons.Single(Function(b) b.Text = "OK").PerformClick()
               End Sub
    End Function

    <Fact>
    Public Sub ARentalGivenBackIsClosedAndItsDaysBeyondTheEstimateSold()
        ' The rental till.
        ARentalTill()
        ' The skis are out.
        SkisOut()
        ' The task codes the badge.
        Dim task As Process = StartPrintTask()
        Try
            ' A plain return: nothing is chosen.
            OnTheSaleScreen(Sub(sale) sale.cmdFidelity.PerformClick(), Returning(Sub(list, buttons)
                                                                                 End Sub))
        Finally
            task.Kill()
        End Try
        ' Three days at 25.00, of which 18.00 paid.
        Assert.Equal("S170 25.0 1 1", CStr(m_Root.Scalar("DB/GGRental.MDB", "SELECT ArticleCode || ' ' || RealPrice || ' ' || RealPayed || ' ' || State FROM RentalHisto")))
        ' The rental is closed.
        Assert.Equal(0L, m_Root.Scalar("DB/GGRental.MDB", "SELECT COUNT(*) FROM Rental"))
        ' 25.00 - 18.00 = 7.00 for the day beyond the estimate.
        Assert.Equal("SKI 1 7.0 010000001", CStr(m_Root.Scalar(m_Session, "SELECT TicketCode || ' ' || Quantity || ' ' || Amount || ' ' || ClientCode FROM SOperation WHERE OperationType = 0")))
        ' The card holds the badge alone.
        Assert.Equal("SN1", File.ReadAllText(m_Root.Combine("DEVICE", "PRINTER1", "IN", "CARD.TXT")).Trim())
    End Sub

    <Fact>
    Public Sub ARentalExchangedGoesOnWithTheNewArticleAndTheOldOneMovesToTheHistory()
        ' The rental till.
        ARentalTill()
        ' The skis are out.
        SkisOut()
        ' The task codes the badge.
        Dim task As Process = StartPrintTask()
        Try
            ' The article is exchanged.
            OnTheSaleScreen(Sub(sale) sale.cmdFidelity.PerformClick(), Returning(Sub(list, buttons)
                                                                                 ' The skis are selected.
                                                                                 list.Items(0).Selected = True
                                                                                 ' Exchange asks for the new article.
                                                                                 buttons.Single(Function(b) b.Text = "E&xchange...").PerformClick()
                                                                             End Sub),
                            Sub(input)
                                ' The new article.
                                AllControls(input).OfType(Of TextBox)().First().Text = "S180"
                                ' Confirmed.
                                input.AcceptButton.PerformClick()
                            End Sub)
        Finally
            ' Always killed.
            task.Kill()
        End Try
        ' The history keeps the old article and its replacement.
        Assert.Equal("S170 S180", CStr(m_Root.Scalar("DB/GGRental.MDB", "SELECT ArticleCode || ' ' || NewExchangeCode FROM RentalHisto")))
        ' The rental goes on with the new article, still on SN1.
        Assert.Equal("S180 S170 SN1 0", CStr(m_Root.Scalar("DB/GGRental.MDB", "SELECT ArticleCode || ' ' || OldExchangeCode || ' ' || BadgeNumber || ' ' || State FROM Rental")))
        ' The card now carries the new article.
        Assert.StartsWith("SN1" & vbLf & "S180;SKI;", File.ReadAllText(m_Root.Combine("DEVICE", "PRINTER1", "IN", "CARD.TXT")))
        ' The estimate paid covers the exchange: nothing is sold.
        Assert.Equal(0L, m_Root.Scalar(m_Session, "SELECT COUNT(*) FROM SOperation WHERE OperationType = 0"))
    End Sub

    <Fact>
    Public Sub ARentalIsNeitherCodedNorSavedWhenTheTillDoesNotPrintAsItGoes()
        ' The rental till.
        ARentalTill()
        ' Its settings.
        Dim settings As String = m_Root.Combine("LocalIni", "GUISale.ini")
        ' Turned off.
        File.WriteAllText(settings, File.ReadAllText(settings).Replace("AuFilDeLEau=1", "AuFilDeLEau=0"))
        ' No support question is asked.
        OnTheSaleScreen(Sub(sale) sale.cmdFidelity.PerformClick(), Renting("S170", "2"))
        ' No rental is saved.
        Assert.Equal(0L, m_Root.Scalar("DB/GGRental.MDB", "SELECT COUNT(*) FROM Rental"))
        ' Nothing is sold.
        Assert.Equal(0L, m_Root.Scalar(m_Session, "SELECT COUNT(*) FROM SOperation WHERE OperationType = 0"))
        ' The card is unchanged.
        Assert.Equal("SN1", File.ReadAllText(m_Root.Combine("DEVICE", "PRINTER1", "IN", "CARD.TXT")))
    End Sub

    <Fact>
    Public Sub TheTillStartedForRentalKeepsTheClientWindowWhenTheRentalServerDoesNotAnswer()
        ' The rental data.
        RentalData()
        ' A direct rental start.
        m_Command = "directrental"
        ' The rental server stops answering.
        File.Move(m_Root.Combine("DB", "GGRental.MDB"), m_Root.Combine("DB", "GGRental.MDB.away"))
        ' The window that opens.
        Dim opened As String = Nothing
        ' The client button.
        OnTheSaleScreen(Sub(sale) sale.cmdFidelity.PerformClick(), Sub(window)
                                                                      ' Its full type name.
                                                                      opened = window.GetType().FullName
                                                                      ' Closed.
                                                                      window.Close()
                                                                  End Sub)
        ' The client window instead of the rental window.
        Assert.Equal("GWGClient.frmClient", opened)
    End Sub

    <Fact>
    Public Sub TheInvoiceOfARentalTransactionNamesTheClientAndHisGuarantee()
        ' The rental till.
        ARentalTill()
        ' Whether the rental window opened again.
        Dim reopened As Boolean
        ' The task codes the badge.
        Dim task As Process = StartPrintTask()
        Try
            ' A rental with a 50.00 cash guarantee, paid.
            OnTheSaleScreen(Sub(sale)
                                ' The rental window.
                                sale.cmdFidelity.PerformClick()
                                ' Payment.
                                sale.TapeProcess("Payment")
                                ' Closes the transaction.
                                sale.cmdAdd.PerformClick()
                                ' The transaction done, the rental window opens again.
                                Dim limit As Date = Now.AddSeconds(20)
                                ' Waits up to 20 seconds for the rental window to open again.
                                While Not reopened AndAlso Now < limit
                                    Application.DoEvents()
                                End While
                                ' The transaction's header.
                                ChooseRow(sale, 0)
                                ' Invoicing, confirmed with Yes.
                                sale.TapeProcess("Invoicing")
                            End Sub, Renting("S170", "2", "50"), Sub(support) support.AcceptButton.PerformClick(), Sub(window)
                                                                                                                      ' True only if it is the rental window.
                                                                                                                      reopened = window.Text = "Rental"
                                                                                                                      window.Close()
                                                                                                                  End Sub, AnswerYes)
        Finally
            task.Kill()
        End Try
        ' It opened again.
        Assert.True(reopened)
        ' The single invoice.
        Dim invoice As String = File.ReadAllText(Directory.GetFiles(m_Root.Combine("REPORT")).Single())
        ' Names the client.
        Assert.Contains("FClientName: Jean Dupont", invoice)
        ' The guarantee is named with its payment type and amount.
        Assert.Contains("FGComment: " & GGlobal.MMessage.FindMessage(60, 0) & " Cash 50.00 EUR", invoice)
    End Sub

    <Fact>
    Public Sub TheTillStartedForRentalInQueryOrDirectModeOpensTheRentalWindowFromTheClientButton()
        ' The rental data.
        RentalData()
        ' The windows opened.
        Dim opened As New List(Of String)
        ' Both start commands.
        For Each command As String In {"queryrental", "directrental"}
            ' Read by the next run.
            m_Command = command
            ' Each run opens the rental window.
            OnTheSaleScreen(Sub(sale) sale.cmdFidelity.PerformClick(), Sub(window)
                                                                          ' Its title.
                                                                          opened.Add(window.Text)
                                                                          window.Close()
                                                                      End Sub)
        Next
        ' The rental window both times.
        Assert.Equal({"Rental", "Rental"}, opened)
    End Sub

    <Fact>
    Public Sub TheTillStartedForRentalKeepsTheClientWindowWhenTheCardSystemIsNotTheRentalOne()
        ' Card system 1 is not the rental one.
        RentalData("1")
        ' A query rental start.
        m_Command = "queryrental"
        ' The window that opens.
        Dim opened As String = Nothing
        ' The client button.
        OnTheSaleScreen(Sub(sale) sale.cmdFidelity.PerformClick(), Sub(window)
                                                                      ' Its full type name.
                                                                      opened = window.GetType().FullName
                                                                      window.Close()
                                                                  End Sub)
        ' The client window.
        Assert.Equal("GWGClient.frmClient", opened)
    End Sub

    ''' <summary>
    ''' The batch of client cards of the Badges' contract LOY, printed and encoded on the ticket
    ''' support by the card format CARD; the till prints as it sells.
    ''' </summary>
    Private Sub CardBatch()
        ' The badges.
        Badges()
        ' The card's format prints the contract's label and code and the card's end date.
        m_Root.Execute("DB/GData.MDB", "INSERT INTO PrintingFormat VALUES ('1', 'CARD'); INSERT INTO PrintingFormatLine VALUES ('1', 'CARD', 1, '{LoyaltyContractLabel} ({LoyaltyContractCode}) until {LoyaltyCardExpiration}')")
        ' The card system prints on TKT with CARD.
        m_Root.Execute("DB/GGCardSystem.MDB", "UPDATE CardSystem SET ViewSupportCode = 'TKT', PrintingFormatCode = 'CARD'")
        ' The client server uses card system 2.
        m_Root.Execute("DB/GGCLient.MDB", "UPDATE Config SET CardSystemCode = '2'")
        ' Its settings.
        Dim settings As String = m_Root.Combine("LocalIni", "GUISale.ini")
        ' AuFilDeLEau=1 is put after [Print].
        File.WriteAllText(settings, File.ReadAllText(settings).Replace("[Print]" & vbLf, "[Print]" & vbLf & "AuFilDeLEau=1" & vbLf))
    End Sub

    ''' <summary>The batch window answered: two cards for the club's clients under LOY, each with a day pass.</summary>
    Private Shared ReadOnly TwoCards As Action(Of Form) =
        Sub(window)
            ' The batch window's controls.
            Dim all As List(Of Control) = AllControls(window)
            ' Two cards.
            all.OfType(Of NumericUpDown)().Single().Value = 2
            ' The boxes inside the flow panel.
            Dim boxes As List(Of TextBox) = all.OfType(Of TextBox)().Where(Function(box) TypeOf box.Parent Is FlowLayoutPanel).ToList()
            ' The clients' name.
            boxes(0).Text = "Club"
            ' DAY1, the code and usage.
            boxes(1).Text = "DAY1"
            ' The contract.
            all.OfType(Of ComboBox)().First().SelectedItem = "LOY"
            ' OK starts the batch.
            all.OfType(Of Button)().Single(Function(b) b.Text = "OK").PerformClick()
        End Sub

    <Fact>
    Public Sub ABatchOfClientCardsMakesItsClientsSellsTheirTicketsAndRecordsTheCardsEncoded()
        ' The batch setup.
        CardBatch()
        ' The task prints and codes.
        Dim task As Process = StartPrintTask()
        Try
            ' CreateMultiCards opens the batch window.
            OnTheSaleScreen(Sub(sale) sale.TapeProcess("CreateMultiCards"), TwoCards)
        Finally
            task.Kill()
        End Try
        ' Two new clients, numbered in order.
        Assert.Equal("C10000001 Club|C10000002 Club", CStr(m_Root.Scalar("DB/GGCLient.MDB", "SELECT group_concat(Code || ' ' || Name, '|') FROM Client WHERE Code LIKE 'C1%'")))
        ' Each badge has the number the encoder gave its card.
        Assert.Equal("100000001 C10000001 LOY|100000002 C10000002 LOY", CStr(m_Root.Scalar("DB/GGCLient.MDB", "SELECT group_concat(NumBadge || ' ' || Client_Code || ' ' || ContractCode, '|') FROM BadgeHisto WHERE Client_Code LIKE 'C1%'")))
        ' Each pass in MEM at 40.00, with its card's number.
        Assert.Equal("DAY MEM 40.0 C10000001 100000001|DAY MEM 40.0 C10000002 100000002", CStr(m_Root.Scalar(m_Session, "SELECT group_concat(O.TicketCode || ' ' || O.PriceGroupCode || ' ' || O.Amount || ' ' || O.ClientCode || ' ' || I.Info, '|') FROM SOperation O, SSaleMoreInfo I WHERE O.OperationType = 0 AND I.SOperation_InternalRef = O.InternalRef AND I.Code = 'LCARD'")))
        ' The card printed shows the contract's label and the card's end of validity.
        Dim printed As String() = Directory.GetFiles(m_Root.Combine("DEVICE", "PRINTER1", "OUT")).Select(Function(f) File.ReadAllText(f)).ToArray()
        ' Two cards printed.
        Assert.Equal(2, printed.Length)
        ' The end date is formatted from the configuration.
        Assert.All(printed, Sub(card) Assert.Contains("Members (LOY) until " & New GBasic.GBDate With {.Value = New GData.GDGlobal().GD.GDConfig.EndDate.Value.Date}.DateFormatString(), card))
    End Sub

    <Fact>
    Public Sub ABatchOfClientCardsSaysHowManyCardsWereNotEditedWhenThePrinterIsOff()
        ' The batch setup.
        CardBatch()
        ' The ticket printer is not on at this station: the print task reports it off.
        m_Root.Execute("DB/GDevice.MDB", "UPDATE Printer SET IsLocal = 0 WHERE LocalPrinterCode = 1")
        ' The summary noted.
        Dim messages As New List(Of String)
        ' The answers taken.
        Dim boxes As Integer
        ' The task reports the printer off.
        Dim task As Process = StartPrintTask()
        Try
            ' The cashier cancels the card that does not print, with no reason typed.
            boxes = OnTheSaleScreen(Sub(sale) sale.TapeProcess("CreateMultiCards"), TwoCards, Sub(box) box.Controls.OfType(Of Button)().Single(Function(b) b.Text = "Cancel").PerformClick(), Sub(box) box.AcceptButton.PerformClick(), Noting(messages))
        Finally
            task.Kill()
        End Try
        ' The batch stops at the first card: none is recorded.
        Assert.Equal(4, boxes)
        ' The edited and not-edited counts, joined by a line break: 0/2 and 2/2.
        Assert.Equal({GGlobal.MMessage.FindMessage(73, 0) & " :0/2" & vbCrLf & GGlobal.MMessage.FindMessage(73, 1) & " :2/2"}, messages)
        ' No badge is recorded.
        Assert.Equal(0L, m_Root.Scalar("DB/GGCLient.MDB", "SELECT COUNT(*) FROM BadgeHisto WHERE Client_Code LIKE 'C1%'"))
    End Sub

    <Fact>
    Public Sub AdjustmentCreatesAnEmptySessionMovesItsDateAndOpensIt()
        ' Starts in adjustment mode.
        Assert.True(StartTill(EUISaleMode.EUISMadj))
        ' The adjustment sign-in.
        Dim login As New frmConnectAdj()
        ' Only the user code is typed.
        TestRoot.Answering(Sub() Assert.Equal(DialogResult.OK, login.ShowDialog()),
                           Sub(f)
                               ' The user code.
                               login.mskUserCode.Text = "AA"
                               ' Confirmed.
                               login.cmdOK.PerformClick()
                           End Sub)

        ' Create empty: a stopped session of the day, through the sign-in of frmConnect.
        Dim adjustment As New frmAdjustment()
        ' Create empty asks for the sign-in through frmConnect.
        TestRoot.Answering(Sub() Assert.Equal(DialogResult.OK, adjustment.ShowDialog()),
                           Sub(f) adjustment.cmdCreateEmpty.PerformClick(),
                           Sub(f)
                               ' The connection form.
                               Dim form As frmConnect = DirectCast(f, frmConnect)
                               ' The point of sale.
                               form.GComboCashDeskModel.BoundText = "PV"
                               ' The user code.
                               form.mskUserCode.Text = "AA"
                               ' Confirmed.
                               form.cmdOK.PerformClick()
                           End Sub)
        ' Filed under today's folder, as the first session of the shift.
        Dim session As String = m_Root.Combine("DB", "1", m_Today, "1-AA-PV-C1-1.mdb")
        ' Created.
        Assert.True(File.Exists(session))
        ' Unlocked so the file can be moved.
        UpgradeSupport.GSL.UnLockDatabase()
        ' Freed.
        GGlobal.UI.CashDesk.Disconnect(1)

        ' Change date: the session moves to the day typed in.
        Dim newDay As Date = Date.Today.AddDays(-1)
        ' A new window.
        adjustment = New frmAdjustment()
        ' Change date, then the new date, a message closed, then cancel.
        TestRoot.Answering(Sub() adjustment.ShowDialog(),
                           Sub(f)
                               ' Chooses the session.
                               ClickOn(adjustment.List)
                               ' Change.
                               adjustment.cmdChange.PerformClick()
                           End Sub,
                           Sub(f)
                               ' The date window.
                               Dim form As frmNewAccountingDate = DirectCast(f, frmNewAccountingDate)
                               ' The new day.
                               form.mskAccountingDate.Text = newDay.ToShortDateString()
                               ' Confirmed.
                               form.cmdOk.PerformClick()
                           End Sub,
                           CloseBox,
                           Sub(f) adjustment.cmdCancel.PerformClick())
        ' The session is moved to the folder of the new day.
        Dim moved As String = m_Root.Combine("DB", "1", newDay.ToString("yyyyMMdd"), "1-AA-PV-C1-1.mdb")
        ' Moved.
        Assert.True(File.Exists(moved))
        ' No longer in today's folder.
        Assert.False(File.Exists(session))

        ' OK on the session of the chosen day opens it for the sale screen.
        adjustment = New frmAdjustment()
        ' OK opens it.
        TestRoot.Answering(Sub() Assert.Equal(DialogResult.OK, adjustment.ShowDialog()),
                           Sub(f)
                               ' The calendar is set to the new day, so the list shows its
                               ' session.
                               adjustment.fpCalendar1.CurrentDate = newDay
                               ' Chooses the session.
                               ClickOn(adjustment.List)
                               ' OK.
                               adjustment.cmdOK.PerformClick()
                           End Sub)
        ' The session opened is the one of the new day.
        Assert.Equal(newDay, UpgradeSupport.GSL.SCashState.AccountingDate.Value.Date)
        ' Unlocked.
        UpgradeSupport.GSL.UnLockDatabase()
        ' Freed.
        GGlobal.UI.CashDesk.Disconnect(1)
    End Sub
End Class
