''' <summary>
''' The .sdproj project file rules: version check, conversion and loading.
''' </summary>
<TestFixture()> _
Public Class SettingsTests

    ''' <summary>
    ''' Project path under the temp folder, set before each test and deleted after it.
    ''' </summary>
    Private mFile As String

    <SetUp()> _
    Public Sub SetUp()
        mFile = Path.Combine(Path.GetTempPath(), "SettingsTests.sdproj")
    End Sub

    <TearDown()> _
    Public Sub TearDown()
        ' File.Delete does nothing for a file never written; deleting here keeps one test's file
        ' from reaching MissingProjectFileThrows.
        File.Delete(mFile)
    End Sub

    ' Writes a project file of the given version with one setting.
    Private Sub WriteProject(ByVal version As String)
        ' Gives a FolderPath and a Mode but no connection; the version goes into FileVersion
        ' exactly as given.
        File.WriteAllText(mFile, "<?xml version=""1.0""?><SQLDeployProject FileVersion=""" & version & """><FolderPath>C:\Scripts</FolderPath><Mode>SingleFileMode</Mode></SQLDeployProject>")
    End Sub

    <Test()> _
    Public Sub SavedSettingsLoadBack()
        Dim saved As New Settings
        saved.Connection = "Data Source=(local);Initial Catalog=Sales;Integrated Security=SSPI;"
        saved.Mode = UserModeEnum.ReconcileMode
        saved.ContinueIfSQLFails = True
        saved.TimeOut = 30
        saved.CreateXMLFile(New FileInfo(mFile))

        Dim loaded As New Settings
        loaded.XMLFileInfo = New FileInfo(mFile)
        ' With False the load reads the file already set in XMLFileInfo;
        ' NoProjectOnCommandLineLeavesNoFile passes True with no file named.
        loaded.LoadFromCommandLineArgs(False)
        Assert.AreEqual(saved.Connection, loaded.Connection)
        Assert.AreEqual(UserModeEnum.ReconcileMode, loaded.Mode)
        Assert.IsTrue(loaded.ContinueIfSQLFails)
        Assert.AreEqual(30, loaded.TimeOut)
        ' The key is given in lower case while the saved string says Initial Catalog, so this
        ' passes only if the lookup ignores case.
        Assert.AreEqual("Sales", loaded.GetValueFromConnectionString("initial catalog"))
        Assert.IsTrue(loaded.IsXMLFileValid())
    End Sub

    <Test()> _
    Public Sub OlderFileVersionIsRefused()
        WriteProject("1.0")
        Dim settings As New Settings
        settings.XMLFileInfo = New FileInfo(mFile)
        Dim ex As XMLFileVersionException = Nothing
        Try
            settings.LoadFromCommandLineArgs(False)
        Catch caught As XMLFileVersionException
            ex = caught
        End Try
        Assert.IsNotNull(ex, "An older file must not load without conversion")
        Assert.AreEqual("1.0", ex.FileVersion)
        Assert.AreEqual(Settings.XMLFileVersion, ex.XMLFileVersion)
        ' An empty FolderPath shows that a refused file sets none of its fields.
        Assert.AreEqual("", settings.FolderPath)
    End Sub

    <Test()> _
    Public Sub ConversionRewritesAtCurrentVersion()
        WriteProject("1.0")
        Dim settings As New Settings
        settings.XMLFileInfo = New FileInfo(mFile)
        ' Conversion is on for this load only; without it the same old file is refused, as
        ' OlderFileVersionIsRefused shows.
        settings.ShouldConvertFile = True
        settings.LoadFromCommandLineArgs(False)
        settings.ShouldConvertFile = False

        Assert.AreEqual("C:\Scripts", settings.FolderPath)
        Assert.AreEqual(UserModeEnum.SingleFileMode, settings.Mode)
        ' Valid here means the rewritten file now carries Settings.XMLFileVersion; the next line
        ' checks the folder was kept in it.
        Assert.IsTrue(settings.IsXMLFileValid(), "The converted file has the current version")
        StringAssert.Contains("C:\Scripts", File.ReadAllText(mFile))
    End Sub

    <Test()> _
    Public Sub NoProjectOnCommandLineLeavesNoFile()
        ' The test runner's command line names no .sdproj, as when the wizard starts without one.
        Dim settings As New Settings
        settings.LoadFromCommandLineArgs(True)
        Assert.IsNull(settings.XMLFileInfo)
        Assert.IsFalse(settings.IsXMLFileValid())
    End Sub

    <Test()> _
    Public Sub MissingProjectFileThrows()
        Dim settings As New Settings
        settings.XMLFileInfo = New FileInfo(mFile)
        ' No file is written in this test, so the load meets a missing path.
        Assert.Throws(Of FileNotFoundException)(Sub() settings.LoadFromCommandLineArgs(False))
    End Sub

End Class
