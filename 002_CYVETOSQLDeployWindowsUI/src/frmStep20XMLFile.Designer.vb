Option Strict Off
Option Explicit On

Partial Class frmStep20XMLFile
	Inherits CYVETO.SQLDeploy.WindowsUI.frmBase

	Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
		If disposing Then
			If Not components Is Nothing Then
				components.Dispose()
			End If
		End If
		MyBase.Dispose(disposing)
	End Sub

	'Required by the Windows Form Designer
	Private components As System.ComponentModel.IContainer

	Public WithEvents btnBrowse As System.Windows.Forms.Button
	Public WithEvents ctlIniFile As System.Windows.Forms.TextBox
	Public WithEvents lblIniFile As System.Windows.Forms.Label
	Friend WithEvents rdoNewXML As System.Windows.Forms.RadioButton
	Friend WithEvents rdoExistingXML As System.Windows.Forms.RadioButton
    Public WithEvents btnBrowseFolder As System.Windows.Forms.Button
    Public WithEvents ctlIniFileNew As System.Windows.Forms.TextBox
    Public WithEvents lblIniFileNew As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Private WithEvents dlgOpenFile As System.Windows.Forms.OpenFileDialog
    Friend WithEvents dlgFolderBrowse As System.Windows.Forms.FolderBrowserDialog
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmStep20XMLFile))
        Me.btnBrowse = New System.Windows.Forms.Button
        Me.ctlIniFile = New System.Windows.Forms.TextBox
        Me.lblIniFile = New System.Windows.Forms.Label
        Me.dlgOpenFile = New System.Windows.Forms.OpenFileDialog
        Me.lblIniFileNew = New System.Windows.Forms.Label
        Me.ctlIniFileNew = New System.Windows.Forms.TextBox
        Me.btnBrowseFolder = New System.Windows.Forms.Button
        Me.rdoNewXML = New System.Windows.Forms.RadioButton
        Me.rdoExistingXML = New System.Windows.Forms.RadioButton
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.dlgFolderBrowse = New System.Windows.Forms.FolderBrowserDialog
        Me.SuspendLayout()
        '
        'btnBack
        '
        Me.btnBack.Name = "btnBack"
        '
        'btnCancel
        '
        Me.btnCancel.Name = "btnCancel"
        '
        'btnFinish
        '
        Me.btnFinish.Name = "btnFinish"
        '
        'btnNext
        '
        Me.btnNext.Name = "btnNext"
        '
        'btnBrowse
        '
        Me.btnBrowse.BackColor = System.Drawing.SystemColors.Control
        Me.btnBrowse.Cursor = System.Windows.Forms.Cursors.Default
        Me.btnBrowse.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnBrowse.ForeColor = System.Drawing.SystemColors.ControlText
        Me.btnBrowse.Image = CType(resources.GetObject("btnBrowse.Image"), System.Drawing.Image)
        Me.btnBrowse.Location = New System.Drawing.Point(472, 272)
        Me.btnBrowse.Name = "btnBrowse"
        Me.btnBrowse.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.btnBrowse.Size = New System.Drawing.Size(32, 19)
        Me.btnBrowse.TabIndex = 22
        Me.btnBrowse.Text = "&..."
        Me.btnBrowse.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        '
        'ctlIniFile
        '
        Me.ctlIniFile.AcceptsReturn = True
        Me.ctlIniFile.AutoSize = False
        Me.ctlIniFile.BackColor = System.Drawing.Color.White
        Me.ctlIniFile.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.ctlIniFile.ForeColor = System.Drawing.SystemColors.WindowText
        Me.ctlIniFile.Location = New System.Drawing.Point(40, 272)
        Me.ctlIniFile.MaxLength = 0
        Me.ctlIniFile.Name = "ctlIniFile"
        Me.ctlIniFile.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ctlIniFile.Size = New System.Drawing.Size(424, 19)
        Me.ctlIniFile.TabIndex = 21
        Me.ctlIniFile.Text = ""
        '
        'lblIniFile
        '
        Me.lblIniFile.BackColor = System.Drawing.SystemColors.Control
        Me.lblIniFile.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblIniFile.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblIniFile.Location = New System.Drawing.Point(40, 256)
        Me.lblIniFile.Name = "lblIniFile"
        Me.lblIniFile.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblIniFile.Size = New System.Drawing.Size(488, 17)
        Me.lblIniFile.TabIndex = 23
        Me.lblIniFile.Text = "Full path to the .sdproj file (e.g. SSWSQLServerNorthwind_Ver1-0.sdproj)"
        '
        'lblIniFileNew
        '
        Me.lblIniFileNew.BackColor = System.Drawing.SystemColors.Control
        Me.lblIniFileNew.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblIniFileNew.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblIniFileNew.Location = New System.Drawing.Point(40, 168)
        Me.lblIniFileNew.Name = "lblIniFileNew"
        Me.lblIniFileNew.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblIniFileNew.Size = New System.Drawing.Size(488, 17)
        Me.lblIniFileNew.TabIndex = 23
        Me.lblIniFileNew.Text = "Directory to store the project file (e.g. C:\Program Files\CYVETO SQL Deploy\Settings." & _
            "sdproj)"
        '
        'ctlIniFileNew
        '
        Me.ctlIniFileNew.AcceptsReturn = True
        Me.ctlIniFileNew.AutoSize = False
        Me.ctlIniFileNew.BackColor = System.Drawing.Color.White
        Me.ctlIniFileNew.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.ctlIniFileNew.ForeColor = System.Drawing.SystemColors.WindowText
        Me.ctlIniFileNew.Location = New System.Drawing.Point(40, 184)
        Me.ctlIniFileNew.MaxLength = 0
        Me.ctlIniFileNew.Name = "ctlIniFileNew"
        Me.ctlIniFileNew.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ctlIniFileNew.Size = New System.Drawing.Size(424, 19)
        Me.ctlIniFileNew.TabIndex = 21
        Me.ctlIniFileNew.Text = ""
        '
        'btnBrowseFolder
        '
        Me.btnBrowseFolder.BackColor = System.Drawing.SystemColors.Control
        Me.btnBrowseFolder.Cursor = System.Windows.Forms.Cursors.Default
        Me.btnBrowseFolder.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnBrowseFolder.ForeColor = System.Drawing.SystemColors.ControlText
        Me.btnBrowseFolder.Image = CType(resources.GetObject("btnBrowseFolder.Image"), System.Drawing.Image)
        Me.btnBrowseFolder.Location = New System.Drawing.Point(472, 184)
        Me.btnBrowseFolder.Name = "btnBrowseFolder"
        Me.btnBrowseFolder.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.btnBrowseFolder.Size = New System.Drawing.Size(32, 19)
        Me.btnBrowseFolder.TabIndex = 22
        Me.btnBrowseFolder.Text = "&..."
        Me.btnBrowseFolder.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        '
        'rdoNewXML
        '
        Me.rdoNewXML.Checked = True
        Me.rdoNewXML.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.rdoNewXML.Location = New System.Drawing.Point(8, 136)
        Me.rdoNewXML.Name = "rdoNewXML"
        Me.rdoNewXML.Size = New System.Drawing.Size(168, 16)
        Me.rdoNewXML.TabIndex = 25
        Me.rdoNewXML.TabStop = True
        Me.rdoNewXML.Text = "Create a new project file:"
        '
        'rdoExistingXML
        '
        Me.rdoExistingXML.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.rdoExistingXML.Location = New System.Drawing.Point(8, 224)
        Me.rdoExistingXML.Name = "rdoExistingXML"
        Me.rdoExistingXML.Size = New System.Drawing.Size(184, 16)
        Me.rdoExistingXML.TabIndex = 26
        Me.rdoExistingXML.Text = "Use a existing project file:"
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(8, 112)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(120, 16)
        Me.Label1.TabIndex = 27
        Me.Label1.Text = "Do you want to:"
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(16, 320)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(520, 32)
        Me.Label2.TabIndex = 28
        Me.Label2.Text = "Note: CYVETO SQL Deploy is often called from another program exe (usually with the co" & _
            "mmand line argument of the Project.sdproj file)"
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(40, 352)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(496, 16)
        Me.Label3.TabIndex = 29
        Me.Label3.Text = "Eg. MisaFen.exe /XMLFile:C:\MisaFen_Northwind.sdproj"
        '
        'frmStep20XMLFile
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(542, 463)
        Me.Controls.Add(Me.ctlIniFileNew)
        Me.Controls.Add(Me.ctlIniFile)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.rdoExistingXML)
        Me.Controls.Add(Me.rdoNewXML)
        Me.Controls.Add(Me.btnBrowse)
        Me.Controls.Add(Me.lblIniFile)
        Me.Controls.Add(Me.lblIniFileNew)
        Me.Controls.Add(Me.btnBrowseFolder)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Name = "frmStep20XMLFile"
        Me.Controls.SetChildIndex(Me.btnBrowseFolder, 0)
        Me.Controls.SetChildIndex(Me.lblIniFileNew, 0)
        Me.Controls.SetChildIndex(Me.lblIniFile, 0)
        Me.Controls.SetChildIndex(Me.btnBrowse, 0)
        Me.Controls.SetChildIndex(Me.rdoNewXML, 0)
        Me.Controls.SetChildIndex(Me.rdoExistingXML, 0)
        Me.Controls.SetChildIndex(Me.Label1, 0)
        Me.Controls.SetChildIndex(Me.Label2, 0)
        Me.Controls.SetChildIndex(Me.Label3, 0)
        Me.Controls.SetChildIndex(Me.ctlIniFile, 0)
        Me.Controls.SetChildIndex(Me.ctlIniFileNew, 0)
        Me.ResumeLayout(False)

    End Sub

End Class
