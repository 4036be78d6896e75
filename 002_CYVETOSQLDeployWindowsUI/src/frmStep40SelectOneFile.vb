Option Strict Off
Option Explicit On
Imports System.IO
Imports CYVETO.SQLDeploy.Business

''' <summary>
''' Lets the user choose one SQL script for the deployment run. LoadForm pre-fills the path from the
''' shared settings and resolves it against the XML file's folder when needed. Browse and Preview
''' check the path before showing the script in the report form. On Next, the existing file goes
''' into the shared settings and into gsqlFiles, and control passes to the script-type step's cached
''' instance. The form is reached through either of two separate shared instances, DefInstance or
''' Instance.
''' </summary>
Friend Class frmStep40SelectOneFile
    Inherits frmBase

#Region "Default Instance"
    ''' <summary>
    ''' Backing field for DefInstance; the getter replaces it with a new form when it is Nothing or
    ''' already disposed.
    ''' </summary>
    Private Shared m_vb6FormDefInstance As frmStep40SelectOneFile
    Private Shared m_InitializingDefInstance As Boolean
    Public Shared Property DefInstance() As frmStep40SelectOneFile
        Get
            If m_vb6FormDefInstance Is Nothing OrElse m_vb6FormDefInstance.IsDisposed Then
                ' The flag tells the constructor that it is building the default instance, so the
                ' new form registers itself before the getter's assignment.
                m_InitializingDefInstance = True
                m_vb6FormDefInstance = New frmStep40SelectOneFile()
                m_InitializingDefInstance = False
            End If
            DefInstance = m_vb6FormDefInstance
        End Get
        Set(ByVal value As frmStep40SelectOneFile)
            m_vb6FormDefInstance = value
        End Set
    End Property
