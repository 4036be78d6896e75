Imports System.IO

''' <summary>
''' One .sql file of a script folder, with the facts the grids show and whether it is to run.
''' </summary>
Public Class SQLFileFound

    Private mFile As SQLFile
    Private mIsEnabled As Boolean = True
    Private mIsEnabledDefault As Boolean = True

    Public Sub New(ByVal file As SQLFile)
        mFile = file
    End Sub

    Property IsEnabled() As Boolean
        Get
            Return mIsEnabled
        End Get
        Set(ByVal Value As Boolean)
            mIsEnabled = Value
        End Set
    End Property

    ''' <summary>
    ''' The selection that the finder proposed, which Reset restores.
    ''' </summary>
    Property IsEnabledDefault() As Boolean
        Get
            Return mIsEnabledDefault
        End Get
        Set(ByVal Value As Boolean)
            mIsEnabledDefault = Value
        End Set
    End Property

    ReadOnly Property FileName() As String
        Get
            Return mFile.SQLFileInfo.Name
        End Get
    End Property

    ReadOnly Property Lines() As Integer
        Get
            Return File.ReadAllLines(mFile.SQLFileInfo.FullName).Length
        End Get
    End Property

    ReadOnly Property GOStatements() As Integer
        Get
            Return mFile.SQLFileSteps.Count
        End Get
    End Property

    ReadOnly Property UseTransaction() As Boolean
        Get
            Return mFile.CanUseTransaction
        End Get
    End Property

    ReadOnly Property SQLFile() As SQLFile
        Get
            Return mFile
        End Get
    End Property

End Class

''' <summary>
''' The .sql files of the settings' folder in name order, and which of them are to run.
''' </summary>
Public Class SQLFileFinder
    Inherits CollectionBase

    Private mLastScriptRun As String = ""

    Default ReadOnly Property Item(ByVal index As Integer) As SQLFileFound
        Get
            Return CType(List(index), SQLFileFound)
        End Get
    End Property

    ''' <summary>
    ''' The last script recorded in the database's _zsDataVersion table, found by FillAdvanced.
    ''' </summary>
    ReadOnly Property LastScriptRun() As String
        Get
            Return mLastScriptRun
        End Get
    End Property

    ''' <summary>
    ''' Lists the folder's .sql files in name order, all enabled.
    ''' </summary>
    Sub Fill(ByVal settings As Settings)
        List.Clear()
        mLastScriptRun = ""
        If settings.FolderPath.Length = 0 OrElse Not Directory.Exists(settings.FolderPath) Then Return
        Dim names As New ArrayList(Directory.GetFiles(settings.FolderPath, "*.sql"))
        names.Sort(StringComparer.OrdinalIgnoreCase)
        For Each name As String In names
            List.Add(New SQLFileFound(New SQLFile(New FileInfo(name))))
        Next
    End Sub

    ''' <summary>
    ''' Fill, then the default selection: with a valid connection to a database that holds
    ''' _zsDataVersion, only the files after the last script run; else, and in ReconcileMode,
    ''' all.
    ''' </summary>
    Sub FillAdvanced(ByVal settings As Settings)
        Fill(settings)
        If settings.Mode = UserModeEnum.ReconcileMode OrElse Not settings.IsConnectionValid(False, 5) Then Return
        Dim upgrader As New DatabaseUpgrader
        If Not upgrader.zsDataVersionTableExists(settings) Then Return
        mLastScriptRun = upgrader.zsDataVersionTableLastRunScript(settings)
        For Each found As SQLFileFound In List
            found.IsEnabledDefault = String.Compare(found.FileName, mLastScriptRun, StringComparison.OrdinalIgnoreCase) > 0
            found.IsEnabled = found.IsEnabledDefault
        Next
    End Sub

    Sub SetEnabledOnAllFiles(ByVal enabled As Boolean)
        For Each found As SQLFileFound In List
            found.IsEnabled = enabled
        Next
    End Sub

    Function EnabledFiles() As SQLFileCollection
        Dim files As New SQLFileCollection
        For Each found As SQLFileFound In List
            If found.IsEnabled Then files.Add(found.SQLFile)
        Next
        Return files
    End Function

    ''' <summary>
    ''' Shows the files in the data set's SQLFiles table, one row each, in the same order.
    ''' </summary>
    Sub FillDataSet(ByVal dataSet As SQLFilesDataSet)
        dataSet.SQLFiles.Clear()
        For Each found As SQLFileFound In List
            dataSet.SQLFiles.AddSQLFilesRow(found.IsEnabled, found.FileName, found.Lines, found.GOStatements, found.UseTransaction)
        Next
    End Sub

    ''' <summary>
    ''' Takes the check boxes of the data set's rows back into the files.
    ''' </summary>
    Sub FillFromDataSet(ByVal dataSet As SQLFilesDataSet)
        For i As Integer = 0 To Math.Min(List.Count, dataSet.SQLFiles.Rows.Count) - 1
            Item(i).IsEnabled = CType(dataSet.SQLFiles.Rows(i), SQLFilesDataSet.SQLFilesRow).IsEnabled
        Next
    End Sub

End Class
