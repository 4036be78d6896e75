Option Strict On
Option Explicit On 

Imports CYVETO.SQLDeploy.Business
Imports System.IO
Imports Microsoft.ApplicationBlocks.ConfigurationManagement

Partial Public Class frmStep20XMLFile
    Inherits frmBase

    ''' <summary>
    ''' Builds the designer controls; rdoNewXML starts checked, so the new-file fields are the
    ''' active choice until OnLoad decides otherwise.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

#Region "Global Declarations"
    ''' <summary>
    ''' One shared instance backs every access through Instance, so text typed here survives moving
    ''' back and forward between wizard steps.
    ''' </summary>
    Shared frmThis As frmStep20XMLFile
    Public Shared ReadOnly Property Instance() As frmStep20XMLFile
        Get
            ' Created lazily on first access; later calls return the same form rather than a new
            ' one.
            If frmThis Is Nothing Then
                frmThis = New frmStep20XMLFile
            End If
            Return frmThis
        End Get
    End Property

#End Region '"Global Declarations"

#Region "Base Form Defaults for all History"

#Region "Load SetTitles Database Open/closing"

    ''' <summary>
    ''' Presets the path fields in order of precedence: the file already chosen in this session,
    ''' then the path remembered from the last successful run, then a default new file beside the
    ''' executable.
    ''' </summary>
    Protected Overrides Sub OnLoad(ByVal e As System.EventArgs)
        MyBase.OnLoad(e)
        FillTitleDescription()

        'this is how we preset the values for ini file path
        If (gsettings.XMLFileInfo IsNot Nothing) Then
            rdoExistingXML.Checked = True
            rdoNewXML.Checked = False
            ctlIniFile.Text = gsettings.XMLFileInfo.FullName
            ctlIniFileNew.Text = ""

        ElseIf ConfigurationManager.Items("LastRunSDProj") IsNot Nothing Then
            ' Checking rdoExistingXML unchecks rdoNewXML, which raises rdoNewXML_CheckedChanged
            ' and swaps which fields are enabled.
            rdoExistingXML.Checked = True
            rdoNewXML.Checked = False
            ctlIniFile.Text = ConfigurationManager.Items("LastRunSDProj").ToString
            ctlIniFileNew.Text = ""

        Else
            rdoExistingXML.Checked = False
            rdoNewXML.Checked = True
            ctlIniFile.Text = ""
			ctlIniFileNew.Text = Application.StartupPath & "\Settings.sdproj"
			' FullName turns the joined text into an absolute, normalised path, e.g. a startup
			' path of C:\App gives C:\App\Settings.sdproj.
			Dim fiNewFile As New System.IO.FileInfo(ctlIniFileNew.Text)
			ctlIniFileNew.Text = fiNewFile.FullName
        End If

    End Sub 'OnLoad

#End Region 'Load SetTitles Database Open/closing