#End Region

    Public Sub New()
        MyBase.New()
        ' Only the first construction fills the default slot: either a build requested by
        ' DefInstance, or an instance of the application's start-up form type.
        If m_vb6FormDefInstance Is Nothing Then
            If m_InitializingDefInstance Then
                m_vb6FormDefInstance = Me
            Else
                ' Any exception from the entry-point lookup is swallowed, and the form is then
                ' built without becoming the default instance.
                Try
                    'For the start-up form, the first instance created is the default instance.
                    If System.Reflection.Assembly.GetExecutingAssembly.EntryPoint.DeclaringType Is Me.GetType Then
                        m_vb6FormDefInstance = Me
                    End If
                Catch
                End Try
            End If
        End If
        'This call is required by the Windows Form Designer.
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Cached instance behind Instance, kept apart from the DefInstance field, so the two
    ''' properties can return different forms.
    ''' </summary>
    Private Shared frmThis As frmStep40SelectOneFile
    Public Shared ReadOnly Property Instance() As frmStep40SelectOneFile
        Get
            If frmThis Is Nothing Then
                frmThis = New frmStep40SelectOneFile
            End If
            Instance = frmThis
        End Get
    End Property

    Private Sub btnBrowse_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles btnBrowse.Click
        Me.dlgOpenFile.Title = "Select SQL File (*.sql)"
        Me.dlgOpenFile.ShowReadOnly = False
        Me.dlgOpenFile.Filter = "SQL Script Files (*.sql)|*.sql"
        ' The text box's folder, or the folder of the file it names, is the dialog's starting
        ' folder.
        Me.dlgOpenFile.InitialDirectory = Me.ctlFileSQL.Text
        If File.Exists(Me.ctlFileSQL.Text) Then Me.dlgOpenFile.InitialDirectory = Path.GetDirectoryName(Me.ctlFileSQL.Text)
        ' The text box is overwritten only when the dialog ends with OK and a non-empty file name.
        If Me.dlgOpenFile.ShowDialog() = DialogResult.OK AndAlso Not Me.dlgOpenFile.FileName = vbNullString Then
            Me.ctlFileSQL.Text = Me.dlgOpenFile.FileName
        End If
    End Sub

    Private Sub btnPreview_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles btnPreview.Click
        Try
            ' Checks run in order: the path is not empty, the file exists, and the extension is
            ' ".sql" in any case. Only then is the report form shown, loaded with the file and
            ' made read-only.
            If ctlFileSQL.Text <> "" Then
                If bolFileExists(ctlFileSQL.Text) Then
                    If strFileExtension(ctlFileSQL.Text).ToLower = ".sql" Then
                        frmReport.DefInstance.Show()
                        frmReport.DefInstance.bolPreviewSQLFile(ctlFileSQL.Text)
                        frmReport.DefInstance.ctlReport.ReadOnly = True
                    Else
                        Beep()
                        System.Windows.Forms.MessageBox.Show("To use this option select file with extension 'sql'", "Validation", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    End If
                Else
                    If bolFileExists(ctlFileSQL.Text) = False Then
                        Beep()
                        System.Windows.Forms.MessageBox.Show("Could not find file '" & ctlFileSQL.Text & "'", "Validation", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Else
                        Beep()
                        MsgBox("Logic error")
                    End If
                End If
            ElseIf ctlFileSQL.Text = "" Then
                Beep()
                System.Windows.Forms.MessageBox.Show("To use this option select full path to a sql script file", "Validation", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Else
                Beep()
                MsgBox("Logic error")
            End If

        Catch ex As Exception
            Beep()
            System.Windows.Forms.MessageBox.Show("Error: " & Err.Number & " " & Err.Description, "Validation", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Protected Overrides Sub OnNext()
        ' Next stays disabled while the step runs and is re-enabled on every exit path, including
        ' the early return and the catch.
        btnNext.Enabled = False

        Try

            Me.Cursor = Cursors.WaitCursor
            ' The list is cleared before validation, so after a failed check it holds no files,
            ' and after success it holds exactly this one.
            gsqlFiles.Clear()

            If System.IO.File.Exists(ctlFileSQL.Text) = False Then
                Beep()
                System.Windows.Forms.MessageBox.Show("Couldn't find file '" & ctlFileSQL.Text & "'.", "Validation", MessageBoxButtons.OK, MessageBoxIcon.Error)
                ctlFileSQL.Focus()
                ctlFileSQL.SelectionStart = 0
                ctlFileSQL.SelectionLength = Len(ctlFileSQL.Text)
                Cursor = Cursors.Default
                btnNext.Enabled = True
                Return
            End If

            Dim file As New FileInfo(ctlFileSQL.Text)
            ' FullName turns a relative entry into an absolute path. The file's folder is stored
            ' alongside it as the run's folder path.
            gsettings.SelectedFile = file.FullName
            gsettings.FolderPath = file.DirectoryName

            gsqlFiles.Add(New SQLFile(file))

            ' This step is hidden before the script-type step is loaded and handed to the base
            ' navigation; it shows again when that fails.
            Me.Hide()

            Dim step5 As frmStep50ScriptType
            step5 = frmStep50ScriptType.Instance
            step5.LoadForm()
            OnNext(CType(step5, Form))
            Me.Cursor = Cursors.Default

        Catch ex As Exception
            Beep()
            MsgBox("Error: " & Err.Number & " " & Err.Description)
            btnNext.Enabled = True
            Me.Cursor = Cursors.Default
            Me.Show()
        End Try

        btnNext.Enabled = True
    End Sub

    Protected Overrides Sub OnBack()
        ' Back returns to the run-mode step's cached Instance.
        MyBase.OnBack(frmStep30RunMode.Instance)
    End Sub

    Protected Overrides Sub FillTitleDescription()
        lblTitle.Text = "Select a SQL script to run"
        lblDescription.Text = "Select the SQL script to run against the SQL Server database"
    End Sub
    Protected Overrides Sub OnLoad(ByVal e As EventArgs)
        MyBase.OnLoad(e)
        ' Title and description are filled after the base load has run.
        FillTitleDescription()
    End Sub

    Public Sub LoadForm()
        Me.ctlFileSQL.Text = ""
        ' Starts from the stored path, which may be relative.
        ctlFileSQL.Text = gsettings.SelectedFile

        ' A stored path that is missing as given but found beside the XML file is replaced by the
        ' joined path. For example, an XML folder of C:\Deploy and a stored "a.sql" become
        ' "C:\Deploy\a.sql".
        If Not System.IO.File.Exists(gsettings.SelectedFile) AndAlso System.IO.File.Exists(gsettings.XMLFileInfo.DirectoryName & "\" & gsettings.SelectedFile) Then
            gsettings.SelectedFile = gsettings.XMLFileInfo.DirectoryName & "\" & gsettings.SelectedFile
            ctlFileSQL.Text = gsettings.SelectedFile
        End If
    End Sub

End Class
