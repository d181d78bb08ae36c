Imports GBasic
Imports GAdmin

''' <summary>
''' The admin component's database windows, opened as its host opens them (GADM.Show*): the
''' settings of a component's database, the creation of a SQL Server database, the copy of an
''' Access database into one and the file encryption tool. A SQL Server is a folder of SQLSERVER.
''' </summary>
Partial Public Class GAdminTests

    ''' <summary>The host's part for these windows: the component started and its cashier (AA) read.</summary>
    Private Function StartWithCashier() As Boolean
        ' FindCashier fills GADM.Cashier with cashier AA, and AndAlso skips it when Start fails;
        ' the delete test makes AA an admin before calling this.
        Return Start() AndAlso New GData.GDGlobal().GD.FindCashier(m_Company, New GBString("AA"), GADM.Cashier)
    End Function

    ''' <summary>A SQL Server and, when named, a database on it made from the component's script.</summary>
    Private Sub Server(ByVal name As String, Optional ByVal database As String = "")
        Directory.CreateDirectory(m_Root.Combine("SQLSERVER", name))
        ' A named database is a file <database>.MDB in the server's folder, built by running the
        ' GAccount.jpa script text, so every database made here has the accounting tables,
        ' GGCLient included.
        If database <> "" Then m_Root.Execute("SQLSERVER/" & name & "/" & database & ".MDB", File.ReadAllText(m_Root.Combine("Script", "GAccount.jpa")))
    End Sub

    ''' <summary>A DSN kept for a database on a SQL Server.</summary>
    Private Shared Function OnServer(ByVal dsn As String, ByVal server As String, ByVal database As String) As GDsn
        Dim kept As New GDsn()
        kept.InitSQLServer(dsn, server, database)
        ' AddNew stores the DSN and must succeed; the callers below do not use the returned
        ' object.
        Assert.True(kept.AddNew())
        Return kept
    End Function

    ''' <summary>The DSN kept under the name for that engine, Nothing when there is none.</summary>
    Private Shared Function Kept(ByVal dsn As String, ByVal type As GBasic.GDeclaration.EDBDriverType) As GDsn
        Dim found As New GDsn()
        ' Find fills found and returns True only when a DSN of that name and engine is kept.
        Return If(found.Find(dsn, type), found, Nothing)
    End Function

    ''' <summary>
    ''' Runs a job whose windows take the steps in turn, and returns the texts of the message boxes
    ''' among them. The windows left once the steps are taken are closed: a job that shows more
    ''' fails instead of waiting.
    ''' </summary>
    Private Shared Function Driving(ByVal job As Action, ByVal ParamArray steps() As Action(Of Form)) As List(Of String)
        Dim shown As New List(Of String)
        Dim failed As Exception = Nothing
        ' Five closing steps are appended after the given ones, and every step, closing ones too,
        ' is wrapped the same way before going to TestRoot.Answering.
        Dim all As IEnumerable(Of Action(Of Form)) = steps.Concat(Enumerable.Repeat(Of Action(Of Form))(Sub(window) window.Close(), 5))
        TestRoot.Answering(job, all.Select(Function([step]) CType(Sub(window As Form)
                                                                      ' A window counts as a message box when its type has
                                                                      ' a private msgbox_text field; its text is taken
                                                                      ' before the step runs, so a step that closes the
                                                                      ' box still gets it recorded.
                                                                      If window.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance) IsNot Nothing Then shown.Add(GUISaleTests.MessageBoxText(window))
                                                                      Try
                                                                          [step](window)
                                                                      Catch ex As Exception
                                                                          ' A step that does not fit its window closes it.
                                                                          If failed Is Nothing Then failed = ex
                                                                          ' Only the first failure is kept; closing the window
                                                                          ' lets the job go on to its end.
                                                                          window.Close()
                                                                      End Try
                                                                  End Sub, Action(Of Form))).ToArray())
        ' The failure is thrown only after the job has returned, with the step's exception as the
        ' inner one.
        If failed IsNot Nothing Then Throw New InvalidOperationException("A window did not take its step", failed)
        Return shown
    End Function

    ''' <summary>
    ''' A step that closes whatever window it gets, for boxes and windows a test does not act on.
    ''' </summary>
    Private Shared ReadOnly Closing As Action(Of Form) = Sub(window) window.Close()

    ''' <summary>A step that types the server (and the database and script, when given) into the creation window and creates.</summary>
    Private Shared Function Creating(ByVal server As String, Optional ByVal database As String = Nothing, Optional ByVal script As String = Nothing) As Action(Of Form)
        Return Sub(window)
                   Dim create As frmDBCreate = CType(window, frmDBCreate)
                   create.cmbDBSQLServerName.Text = server
                   If database IsNot Nothing Then create.txtDatabaseName.Text = database
                   ' GetScriptPath turns the script's file name into the path typed into the
                   ' window; the server is typed into the combo's text rather than chosen from its
                   ' list.
                   If script IsNot Nothing Then create.txtScriptPath.Text = GSQLServer.GetScriptPath(script)
                   create.cmdCreate.PerformClick()
               End Sub
    End Function

    ''' <summary>The settings window of a component's database, in creation mode unless asked.</summary>
    Private Sub ShowDBConfig(ByVal component As IDatabaseConfigurator, Optional ByVal mode As GAdmin.GDeclaration.EDBCreateMode = GAdmin.GDeclaration.EDBCreateMode.EDBCCreate, Optional ByVal backup As GBString = Nothing)
        ' When given, the backup GBString goes to the window, which writes its backup folder into
        ' it, as the transfer test reads back; otherwise a new empty one is passed.
        GADM.ShowDBConfig(GData.GDeclaration.EDatabaseDescriptor.TransactionAccount, m_Company, component, mode, True, "Test", If(backup, New GBString()))
    End Sub

    ''' <summary>The accounting engine, opened for company 1.</summary>
    Private Function Accounting() As GAccount.GGAccount
        Assert.True(GADM.InitGA(m_Company))
        ' The engine comes from a new GAGlobal after InitGA; the SQL Server test reads its
        ' BaseType after the window has moved it.
        Return New GAccount.GAGlobal().GA
    End Function

    <Fact>
    Public Sub DBCreateMakesTheDatabaseFromItsScriptAndTakesOneThatIsThere()
        Assert.True(StartWithCashier())
        Server("LOCAL")
        ' The creation shows only Done. and leaves the script's CashState table empty.
        Assert.Equal({"Done."}, Driving(AddressOf GADM.ShowDBCreate, Creating("LOCAL", "GAccount1", "GAccount.jpa")))
        Assert.Equal(0L, m_Root.Scalar("SQLSERVER/LOCAL/GAccount1.MDB", "SELECT COUNT(*) FROM CashState"))
        ' A second creation of the same name warns that the database exists, then takes it and
        ' still reports Done.
        Assert.Equal({"The database exists already.", "Done."}, Driving(AddressOf GADM.ShowDBCreate, Creating("LOCAL", "GAccount1", "GAccount.jpa")))
    End Sub

    <Fact>
    Public Sub DBCreateWantsAServerAndADatabaseAndSaysWhenTheServerDoesNotAnswer()
        Assert.True(StartWithCashier())
        Dim enabled As Boolean = True
        ' The first step only reads whether Create is enabled on the fresh window; the second
        ' types server NOWHERE, which has no folder, and the database name into that same window.
        Dim shown As List(Of String) = Driving(AddressOf GADM.ShowDBCreate,
                                               Sub(window) enabled = CType(window, frmDBCreate).cmdCreate.Enabled,
                                               Creating("NOWHERE", "GAccount1"))
        Assert.False(enabled) ' no server, no database
        Assert.Single(shown)
        Assert.StartsWith("Cannot connect to the server", shown(0))
        ' No folder is made for a server that does not answer.
        Assert.False(Directory.Exists(m_Root.Combine("SQLSERVER", "NOWHERE")))
    End Sub

    <Fact>
    Public Sub DBConfigMovesTheAccessDatabaseAndKeepsAFileThatWasThere()
        Assert.True(StartWithCashier())
        ' The private method is looked up by name on the window's type and given the folder; if it
        ' is missing, Invoke on Nothing throws and Driving reports the step as failed.
        Dim moving As Func(Of String, Action(Of Form)) = Function(folder) Sub(window) window.GetType().GetMethod("ChangeAccessLocation", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(window, {folder}) ' as the folder browser gives it
        Dim first As String = m_Root.Combine("Accounts")
        ' The single question, answered Yes, moves GAccount.MDB from DB to Accounts, and the kept
        ' Access DSN then names the new file.
        Assert.Equal({"Move the database to the new folder?"}, Driving(Sub() ShowDBConfig(Accounting()), moving(first), GUISaleTests.AnswerYes))
        Assert.True(File.Exists(Path.Combine(first, "GAccount.MDB")))
        Assert.False(File.Exists(m_Root.Combine("DB", "GAccount.MDB")))
        Assert.Equal(Path.Combine(first, "GAccount.MDB"), Kept("GAccount", GBasic.GDeclaration.EDBDriverType.EDBAccess).AccessDBQ.Replace("\", "/"))
        ' A file of that name in the new folder: No keeps it as a copy, Cancel leaves all as it is
        Dim second As String = m_Root.Combine("Other")
        Directory.CreateDirectory(second)
        File.WriteAllText(Path.Combine(second, "GAccount.MDB"), "")
        ' The steps run: move to Other, Cancel on the clash box, move again, No on the clash box,
        ' then Yes on the move question, so the clash text is shown twice before the question.
        Dim shown As List(Of String) = Driving(Sub() ShowDBConfig(Accounting()), moving(second), Sub(box) box.Controls.OfType(Of Button)().Single(Function(b) b.Text = "Cancel").PerformClick(),
                                               moving(second), GUISaleTests.AnswerNo, GUISaleTests.AnswerYes)
        Assert.Equal("The new folder already holds the file 'GAccount.MDB'." & vbCrLf & "Yes: the database becomes that file." & vbCrLf & vbCrLf & "No: that file is kept as a copy (.SAV) and the database moves there.", shown(0))
        Assert.Equal({shown(0), shown(0), "Move the database to the new folder?"}, shown)
        ' After No, the file already in Other is kept as exactly one GAccount.MDB.*.SAV, and the
        ' database takes its name there and leaves Accounts.
        Assert.Single(Directory.GetFiles(second, "GAccount.MDB.*.SAV"))
        Assert.True(File.Exists(Path.Combine(second, "GAccount.MDB")))
        Assert.False(File.Exists(Path.Combine(first, "GAccount.MDB")))
    End Sub

    <Fact>
    Public Sub DBConfigPutsTheAccountingOnTheSQLServerItCreatesItOn()
        Assert.True(StartWithCashier())
        Server("LOCAL")
        Dim account As GAccount.GGAccount = Accounting()
        ' Choosing the second engine in cmbDBType leads to the creation window, where only LOCAL
        ' is typed; the window names the database itself, GAccount1 as the kept DSN shows.
        Assert.Equal({"Done."}, Driving(Sub() ShowDBConfig(account), Sub(window) CType(window, frmDBConfig).cmbDBType.SelectedIndex = 1, Creating("LOCAL")))
        Dim dsn As GDsn = Kept("GAccount", GBasic.GDeclaration.EDBDriverType.EDBSQLServer)
        Assert.Equal("LOCAL GAccount1", dsn.SQLServer & " " & dsn.SQLDatabase)
        Assert.Equal(GBasic.GDeclaration.EDBDriverType.EDBSQLServer, account.BaseType)
        Assert.Equal(0L, m_Root.Scalar("SQLSERVER/LOCAL/GAccount1.MDB", "SELECT COUNT(*) FROM CashState"))
        Dim ini As String = File.ReadAllText(m_Root.Combine("INI", "GAccount.ini"))
        ' The accounting's INI is rewritten for the new engine, with its driver type and server.
        Assert.Contains("DriverType=SQL", ini)
        Assert.Contains("Server=LOCAL", ini)
    End Sub

    <Fact>
    Public Sub DBConfigMovesTheDatabaseToAnotherServerWhereItIsOrIsMade()
        Assert.True(StartWithCashier())
        Server("LOCAL", "GAccount1")
        Server("OTHER")
        Server("THIRD")
        ' The kept DSN points the accounting at GAccount1 on LOCAL before the window opens.
        OnServer("GAccount", "LOCAL", "GAccount1")
        Dim location As String = Nothing
        ' Asking only: the database must be on the server
        Dim shown As List(Of String) = Driving(Sub() ShowDBConfig(Accounting(), GAdmin.GDeclaration.EDBCreateMode.EDBCAskParam), Sub(window) CType(window, frmDBConfig).cmdDBLocation.PerformClick(), Creating("THIRD"))
        Assert.Single(shown)
        Assert.StartsWith("The database does not exist.", shown(0))
        Assert.Equal("LOCAL", Kept("GAccount", GBasic.GDeclaration.EDBDriverType.EDBSQLServer).SQLServer)
        ' In creation mode the database is made on OTHER and the DSN moves there; once the Done
        ' box is closed, the last step reads the location the config window now shows.
        Assert.Equal({"Done."}, Driving(Sub() ShowDBConfig(Accounting()), Sub(window) CType(window, frmDBConfig).cmdDBLocation.PerformClick(), Creating("OTHER"),
                                        Closing, Sub(window) location = CType(window, frmDBConfig).txtDBLocation.Text))
        ' The location text is the server and, after five spaces, the database in brackets.
        Assert.Equal("OTHER     (GAccount1)", location)
        Assert.Equal("OTHER", Kept("GAccount", GBasic.GDeclaration.EDBDriverType.EDBSQLServer).SQLServer)
        Assert.Equal(0L, m_Root.Scalar("SQLSERVER/OTHER/GAccount1.MDB", "SELECT COUNT(*) FROM CashState"))
    End Sub

    <Fact>
    Public Sub DBConfigDeletesTheServerDatabaseOnceThePasswordIsTypedAgain()
        ' GBasic.ini gives the database user and the password that the typed one is checked
        ' against.
        File.WriteAllText(m_Root.Combine("INI", "GBasic.ini"), "[Database]" & vbCrLf & "UserName=sa" & vbCrLf & "Password=secret" & vbCrLf)
        ' AA is made an admin before StartWithCashier reads it.
        m_Root.Execute("DB/GData.MDB", "UPDATE Cashier SET IsAdmin = 1 WHERE Code = 'AA'")
        Assert.True(StartWithCashier())
        Server("LOCAL", "GAccount1")
        OnServer("GAccount", "LOCAL", "GAccount1")
        Dim deleting As Action(Of Form) = Sub(window) CType(window, frmDBConfig).cmdDelete.PerformClick()
        Dim typing As Func(Of String, Action(Of Form)) = Function(password) Sub(window)
                                                                                ' The password box is the last TextBox in the
                                                                                ' window's single FlowLayoutPanel, and the window's
                                                                                ' AcceptButton confirms it.
                                                                                window.Controls.OfType(Of FlowLayoutPanel)().Single().Controls.OfType(Of TextBox)().Last().Text = password
                                                                                window.AcceptButton.PerformClick()
                                                                            End Sub
        ' A wrong password is refused without a box of its own: only the question is shown and the
        ' database file stays.
        Dim shown As List(Of String) = Driving(Sub() ShowDBConfig(Accounting()), deleting, GUISaleTests.AnswerYes, typing("wrong"))
        Assert.Equal({"Do you want to delete the chosen item?"}, shown)
        Assert.True(File.Exists(m_Root.Combine("SQLSERVER", "LOCAL", "GAccount1.MDB")))
        shown = Driving(Sub() ShowDBConfig(Accounting()), deleting, GUISaleTests.AnswerYes, typing("secret"))
        Assert.Equal({"Do you want to delete the chosen item?", "The database was deleted."}, shown)
        Assert.False(File.Exists(m_Root.Combine("SQLSERVER", "LOCAL", "GAccount1.MDB")))
    End Sub

    ''' <summary>The client database (an outside component's, with the clients' photos) on the SQL Server LOCAL.</summary>
    Private Function ClientsOnTheServer() As IDatabaseConfigurator
        Server("LOCAL", "GGCLient")
        OnServer("GGCLient", "LOCAL", "GGCLient")
        ' The client database is made from the accounting script, like every database Server
        ' makes.
        Return New GDsnDatabaseConfigurator("GGCLient", True)
    End Function

    <Fact>
    Public Sub DBConfigMovesThePhotosOfTheClients()
        Assert.True(StartWithCashier())
        Dim photos As String = m_Root.Combine("Photo", "Client")
        Directory.CreateDirectory(photos)
        File.WriteAllText(Path.Combine(photos, "AA.jpg"), "")
        Dim target As String = m_Root.Combine("Photos")
        Dim component As IDatabaseConfigurator = ClientsOnTheServer()
        Dim visible As Boolean
        Dim shown As List(Of String) = Driving(Sub() ShowDBConfig(component), Sub(window)
                                                                                   ' The photo folder frame is read before the move, to
                                                                                   ' check the window shows it for this component; the
                                                                                   ' private ChangePhotoPath then takes the new folder.
                                                                                   visible = CType(window, frmDBConfig).fraDBPotoPath.Visible
                                                                                   window.GetType().GetMethod("ChangePhotoPath", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(window, {target}) ' as the folder browser gives it
                                                                               End Sub, GUISaleTests.AnswerYes)
        Assert.True(visible)
        Assert.Equal({"Move the photos of the clients to the new folder?"}, shown)
        Assert.True(File.Exists(Path.Combine(target, "AA.jpg")))
        Assert.False(Directory.Exists(photos))
        ' The old photo folder is removed once its file is moved, and the client component's INI
        ' keeps the new folder as Path.
        Assert.Contains("Path=" & target, File.ReadAllText(m_Root.Combine("INI", "GGCLient.ini")))
    End Sub

    <Fact>
    Public Sub DBConfigOpensTheTransferOfAnOutsideComponentsDatabaseAndTakesItsBackupFolder()
        Assert.True(StartWithCashier())
        Dim component As IDatabaseConfigurator = ClientsOnTheServer()
        Dim backup As New GBString()
        Dim transfer As frmDBTransfert = Nothing
        ' The backup folder is typed before cmdTransfert; the next step only keeps the transfer
        ' window, which Driving's closing steps then close.
        Driving(Sub() ShowDBConfig(component, backup:=backup), Sub(window)
                                                                   Dim config As frmDBConfig = CType(window, frmDBConfig)
                                                                   config.txtBackupLocation.Text = "/backups"
                                                                   config.cmdTransfert.PerformClick()
                                                               End Sub, Sub(window) transfer = CType(window, frmDBTransfert))
        ' The transfer window comes filled from the component's DSN: the GGCLient.G7 script,
        ' server LOCAL and database GGCLient.
        Assert.Equal(GSQLServer.GetScriptPath("GGCLient.G7") & " LOCAL GGCLient", transfer.txtScriptPath.Text & " " & transfer.cmbDBSQLServerName.Text & " " & transfer.txtDatabaseName.Text)
        Assert.Equal("", transfer.txtDBAccessPath.Text) ' to be chosen: the component's database is on the server
        Assert.True(transfer.cmdDBAccessPath.Enabled)
        ' The folder typed into the config window ends up in the GBString given to ShowDBConfig.
        Assert.Equal("/backups", backup.Value)
    End Sub

    ''' <summary>A step that fills the copy window (script GAccount.G7, the accounting's Access file, server LOCAL) and copies.</summary>
    Private Function Transferring(ByVal database As String, Optional ByVal empty As Boolean = False) As Action(Of Form)
        Return Sub(window)
                   Dim transfer As frmDBTransfert = CType(window, frmDBTransfert)
                   transfer.txtScriptPath.Text = GSQLServer.GetScriptPath("GAccount.G7")
                   transfer.txtDBAccessPath.Text = m_Root.Combine("DB", "GAccount.MDB")
                   transfer.cmbDBSQLServerName.Text = "LOCAL"
                   transfer.txtDatabaseName.Text = database
                   ' When empty is True, ChkDelete has the target tables emptied before the copy,
                   ' which is why the OLD row is gone in the copy test.
                   transfer.ChkDelete.Checked = empty
                   transfer.cmdTransfert.PerformClick()
               End Sub
    End Function

    <Fact>
    Public Sub DBTransfertCopiesTheTablesOfTheScriptIntoTheServerDatabase()
        m_Root.Execute("DB/GAccount.MDB", "INSERT INTO CashState (CompanyCode, InternalRef, AccountingDate, PositionNumber, Status) VALUES ('1', 'R1', '2025-12-01 00:00:00', 1, 8), ('1', 'R2', '2025-12-02 10:30:00', 2, 8);" &
                       "INSERT INTO SaleOperation (CompanyCode, TicketCode, Amount) VALUES ('1', 'T1', 12.5)")
        Assert.True(StartWithCashier())
        Server("LOCAL", "GAccount1")
        ' An OLD row in the target shows whether the copy empties the table first.
        m_Root.Execute("SQLSERVER/LOCAL/GAccount1.MDB", "INSERT INTO CashState (InternalRef) VALUES ('OLD')")
        Assert.Equal({"Done."}, Driving(AddressOf GADM.ShowDBTransfert, Transferring("GAccount1", True)))
        ' Only R1 and R2 remain, each with its time of day kept, and the decimal amount comes
        ' through as 12.5.
        Assert.Equal("R1 2025-12-01 00:00:00|R2 2025-12-02 10:30:00", m_Root.Scalar("SQLSERVER/LOCAL/GAccount1.MDB", "SELECT group_concat(InternalRef || ' ' || AccountingDate, '|') FROM CashState"))
        Assert.Equal(12.5, m_Root.Scalar("SQLSERVER/LOCAL/GAccount1.MDB", "SELECT Amount FROM SaleOperation WHERE TicketCode = 'T1'"))
        Assert.Null(Kept("_TMP", GBasic.GDeclaration.EDBDriverType.EDBSQLServer)) ' gone with the window
    End Sub

    <Fact>
    Public Sub DBTransfertStopsAtADatabaseNotThereOrATableOfOtherFields()
        Assert.True(StartWithCashier())
        Server("LOCAL")
        ' GAccount1 gets a CashState table of one field, unlike the script's, and GAccount2 is not
        ' made at all.
        m_Root.Execute("SQLSERVER/LOCAL/GAccount1.MDB", "CREATE TABLE CashState (CompanyCode TEXT)")
        ' The first copy names the missing GAccount2; its box is closed, then the copy is tried on
        ' GAccount1, whose table has fewer fields.
        Dim shown As List(Of String) = Driving(AddressOf GADM.ShowDBTransfert, Transferring("GAccount2"), Closing, Transferring("GAccount1"))
        Assert.Equal(2, shown.Count)
        Assert.StartsWith("The database does not exist.", shown(0))
        Assert.StartsWith("The tables have not the same number of fields.", shown(1))
    End Sub

    <Fact>
    Public Sub EncryptionShowsAFileAndSavesItUnderAnotherNameButCodesNone()
        Assert.True(Start())
        Dim script As String = m_Root.Combine("Script", "GAccount.jpa")
        Dim copy As String = m_Root.Combine("Copy.jpa")
        Dim tool As frmEncryption = Nothing
        ' The steps: Search opens the file window, the script is chosen with Open, it is loaded
        ' and coded, the box this gives is closed, decoding gives a box too, and Save As writes
        ' the copy.
        Dim shown As List(Of String) = Driving(AddressOf GADM.ShowToolsEncryption, Sub(window)
                                                                                       tool = CType(window, frmEncryption)
                                                                                       tool.cmdSearch.PerformClick()
                                                                                   End Sub, Choosing(script, "Open"),
                                               Sub(window)
                                                   tool.cmdLoadFile.PerformClick()
                                                   tool.cmdEncrypt.PerformClick()
                                               End Sub, Closing,
                                               Sub(window) tool.cmdDecrypt.PerformClick(), Closing,
                                               Sub(window) tool.cmdSaveAs.PerformClick(), Choosing(copy, "Save"))
        ' The text box shows the file with its line ends turned to CR LF, while the saved copy
        ' reads back equal to the script.
        Assert.Equal(File.ReadAllText(script).Replace(vbLf, vbCrLf), tool.txtFile.Text)
        ' Coding and decoding each give the same box naming the script, and Distinct folds them
        ' into one.
        Assert.Equal({"The coding of this file is not available" & vbCrLf & script}, shown.Distinct()) ' a box still closing may be counted twice
        Assert.Equal(File.ReadAllText(script), File.ReadAllText(copy))
    End Sub

    ''' <summary>A step that types a file's path into a file window and clicks its button.</summary>
    Private Shared Function Choosing(ByVal file As String, ByVal button As String) As Action(Of Form)
        Return Sub(window)
                   Dim all As List(Of Control) = GUISaleTests.AllControls(window)
                   ' The file name box is the one plain ComboBox, not a subclass of it, with the
                   ' DropDown style; Single throws when there is none or more than one, which
                   ' Driving records as a failed step.
                   all.OfType(Of ComboBox)().Single(Function(box) box.GetType() Is GetType(ComboBox) AndAlso box.DropDownStyle = ComboBoxStyle.DropDown).Text = file ' the file name
                   all.OfType(Of Button)().Single(Function(b) b.Text = button).PerformClick()
               End Sub
    End Function
End Class
