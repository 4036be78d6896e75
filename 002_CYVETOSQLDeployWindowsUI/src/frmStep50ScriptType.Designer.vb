Partial Class frmStep50ScriptType
#Region "Windows Form Designer generated code "
	Public Sub New()
		MyBase.New()

		'This call is required by the Windows Form Designer.
		InitializeComponent()
	End Sub
	'Form overrides dispose to clean up the component list.
	Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
		If Disposing Then
            If Not components Is Nothing Then
                components.Dispose()
            End If
        End If
		MyBase.Dispose(Disposing)
	End Sub
	'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer
    Public ToolTip1 As System.Windows.Forms.ToolTip
    Public WithEvents ctlFrame As System.Windows.Forms.GroupBox
    Public WithEvents lblInfo As System.Windows.Forms.Label
    Friend WithEvents ctlOptionExisting As System.Windows.Forms.RadioButton
    Friend WithEvents ctlOptionNew As System.Windows.Forms.RadioButton
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents lblCreateFoundInSQLFile As System.Windows.Forms.Label
    Friend WithEvents lblNewDatabaseName As System.Windows.Forms.Label
    Friend WithEvents gpbNewDatabase As System.Windows.Forms.GroupBox
    Friend WithEvents pnlExistingDatabase As System.Windows.Forms.Panel
    Friend WithEvents lblExistingDatabase As System.Windows.Forms.Label
    Friend WithEvents lblExistingDatabaseName As System.Windows.Forms.Label
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents picExistingDatabase As System.Windows.Forms.PictureBox
    Friend WithEvents lblInfo2 As System.Windows.Forms.Label
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmStep50ScriptType))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.ctlFrame = New System.Windows.Forms.GroupBox
        Me.ctlOptionNew = New System.Windows.Forms.RadioButton
        Me.ctlOptionExisting = New System.Windows.Forms.RadioButton
        Me.lblInfo = New System.Windows.Forms.Label
        Me.lblCreateFoundInSQLFile = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.gpbNewDatabase = New System.Windows.Forms.GroupBox
        Me.picExistingDatabase = New System.Windows.Forms.PictureBox
        Me.lblExistingDatabaseName = New System.Windows.Forms.Label
        Me.lblNewDatabaseName = New System.Windows.Forms.Label
        Me.lblExistingDatabase = New System.Windows.Forms.Label
        Me.PictureBox1 = New System.Windows.Forms.PictureBox
        Me.lblInfo2 = New System.Windows.Forms.Label
        Me.pnlExistingDatabase = New System.Windows.Forms.Panel
        Me.ctlFrame.SuspendLayout()
        Me.gpbNewDatabase.SuspendLayout()
        Me.pnlExistingDatabase.SuspendLayout()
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
        'ctlFrame
        '
        Me.ctlFrame.BackColor = System.Drawing.SystemColors.Control
        Me.ctlFrame.Controls.Add(Me.ctlOptionNew)
        Me.ctlFrame.Controls.Add(Me.ctlOptionExisting)
        Me.ctlFrame.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.ctlFrame.ForeColor = System.Drawing.SystemColors.ControlText
        Me.ctlFrame.Location = New System.Drawing.Point(8, 56)
        Me.ctlFrame.Name = "ctlFrame"
        Me.ctlFrame.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ctlFrame.Size = New System.Drawing.Size(304, 104)
        Me.ctlFrame.TabIndex = 5
        Me.ctlFrame.TabStop = False
        '
        'ctlOptionNew
        '
        Me.ctlOptionNew.Location = New System.Drawing.Point(40, 64)
        Me.ctlOptionNew.Name = "ctlOptionNew"
        Me.ctlOptionNew.Size = New System.Drawing.Size(152, 16)
        Me.ctlOptionNew.TabIndex = 13
        Me.ctlOptionNew.Text = "&Create a New Database"
        '
        'ctlOptionExisting
        '
        Me.ctlOptionExisting.Checked = True
        Me.ctlOptionExisting.Location = New System.Drawing.Point(40, 32)
        Me.ctlOptionExisting.Name = "ctlOptionExisting"
        Me.ctlOptionExisting.Size = New System.Drawing.Size(144, 16)
        Me.ctlOptionExisting.TabIndex = 13
        Me.ctlOptionExisting.TabStop = True
        Me.ctlOptionExisting.Text = "&Use a Existing Database"
        '
        'lblInfo
        '
        Me.lblInfo.BackColor = System.Drawing.SystemColors.Control
        Me.lblInfo.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblInfo.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblInfo.Location = New System.Drawing.Point(8, 8)
        Me.lblInfo.Name = "lblInfo"
        Me.lblInfo.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblInfo.Size = New System.Drawing.Size(273, 33)
        Me.lblInfo.TabIndex = 0
        Me.lblInfo.Text = "You can create a new SQL Server database or use a existing database. Which do you" & _
            " want to do?"
        '
        'lblCreateFoundInSQLFile
        '
        Me.lblCreateFoundInSQLFile.Location = New System.Drawing.Point(16, 32)
        Me.lblCreateFoundInSQLFile.Name = "lblCreateFoundInSQLFile"
        Me.lblCreateFoundInSQLFile.Size = New System.Drawing.Size(456, 32)
        Me.lblCreateFoundInSQLFile.TabIndex = 14
        Me.lblCreateFoundInSQLFile.Text = "SQL File [xxyyy.sql]   (Create Database statement found)"
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(8, 72)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(128, 16)
        Me.Label2.TabIndex = 14
        Me.Label2.Text = "Database to be created:"
        '
        'gpbNewDatabase
        '
        Me.gpbNewDatabase.BackColor = System.Drawing.SystemColors.Control
        Me.gpbNewDatabase.Controls.Add(Me.picExistingDatabase)
        Me.gpbNewDatabase.Controls.Add(Me.lblExistingDatabaseName)
        Me.gpbNewDatabase.Controls.Add(Me.lblNewDatabaseName)
        Me.gpbNewDatabase.Controls.Add(Me.Label2)
        Me.gpbNewDatabase.Controls.Add(Me.lblCreateFoundInSQLFile)
        Me.gpbNewDatabase.Controls.Add(Me.lblExistingDatabase)
        Me.gpbNewDatabase.Controls.Add(Me.PictureBox1)
        Me.gpbNewDatabase.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.gpbNewDatabase.Location = New System.Drawing.Point(24, 96)
        Me.gpbNewDatabase.Name = "gpbNewDatabase"
        Me.gpbNewDatabase.Size = New System.Drawing.Size(488, 128)
        Me.gpbNewDatabase.TabIndex = 15
        Me.gpbNewDatabase.TabStop = False
        Me.gpbNewDatabase.Visible = False
        '
        'picExistingDatabase
        '
        Me.picExistingDatabase.BackColor = System.Drawing.Color.Transparent
        Me.picExistingDatabase.Image = CType(resources.GetObject("picExistingDatabase.Image"), System.Drawing.Image)
        Me.picExistingDatabase.Location = New System.Drawing.Point(456, 96)
        Me.picExistingDatabase.Name = "picExistingDatabase"
        Me.picExistingDatabase.Size = New System.Drawing.Size(24, 24)
        Me.picExistingDatabase.TabIndex = 18
        Me.picExistingDatabase.TabStop = False
        Me.picExistingDatabase.Visible = False
        '
        'lblExistingDatabaseName
        '
        Me.lblExistingDatabaseName.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblExistingDatabaseName.Location = New System.Drawing.Point(144, 96)
        Me.lblExistingDatabaseName.Name = "lblExistingDatabaseName"
        Me.lblExistingDatabaseName.Size = New System.Drawing.Size(304, 16)
        Me.lblExistingDatabaseName.TabIndex = 15
        Me.lblExistingDatabaseName.Text = "[Northwind]"
        Me.lblExistingDatabaseName.Visible = False
        '
        'lblNewDatabaseName
        '
        Me.lblNewDatabaseName.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblNewDatabaseName.Location = New System.Drawing.Point(144, 72)
        Me.lblNewDatabaseName.Name = "lblNewDatabaseName"
        Me.lblNewDatabaseName.Size = New System.Drawing.Size(304, 16)
        Me.lblNewDatabaseName.TabIndex = 15
        Me.lblNewDatabaseName.Text = "[Northwind]"
        '
        'lblExistingDatabase
        '
        Me.lblExistingDatabase.Location = New System.Drawing.Point(8, 96)
        Me.lblExistingDatabase.Name = "lblExistingDatabase"
        Me.lblExistingDatabase.Size = New System.Drawing.Size(144, 16)
        Me.lblExistingDatabase.TabIndex = 14
        Me.lblExistingDatabase.Text = "Database to be compared:"
        Me.lblExistingDatabase.Visible = False
        '
        'PictureBox1
        '
        Me.PictureBox1.BackColor = System.Drawing.Color.Transparent
        Me.PictureBox1.Image = CType(resources.GetObject("PictureBox1.Image"), System.Drawing.Image)
        Me.PictureBox1.Location = New System.Drawing.Point(456, 72)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(24, 24)
        Me.PictureBox1.TabIndex = 17
        Me.PictureBox1.TabStop = False
        '
        'lblInfo2
        '
        Me.lblInfo2.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblInfo2.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lblInfo2.Location = New System.Drawing.Point(24, 240)
        Me.lblInfo2.Name = "lblInfo2"
        Me.lblInfo2.Size = New System.Drawing.Size(488, 128)
        Me.lblInfo2.TabIndex = 19
        Me.lblInfo2.Visible = False
        '
        'pnlExistingDatabase
        '
        Me.pnlExistingDatabase.Controls.Add(Me.ctlFrame)
        Me.pnlExistingDatabase.Controls.Add(Me.lblInfo)
        Me.pnlExistingDatabase.Location = New System.Drawing.Point(16, 112)
        Me.pnlExistingDatabase.Name = "pnlExistingDatabase"
        Me.pnlExistingDatabase.Size = New System.Drawing.Size(328, 168)
        Me.pnlExistingDatabase.TabIndex = 16
        '
        'frmStep50ScriptType
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(542, 463)
        Me.Controls.Add(Me.pnlExistingDatabase)
        Me.Controls.Add(Me.lblInfo2)
        Me.Controls.Add(Me.gpbNewDatabase)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Location = New System.Drawing.Point(3, 22)
        Me.Name = "frmStep50ScriptType"
        Me.Controls.SetChildIndex(Me.gpbNewDatabase, 0)
        Me.Controls.SetChildIndex(Me.lblInfo2, 0)
        Me.Controls.SetChildIndex(Me.pnlExistingDatabase, 0)
        Me.ctlFrame.ResumeLayout(False)
        Me.gpbNewDatabase.ResumeLayout(False)
        Me.pnlExistingDatabase.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
#End Region

End Class