#Region "Back, Next, Cancel, and Close buttons"

    '-----------------------------------------------------
    'Back button, change values based on ctlCurrList text
    '-----------------------------------------------------
    Protected Overloads Overrides Sub OnBack()
        ' Restores step 10's title, description and version text before the base navigation shows
        ' that form again.
        With frmStep10StartUp.Instance
            Loader.GetFormLocationSizeAll(frmStep10StartUp.Instance)
            .lblTitle.Text = "Welcome to CYVETO SQL Deploy Wizard"
            .lblDescription.Text = "Automatically Update SQL Server or MSDE Applications with CYVETO SQL Deploy "
            .FillProdVersion()
            MyBase.OnBack(frmStep10StartUp.Instance)
        End With

    End Sub

    '------------------------------------------------------
    'Next Button,
    '------------------------------------------------------
    Protected Overrides Sub OnNext()
        Dim strXML As String = ""

        If rdoNewXML.Checked Then

            ' The text is lowercased before the extension test, so "C:\Data\Proj.SDPROJ" becomes
            ' "c:\data\proj.sdproj" and passes.
            strXML = ctlIniFileNew.Text.ToLower
            If Not strXML.EndsWith(".sdproj") Then
                Beep()
                MessageBox.Show("The input file does not have the .sdproj extension." & vbCrLf & "Please enter a file name and path e.g. 'C:\SqlDeploySettings.sdproj'", _
                                "Validation", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Me.ctlIniFileNew.Focus()
                Me.ctlIniFileNew.SelectionStart = 0
                Me.ctlIniFileNew.SelectionLength = Len(Me.ctlIniFileNew.Text)
                Exit Sub
            End If
            ' Answering Yes deletes the old file so CreateXMLFile starts from nothing; No returns
            ' the user to the field with its text selected.
            If System.IO.File.Exists(strXML) Then
                Beep()
                Select Case MessageBox.Show(strXML & " already exists." & vbCrLf & "Do you want to replace it?", "Validation", _
                                    MessageBoxButtons.YesNo, MessageBoxIcon.Warning)
                    Case DialogResult.Yes
                        System.IO.File.Delete(strXML)
                    Case DialogResult.No
                        Me.ctlIniFileNew.Focus()
                        Me.ctlIniFileNew.SelectionStart = 0
                        Me.ctlIniFileNew.SelectionLength = Len(Me.ctlIniFileNew.Text)
                        Exit Sub
                End Select
            End If

            ' CreateDirectory also builds any missing parent folders, so a new file may go in a
            ' folder that does not exist yet.
            Dim strPath As String = Path.GetDirectoryName(strXML)
            If strPath <> "" AndAlso Not Directory.Exists(strPath) Then
                Directory.CreateDirectory(strPath)
            End If
            gsettings.CreateXMLFile(New FileInfo(strXML))

            ' Switching to the existing-file mode means the conversion retry below, or a later
            ' visit to this step, opens the file just created instead of creating it again.
            Me.rdoExistingXML.Checked = True
            Me.rdoNewXML.Checked = False
            Me.ctlIniFileNew.Text = ""
            Me.ctlIniFile.Text = strXML
        Else

            ' Only the existing-file path checks that the file is present; the new-file path has
            ' just written it.
            strXML = ctlIniFile.Text.ToLower
            If Not System.IO.File.Exists(strXML) Then
                Beep()
                MessageBox.Show("Couldn't find the file '" & strXML & "'", "Validation", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Me.ctlIniFile.Focus()
                Me.ctlIniFile.SelectionStart = 0
                Me.ctlIniFile.SelectionLength = Len(Me.ctlIniFile.Text)
                Exit Sub
            End If
        End If



        ' The file is assigned and loaded before the path is remembered, so LastRunSDProj only
        ' ever holds a path that loaded.
        Try
            ' Set the XML file info
            gsettings.XMLFileInfo = New FileInfo(strXML)

            ' Load the settings from the the command line args - in this case, we pass the arg when we load the 
            ' settings from XML form
            gsettings.LoadFromCommandLineArgs(False)

            ConfigurationManager.Items("LastRunSDProj") = strXML


        Catch vex As XMLFileVersionException

            Dim strMessage As String

            strMessage = "The sdproj file version is " & vex.FileVersion & ", the version required is " & vex.XMLFileVersion

            Beep()
            Dim result As DialogResult = MessageBox.Show("SQL Deploy cannot open the sdprodj file. " & _
                strMessage & ". Would you like to convert the file now to version " & vex.XMLFileVersion & _
                "?", "File Version", MessageBoxButtons.YesNo, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)

            ' The flag is raised only for one nested OnNext run, which repeats validation and
            ' loading and then advances on success; it is reset afterwards so later loads do not
            ' convert without asking.
            If result = DialogResult.Yes Then
                gsettings.ShouldConvertFile = True
                OnNext()
                gsettings.ShouldConvertFile = False
                Exit Sub
            Else
                ' If you answer anything except yes, then don't open the file
                ' We should enforce that the user uses the newest file version - just as it should be...
                Exit Sub
            End If
            
        Catch ex As Exception
            Beep()
            MessageBox.Show(ex.Message, "Validation", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Exit Sub
        End Try

        ' If the processing above worked fine, then go to the next step

        Try
            ' Reached only when loading succeeded; moves on to the run mode step, and a failure
            ' there is shown using the Err object's number and description.
            OnNext(frmStep30RunMode.Instance)
        Catch ex As Exception
            Beep()
            MessageBox.Show("Error: " & Err.Number & " " & Err.Description, "btnNext_Click", _
                 MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End Try

    End Sub

#End Region 'Back, Next, Cancel, and Close buttons

#Region "Fill Form with information"

    '------------------------------------------------------
    'Fill 100% of the Titles, Decriptions, and CurrList
    '------------------------------------------------------
    Protected Overrides Sub FillTitleDescription()
        ' Sets the shared title and description labels for this step; OnLoad calls it each time
        ' the form loads.
        Me.lblTitle.Text = "Select a Project file"
        Me.lblDescription.Text = "CYVETO SQL Deploy keeps these settings in an xml file. " & _
                    "This allows you to preset the xml and the next forms are pre-populated with defaults."
    End Sub

    '---------------------------------------
    'Change INI button, change INI file name
    '---------------------------------------
    Private Sub btnBrowse_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles btnBrowse.Click
        ' Lets the user pick an existing project file; the filter offers *.sdproj first and all
        ' files second.
        Dim fi As FileInfo
        dlgOpenFile.Title = "Select sdproj File (*.sdproj)"
        dlgOpenFile.ShowReadOnly = False
        dlgOpenFile.Filter = "sdproj Files (*.sdproj)|*.sdproj|All Files (*.*)|*.*"
        dlgOpenFile.InitialDirectory = ctlIniFile.Text
        dlgOpenFile.ShowDialog()
        'If user clicked <cancel> it returns an empty file name
        If dlgOpenFile.FileName <> vbNullString Then
            ctlIniFile.Text = dlgOpenFile.FileName
            fi = New FileInfo(ctlIniFile.Text)
            ctlIniFile.Text = fi.FullName
        End If

    End Sub

    ''' <summary>
    ''' Lets the user choose the folder for a new project file; the file name is always
    ''' Settings.sdproj in the chosen folder.
    ''' </summary>
    Private Sub btnBrowseFolder_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnBrowseFolder.Click
        Dim fi As FileInfo
        ' FileInfo throws on an empty or malformed path, in which case the dialog opens at the
        ' application's base directory instead.
        Try
            fi = New FileInfo(ctlIniFileNew.Text)
            ' For "C:\Proj\Settings.sdproj" DirectoryName is "C:\Proj", so the dialog opens at the
            ' folder of the current entry.
            dlgFolderBrowse.SelectedPath = fi.DirectoryName
        Catch
            dlgFolderBrowse.SelectedPath = System.AppDomain.CurrentDomain.BaseDirectory()
        End Try

        ' ShowNewFolderButton lets the user create the target folder from inside the dialog.
        dlgFolderBrowse.ShowNewFolderButton = True
        dlgFolderBrowse.Description = "Select the project folder:"
        ' Cancelling leaves the current text untouched.
        If dlgFolderBrowse.ShowDialog() = DialogResult.OK Then
            Dim strFolderForNewFile As String
            strFolderForNewFile = dlgFolderBrowse.SelectedPath
            Me.ctlIniFileNew.Text = strFolderForNewFile & "\Settings.sdproj"
            Dim fiNewFile As New System.IO.FileInfo(ctlIniFileNew.Text)
            Me.ctlIniFileNew.Text = fiNewFile.FullName
        End If


    End Sub

#End Region 'Fill Form with information
#End Region 'Base Form Defaults for all History
#Region "Local Form Procedures"

    ''' <summary>
    ''' The two radio buttons share a container, so checking either one unchecks rdoNewXML or checks
    ''' it, and this single handler covers both changes.
    ''' </summary>
    Private Sub rdoNewXML_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rdoNewXML.CheckedChanged
        ' Only the fields for the selected mode stay enabled, so the user edits just the path that
        ' OnNext will read.
        If rdoExistingXML.Checked Then
            Me.lblIniFileNew.Enabled = False
            Me.btnBrowseFolder.Enabled = False
            Me.ctlIniFileNew.Enabled = False
            Me.lblIniFile.Enabled = True
            Me.btnBrowse.Enabled = True
            Me.ctlIniFile.Enabled = True
        Else
            Me.lblIniFileNew.Enabled = True
            Me.btnBrowseFolder.Enabled = True
            Me.ctlIniFileNew.Enabled = True
            Me.lblIniFile.Enabled = False
            Me.btnBrowse.Enabled = False
            Me.ctlIniFile.Enabled = False
        End If
    End Sub

#End Region 'Local Form Procedures

End Class 'frmStep20XMLFile
