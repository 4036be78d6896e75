Imports Microsoft.VisualBasic
Imports System.Data
Imports System.Data.SqlClient
Imports System.Text.RegularExpressions
Imports System.ComponentModel
Imports System.IO
Imports System.Reflection
Imports System.Text


''' <summary>
''' Runs SQL script files against SQL Server one statement at a time, raising a status event per
''' statement and one finished event per run, and records each completed file in the
''' _zsDataVersion table. The cancel flag it holds is read before each statement and after each
''' file.
''' </summary>
Public Class DatabaseUpgrader

    ''' <summary>
    ''' Raised before and after each file and once per statement, with a percentage from 0 to
    ''' 100; reconcile stages also raise it with no file attached.
    ''' </summary>
    Public Event SQLFileProcessStatus(ByVal sender As Object, ByVal e As SQLFileStatusEventArgs)
    ''' <summary>
    ''' Raised once when a run ends, whether it succeeded, stopped on a failed statement or was
    ''' cancelled; it carries the files run, the files not run and the elapsed time.
    ''' </summary>
    Public Event SQLFileProcessFinished(ByVal sender As Object, ByVal e As SQLFileFinishedEventArgs)
    ''' <summary>
    ''' Raised in place of an exception when UpgradeDatabase catches one, so callers must listen
    ''' for it to learn of setup or connection failures.
    ''' </summary>
    Public Event UpgradeDatabaseError(ByVal sender As Object, ByVal e As UpgradeDatabaseErrorArgs)

    ''' <summary>
    ''' Only the IsCancelled setter changes it; once True, every later run stops at its first
    ''' check until it is set back to False.
    ''' </summary>
    Private mIsCancelled As Boolean = False
    Protected Overridable Sub OnUpgradeDatabaseError(ByVal e As UpgradeDatabaseErrorArgs)
        RaiseEvent UpgradeDatabaseError(Me, e)
    End Sub
    Protected Overridable Sub OnSQLFileProcessFinished(ByVal e As SQLFileFinishedEventArgs)
        RaiseEvent SQLFileProcessFinished(Me, e)
    End Sub

    Protected Overridable Sub OnSQLFileProcessStatus(ByVal e As SQLFileStatusEventArgs)
        RaiseEvent SQLFileProcessStatus(Me, e)
    End Sub

    WriteOnly Property IsCancelled() As Boolean
        Set(ByVal Value As Boolean)
            mIsCancelled = Value
        End Set
    End Property
    ''' <summary>
    ''' The version of the Business layer
    ''' </summary>
    ReadOnly Property BusinessVersion() As Version
        Get
            ' Read from this library's assembly metadata, not from the calling executable.
            Return Assembly.GetExecutingAssembly().GetName().Version
        End Get
    End Property

    ''' <summary>
    ''' Builds a throwaway copy of the database from the scripts and scripts out both the live
    ''' database and the copy with SCPTXFR.exe. It then compares the two outputs and returns the
    ''' comparison HTML. The copy is named after the first script's database with "_TEMP"
    ''' appended and is dropped near the end, so the first script must hold the CREATE DATABASE
    ''' statement.
    ''' </summary>
    Function ReconcileScripts(ByVal files As SQLFileCollection, ByVal settings As Settings, ByVal ShowExamDiff As Boolean) As String
        'Check to see if we have the right executables etc..
        If ShowExamDiff And Not File.Exists(AppDomain.CurrentDomain.BaseDirectory() & "\ExamDiff.exe") Then Throw New Exception("ExamDiff.exe was not found")
        ' Checked up front so that no temporary database is created when the scripting tool
        ' cannot run.
        If Not File.Exists(Path.Combine(AppDomain.CurrentDomain.BaseDirectory(), "SCPTXFR.exe")) Then Throw New Exception("SCPTXFR.exe was not found")

        ' With pooling off, closed connections are really released on the server, which lets
        ' the later DROP DATABASE on the copy go ahead. This changes the caller's Settings
        ' object for the rest of its use.
        settings.Connection = SetValueInQueryString(settings.Connection, "Pooling", "False")


        'Create a temporary database from the scripts
        'run the compare utility on the 2 databases
        'if different, offer to run ExamDiff to check the difference
        Dim scriptsDBName As String = files(0).GetDatabaseName
        ' Start time for the TimeTaken reported in the finished event at the end.
        Dim startTime As System.DateTime = System.DateTime.Now
        Dim scriptFile As SQLFile

        ' The same connection pointed at master, used for the login check and for dropping the
        ' copy, because a database cannot be dropped while connected to it.
        Dim ConnectionMaster As String = SetValueInQueryString(settings.Connection, "Initial Catalog", "master")
        Console.WriteLine(settings.Connection & " " & ConnectionMaster)
        'Check to make sure that they are using a user with Integrated Security or using sa
        If ConnectionMaster.IndexOf("sa") <= 0 And ConnectionMaster.IndexOf("Integrated Security") < 0 Then Throw New Exception("To do a database compare you must supply a connection string that is using Integrated Security or using the sa username.")
        'If the file doesn't have DATABASE specificed in it then Throw New Exception() 
        If scriptsDBName = "" Then Throw New Exception("In this mode, your first script MUST contain a CREATE DATABASE statement.")
        ' Stops the reconcile from creating or altering a system database named by the first
        ' script's CREATE DATABASE.
        If scriptsDBName = "distribution" Or scriptsDBName = "model" Or scriptsDBName = "msdb" Or scriptsDBName = "tempdb" Then Throw New Exception("You can't modify system database '" & scriptsDBName & "'!")

        ' Add "_TEMP" to allow write permissions to go ahead
        For Each scriptFile In files
            ' Rewrites the database name inside each file's steps so the statements target the
            ' copy, e.g. "Sales" becomes "Sales_TEMP". UpgradeDatabase then runs the files
            ' with that name enforced and with its success event off, because this method
            ' raises the finished event itself.
            scriptFile.SQLFileStepsReplace(scriptsDBName, scriptsDBName & "_TEMP")
        Next
        ' Create DB from scripts
        Me.UpgradeDatabase(files, settings, scriptsDBName & "_TEMP", False)

        ' Run scripting utility
        Me.OnSQLFileProcessStatus( _
            New SQLFileStatusEventArgs("Scripting out Database to a SQL File: Current Database" & Environment.NewLine & "Please wait...", _
            "", Nothing, 25))
        ' Picks SCPTXFR's login switch: /I when the connection says Integrated Security=SSPI,
        ' otherwise /P followed by the connection's password.
        Dim loginSwitch As String = ""
        If settings.GetValueFromConnectionString("Integrated Security") = "SSPI" Then
            loginSwitch = "/I"
        Else
            loginSwitch = "/P " & settings.GetValueFromConnectionString("Password")
        End If

        ' Scripts out the live database to CurrentDatabase.sql in the current working
        ' directory. WaitForExit makes sure the file is complete before the comparison reads
        ' it.
        Dim scptxfrCurrent As Process

        scptxfrCurrent = New Process
        ' The server comes from the connection's Data Source and the database is the live one,
        ' not the _TEMP copy.
        scptxfrCurrent.StartInfo = New ProcessStartInfo(AppDomain.CurrentDomain.BaseDirectory() & "\SCPTXFR.exe", "/s " & settings.GetValueFromConnectionString("Data Source") & " /d " & scriptsDBName & " " & loginSwitch & " /f CurrentDatabase.sql /H /A")
        scptxfrCurrent.StartInfo.CreateNoWindow = True
        scptxfrCurrent.StartInfo.UseShellExecute = True
        scptxfrCurrent.StartInfo.WindowStyle = ProcessWindowStyle.Hidden
        scptxfrCurrent.Start()
        scptxfrCurrent.WaitForExit()
        Me.OnSQLFileProcessStatus( _
            New SQLFileStatusEventArgs("Scripting out Database to a SQL File: New Database" & Environment.NewLine & "Please wait...", _
            "", Nothing, 50))

        'Run SCPTXFR (our little batch prog) so that the new database can be found by ExamDiff
        Dim scptxfrNew As Process

        scptxfrNew = New Process
        ' Same call as above, but against the _TEMP copy and writing ScriptDatabase.sql.
        scptxfrNew.StartInfo = New ProcessStartInfo(AppDomain.CurrentDomain.BaseDirectory() & "\SCPTXFR.exe", "/s " & settings.GetValueFromConnectionString("Data Source") & " /d " & scriptsDBName & "_TEMP " & loginSwitch & " /f ScriptDatabase.sql /H /A")
        scptxfrNew.StartInfo.CreateNoWindow = True
        scptxfrNew.StartInfo.UseShellExecute = True
        scptxfrNew.StartInfo.WindowStyle = ProcessWindowStyle.Hidden
        scptxfrNew.Start()
        scptxfrNew.WaitForExit()

        'Compare them with the Compare Utility
        Dim SameDatabase As Boolean = False
        Dim html As String = ""
        ' True means the two scripted files match; in that case the html is replaced by a
        ' fixed heading.
        If CYVETO.Framework.Utilities.ScriptDiff.CompareScripts("ScriptDatabase.sql", "CurrentDatabase.sql", html) Then
            SameDatabase = True
            html = "<h1>The database is identical to the scripts!</h1>"
            Me.OnSQLFileProcessStatus( _
            New SQLFileStatusEventArgs("Database and Scripts Reconcile.", _
            "", Nothing, 50))
        End If
        'open up ExamDiff and show the differences
        If ShowExamDiff And Not SameDatabase Then
            ' Shown only when a visual diff was requested and the scripts differ.
            Me.OnSQLFileProcessStatus( _
                New SQLFileStatusEventArgs("Reconcile failed, please check ExamDiff for differences." & Environment.NewLine & "Close when done...", _
                "", Nothing, 50))
            Dim ExDiff As Process = New Process
            ' Opens ExamDiff on the two files and blocks until the user closes it, so the
            ' files still exist while they are viewed and are deleted only afterwards.
            Dim ExDiffStart As ProcessStartInfo = New ProcessStartInfo(Path.Combine(AppDomain.CurrentDomain.BaseDirectory(), "ExamDiff.exe"), "CurrentDatabase.sql ScriptDatabase.sql /w /b /t /i")
            ExDiffStart.CreateNoWindow = True
            ExDiffStart.UseShellExecute = False
            ExDiff.StartInfo = ExDiffStart
            ExDiff.Start()
            ExDiff.WaitForExit()
        End If

        'Delete database again
        'Then Delete files
        Me.OnSQLFileProcessStatus( _
            New SQLFileStatusEventArgs("Cleaning up database and files", _
            "", Nothing, 75))
        ' Cleanup runs on the master connection. Every session still attached to the _TEMP
        ' copy is killed first, because DROP DATABASE fails while the database is in use.
        Dim cn As New SqlConnection(ConnectionMaster)
        Try
            cn.Open()
            Dim dt, dtUsers As New DataSet()
            Dim da, daUsers As SqlDataAdapter
            ' The name is a parameter here, but KILL and DROP DATABASE cannot take parameters,
            ' so the statements below build their text directly.
            daUsers = New SqlDataAdapter("SELECT spid FROM master..sysprocesses WHERE dbid = DB_ID(@dbName)", cn)
            daUsers.SelectCommand.Parameters.AddWithValue("@dbName", scriptsDBName & "_TEMP")
            daUsers.Fill(dtUsers)
            For Each dr As DataRow In dtUsers.Tables(0).Rows
                ' The spid comes from sysprocesses as a number, so its text form serves
                ' directly as the KILL argument.
                Dim cm As New SqlCommand("Kill " & dr.Item(0).ToString, cn)
                cm.ExecuteNonQuery()
            Next
            ' Brackets quote the name and any "]" inside it is doubled, e.g. "a]b_TEMP"
            ' becomes "[a]]b_TEMP]". Fill is used only to execute the statement; the DataSet
            ' stays empty.
            da = New SqlDataAdapter("Drop Database [" & (scriptsDBName & "_TEMP").Replace("]", "]]") & "]", cn)
            da.Fill(dt)

        Catch ex As Exception
            ' Any cleanup failure is thrown from here, which skips the file deletion and the
            ' finished event.
            Throw New Exception("Error: Cannot drop new database - " & ex.Message)
        Finally
            cn.Close()
        End Try
        ' Relative names, so these remove the files SCPTXFR wrote to the current directory.
        File.Delete("CurrentDatabase.sql")
        File.Delete("ScriptDatabase.sql")

        ' Trigger a Finished File event

        Dim endTime As System.DateTime = System.DateTime.Now
        Dim timeTaken As System.TimeSpan = endTime.Subtract(startTime)
        ' Success means the copy matched the live database; every file is listed as run and
        ' FilesNotRun is empty.
        Me.OnSQLFileProcessFinished(New SQLFileFinishedEventArgs(SameDatabase, Nothing, files, New SQLFileCollection, timeTaken))
        ' Either the comparison HTML from CompareScripts or the fixed heading when the
        ' databases match.
        Return html
    End Function


    ''' <summary>
    ''' Run the scripts in the SQLFileCollection on the specified database using the provided username and password.
    ''' </summary>
    Sub UpgradeDatabase(ByVal files As SQLFileCollection, ByVal settings As Settings, Optional ByVal enforceDatabaseName As String = "", Optional ByVal raiseSuccessEvent As Boolean = True)
        ' Everything sits in one Try, so any exception reaches callers as the
        ' UpgradeDatabaseError event rather than being thrown. A failed statement instead ends
        ' the run with a failed finished event.
        Try

            ' An empty selection is reported through the error event, not through a finished
            ' event.
            If files.Count = 0 Then
                Throw New Exception("No files selected!")
            End If

            ' Every file starts in FilesNotRun and moves to FilesRun when it completes, so the
            ' finished event shows exactly where a run stopped.
            Dim FilesRun As New SQLFileCollection
            Dim FilesNotRun As New SQLFileCollection

            Dim startTime As System.DateTime = System.DateTime.Now

            ' ReconcileScripts passes the "_TEMP" name here; otherwise the name comes from the
            ' first file's CREATE DATABASE and may be empty.
            Dim dbName As String = enforceDatabaseName
            If dbName.Length = 0 Then dbName = files(0).GetDatabaseName

            'Check to see that they don't try and hack the system tables.
            If settings.IsNewDatabase Then
                'If the file doesn't have CREATE DATABASE specificed in it then Throw New Exception() 
                If dbName = "" Then Throw New Exception("In this mode, your first script MUST contain a CREATE DATABASE statement.")

                ' If the script file has CREATE DATABASE.... in it, then warn them if it contains a system database (master, model, msdb or tempdb)
                If dbName = "master" Or dbName = "distribution" Or dbName = "model" Or dbName = "msdb" Or dbName = "tempdb" Then Throw New Exception("You can't modify system database '" & dbName & "'!")
            End If

            'Check that the settings are all in order and that there is something to update.......
            settings.IsConnectionValid(True, 5)

            'Check that _zsDataVersion table exists.......
            If Not settings.IsNewDatabase And settings.ShouldUpdateVersionTable Then
                ' An existing database must already have the version table when recording is
                ' on. A new database gets it after its first script has created the database.
                If Not (Me.zsDataVersionTableExists(settings)) Then Throw New Exception("Please create the zsDataVersionTable first")
            End If

            For Each File As SQLFile In files
                FilesNotRun.Add(File)
            Next

            'Loop through each of the selected files
            For Each File As SQLFile In files

                'Variable is set to the error message if the command fails.
                Dim RetStruct As ErrorStructure

                'Runs the insert statements contained in the file.
                RetStruct = UpdateSQLServerDatabase(File, settings)

                'If the user has clicked on the cancel button, then stop
                If mIsCancelled Then
                    ' Checked after each file returns. A cancel during a file makes
                    ' UpdateSQLServerDatabase return early with an empty result, and this
                    ' turns it into a cancel error, so the run stops as a failure and the file
                    ' stays in FilesNotRun.
                    RetStruct = New ErrorStructure
                    RetStruct.ErrorMessage = "Process Cancelled by the user"
                    RetStruct.File = File
                    RetStruct.ErrorCmdText = ""
                End If

                ' ErrorStructure is a structure, so "no error" is its default value with a
                ' null ErrorMessage. Any message ends the run here, leaving later files unrun
                ' and unrecorded.
                If RetStruct.ErrorMessage IsNot Nothing Then

                    'Tell the user what happened
                    'Trigger a Finished File event
                    Dim endTime As System.DateTime = System.DateTime.Now
                    Dim timeTaken As System.TimeSpan = endTime.Subtract(startTime)
                    Me.OnSQLFileProcessFinished(New SQLFileFinishedEventArgs(False, RetStruct, FilesRun, FilesNotRun, timeTaken))

                    'Stop the process from running any further
                    Exit Sub
                End If

                'Successful file import
                FilesRun.Add(File)
                ' Removed by reference, since the same SQLFile object was added above.
                FilesNotRun.Remove(File)

                ' special script - change the connection string to the database - replace with db created in script

                Dim strNote As String = ""
                ' Only the first file of a new-database run creates the database, so from here
                ' on the connection points at it instead of master. Its version record also
                ' gets a note marking it as the creating script. Example: "...Initial
                ' Catalog=master" becomes "...Initial Catalog=Sales;".
                If settings.IsNewDatabase And File.SQLFileInfo.FullName = files(0).SQLFileInfo.FullName Then
                    ' change connection string from master to the new database
                    settings.Connection = SetValueInQueryString(settings.Connection, "Initial Catalog", dbName)
                    strNote = "SSWSQLDeploy: Database created in this script, don’t delete this record"
                End If
                ' Cleared after every file so the new-database handling above applies to the
                ' first file only.
                settings.IsNewDatabase = False

                ' Done only after the first file, so in a new-database run the table is
                ' created inside the database that script just made.
                If File Is files.Item(0) AndAlso settings.ShouldUpdateVersionTable AndAlso Not zsDataVersionTableExists(settings) Then
                    ' This is the first SQL Deploy upgrade and the _zsDataVersion table does not exist, create it
                    Try
                        ' A failure here is reported as a failed finished event rather than an
                        ' exception, even though the first file has already run and is listed
                        ' in FilesRun.
                        zsDataVersionTableCreate(settings)
                    Catch ex As Exception
                        Dim RetStructError As ErrorStructure
                        RetStructError.ErrorMessage = "There was an error creating the _zsDataVersion table"
                        RetStructError.File = File
                        RetStructError.ErrorCmdText = ""
                        ' Trigger a Finished File event
                        Dim endTime As System.DateTime = System.DateTime.Now
                        Dim timeTaken As System.TimeSpan = endTime.Subtract(startTime)
                        Me.OnSQLFileProcessFinished(New SQLFileFinishedEventArgs(False, RetStructError, FilesRun, FilesNotRun, timeTaken))
                        'Stop the process from running any further
                        Exit Sub
                    End Try
                End If

                ' Record the script in the _zsDataVersion table (only if the script is completed successfully)
                If settings.ShouldUpdateVersionTable Then
                    ' Written only after the file's statements have all run, so a file that
                    ' failed never gets a version record. An exception here goes to the outer
                    ' Catch and the error event.
                    zsDataVersionTableUpdate(settings, File, strNote)
                End If

            Next

            ' ReconcileScripts passes False so it can raise its own finished event after the
            ' comparison.
            If raiseSuccessEvent Then

                'Trigger a Finished File event
                Dim endTime As System.DateTime = System.DateTime.Now
                Dim timeTaken As System.TimeSpan = endTime.Subtract(startTime)
                Me.OnSQLFileProcessFinished(New SQLFileFinishedEventArgs(True, Nothing, FilesRun, FilesNotRun, timeTaken))

            End If

        Catch e As Exception
            ' A thrown exception ends the run with only this error event and no finished
            ' event.
            Me.OnUpgradeDatabaseError(New UpgradeDatabaseErrorArgs(e))
        End Try
    End Sub

    ''' <summary>
    ''' Creates the version table by running _zsDataVersion.sql from the application folder
    ''' through the same statement runner as normal scripts. If the file is missing, it is first
    ''' written out from the resource embedded in this assembly.
    ''' </summary>
    Sub zsDataVersionTableCreate(ByVal settings As Settings)
        Dim filename As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory(), "_zsDataVersion.sql")

        Dim versionFile As New SQLFile
        If Not File.Exists(filename) Then
            Try
                Dim thisAssembly As Assembly = Assembly.GetExecutingAssembly()
                Dim stream As Stream = thisAssembly.GetManifestResourceStream(thisAssembly.GetName().Name & "." & "_zsDataVersion.sql")
                Dim sr As New StreamReader(stream)
                ' The resource is copied to disk once, so later calls read the file directly.
                Dim sw As StreamWriter = File.CreateText(filename)
                sw.Write(sr.ReadToEnd)
                sw.Flush()
                sw.Close()
                sr.Close()
            Catch ex As Exception
                Throw New Exception("There was an error trying to create the file '" & filename & "'")
            End Try
        End If
        Try
            versionFile.SQLFileInfo = New FileInfo(filename)
        Catch ex As Exception
            Throw New Exception("Cannot find the _zsDataVersion.sql file. Please re-install SQLDeploy")
        End Try
        ' Goes through UpdateSQLServerDatabase, so it raises the usual status events and
        ' follows the same transaction rules as any script.
        Dim retStruct As ErrorStructure = UpdateSQLServerDatabase(versionFile, settings)

        If Not retStruct.ErrorMessage Is Nothing Then
            ' Turns the returned statement error into an exception, which UpgradeDatabase
            ' catches and reports as a failed finished event.
            Throw New Exception(retStruct.ErrorMessage)
        End If
    End Sub

    ''' <summary>
    ''' Queries INFORMATION_SCHEMA in whichever database the connection's Initial Catalog names,
    ''' so the answer depends on where settings.Connection currently points.
    ''' </summary>
    Function zsDataVersionTableExists(ByVal settings As Settings) As Boolean

        Dim cn As New SqlConnection(settings.Connection)
        Try
            cn.Open()
            ' Matches on the table name alone, in any schema.
            Dim cmd As New SqlCommand("select count(*) from INFORMATION_SCHEMA.Tables where TABLE_NAME='_zsDataVersion'", cn)
            Dim Result As Integer
            Result = Integer.Parse(cmd.ExecuteScalar.ToString)
            'If the script returned 0 then the table doesn't exist.
            If Result = 0 Then
                Return False
            Else
                Return True
            End If

        Finally
            ' The connection is closed even when the query throws; the exception itself still
            ' propagates.
            cn.Close()
        End Try

    End Function

    ''' <summary>
    ''' Returns the file name of the most recently recorded script, taken from the row with the
    ''' highest ChangeId. It throws only when the table is missing.
    ''' </summary>
    Function zsDataVersionTableLastRunScript(ByVal settings As Settings) As String

        If Me.zsDataVersionTableExists(settings) = False Then
            Throw New Exception("SQL Deploy was unable to locate the last run script from the _zsDataVersion table.")
        Else

            Dim scriptFilename As String = String.Empty
            Dim cn As New SqlConnection(settings.Connection)

            Try
                cn.Open()
                Dim cmd As New SqlCommand("SELECT ScriptFile FROM _zsDataVersion ORDER BY ChangeId DESC", cn)
                Dim dr As SqlDataReader = cmd.ExecuteReader
                ' With an empty table, the column read below throws; the Catch swallows that
                ' and the result stays an empty string.
                dr.Read()
                scriptFilename = dr("ScriptFile").ToString

                ' Parse out the filename from the full path and filename
                Dim index As Integer = scriptFilename.LastIndexOf("\") + 1
                ' Strips any directory part. Example: for "C:\scripts\002.sql" the last "\" is
                ' at position 10, so index is 11 and "002.sql" is kept. Without a backslash,
                ' index is 0 and the value stays whole.
                If index > 1 Then
                    scriptFilename = scriptFilename.Substring(index, scriptFilename.Length - index)
                End If

            Catch ex As Exception ' do nothing
            Finally
                cn.Close()
            End Try

            ' An empty string whenever the read failed.
            Return scriptFilename

        End If

    End Function

    ''' <summary>
    ''' Inserts one row per successfully run file, recording its folder and name, a tag with the
    ''' running user and machine, and this library's major.minor version.
    ''' </summary>
    Private Sub zsDataVersionTableUpdate(ByVal settings As Settings, ByVal File As SQLFile, Optional ByVal strNote As String = "")
        ' SSWSQLDeploy/UserName/MachineName
        Dim strEmp As String = "SSWSQLDeploy/" & Environment.UserName & "/" & Environment.MachineName

        Dim cn As New SqlConnection(settings.Connection)
        Try
            Dim sbSQL As StringBuilder
            Dim cmd As SqlCommand
            Try
                sbSQL = New StringBuilder()

                sbSQL.Append("INSERT INTO [_zsDataVersion] (")
                sbSQL.Append("ScriptPath, ")
                sbSQL.Append("ScriptFile, ")
                ' The Note column and its parameter are added together only when a note is
                ' given, so the column and value lists always line up.
                If strNote.Length > 0 Then
                    sbSQL.Append("Note, ")
                End If
                sbSQL.Append("EmpUpdated, ")
                sbSQL.Append("SQLDeployVersion ")
                sbSQL.Append(") VALUES (")
                sbSQL.Append("@ScriptPath, ")
                sbSQL.Append("@ScriptFile, ")
                If strNote.Length > 0 Then
                    sbSQL.Append("@Note, ")
                End If
                sbSQL.Append("@EmpUpdated, ")
                sbSQL.Append("'" & Assembly.GetExecutingAssembly().GetName().Version.Major.ToString & "." & Assembly.GetExecutingAssembly().GetName().Version.Minor.ToString & "' ")
                sbSQL.Append(")")

                cn.Open()
                cmd = New SqlCommand(sbSQL.ToString, cn)
                cmd.Parameters.AddWithValue("@ScriptPath", File.SQLFileInfo.Directory.FullName)
                cmd.Parameters.AddWithValue("@ScriptFile", File.SQLFileInfo.Name)
                If strNote.Length > 0 Then
                    cmd.Parameters.AddWithValue("@Note", strNote)
                End If
                cmd.Parameters.AddWithValue("@EmpUpdated", strEmp)
                cmd.ExecuteNonQuery()
            Catch ex As Exception
                ' Prefixes the method name to database errors; UpgradeDatabase's outer Catch
                ' then reports them through the error event.
                Throw New Exception("Error: UpdatezsDataVersionTable - " & ex.Message)
            End Try
        Finally
            cn.Close()
        End Try

    End Sub

#Region "Run the file against the database"
    ''' <summary>
    ''' Executes the contents of the SQLFile object against the database specified in the connection object using the username and password credentials.
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function UpdateSQLServerDatabase(ByVal file As SQLFile, ByVal settings As Settings) As ErrorStructure
        'Returns an empty ErrorStructure if everything is OK, otherwise the details of the error.

        Dim tran As SqlTransaction = Nothing
        ' Each file gets its own connection, so a transaction covers at most one file, and
        ' earlier files stay committed when a later one fails.
        Dim cn As New SqlConnection(settings.Connection)

        ' If the object doesn't support transactions (e.g. CREATE DATABASE) then don't use one
        Dim supportsTransactions As Boolean = file.CanUseTransaction

        ' An empty file raises an exception to the caller instead of returning an
        ' ErrorStructure.
        If file.SQLFileSteps.Count = 0 Then Throw New Exception("This script file is empty")

        Try
            Try
                cn.Open()
                ' A transaction is used only when the file allows one and failures should stop
                ' the run. With ContinueIfSQLFails, each statement commits on its own, so
                ' later statements can still run after one fails.
                If supportsTransactions AndAlso Not settings.ContinueIfSQLFails Then tran = cn.BeginTransaction()
            Catch e As Exception
                Throw New Exception("There was an error opening the database connection" & ControlChars.NewLine & ControlChars.NewLine & "The Error is: " & e.Message)
            End Try

            ' A 0% status is raised before the first statement.
            Me.OnSQLFileProcessStatus(New SQLFileStatusEventArgs("", "", file, 0))

            Dim cmd As SqlCommand

            Dim SQLStatement As String
            Dim i As Integer = 0

            'Loop for each of the statements in the SQL file and execute them.
            For Each SQLStatement In file.SQLFileSteps

                ' Returns the empty result. The Finally then closes the connection, which
                ' rolls back an open, uncommitted transaction, so an open transaction's
                ' statements are undone.
                If mIsCancelled = True Then Return Nothing

                i += 1

                ' Shows the step number and at most the first 100 characters of the statement.
                Dim SQLStep As String = "Processing SQL statement: " & i.ToString & " ..." & ControlChars.NewLine & Microsoft.VisualBasic.Left(SQLStatement, 100)
                Dim msg As String = "Processing SQL file: " & file.SQLFileInfo.Name

                ' The percentage after this statement, rounded: step 1 of 3 gives 33.33,
                ' reported as 33, and the last step always gives 100.
                Me.OnSQLFileProcessStatus(New SQLFileStatusEventArgs(msg, SQLStep, file, Convert.ToInt32(i / file.SQLFileSteps.Count * 100)))

                If supportsTransactions Then
                    ' When tran is Nothing (continue-on-failure mode), the command runs
                    ' outside any transaction.
                    cmd = New SqlCommand(SQLStatement, cn, tran)
                Else
                    cmd = New SqlCommand(SQLStatement, cn)
                End If
                Try
                    cmd.ExecuteNonQuery()
                Catch ex As Exception
                    'Log the issue in the errorStructure
                    ' if continue on error is true, carry on with the next statement
                    If supportsTransactions And Not settings.ContinueIfSQLFails Then tran.Rollback()
                    ' In continue mode the failure is dropped and the loop moves on, so the
                    ' file still counts as successful. Otherwise the failed statement and its
                    ' message are returned after the rollback.
                    If Not settings.ContinueIfSQLFails Then
                        Dim ErrorStruct As ErrorStructure
                        ErrorStruct.ErrorMessage = ex.Message
                        ErrorStruct.File = file
                        ErrorStruct.ErrorCmdText = SQLStatement
                        Return ErrorStruct
                    End If
                End Try
            Next
            ' Commits only after every statement has succeeded.
            If supportsTransactions AndAlso Not settings.ContinueIfSQLFails Then tran.Commit()

        Finally
            cn.Close()
        End Try
        ' The 100% event is raised only after a full pass; error and cancel returns skip it.
        Me.OnSQLFileProcessStatus(New SQLFileStatusEventArgs("", "", file, 100))

        ' Nothing gives a default ErrorStructure, whose null ErrorMessage means success.
        Return Nothing
    End Function
#End Region

#Region "Utility methods"
    ''' <summary>
    ''' Sets a key in a connection string. The regex takes the key, "=", and the shortest value
    ''' up to the next ";" or the end, and every match is replaced by key=value; a missing key
    ''' is appended. Example: ("Server=x;Initial Catalog=db", "Initial Catalog", "master") gives
    ''' "Server=x;Initial Catalog=master;", and ("Server=x", "Pooling", "False") gives
    ''' "Server=x;Pooling=False;".
    ''' </summary>
    Function SetValueInQueryString(ByVal queryString As String, ByVal item As String, ByVal value As String) As String
        Dim re As New Regex(item & "=(.*?)(;|$)")
        Dim m As Match = re.Match(queryString)
        If m.Success Then
            Return re.Replace(queryString, String.Format(item & "={0};", value))
        Else
            Return queryString.TrimEnd(";"c) & ";" & item & "=" & value & ";"
        End If
    End Function
#End Region

End Class


''' <summary>
''' Progress report for one step: a message, a snippet of the statement being run, the file
''' (Nothing for reconcile stages) and a percentage.
''' </summary>
Public Class SQLFileStatusEventArgs
    Inherits System.EventArgs

    Private m_SQLText As String
    Private m_message As String
    Private m_file As SQLFile
    Private m_percentComplete As Integer
    Public Sub New(ByVal Message As String, ByVal SQLText As String, ByVal file As SQLFile, ByVal percentComplete As Integer)
        m_SQLText = SQLText
        m_message = Message
        m_file = file
        m_percentComplete = percentComplete
    End Sub
    ReadOnly Property SQLText() As String
        Get
            Return m_SQLText
        End Get
    End Property
    ReadOnly Property Message() As String
        Get
            Return m_message
        End Get
    End Property
    ReadOnly Property File() As SQLFile
        Get
            Return m_file
        End Get
    End Property
    ''' <summary>
    ''' A percentage from 0 to 100 within the current file, or a stage value of 25, 50 or 75
    ''' during a reconcile.
    ''' </summary>
    ReadOnly Property PercentComplete() As Integer
        Get
            Return m_percentComplete
        End Get
    End Property
End Class


''' <summary>
''' Outcome of a whole run: a success flag, the error that stopped it if any, which files ran
''' and which did not, and the time elapsed since the run started.
''' </summary>
Public Class SQLFileFinishedEventArgs
    Inherits System.EventArgs

    Private m_success As Boolean
    ''' <summary>
    ''' Holds a default value, with a null ErrorMessage, when the run succeeded.
    ''' </summary>
    Private m_errorStructure As ErrorStructure
    Private m_filesRun As SQLFileCollection
    Private m_filesNotRun As SQLFileCollection
    Private m_timeTaken As TimeSpan

    Public Sub New(ByVal isSuccess As Boolean, ByVal errorStructure As ErrorStructure, ByVal filesRun As SQLFileCollection, ByVal filesNotRun As SQLFileCollection, ByVal timeTaken As TimeSpan)
        m_success = isSuccess
        m_errorStructure = errorStructure
        m_filesRun = filesRun
        m_filesNotRun = filesNotRun
        m_timeTaken = timeTaken
    End Sub
    ReadOnly Property IsSuccess() As Boolean
        Get
            Return m_success
        End Get
    End Property
    ReadOnly Property ErrorStructure() As ErrorStructure
        Get
            Return m_errorStructure
        End Get
    End Property
    ReadOnly Property FilesRun() As SQLFileCollection
        Get
            Return m_filesRun
        End Get
    End Property
    ReadOnly Property FilesNotRun() As SQLFileCollection
        Get
            Return m_filesNotRun
        End Get
    End Property
    ReadOnly Property TimeTaken() As TimeSpan
        Get
            Return m_timeTaken
        End Get
    End Property
End Class

''' <summary>
''' Describes what stopped a run: the server or cancel message, the statement text (empty for
''' cancels and version-table errors) and the file involved. A default value means no error.
''' </summary>
Public Structure ErrorStructure
    Public ErrorMessage As String
    Public ErrorCmdText As String
    Public File As SQLFile
End Structure
