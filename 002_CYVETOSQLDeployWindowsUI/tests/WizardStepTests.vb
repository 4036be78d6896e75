' Fixture setup writes scripts v01 to v04 into a temporary folder and runs v01 and v02 through
' DatabaseUpgrader against master, so WizardTestDB exists with two scripts already run. Each
' test's SetUp points Loader's global settings and file collection at that database and folder,
' clears the record of boxes and starts a new 50 ms timer. Tests then drive a step and assert on
' the globals, on the step's controls and on the "caption: text" strings the timer collected.
' Fixture teardown drops the database over a master connection and deletes the folder.
Imports System.Reflection
Imports System.Data.SqlClient

''' <summary>
''' The wizard's steps driven through their own LoadForm and OnNext on Loader's globals, against
''' the SQL Server stand-in on (local). Message boxes are answered by a timer on the test thread
''' (it ticks inside the box's modal loop), which records each box's caption and text; it also fills
''' and closes the Data Link dialog.
''' </summary>
<TestFixture()> _
Public Class WizardStepTests

    ''' <summary>
    ''' The string ends at "Initial Catalog=", so each use appends a database name: master to create
    ''' and drop the database, WizardTestDB for the steps. Pooling is off so that no pooled
    ''' connection keeps WizardTestDB open when teardown drops it.
    ''' </summary>
    Private Const Server As String = "Data Source=(local);User ID=sa;Password=x;Pooling=False;Initial Catalog="
    ''' <summary>
    ''' A fixed folder that fixture setup creates and fixture teardown deletes with everything in
    ''' it.
    ''' </summary>
    Private mFolder As String = Path.Combine(Path.GetTempPath(), "WizardStepTests")
    ''' <summary>
    ''' One entry per box in the order the timer met them; tests read mShown(0) for the first box
    ''' and Count for how many appeared.
    ''' </summary>
    Private mShown As New List(Of String)
    ''' <summary>
    ''' A new timer is made in SetUp and disposed in TearDown, so a timer from one test never
    ''' answers a box in another.
    ''' </summary>
    Private WithEvents mCloser As Timer
    ' The database name to type in the Data Link dialog before OK; Nothing: Cancel it.
    Private mNewDatabase As String

    <TestFixtureSetUp()> _
    Public Sub CreateDatabase()
        Directory.CreateDirectory(mFolder)
        ' Only v01 holds CREATE DATABASE, so running it against master creates WizardTestDB; the
        ' GO line ends its single step.
        File.WriteAllText(Path.Combine(mFolder, "v01.sql"), "CREATE DATABASE WizardTestDB" & vbCrLf & "GO" & vbCrLf)
        ' Each of v02 to v04 creates a table named after its file, which gives the folder four
        ' files in name order.
        For Each name As String In New String() {"v02", "v03", "v04"}
            File.WriteAllText(Path.Combine(mFolder, name & ".sql"), "CREATE TABLE " & name & " (ID int NULL)" & vbCrLf & "GO" & vbCrLf)
        Next
        ' The database has run v01 and v02, recorded in its _zsDataVersion table.
        Dim settings As New Settings
        ' Uses master because WizardTestDB does not exist until v01 has run.
        settings.Connection = Server & "master"
        settings.IsNewDatabase = True
        Dim files As New SQLFileCollection
        files.Add(ScriptFile("v01"))
        files.Add(ScriptFile("v02"))
        Dim upgrader As New DatabaseUpgrader
        ' The folder-step test expects v02.sql as the last script recorded by this run.
        upgrader.UpgradeDatabase(files, settings)
    End Sub

    <TestFixtureTearDown()> _
    Public Sub DropDatabase()
        ' Connects to master, since SQL Server cannot drop a database from a connection that is
        ' using it.
        Using cn As New SqlConnection(Server & "master")
            cn.Open()
            Dim drop As New SqlCommand("DROP DATABASE WizardTestDB", cn)
            drop.ExecuteNonQuery()
        End Using
        Directory.Delete(mFolder, True)
    End Sub

    <SetUp()> _
    Public Sub SetUp()
        ' Fresh settings for every test, so that a Mode or IsNewDatabase value set by one test
        ' does not reach the next.
        Loader.gsettings = New Settings
        Loader.gsettings.Connection = Server & "WizardTestDB"
        Loader.gsettings.FolderPath = mFolder
        ' Only the path is set; nothing here writes the project file.
        Loader.gsettings.XMLFileInfo = New FileInfo(Path.Combine(mFolder, "test.sdproj"))
        Loader.gsqlFiles = New SQLFileCollection
        mShown.Clear()
        mNewDatabase = Nothing
        mCloser = New Timer With {.Interval = 50}
        mCloser.Start()
    End Sub

    <TearDown()> _
    Public Sub TearDown()
        mCloser.Dispose()
    End Sub

    ''' <summary>
    ''' The SQLFile constructor reads and splits the file at once, so the script must already exist
    ''' on disk.
    ''' </summary>
    Private Function ScriptFile(ByVal name As String) As SQLFile
        Return New SQLFile(New FileInfo(Path.Combine(mFolder, name & ".sql")))
    End Function

    ' Answers an open message box with OK and records "caption: text".
    Private Sub mCloser_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles mCloser.Tick
        ' Exit For in each branch means at most one dialog is handled per tick; a second box is
        ' caught on a later tick.
        For Each box As Form In Application.OpenForms
            ' The caption comes from the form's Text and the body from its non-public field
            ' msgbox_text, read by reflection.
            If box.GetType().Name = "MessageBoxForm" AndAlso box.Visible Then
                mShown.Add(box.Text & ": " & CStr(box.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(box)))
                box.DialogResult = DialogResult.OK
                Exit For
            ElseIf box.Text.StartsWith("About ") AndAlso box.Visible Then
                mShown.Add(box.Controls(0).Text)
                box.DialogResult = DialogResult.OK
                Exit For
            ElseIf box.Text = "Data Link Properties" AndAlso box.Visible Then
                For Each field As Control In box.Controls
                    If mNewDatabase IsNot Nothing AndAlso field.Text = "WizardTestDB" Then field.Text = mNewDatabase
                Next
                For Each field As Control In box.Controls
                    ' The cast assumes that the control whose text matches is a Button.
                    If field.Text = If(mNewDatabase Is Nothing, "Cancel", "OK") Then CType(field, Button).PerformClick()
                Next
                Exit For
            End If
        Next
    End Sub

    ' Clicks a step's Next: its own OnNext, which is protected.
    Private Shared Sub NextOn(ByVal frm As Form)
        ' Type.EmptyTypes picks the parameterless OnNext. Invoke wraps any exception from the step
        ' in a TargetInvocationException.
        frm.GetType().GetMethod("OnNext", BindingFlags.NonPublic Or BindingFlags.Instance, Nothing, Type.EmptyTypes, Nothing).Invoke(frm, Nothing)
    End Sub

    <Test()> _
    Public Sub FolderStepChecksTheFilesAfterTheLastScriptRun()
        Dim step40 As frmStep40SelectSQLFiles = frmStep40SelectSQLFiles.Instance
        step40.LoadForm()
        Dim shown As String = ""
        For Each row As SQLFilesDataSet.SQLFilesRow In step40.SqlFilesDataSet1.SQLFiles
            shown &= row.FileName & "=" & row.IsEnabled & " "
        Next
        ' The expected rows follow from the fixture: only names after v02.sql, the last one
        ' recorded, are checked, so two of the four files are to run.
        Assert.AreEqual("v01.sql=False v02.sql=False v03.sql=True v04.sql=True ", shown)
        Assert.AreEqual("2 file(s) to run", step40.lblFileRunCount.Text)
        Assert.IsTrue(frmReport.DefInstance.bolPreviewSQLFile(Path.Combine(mFolder, "v03.sql")), "Preview reads the file")
        StringAssert.Contains("CREATE TABLE v03", frmReport.DefInstance.ctlReport.Text)
        Assert.AreEqual("v02.sql", Loader.gstrLastScriptRun)
        ' The timer records every box, so an empty list means the step showed none.
        Assert.IsEmpty(mShown, "A valid connection shows no notice")
    End Sub

    <Test()> _
    Public Sub FolderStepNeedsOneFileChecked()
        Dim step40 As frmStep40SelectSQLFiles = frmStep40SelectSQLFiles.Instance
        step40.LoadForm()
        For Each row As SQLFilesDataSet.SQLFilesRow In step40.SqlFilesDataSet1.SQLFiles
            ' Unchecks every row of the grid's data set, so OnNext sees no file selected.
            row.IsEnabled = False
        Next
        NextOn(step40)
        Assert.AreEqual(0, Loader.gsqlFiles.Count)
        ' Each entry is "caption: text", so this checks the caption and the start of the message
        ' together.
        StringAssert.StartsWith("Please select a file: You must select at least one SQL file", mShown(0))
    End Sub

    <Test()> _
    Public Sub SingleFileStepRefusesAMissingFileAndOffersTheNewDatabase()
        Dim step40 As frmStep40SelectOneFile = frmStep40SelectOneFile.Instance
        ' A name in the folder that was never written.
        step40.ctlFileSQL.Text = Path.Combine(mFolder, "missing.sql")
        NextOn(step40)
        StringAssert.StartsWith("Validation: Couldn't find file", mShown(0))
        ' v01 holds CREATE DATABASE WizardTestDB, so the next step should show that name as the
        ' new database.
        step40.ctlFileSQL.Text = Path.Combine(mFolder, "v01.sql")
        NextOn(step40)
        Assert.AreEqual("v01.sql", Loader.gsqlFiles(0).SQLFileInfo.Name)
        Assert.AreEqual("WizardTestDB", frmStep50ScriptType.Instance.lblNewDatabaseName.Text)
        Assert.IsTrue(Loader.gsettings.IsNewDatabase)
    End Sub

    <Test()> _
    Public Sub NewDatabaseNeedsCreateDatabaseInTheFirstFile()
        ' v03 has no CREATE DATABASE, so choosing a new database has to be refused.
        Loader.gsqlFiles.Add(ScriptFile("v03"))
        Dim step50 As frmStep50ScriptType = frmStep50ScriptType.Instance
        step50.LoadForm()
        step50.ctlOptionNew.Checked = True
        NextOn(step50)
        StringAssert.StartsWith("Missing Create Database statement: There is no CREATE DATABASE", mShown(0))
        ' After the refusal, the step is expected to fall back to the existing-database option and
        ' clear IsNewDatabase.
        Assert.IsTrue(step50.ctlOptionExisting.Checked)
        Assert.IsFalse(Loader.gsettings.IsNewDatabase)
    End Sub

    <Test()> _
    Public Sub ConnectionStepRefusesABadTimeoutThenTestsTheConnection()
        Loader.gsqlFiles.Add(ScriptFile("v03"))
        Dim step60 As frmStep60ValidateConnection = frmStep60ValidateConnection.Instance
        step60.LoadForm()
        ' Both "abc" and the empty text are expected to be refused, one box each, which makes the
        ' count of 2 below.
        step60.ctlTimeOut.Text = "abc"
        NextOn(step60)
        step60.ctlTimeOut.Text = ""
        NextOn(step60)
        Assert.AreEqual(2, mShown.Count)
        StringAssert.StartsWith("Validation: Please type numerical positive integer", mShown(0))
        step60.ctlTimeOut.Text = "7"
        NextOn(step60)
        Assert.AreEqual(7, Loader.gsettings.TimeOut)
        ' One file sits in gsqlFiles, so the finish step should show 1.
        Assert.AreEqual("1", frmStep70Finished.Instance.lblNumberOfFiles.Text)
    End Sub

    <Test()> _
    Public Sub ReconcileOnANewServerConnectionNeedsTheDatabase()
        ' The script names a database that does not exist. It is deleted after Next so that later
        ' tests listing the folder do not see it.
        File.WriteAllText(Path.Combine(mFolder, "missing.sql"), "CREATE DATABASE NoSuchDatabase" & vbCrLf & "GO" & vbCrLf)
        Loader.gsqlFiles.Add(ScriptFile("missing"))
        Loader.gsettings.Mode = UserModeEnum.ReconcileMode
        Loader.gsettings.IsNewDatabase = True
        Dim step60 As frmStep60ValidateConnection = frmStep60ValidateConnection.Instance
        step60.LoadForm()
        ' Fills in the same server and login as the Server constant through the step's own fields.
        step60.rdoSQLPermissionsPassword.Checked = True
        step60.ctlLogin.Text = "sa"
        step60.ctlPassword.Text = "x"
        step60.ctlServer.Text = "(local)"
        NextOn(step60)
        File.Delete(Path.Combine(mFolder, "missing.sql"))
        StringAssert.StartsWith("Validation: The database 'NoSuchDatabase' was not found", mShown(0))
    End Sub

    <Test()> _
    Public Sub StepFormsRaiseLoadOnce()
        ' A new form rather than a shared instance, so the count starts at zero; Show raises Load
        ' once and Hide must not raise it again.
        Dim step50 As New frmStep50ScriptType
        Dim loads As Integer = 0
        AddHandler step50.Load, Sub() loads += 1
        step50.Show()
        step50.Hide()
        Assert.AreEqual(1, loads)
    End Sub

    <Test()> _
    Public Sub StatusFormShowsAZeroTotal()
        Using status As New zsfrmStatus
            status.PercentTotal = 0
            Assert.AreEqual("0%", status.lblPercentAmount.Text)
        End Using
    End Sub

    <Test()> _
    Public Sub AboutShowsTheVersionInACommaCulture()
        ' The culture is restored in Finally, so a failing About call cannot leave later tests in
        ' de-DE, where the decimal separator is a comma.
        Dim culture As Globalization.CultureInfo = Threading.Thread.CurrentThread.CurrentCulture
        Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("de-DE")
        Try
            Loader.About()
        Finally
            Threading.Thread.CurrentThread.CurrentCulture = culture
        End Try
        ' The expected version keeps its dot even though the thread ran in a comma culture.
        StringAssert.Contains("Version 2.1" & vbLf, mShown(0))
    End Sub

    <Test()> _
    Public Sub DataLinkDialogEditsTheConnectionString()
        Dim step60 As frmStep60ValidateConnection = frmStep60ValidateConnection.Instance
        step60.LoadForm()
        ' PerformClick does nothing unless the button can be selected, which needs its form to be
        ' shown.
        step60.Show()
        ' mNewDatabase is still Nothing from SetUp, so the timer cancels this dialog.
        step60.btnUDL.PerformClick()
        Assert.AreEqual(Server & "WizardTestDB", step60.ctlConnection.Text, "Cancel changes nothing")
        ' This time the timer renames the catalog field to OtherDB and clicks OK.
        mNewDatabase = "OtherDB"
        step60.btnUDL.PerformClick()
        step60.Hide()
        Assert.AreEqual(Server & "OtherDB", step60.ctlConnection.Text)
    End Sub

    <Test()> _
    Public Sub ServerListNamesTheStandInServer()
        StringAssert.Contains("(local);", basSQLServersList.strServerList())
    End Sub

    <Test()> _
    Public Sub ReconcileThatDiffersEndsInAReadableMessage()
        Loader.gsettings.Mode = UserModeEnum.ReconcileMode
        Dim files As New SQLFileCollection
        files.Add(ScriptFile("v01"))
        ' A failed finish (first argument False) with v01 as a file, built by hand instead of
        ' coming from a real run.
        Dim finished As New SQLFileFinishedEventArgs(False, Nothing, files, New SQLFileCollection, TimeSpan.Zero)
        ' Calls the private handler by name with a Nothing sender, as if the upgrader had raised
        ' its finish event.
        GetType(frmStep70Finished).GetMethod("databaseUpgrader_SQLFileProcessFinished", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(frmStep70Finished.Instance, New Object() {Nothing, finished})
        StringAssert.StartsWith("Reconcile: The database differs from the selected SQL scripts.", mShown(0))
    End Sub

End Class
