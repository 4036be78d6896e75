Option Strict Off
Option Explicit On

Partial Class frmStep70Finished
#Region "Windows Form Designer generated code "
	Inherits CYVETO.SQLDeploy.WindowsUI.frmBase
	Public Sub New()
		MyBase.New()
		If m_vb6FormDefInstance Is Nothing Then
			If m_InitializingDefInstance Then
				m_vb6FormDefInstance = Me
			Else
				Try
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
	'Form overrides dispose to clean up the component list.
	Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
		If Disposing = True Then
			If Not components Is Nothing Then
				components.Dispose()
			End If
		End If
		MyBase.Dispose(Disposing)
	End Sub
	'Required by the Windows Form Designer
	Private components As System.ComponentModel.IContainer
	Public ToolTip1 As System.Windows.Forms.ToolTip
	Public WithEvents ctlPicture As System.Windows.Forms.PictureBox
    Friend WithEvents lblNumberOfFiles As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents lblFromScriptVersion As System.Windows.Forms.Label
    Friend WithEvents lblToScriptVersion As System.Windows.Forms.Label
    Friend WithEvents pnlUpgradeDatabase As System.Windows.Forms.Panel
    Public WithEvents lblInfo As System.Windows.Forms.Label
    Public WithEvents lblLastInfo As System.Windows.Forms.Label
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmStep70Finished))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.ctlPicture = New System.Windows.Forms.PictureBox
        Me.lblLastInfo = New System.Windows.Forms.Label
        Me.lblInfo = New System.Windows.Forms.Label
        Me.lblNumberOfFiles = New System.Windows.Forms.Label
        Me.lblFromScriptVersion = New System.Windows.Forms.Label
        Me.lblToScriptVersion = New System.Windows.Forms.Label
        Me.pnlUpgradeDatabase = New System.Windows.Forms.Panel
        Me.Label4 = New System.Windows.Forms.Label
        Me.Label5 = New System.Windows.Forms.Label
        Me.Label6 = New System.Windows.Forms.Label
        Me.Label7 = New System.Windows.Forms.Label
        Me.pnlUpgradeDatabase.SuspendLayout()
        Me.SuspendLayout()
        '
        'btnCancel
        '
        Me.btnCancel.Location = New System.Drawing.Point(272, 9)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 24)
        '
        'btnBack
        '
        Me.btnBack.Location = New System.Drawing.Point(32, 9)
        Me.btnBack.Name = "btnBack"
        Me.btnBack.Size = New System.Drawing.Size(75, 24)
        '
        'btnNext
        '
        Me.btnNext.Location = New System.Drawing.Point(112, 9)
        Me.btnNext.Name = "btnNext"
        Me.btnNext.Size = New System.Drawing.Size(75, 24)
        '
        'btnFinish
        '
        Me.btnFinish.Location = New System.Drawing.Point(192, 9)
        Me.btnFinish.Name = "btnFinish"
        Me.btnFinish.Size = New System.Drawing.Size(75, 24)
        '
        'ctlPicture
        '
        Me.ctlPicture.BackColor = System.Drawing.SystemColors.Control
        Me.ctlPicture.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.ctlPicture.Cursor = System.Windows.Forms.Cursors.Default
        Me.ctlPicture.ForeColor = System.Drawing.SystemColors.ControlText
        Me.ctlPicture.Image = CType(resources.GetObject("ctlPicture.Image"), System.Drawing.Image)
        Me.ctlPicture.Location = New System.Drawing.Point(0, 95)
        Me.ctlPicture.Name = "ctlPicture"
        Me.ctlPicture.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ctlPicture.Size = New System.Drawing.Size(102, 164)
        Me.ctlPicture.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.ctlPicture.TabIndex = 0
        Me.ctlPicture.TabStop = False
        '
        'lblLastInfo
        '
        Me.lblLastInfo.BackColor = System.Drawing.SystemColors.Control
        Me.lblLastInfo.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblLastInfo.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblLastInfo.Location = New System.Drawing.Point(120, 95)
        Me.lblLastInfo.Name = "lblLastInfo"
        Me.lblLastInfo.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblLastInfo.Size = New System.Drawing.Size(425, 51)
        Me.lblLastInfo.TabIndex = 7
        Me.lblLastInfo.Text = "The CYVETO SQL Script Wizard has all information it needs to create a new database or" & _
            " upgrade the existing database."
        '
        'lblInfo
        '
        Me.lblInfo.BackColor = System.Drawing.SystemColors.Control
        Me.lblInfo.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblInfo.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblInfo.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblInfo.Location = New System.Drawing.Point(120, 250)
        Me.lblInfo.Name = "lblInfo"
        Me.lblInfo.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblInfo.Size = New System.Drawing.Size(392, 120)
        Me.lblInfo.TabIndex = 2
        '
        'lblNumberOfFiles
        '
        Me.lblNumberOfFiles.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblNumberOfFiles.Location = New System.Drawing.Point(128, 9)
        Me.lblNumberOfFiles.Name = "lblNumberOfFiles"
        Me.lblNumberOfFiles.Size = New System.Drawing.Size(32, 17)
        Me.lblNumberOfFiles.TabIndex = 16
        '
        'lblFromScriptVersion
        '
        Me.lblFromScriptVersion.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblFromScriptVersion.Location = New System.Drawing.Point(72, 34)
        Me.lblFromScriptVersion.Name = "lblFromScriptVersion"
        Me.lblFromScriptVersion.Size = New System.Drawing.Size(272, 18)
        Me.lblFromScriptVersion.TabIndex = 16
        '
        'lblToScriptVersion
        '
        Me.lblToScriptVersion.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblToScriptVersion.Location = New System.Drawing.Point(72, 60)
        Me.lblToScriptVersion.Name = "lblToScriptVersion"
        Me.lblToScriptVersion.Size = New System.Drawing.Size(272, 18)
        Me.lblToScriptVersion.TabIndex = 16
        '
        'pnlUpgradeDatabase
        '
        Me.pnlUpgradeDatabase.Controls.Add(Me.lblToScriptVersion)
        Me.pnlUpgradeDatabase.Controls.Add(Me.lblNumberOfFiles)
        Me.pnlUpgradeDatabase.Controls.Add(Me.lblFromScriptVersion)
        Me.pnlUpgradeDatabase.Controls.Add(Me.Label4)
        Me.pnlUpgradeDatabase.Controls.Add(Me.Label5)
        Me.pnlUpgradeDatabase.Controls.Add(Me.Label6)
        Me.pnlUpgradeDatabase.Controls.Add(Me.Label7)
        Me.pnlUpgradeDatabase.Location = New System.Drawing.Point(120, 155)
        Me.pnlUpgradeDatabase.Name = "pnlUpgradeDatabase"
        Me.pnlUpgradeDatabase.Size = New System.Drawing.Size(352, 86)
        Me.pnlUpgradeDatabase.TabIndex = 17
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(0, 9)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(136, 17)
        Me.Label4.TabIndex = 15
        Me.Label4.Text = "Upgrading database with"
        '
        'Label5
        '
        Me.Label5.Location = New System.Drawing.Point(160, 9)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(32, 17)
        Me.Label5.TabIndex = 15
        Me.Label5.Text = "files."
        '
        'Label6
        '
        Me.Label6.Location = New System.Drawing.Point(0, 34)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(72, 18)
        Me.Label6.TabIndex = 15
        Me.Label6.Text = "From version"
        '
        'Label7
        '
        Me.Label7.Location = New System.Drawing.Point(16, 60)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(56, 18)
        Me.Label7.TabIndex = 15
        Me.Label7.Text = "to version"
        '
        'frmStep70Finished
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 14)
        Me.ClientSize = New System.Drawing.Size(548, 502)
        Me.Controls.Add(Me.pnlUpgradeDatabase)
        Me.Controls.Add(Me.ctlPicture)
        Me.Controls.Add(Me.lblLastInfo)
        Me.Controls.Add(Me.lblInfo)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Location = New System.Drawing.Point(3, 22)
        Me.Name = "frmStep70Finished"
        Me.Controls.SetChildIndex(Me.lblInfo, 0)
        Me.Controls.SetChildIndex(Me.lblLastInfo, 0)
        Me.Controls.SetChildIndex(Me.ctlPicture, 0)
        Me.Controls.SetChildIndex(Me.pnlUpgradeDatabase, 0)
        Me.pnlUpgradeDatabase.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
#End Region
End Class
