Option Strict On
Imports CYVETO.SQLDeploy.Business


Public Class frmStep40SelectSQLFiles
    Inherits frmBase

#Region " Windows Form Designer generated code "

    ''' <summary>
    ''' Every call to Instance returns this one shared instance, so going back and then forward
    ''' in the wizard shows the same form with its folder, grid and check states unchanged.
    ''' </summary>
    Private Shared frmThis As frmStep40SelectSQLFiles 'Only want a single instance of the form
    Public Shared ReadOnly Property Instance() As frmStep40SelectSQLFiles
        Get
            ' The instance is created on first access, which runs InitializeComponent then; it
            ' is never reset here.
            If frmThis Is Nothing Then frmThis = New frmStep40SelectSQLFiles
            Return frmThis
        End Get
    End Property

    Public Sub New()
        MyBase.New()
        'This call is required by the Windows Form Designer.
        Me.InitializeComponent()
        'Add any initialization after the InitializeComponent() call

    End Sub

#End Region

    ''' <summary>
    ''' Holds the files found in the chosen folder and their IsEnabled flags. SqlFilesDataSet1
    ''' is the grid's copy: FillDataSet pushes the finder's flags to the grid, and
    ''' FillFromDataSet pulls the grid's check boxes back into the finder.
    ''' </summary>
    Private mfileFinder As New SQLFileFinder

    Protected Overrides Sub OnNext()
        ' Next stays disabled while the step works, which guards against a double click
        ' starting two transitions.
        btnNext.Enabled = False
        Me.Cursor = Cursors.WaitCursor
        Dim frm As frmStep50ScriptType
        ' SelectedCount also sets btnNext.Enabled from the grid rows, so if no row is checked,
        ' Next stays disabled after the early exit below.
        Dim intSelectedFiles As Integer = Me.SelectedCount
        gsettings.FolderPath = Me.ctlSQLScriptFolder.Text.Trim
        ' Stores the folder with a trailing backslash, so a typed "C:\Scripts" is kept as
        ' "C:\Scripts\" for later steps that append file names.
        If Strings.Right(Me.ctlSQLScriptFolder.Text.Trim, 1) <> "\" Then gsettings.FolderPath = gsettings.FolderPath & "\"
        gsettings.ShouldUpdateVersionTable = True
        ' The grid's check boxes must be copied into the finder before EnabledFiles is read;
        ' without this step, ticks made in the grid since the last FillGrid would be lost.
        Me.mfileFinder.FillFromDataSet(Me.SqlFilesDataSet1)
        gsqlFiles.Clear()
        gsqlFiles = Me.mfileFinder.EnabledFiles
        Me.Cursor = Cursors.Default

        ' Stops here when nothing is checked, so the next step is never loaded with an empty
        ' file list.
        If gsqlFiles.Count = 0 Then
            Beep()
            MessageBox.Show("You must select at least one SQL file to run to continue", "Please select a file", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End If

        If gsqlFiles.Item(0).GetDatabaseName.Length = 0 Then
            gsettings.IsNewDatabase = False
        End If

        frm = frmStep50ScriptType.Instance
        ' LoadForm is called on the shared next-step form before it is shown, so that step
        ' builds its view from the settings stored above.
        frm.LoadForm()
        Me.OnNext(CType(frm, Form))

        ' Runs after the base navigation returns and re-enables Next on this form for the next
        ' time it is shown.
        btnNext.Enabled = True
    End Sub

    '
    ' Repopulates drop down with existing items from directory
    '
    Public Sub RefreshExistingList()
        ' Runs the folder handler directly, which rescans the current folder and rebuilds the
        ' grid; the handler ignores its sender and event arguments, so Nothing is accepted.
        Me.ctlSQLScriptFolder_TextChanged(Nothing, EventArgs.Empty)
    End Sub

    Protected Overrides Sub OnLoad(ByVal e As System.EventArgs)
        MyBase.OnLoad(e)
        FillTitleDescription()
        ' Once registered, every change to any SQLFiles column, including those made by
        ' FillDataSet, refreshes the run count and the Next button.
        AddHandler SqlFilesDataSet1.SQLFiles.ColumnChanged, New System.Data.DataColumnChangeEventHandler(AddressOf ColumnChangeEvent)
        ' Mono's bool column starts as if editing row 0 unchecked, and keeps its own copy of the
        ' cell it edits, shown and written back later: here and after each fill, drop that edit.
        dgSQLScriptFiles.EndEdit(DataGridBoolColumn1, dgSQLScriptFiles.CurrentRowIndex, True)
    End Sub

    Public Sub LoadForm()
        ' A TextBox raises TextChanged only when its text changes. Clearing it first means the
        ' assignment below always triggers a rescan, even when the folder is the same.
        Me.ctlSQLScriptFolder.Text = ""
        ' A folder already chosen in this session takes priority; otherwise the folder of the
        ' loaded XML file is used.
        If gsettings.FolderPath.Length > 0 Then
            Me.ctlSQLScriptFolder.Text = gsettings.FolderPath
        Else
            Me.ctlSQLScriptFolder.Text = gsettings.XMLFileInfo.DirectoryName
        End If
    End Sub

    Protected Overrides Sub OnBack()
        Dim frm As frmStep30RunMode
        frm = frmStep30RunMode.Instance
        MyBase.OnBack(CType(frm, Form))
    End Sub

    Protected Overrides Sub FillTitleDescription()

        Me.lblTitle.Text = "Select SQL Files"
        Me.lblDescription.Text = "In automatic mode this utility will select the SQL scripts to be run against your " & _
            "SQL Server Database."

    End Sub

    Private Sub btnBrowse_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnBrowse.Click
        Me.folderBrowserDialog.Description = "Select the folder containing the sql files :"
        ' The dialog opens at the XML file's folder rather than at the folder typed in the
        ' text box.
        Me.folderBrowserDialog.SelectedPath = gsettings.XMLFileInfo.DirectoryName
        Me.folderBrowserDialog.ShowNewFolderButton = False

        If Me.folderBrowserDialog.ShowDialog() = DialogResult.OK Then
            Dim strFolder As String
            strFolder = Me.folderBrowserDialog.SelectedPath
            If strFolder <> "" Then
                gsqlFiles.Clear()
                ' Setting the text raises TextChanged, and that handler rescans the new folder
                ' and refills the grid.
                ctlSQLScriptFolder.Text = strFolder
            End If
        End If
    End Sub

    Private Sub ColumnChangeEvent(ByVal sender As Object, ByVal e As System.Data.DataColumnChangeEventArgs)
        UpdateFileRunCount()
    End Sub

    ''' <summary>
    ''' This handler runs on every edit of the folder box, including each keystroke, so each
    ''' partial path typed is scanned.
    ''' </summary>
    Private Sub ctlSQLScriptFolder_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ctlSQLScriptFolder.TextChanged
        ' A fresh scan shows the default selection, so Reset has nothing to restore until a
        ' check box or Check All/Uncheck All changes it.
        Me.btnDefaultFiles.Enabled = False
        Me.Cursor = Cursors.WaitCursor
        ' Unlike OnNext, this stores the raw text without trimming or adding a trailing
        ' backslash.
        gsettings.FolderPath = Me.ctlSQLScriptFolder.Text

        mfileFinder.FillAdvanced(gsettings)
        ' Bind copy to dataset
        FillGrid()

        gstrLastScriptRun = mfileFinder.LastScriptRun

        Dim strConnection As String = ""
        If gsettings.IsConnectionValid(False, 5) = True Then
            strConnection = gsettings.Connection
        End If
        ' Warn user about New Database
        If strConnection = "" And Not gsettings.Mode = UserModeEnum.ReconcileMode Then
            Me.pnlNoDatabase.Visible = True
            Me.btnDefaultFiles.Visible = False
            Dim alertText As String = "No valid connection string to the database could be found. Because of this SQL Deploy cannot determine what files have already been run." & ControlChars.NewLine & "Please make sure only new script files are selected."
            Beep()
            MessageBox.Show(alertText, "Infomation", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Else
            Me.pnlNoDatabase.Visible = False
            Me.btnDefaultFiles.Visible = True
        End If
        Me.Cursor = Cursors.Default
        Beep()
    End Sub


    Private Sub btnDefaultFiles_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDefaultFiles.Click
        Me.btnDefaultFiles.Enabled = False
        Dim objFileFound As SQLFileFound
        ' Enumerates the finder itself, not the grid, so FillGrid below is needed to show the
        ' restored flags.
        For Each objFileFound In Me.mfileFinder
            objFileFound.IsEnabled = objFileFound.IsEnabledDefault
        Next
        FillGrid()
    End Sub

    Private Sub btnPreview_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPreview.Click
        ' CurrentRowIndex is -1 when the grid has no current row, for example when the folder
        ' holds no files.
        If Me.dgSQLScriptFiles.CurrentRowIndex < 0 Then
            Beep()
            MessageBox.Show("Please select a SQL script before attempting to preview it.", "Infomation", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End If
        Try
            ' Here we build the full path to the selected files
            Dim strFilePath As String
            Dim strSQLScriptFolder As String

            ' Column 1 of the table style is FileName; column 0 is the Enabled check box.
            Dim strFileName As String = Convert.ToString(dgSQLScriptFiles.Item(Me.dgSQLScriptFiles.CurrentRowIndex, 1))
            If Not strFileName = "" Then
                ' Add in the '\' if required
                strSQLScriptFolder = Me.ctlSQLScriptFolder.Text
                If Not strSQLScriptFolder.EndsWith("\") Then
                    strSQLScriptFolder = strSQLScriptFolder & "\"
                End If
                strFilePath = strSQLScriptFolder & strFileName
                ' Validate
                If System.IO.File.Exists(strFilePath) Then
                    ' Opens the shared report window with the file's text and sets its report
                    ' box to read-only.
                    frmReport.DefInstance.Show()
                    frmReport.DefInstance.bolPreviewSQLFile(strFilePath)
                    frmReport.DefInstance.ctlReport.ReadOnly = True
                Else
                    '
                    ' Error message about it being the wrong name directory etc.....
                    '
                    Beep()
                    MessageBox.Show("Could not find file '" & strFileName & "'", "Validation", MessageBoxButtons.OK, MessageBoxIcon.Error)
                End If
            ElseIf strFileName = "" Then
                '
                ' Error message about it being the wrong name directory etc.....
                '
                Beep()
                MessageBox.Show("Please select a file to view the sql script file", "Validation", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Else
                Beep()
                MessageBox.Show("Logic error")
            End If
        Catch ex As System.Exception
            Beep()
            MessageBox.Show("Error: " & CStr(Err.Number) & " " & Err.Description, "Validation", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Sub
        End Try
    End Sub

    Private Sub btnSelectAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSelectAll.Click
        ' Check All and Uncheck All change the finder and then push the result to the grid.
        ' Reset is enabled because the selection may now differ from the defaults.
        Me.mfileFinder.SetEnabledOnAllFiles(True)
        FillGrid()
        dgSQLScriptFiles.Refresh()
        Me.btnDefaultFiles.Enabled = True
    End Sub

    Private Sub btnSelectNone_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSelectNone.Click
        Me.BindingContext(Me.mfileFinder).CancelCurrentEdit()
        Me.mfileFinder.SetEnabledOnAllFiles(False)
        FillGrid()
        dgSQLScriptFiles.Refresh()
        Me.btnDefaultFiles.Enabled = True
    End Sub

    Private Sub dgSQLScriptFiles_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles dgSQLScriptFiles.MouseUp
        ' Index of the Enabled check-box column in the grid's table style.
        Dim intEnabledColumn As Integer = 0

        Dim myHitTestInfo As DataGrid.HitTestInfo = dgSQLScriptFiles.HitTest(e.X, e.Y)
        Dim objFileFound As SQLFileFound
        Try
            If myHitTestInfo.Type = DataGrid.HitTestType.Cell Then
                If myHitTestInfo.Column = intEnabledColumn Then
                    ' A single mouse-up on an Enabled cell flips the check box in one click.
                    ' The write goes to the bound dataset row, which also raises
                    ' ColumnChanged.
                    dgSQLScriptFiles.Item(myHitTestInfo.Row, myHitTestInfo.Column) = Not CBool(dgSQLScriptFiles.Item(myHitTestInfo.Row, myHitTestInfo.Column))
                    ' Drops Mono's copy of the edited cell (see OnLoad), so the grid keeps this value.
                    dgSQLScriptFiles.EndEdit(DataGridBoolColumn1, myHitTestInfo.Row, True)
                    UpdateFileRunCount()
                    ' Turns Reset on when any file in the finder differs from its default;
                    ' nothing here turns it off again.
                    Me.mfileFinder.FillFromDataSet(Me.SqlFilesDataSet1)
                    For Each objFileFound In Me.mfileFinder
                        If objFileFound.IsEnabled <> objFileFound.IsEnabledDefault Then
                            Me.btnDefaultFiles.Enabled = True
                        End If
                    Next
                End If
            End If
        Catch ex As System.Exception
        End Try
    End Sub


    Private Sub FillGrid()
        ' Pushes the finder's state into the dataset and then refreshes the count, keeping the
        ' label and the Next button in step with the grid.
        Me.mfileFinder.FillDataSet(Me.SqlFilesDataSet1)
        dgSQLScriptFiles.EndEdit(DataGridBoolColumn1, dgSQLScriptFiles.CurrentRowIndex, True)
        UpdateFileRunCount()
    End Sub

    Private Sub UpdateFileRunCount()
        ' For example, with 5 rows of which 2 are checked, the label reads "2 file(s) to run".
        Me.lblFileRunCount.Text = SelectedCount.ToString & " file(s) to run"
    End Sub

    Private Function SelectedCount() As Integer
        Dim intReturn As Integer
        ' Next is enabled if and only if at least one row is checked. Every count refresh
        ' therefore also gates the Next button.
        Me.btnNext.Enabled = False
        For Each row As SQLFilesDataSet.SQLFilesRow In Me.SqlFilesDataSet1.SQLFiles
            If row.IsEnabled Then
                intReturn += 1
                Me.btnNext.Enabled = True
            End If
        Next
        Return intReturn
    End Function

    Private Sub llTransaction_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles llTransaction.LinkClicked
        ' Opens the help page in the system's default handler for web addresses.
        System.Diagnostics.Process.Start("xdg-open", "http://www.vendor.example/KB/KB.asp?KBID=Q722325")
    End Sub
End Class
