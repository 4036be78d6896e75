Option Strict On
Option Explicit On 

Imports CYVETO.SQLDeploy.Business
Imports System.Text

''' <summary>
''' Runs the wizard's final step, either creating or upgrading the target database from the selected
''' SQL script files or, in reconcile mode, reconciling them. LoadForm fills the labels from the shared
''' globals gsettings, gsqlFiles and gstrLastScriptRun, and OnFinish then starts the
''' DatabaseUpgrader run with the status form showing. While scripts run, the upgrader raises events
''' that update progress, report errors and finally report success or failure. On failure the user
''' can edit the failing script in Notepad and rerun the files that had not yet run. Cancel on the
''' status form sets the upgrader's IsCancelled flag.
''' </summary>
Friend Class frmStep70Finished
    Inherits CYVETO.SQLDeploy.WindowsUI.frmBase

#Region "  Windows Form Designer "

    ''' <summary>
    ''' One status form serves both the first run and any retry, so the finished handler hides it
    ''' rather than closing it.
    ''' </summary>
    Private WithEvents mStatusForm As New zsfrmStatus
    ''' <summary>
    ''' Its SQLFileProcessStatus, UpgradeDatabaseError and SQLFileProcessFinished events drive all
    ''' feedback after OnFinish starts a run.
    ''' </summary>
    Private WithEvents databaseUpgrader As New DatabaseUpgrader

#End Region

#Region "Upgrade Support "
    Private Shared m_vb6FormDefInstance As frmStep70Finished
    Private Shared m_InitializingDefInstance As Boolean
    Public Shared Property DefInstance() As frmStep70Finished
        Get
            ' A disposed form cannot be shown again, so a closed instance is replaced. The flag
            ' tells the designer constructor to register the new object as the default instance.
            If m_vb6FormDefInstance Is Nothing OrElse m_vb6FormDefInstance.IsDisposed Then
                m_InitializingDefInstance = True
                m_vb6FormDefInstance = New frmStep70Finished
                m_InitializingDefInstance = False
            End If
            Return m_vb6FormDefInstance
        End Get
        Set(ByVal Value As frmStep70Finished)
            m_vb6FormDefInstance = Value
        End Set
    End Property
#End Region

    Private Shared frmThis As frmStep70Finished
    ''' <summary>
    ''' This lazy instance is separate from DefInstance and is created once, with no check for
    ''' disposal. Other steps navigate to it.
    ''' </summary>
    Public Shared ReadOnly Property Instance() As frmStep70Finished
        Get
            If frmThis Is Nothing Then
                frmThis = New frmStep70Finished
            End If
            Return frmThis
        End Get
    End Property

    Protected Overrides Sub OnLoad(ByVal e As System.EventArgs)
        MyBase.OnLoad(e)
        ' The base load runs first, so the description label is hidden after the base class has
        ' set it up.
        MyBase.lblDescription.Visible = False
        FillTitleDescription()
    End Sub

    ''' <summary>
    ''' Must run before the form is shown. Outside reconcile mode gsqlFiles must hold at least one
    ''' file, or the Item(Count - 1) lookup throws.
    ''' </summary>
    Public Sub LoadForm()
        btnNext.Enabled = False
        btnFinish.Enabled = True
        lblInfo.Visible = False
        lblLastInfo.Text = "The CYVETO SQL Script Wizard has all information it needs to create a new database or upgrade the existing database."
        pnlUpgradeDatabase.Visible = False

        If gsettings.Mode = UserModeEnum.ReconcileMode Then
            lblLastInfo.Text = "The CYVETO SQL Script Wizard has all information it needs to create the temporary database. The two databases will then be scripted to file so that a comparison can be performed."
        Else
            If gstrLastScriptRun.Length = 0 Then
                ' This writes the global itself, so later readers see "UNKNOWN" rather than an
                ' empty string.
                gstrLastScriptRun = "UNKNOWN"
            End If
            pnlUpgradeDatabase.Visible = True
            lblNumberOfFiles.Text = gsqlFiles.Count.ToString()
            lblFromScriptVersion.Text = gstrLastScriptRun
            ' The last file in the list names the target version. For example, with 5 files this
            ' reads Item(4).
            lblToScriptVersion.Text = gsqlFiles.Item(gsqlFiles.Count - 1).SQLFileInfo.Name
        End If
    End Sub

    Protected Overrides Sub OnBack()
        Try
            ' Navigates back to step 60's shared Instance.
            MyBase.OnBack(frmStep60ValidateConnection.Instance)
        Catch ex As Exception
            Beep()
            MessageBox.Show("Error: " & Err.Number & " " & Err.Description, "btnBack_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Protected Overrides Sub OnFinish()
        btnFinish.Enabled = False
        Cursor = Cursors.WaitCursor
        ' Pumps messages so the disabled button and wait cursor are painted before the long call
        ' starts.
        System.Windows.Forms.Application.DoEvents()
        Try

            If gsettings.Mode = UserModeEnum.ReconcileMode Then
                mStatusForm.FormShow()
                mStatusForm.CancelEnabled = True
                databaseUpgrader.ReconcileScripts(gsqlFiles, gsettings, True)
            Else
                ' Because And does not short-circuit, the table-existence query runs even for a
                ' new database or when the version update is off.
                If (Not gsettings.IsNewDatabase And gsettings.ShouldUpdateVersionTable And (Not databaseUpgrader.zsDataVersionTableExists(gsettings))) Then
                    Beep()
                    Dim result As DialogResult = MessageBox.Show("You have selected to update the _zsDataVersion table however this table does not exist in this database or is in the incorrect format." & vbCrLf & "Do you want to create it?", "Missing _zsDataVersion table", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
                    If result = DialogResult.Yes Then
                        databaseUpgrader.zsDataVersionTableCreate(gsettings)
                    ElseIf result = DialogResult.No Then
                        ' Answering No turns off the version update for this run, and the success
                        ' message then asks the user to update the table by hand.
                        gsettings.ShouldUpdateVersionTable = False
                    Else
                        Beep()
                        MessageBox.Show("Logic Error")
                    End If
                End If
                mStatusForm.FormShow()
                mStatusForm.CancelEnabled = True
                databaseUpgrader.UpgradeDatabase(gsqlFiles, gsettings, "", True)
            End If

            ' Marks the database as existing, so a later run from this form is treated as an
            ' upgrade.
            gsettings.IsNewDatabase = False
        Catch ex As Exception
            Beep()
            MessageBox.Show(ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Cursor = Cursors.Default
            ' Restores the cursor and the Finish button so the user can try again. Exit Sub skips
            ' CancelUnloadAll, which keeps the wizard open.
            btnFinish.Enabled = True
            Exit Sub
        End Try
        Cursor = Cursors.Default
        gintMsg = 1
        CancelUnloadAll()
    End Sub

    Protected Overrides Sub FillTitleDescription()

        If gsettings.Mode = UserModeEnum.ReconcileMode Then
            lblTitle.Text = "Reconcile your database"
            lblDescription.Text = ""
        Else
            lblTitle.Text = "Upgrade your database"
            lblDescription.Text = ""
        End If
    End Sub

    Private Sub databaseUpgrader_SQLFileProcessStatus(ByVal sender As Object, ByVal e As SQLFileStatusEventArgs) Handles databaseUpgrader.SQLFileProcessStatus

        ' A blank message keeps the previous text while the percentage still advances. DoEvents
        ' lets the status form repaint and handle a Cancel click during the run.
        If Not (e.Message + e.SQLText).Trim = "" Then
            mStatusForm.FormText = e.Message + vbCrLf + e.SQLText
        End If
        mStatusForm.PercentValue = e.PercentComplete
        System.Windows.Forms.Application.DoEvents()
    End Sub

    Private Sub databaseUpgrader_UpgradeDatabaseError(ByVal sender As Object, ByVal e As UpgradeDatabaseErrorArgs) Handles databaseUpgrader.UpgradeDatabaseError
        Try
            ' Errors from closing the form are ignored so the error message is still shown.
            mStatusForm.Close()
        Catch ex As Exception
        End Try
        Cursor.Current = Cursors.Default
        System.Windows.Forms.Application.DoEvents()
        Beep()
        MessageBox.Show("Error: " + e.ErrorException.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
    End Sub

    Private Sub databaseUpgrader_SQLFileProcessFinished(ByVal sender As Object, ByVal e As SQLFileFinishedEventArgs) Handles databaseUpgrader.SQLFileProcessFinished
        mStatusForm.Visible = False
        Cursor.Current = Cursors.Default
        System.Windows.Forms.Application.DoEvents()
        If e.IsSuccess = False Then
            ' ReconcileScripts reports a database that differs from its scripts with no error
            ' details (no file): ExamDiff has listed the differences by then.
            If e.ErrorStructure.File Is Nothing Then
                Beep()
                MessageBox.Show("The database differs from the selected SQL scripts." & vbCrLf & "ExamDiff has listed the differences.", "Reconcile", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If
            Dim commandText As String = e.ErrorStructure.ErrorCmdText
            ' Long commands are shortened for the dialog. A 1000-character command shows its first
            ' 300 characters followed by "...".
            If commandText.Length > 300 Then
                commandText = commandText.Substring(0, 300) & vbCrLf & "..."
            End If
            Beep()
            MessageBox.Show("Error in processing the file " & e.ErrorStructure.File.SQLFileInfo.Name & vbCrLf _
            & vbCrLf & "SQLStatement = " & commandText & vbCrLf & vbCrLf _
            & "The Error is: " & e.ErrorStructure.ErrorMessage, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)

            Dim result As DialogResult
            Beep()
            result = MessageBox.Show("Do you want to open up the file ‘" & e.ErrorStructure.File.SQLFileInfo.Name & "’ and make changes?", "Modify File", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
            If result = DialogResult.Yes Then
                ' Process.Start can return Nothing when no new process is started. The empty Catch
                ' absorbs the resulting error, and the code moves on to the retry prompt.
                Dim notePadProcess As Process = Process.Start("notepad.exe", e.ErrorStructure.File.SQLFileInfo.FullName)
                Try
                    notePadProcess.WaitForExit()
                Catch ex As Exception
                End Try

                Beep()
                result = MessageBox.Show("Do you want to attempt to run this script again?", "Retry File", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
                If result = DialogResult.Yes Then
                    If Not (e.ErrorStructure.File.SQLFileInfo.Exists) Then
                        Beep()
                        MessageBox.Show("Couldn't find file : '" & e.ErrorStructure.File.SQLFileInfo.FullName & "'")
                    Else
                        Cursor.Current = Cursors.WaitCursor
                        mStatusForm.Visible = True
                        System.Windows.Forms.Application.DoEvents()
                        ' The cancel flag is cleared, and the edited file is reread from disk
                        ' before only the unrun files are rerun. When that run finishes, this
                        ' handler fires again, so the user can repeat the edit-and-retry loop.
                        databaseUpgrader.IsCancelled = False
                        e.ErrorStructure.File.ReloadFileContent()
                        databaseUpgrader.UpgradeDatabase(e.FilesNotRun, gsettings, "", True)
                        Cursor.Current = Cursors.Default
                    End If
                Else
                    Exit Sub
                End If
            Else
                ' The first file that was not run is the one that failed.
                Dim strMessage As String = "Couldn't upgrade the database" & vbCrLf & vbCrLf & "Upgrade failed on script " & e.FilesNotRun.Item(0).SQLFileInfo.Name & vbCrLf & vbCrLf
                strMessage = strMessage & "Please contact your database administrator."
                Beep()
                MessageBox.Show(strMessage, "Error", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            End If
        Else
            Dim displayfilesStringBuilder As StringBuilder = New StringBuilder
            Dim index As Integer
            For index = 0 To e.FilesRun.Count - 1
                ' Lists of more than 9 files are shortened. With 12 files, indexes 0 to 5 are
                ' listed, index 6 adds two "..." lines, indexes 7 and 8 are skipped, and 9 to 11
                ' are listed. Lists of 9 or fewer are shown in full.
                If index = 6 And e.FilesRun.Count > 9 Then
                    displayfilesStringBuilder.Append("..." & vbCrLf & "..." & vbCrLf)
                ElseIf index > 6 And index < e.FilesRun.Count - 3 And e.FilesRun.Count > 9 Then
                Else
                    displayfilesStringBuilder.Append(e.FilesRun.Item(index).SQLFileInfo.Name & vbCrLf)
                End If
            Next

            Dim strMessage As String
            If gsettings.IsNewDatabase = True Then
                strMessage = "Successfully created a new database '"
            Else
                strMessage = "Successfully upgraded the database '"
            End If

            ' The database name is the Initial Catalog value from the connection string.
            strMessage = strMessage & gsettings.GetValueFromConnectionString("Initial Catalog") + "'" + vbCrLf + vbCrLf
            strMessage = strMessage & "These SQL script files were run:" & vbCrLf & displayfilesStringBuilder.ToString
            If Not gsettings.ShouldUpdateVersionTable Then
                strMessage = strMessage & vbCrLf + vbCrLf + "SQL Deploy did not update the _zsDataVersion table." + vbCrLf + "Please, update that table manually"
            End If
            Beep()
            MessageBox.Show(strMessage, "Result", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End If
    End Sub

    Private Sub mStatusForm_CancelButtonClick(ByVal sender As Object, ByVal e As Boolean) Handles mStatusForm.CancelButtonClick
        ' The upgrader reads this flag to stop the run.
        databaseUpgrader.IsCancelled = e
    End Sub

End Class
