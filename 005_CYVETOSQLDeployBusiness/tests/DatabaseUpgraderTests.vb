''' <summary>
''' The upgrade engine's jobs against the SQL Server stand-in: a folder of scripts that creates
''' the database UpgraderTestDB, a table and a view.
''' </summary>
<TestFixture()> _
Public Class DatabaseUpgraderTests

    ''' <summary>
    ''' Windows authentication to master. Pooling is off so that no pooled connection holds
    ''' UpgraderTestDB open when DropDatabase runs. Scalar swaps "master" for "UpgraderTestDB" to
    ''' reach the test database.
    ''' </summary>
    Private Const Master As String = "Data Source=(local);Initial Catalog=master;Integrated Security=SSPI;Pooling=False;"
    Private mFolder As String
    Private mFinished As SQLFileFinishedEventArgs
    Private mError As UpgradeDatabaseErrorArgs

    <SetUp()> _
    Public Sub SetUp()
        mFolder = Path.Combine(Path.GetTempPath(), "UpgraderTestScripts")
        ' Re-creating the folder for each test removes ver0004 and ver0005, which some tests
        ' write.
        If Directory.Exists(mFolder) Then Directory.Delete(mFolder, True)
        Directory.CreateDirectory(mFolder)
        WriteScript("ver0001.sql", "CREATE DATABASE [UpgraderTestDB]" & vbCrLf & "GO")
        ' A lowercase "go", an empty step between two GO lines and a last step with no GO after
        ' it. Together they check that SQLFile yields exactly two steps.
        WriteScript("ver0002.sql", "CREATE TABLE [Items] ([Id] int NOT NULL, [Name] nvarchar(50) NULL)" & vbCrLf & "go" & vbCrLf & vbCrLf & "GO" & vbCrLf & "INSERT INTO [Items] ([Id], [Name]) VALUES (1, 'one')")
        WriteScript("ver0003.sql", "CREATE VIEW [ItemNames] AS SELECT [Name] FROM [Items]" & vbCrLf & "GO")
        ' Dropping before each test as well as after means a run that stopped part way does not
        ' leave the database behind for the next test.
        DropDatabase()
        mFinished = Nothing
        mError = Nothing
    End Sub

    <TearDown()> _
    Public Sub TearDown()
        DropDatabase()
    End Sub

    Private Sub WriteScript(ByVal name As String, ByVal text As String)
        File.WriteAllText(Path.Combine(mFolder, name), text)
    End Sub

    Private Sub DropDatabase()
        Using cn As New SqlConnection(Master)
            cn.Open()
            ' The existence check keeps the drop from failing when the database is absent.
            Call New SqlCommand("IF EXISTS (SELECT name FROM sysdatabases WHERE name = 'UpgraderTestDB') DROP DATABASE [UpgraderTestDB]", cn).ExecuteNonQuery()
        End Using
    End Sub

    Private Function Scalar(ByVal sql As String, Optional ByVal connection As String = Nothing) As Object
        ' By default this connects to UpgraderTestDB, so the database must exist; the reconcile
        ' test passes Master to query sysdatabases.
        Using cn As New SqlConnection(If(connection, Master.Replace("master", "UpgraderTestDB")))
            cn.Open()
            Return New SqlCommand(sql, cn).ExecuteScalar()
        End Using
    End Function

    Private Function NewUpgrader() As DatabaseUpgrader
        Dim upgrader As New DatabaseUpgrader
        ' The handlers keep the latest event arguments in fields for the asserts after
        ' UpgradeDatabase returns; SetUp resets both to Nothing.
        AddHandler upgrader.SQLFileProcessFinished, Sub(sender, e) mFinished = e
        AddHandler upgrader.UpgradeDatabaseError, Sub(sender, e) mError = e
        Return upgrader
    End Function

    Private Function FolderSettings(ByVal connection As String) As Settings
        Dim settings As New Settings
        settings.Connection = connection
        settings.FolderPath = mFolder
        Return settings
    End Function

    ' Runs the enabled files of the folder as a new database, as the wizard does.
    Private Function CreateDatabase() As SQLFileFinder
        ' Uses master because the database does not exist yet. FillAdvanced returns early when no
        ' _zsDataVersion table is found, so every file stays enabled.
        Dim settings As Settings = FolderSettings(Master)
        settings.IsNewDatabase = True
        Dim finder As New SQLFileFinder
        finder.FillAdvanced(settings)
        NewUpgrader().UpgradeDatabase(finder.EnabledFiles(), settings)
        Return finder
    End Function

    <Test()> _
    Public Sub ScriptSplitsAtGoLines()
        Dim script As New SQLFile(New FileInfo(Path.Combine(mFolder, "ver0002.sql")))
        ' Trace: the lines give "CREATE TABLE…", then a step holding only an empty line, which is
        ' dropped, then "INSERT…", which is 2 steps.
        Assert.AreEqual(2, script.SQLFileSteps.Count, "GO in any case splits; empty steps are dropped")
        StringAssert.StartsWith("INSERT", CStr(script.SQLFileSteps(1)))
        Assert.IsTrue(script.CanUseTransaction)
        Assert.AreEqual("", script.GetDatabaseName())
        Dim create As New SQLFile(New FileInfo(Path.Combine(mFolder, "ver0001.sql")))
        ' The bracketed name matches group 2 of the regex, so the brackets are not returned.
        Assert.AreEqual("UpgraderTestDB", create.GetDatabaseName())
        Assert.IsFalse(create.CanUseTransaction, "CREATE DATABASE runs outside a transaction")
    End Sub

    <Test()> _
    Public Sub NewDatabaseRunRecordsEveryFile()
        CreateDatabase()
        Assert.IsNull(mError)
        Assert.IsTrue(mFinished.IsSuccess)
        Assert.AreEqual(3, mFinished.FilesRun.Count)
        Assert.AreEqual(1, Scalar("SELECT COUNT(*) FROM [Items]"))
        ' One version row for each of the three files. The single Items row comes from ver0002's
        ' insert.
        Assert.AreEqual(3, Scalar("SELECT COUNT(*) FROM [_zsDataVersion]"))
        StringAssert.Contains("Database created", CStr(Scalar("SELECT Note FROM [_zsDataVersion] WHERE ScriptFile = 'ver0001.sql'")))
    End Sub

    <Test()> _
    Public Sub DefaultSelectionFollowsLastRunScript()
        CreateDatabase()
        ' No GO is needed: the text after the last line still becomes a step.
        WriteScript("ver0004.sql", "CREATE TABLE [More] ([Id] int NULL)")
        Dim finder As New SQLFileFinder
        ' Now the database exists with its version table. Only ver0004.sql compares greater than
        ' the last script, ver0003.sql, so exactly one file is enabled; finder(0) is ver0001.sql,
        ' whose default is False.
        finder.FillAdvanced(FolderSettings(Master.Replace("master", "UpgraderTestDB")))
        Assert.AreEqual("ver0003.sql", finder.LastScriptRun)
        Assert.AreEqual(1, finder.EnabledFiles().Count)
        Assert.AreEqual("ver0004.sql", finder.EnabledFiles()(0).SQLFileInfo.Name)
        Assert.IsFalse(finder(0).IsEnabledDefault)
    End Sub

    <Test()> _
    Public Sub FailingStatementRollsBackItsFile()
        CreateDatabase()
        ' The second step of ver0004 fails on the missing table. ver0004 and ver0005 both follow
        ' ver0003 and are enabled.
        WriteScript("ver0004.sql", "INSERT INTO [Items] ([Id], [Name]) VALUES (2, 'two')" & vbCrLf & "GO" & vbCrLf & "INSERT INTO [Missing] ([Id]) VALUES (3)")
        WriteScript("ver0005.sql", "INSERT INTO [Items] ([Id], [Name]) VALUES (5, 'five')")
        Dim settings As Settings = FolderSettings(Master.Replace("master", "UpgraderTestDB"))
        Dim finder As New SQLFileFinder
        finder.FillAdvanced(settings)
        NewUpgrader().UpgradeDatabase(finder.EnabledFiles(), settings)

        Assert.IsFalse(mFinished.IsSuccess)
        Assert.AreEqual("ver0004.sql", mFinished.ErrorStructure.File.SQLFileInfo.Name)
        StringAssert.Contains("Missing", mFinished.ErrorStructure.ErrorCmdText)
        ' Both ver0004 and ver0005 count as not run, and _zsDataVersion keeps its three rows.
        Assert.AreEqual(2, mFinished.FilesNotRun.Count)
        Assert.AreEqual(1, Scalar("SELECT COUNT(*) FROM [Items]"), "The file's first insert is rolled back")
        Assert.AreEqual(3, Scalar("SELECT COUNT(*) FROM [_zsDataVersion]"))

        ' The retry after an edit runs the files not run.
        WriteScript("ver0004.sql", "INSERT INTO [Items] ([Id], [Name]) VALUES (2, 'two')")
        ' SQLFile keeps the steps it read when it was created, so without a reload the retry would
        ' run the old failing text again.
        mFinished.FilesNotRun(0).ReloadFileContent()
        NewUpgrader().UpgradeDatabase(mFinished.FilesNotRun, settings)
        Assert.IsTrue(mFinished.IsSuccess)
        ' Trace: the 1 row from ver0002, plus 2 from ver0004 and 5 from ver0005, gives 3.
        Assert.AreEqual(3, Scalar("SELECT COUNT(*) FROM [Items]"))
    End Sub

    <Test()> _
    Public Sub ContinueIfSQLFailsRunsPastFailures()
        CreateDatabase()
        ' The first step fails and the second inserts. With ContinueIfSQLFails the run still
        ' reports success, and Items goes from 1 to 2 rows.
        WriteScript("ver0004.sql", "INSERT INTO [Missing] ([Id]) VALUES (3)" & vbCrLf & "GO" & vbCrLf & "INSERT INTO [Items] ([Id], [Name]) VALUES (2, 'two')")
        Dim settings As Settings = FolderSettings(Master.Replace("master", "UpgraderTestDB"))
        settings.ContinueIfSQLFails = True
        Dim finder As New SQLFileFinder
        finder.FillAdvanced(settings)
        NewUpgrader().UpgradeDatabase(finder.EnabledFiles(), settings)
        Assert.IsTrue(mFinished.IsSuccess)
        Assert.AreEqual(2, Scalar("SELECT COUNT(*) FROM [Items]"))
    End Sub

    <Test()> _
    Public Sub CancelStopsTheRun()
        Dim settings As Settings = FolderSettings(Master)
        settings.IsNewDatabase = True
        Dim finder As New SQLFileFinder
        ' Fill, not FillAdvanced, so all three files are enabled without asking any database.
        finder.Fill(settings)
        Dim upgrader As DatabaseUpgrader = NewUpgrader()
        ' Cancels as soon as a status event names ver0002. Only ver0001 counts as run, and the
        ' Items table must not exist.
        AddHandler upgrader.SQLFileProcessStatus, Sub(sender, e) If e.File IsNot Nothing AndAlso e.File.SQLFileInfo.Name = "ver0002.sql" Then upgrader.IsCancelled = True
        upgrader.UpgradeDatabase(finder.EnabledFiles(), settings)
        Assert.IsFalse(mFinished.IsSuccess)
        Assert.AreEqual("Process Cancelled by the user", mFinished.ErrorStructure.ErrorMessage)
        Assert.AreEqual(1, mFinished.FilesRun.Count)
        Assert.AreEqual(0, Scalar("SELECT COUNT(*) FROM INFORMATION_SCHEMA.TABLES WHERE TABLE_NAME = 'Items'"))
    End Sub

    <Test()> _
    Public Sub ErrorsBeforeARunComeAsErrorEvents()
        ' An empty collection is reported through UpgradeDatabaseError rather than thrown, and no
        ' finish event follows.
        NewUpgrader().UpgradeDatabase(New SQLFileCollection, FolderSettings(Master))
        Assert.AreEqual("No files selected!", mError.ErrorException.Message)
        Assert.IsNull(mFinished)
    End Sub

    <Test()> _
    Public Sub ReconcileFindsIdenticalAndChangedDatabases()
        Dim finder As SQLFileFinder = CreateDatabase()
        Dim html As String = Reconcile(finder)
        Assert.IsTrue(mFinished.IsSuccess, html)
        StringAssert.Contains("identical", html)

        Using cn As New SqlConnection(Master.Replace("master", "UpgraderTestDB"))
            cn.Open()
            ' A view added by hand makes the database differ from what the scripts build, and the
            ' HTML is expected to name it.
            Call New SqlCommand("CREATE VIEW [AddedByHand] AS SELECT [Id] FROM [Items]", cn).ExecuteNonQuery()
        End Using
        html = Reconcile(finder)
        Assert.IsFalse(mFinished.IsSuccess)
        StringAssert.Contains("AddedByHand", html)
        ' Queries master for a leftover database named UpgraderTestDB_TEMP.
        Assert.AreEqual(0, Scalar("SELECT COUNT(*) FROM sysdatabases WHERE name = 'UpgraderTestDB_TEMP'", Master), "The temporary database is dropped")
    End Sub

    ' Reconciles the database with the folder's scripts, as the wizard's reconcile mode does.
    Private Function Reconcile(ByVal finder As SQLFileFinder) As String
        Dim settings As Settings = FolderSettings(Master)
        ' In ReconcileMode FillAdvanced returns right after Fill, so every file in the folder is
        ' enabled.
        settings.Mode = UserModeEnum.ReconcileMode
        settings.IsNewDatabase = True
        finder.FillAdvanced(settings)
        Return NewUpgrader().ReconcileScripts(finder.EnabledFiles(), settings, False)
    End Function

End Class
