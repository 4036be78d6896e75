Partial Class frmStep60ValidateConnection
    Inherits frmBase

#Region " Windows Form Designer generated code "

    Public WithEvents lblPassword As System.Windows.Forms.Label
    Public WithEvents lblConnection As System.Windows.Forms.Label
    Friend WithEvents btnUDL As System.Windows.Forms.Button
    Friend WithEvents rdoSQLPermissionsNT As System.Windows.Forms.RadioButton
    Public WithEvents lblOptionDatabase As System.Windows.Forms.Label
    Public WithEvents lblMSDE As System.Windows.Forms.Label
    Public WithEvents lblLogIn As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents rdoSQLPermissionsPassword As System.Windows.Forms.RadioButton
    Friend WithEvents ctlLogin As System.Windows.Forms.TextBox
    Friend WithEvents pnlExistingConnection As System.Windows.Forms.Panel
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Public WithEvents lblSQLServer As System.Windows.Forms.Label
    Public WithEvents lblInfo As System.Windows.Forms.Label
    Public WithEvents ctlConnection As System.Windows.Forms.TextBox
    Public WithEvents ctlServer As System.Windows.Forms.ComboBox
    Public WithEvents ctlMSDE As System.Windows.Forms.CheckBox
    Friend WithEvents pnlSQLServer As System.Windows.Forms.Panel
    Friend WithEvents ctlServerName As System.Windows.Forms.Label
    Friend WithEvents ctlDatabaseName As System.Windows.Forms.Label
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents chkUpdateVersionTable As System.Windows.Forms.CheckBox
    Friend WithEvents lblUpdateVersionTable As System.Windows.Forms.Label
    Friend WithEvents cmdRulesLink As System.Windows.Forms.LinkLabel
    Friend WithEvents pnlNOUDL As System.Windows.Forms.Panel
    Friend WithEvents lnkPoolingInfo As System.Windows.Forms.LinkLabel
    Public WithEvents ctlTimeOut As System.Windows.Forms.TextBox
    Public WithEvents lblTimeOut As System.Windows.Forms.Label
    Public WithEvents lblInfoTimeOut As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents ctlPassword As System.Windows.Forms.TextBox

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

        <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
            Me.components = New System.ComponentModel.Container()
            Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmStep60ValidateConnection))
            Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
            Me.ctlServer = New System.Windows.Forms.ComboBox()
            Me.ctlMSDE = New System.Windows.Forms.CheckBox()
            Me.ctlTimeOut = New System.Windows.Forms.TextBox()
            Me.ctlConnection = New System.Windows.Forms.TextBox()
            Me.ctlLogin = New System.Windows.Forms.TextBox()
            Me.lblSQLServer = New System.Windows.Forms.Label()
            Me.lblLogIn = New System.Windows.Forms.Label()
            Me.lblMSDE = New System.Windows.Forms.Label()
            Me.lblOptionDatabase = New System.Windows.Forms.Label()
            Me.lblConnection = New System.Windows.Forms.Label()
            Me.lblTimeOut = New System.Windows.Forms.Label()
            Me.lblInfo = New System.Windows.Forms.Label()
            Me.lblInfoTimeOut = New System.Windows.Forms.Label()
            Me.lblPassword = New System.Windows.Forms.Label()
            Me.ctlPassword = New System.Windows.Forms.TextBox()
            Me.btnUDL = New System.Windows.Forms.Button()
            Me.rdoSQLPermissionsNT = New System.Windows.Forms.RadioButton()
            Me.rdoSQLPermissionsPassword = New System.Windows.Forms.RadioButton()
            Me.Label1 = New System.Windows.Forms.Label()
            Me.Label2 = New System.Windows.Forms.Label()
            Me.pnlExistingConnection = New System.Windows.Forms.Panel()
            Me.ctlServerName = New System.Windows.Forms.Label()
            Me.ctlDatabaseName = New System.Windows.Forms.Label()
            Me.pnlSQLServer = New System.Windows.Forms.Panel()
            Me.lblUpdateVersionTable = New System.Windows.Forms.Label()
            Me.chkUpdateVersionTable = New System.Windows.Forms.CheckBox()
            Me.pnlNOUDL = New System.Windows.Forms.Panel()
            Me.cmdRulesLink = New System.Windows.Forms.LinkLabel()
            Me.Label3 = New System.Windows.Forms.Label()
            Me.PictureBox1 = New System.Windows.Forms.PictureBox()
            Me.Label4 = New System.Windows.Forms.Label()
            Me.lnkPoolingInfo = New System.Windows.Forms.LinkLabel()
            Me.pnlExistingConnection.SuspendLayout()
            Me.pnlSQLServer.SuspendLayout()
            Me.pnlNOUDL.SuspendLayout()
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
            'ctlServer
            '
            Me.ctlServer.BackColor = System.Drawing.SystemColors.Window
            Me.ctlServer.Cursor = System.Windows.Forms.Cursors.Default
            Me.ctlServer.ForeColor = System.Drawing.SystemColors.WindowText
            Me.ctlServer.Location = New System.Drawing.Point(88, 0)
            Me.ctlServer.Name = "ctlServer"
            Me.ctlServer.RightToLeft = System.Windows.Forms.RightToLeft.No
            Me.ctlServer.Size = New System.Drawing.Size(392, 21)
            Me.ctlServer.TabIndex = 18
            '
            'ctlMSDE
            '
            Me.ctlMSDE.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(128, Byte), Integer))
            Me.ctlMSDE.Checked = True
            Me.ctlMSDE.CheckState = System.Windows.Forms.CheckState.Checked
            Me.ctlMSDE.Cursor = System.Windows.Forms.Cursors.Default
            Me.ctlMSDE.ForeColor = System.Drawing.SystemColors.ControlText
            Me.ctlMSDE.Location = New System.Drawing.Point(32, 312)
            Me.ctlMSDE.Name = "ctlMSDE"
            Me.ctlMSDE.RightToLeft = System.Windows.Forms.RightToLeft.No
            Me.ctlMSDE.Size = New System.Drawing.Size(17, 17)
            Me.ctlMSDE.TabIndex = 16
            Me.ctlMSDE.Visible = False
            '
            'ctlTimeOut
            '
            Me.ctlTimeOut.AcceptsReturn = True
            Me.ctlTimeOut.AutoSize = False
            Me.ctlTimeOut.BackColor = System.Drawing.SystemColors.Window
            Me.ctlTimeOut.Cursor = System.Windows.Forms.Cursors.IBeam
            Me.ctlTimeOut.ForeColor = System.Drawing.SystemColors.WindowText
            Me.ctlTimeOut.Location = New System.Drawing.Point(104, 252)
            Me.ctlTimeOut.MaxLength = 0
            Me.ctlTimeOut.Name = "ctlTimeOut"
            Me.ctlTimeOut.RightToLeft = System.Windows.Forms.RightToLeft.No
            Me.ctlTimeOut.Size = New System.Drawing.Size(49, 21)
            Me.ctlTimeOut.TabIndex = 15
            Me.ctlTimeOut.Text = "5"
            '
            'ctlConnection
            '
            Me.ctlConnection.AutoSize = False
            Me.ctlConnection.BackColor = System.Drawing.Color.White
            Me.ctlConnection.Cursor = System.Windows.Forms.Cursors.IBeam
            Me.ctlConnection.ForeColor = System.Drawing.SystemColors.WindowText
            Me.ctlConnection.Location = New System.Drawing.Point(96, 64)
            Me.ctlConnection.MaxLength = 0
            Me.ctlConnection.Multiline = True
            Me.ctlConnection.Name = "ctlConnection"
            Me.ctlConnection.RightToLeft = System.Windows.Forms.RightToLeft.No
            Me.ctlConnection.Size = New System.Drawing.Size(392, 56)
            Me.ctlConnection.TabIndex = 8
            Me.ctlConnection.Text = ""
            '
            'ctlLogin
            '
            Me.ctlLogin.AcceptsReturn = True
            Me.ctlLogin.AutoSize = False
            Me.ctlLogin.Cursor = System.Windows.Forms.Cursors.IBeam
            Me.ctlLogin.Enabled = False
            Me.ctlLogin.Location = New System.Drawing.Point(176, 92)
            Me.ctlLogin.MaxLength = 0
            Me.ctlLogin.Name = "ctlLogin"
            Me.ctlLogin.RightToLeft = System.Windows.Forms.RightToLeft.No
            Me.ctlLogin.Size = New System.Drawing.Size(196, 21)
            Me.ctlLogin.TabIndex = 1
            Me.ctlLogin.Text = "sa"
            '
            'lblSQLServer
            '
            Me.lblSQLServer.BackColor = System.Drawing.SystemColors.Control
            Me.lblSQLServer.Cursor = System.Windows.Forms.Cursors.Default
            Me.lblSQLServer.ForeColor = System.Drawing.SystemColors.ControlText
            Me.lblSQLServer.Location = New System.Drawing.Point(0, 6)
            Me.lblSQLServer.Name = "lblSQLServer"
            Me.lblSQLServer.RightToLeft = System.Windows.Forms.RightToLeft.No
            Me.lblSQLServer.Size = New System.Drawing.Size(80, 8)
            Me.lblSQLServer.TabIndex = 20
            Me.lblSQLServer.Text = "Server Name:"
            Me.lblSQLServer.TextAlign = System.Drawing.ContentAlignment.MiddleRight
            '
            'lblLogIn
            '
            Me.lblLogIn.BackColor = System.Drawing.SystemColors.Control
            Me.lblLogIn.Cursor = System.Windows.Forms.Cursors.Default
            Me.lblLogIn.Enabled = False
            Me.lblLogIn.ForeColor = System.Drawing.SystemColors.ControlText
            Me.lblLogIn.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
            Me.lblLogIn.Location = New System.Drawing.Point(92, 92)
            Me.lblLogIn.Name = "lblLogIn"
            Me.lblLogIn.RightToLeft = System.Windows.Forms.RightToLeft.No
            Me.lblLogIn.Size = New System.Drawing.Size(76, 17)
            Me.lblLogIn.TabIndex = 19
            Me.lblLogIn.Text = "Login ID:"
            Me.lblLogIn.TextAlign = System.Drawing.ContentAlignment.TopRight
            '
            'lblMSDE
            '
            Me.lblMSDE.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(128, Byte), Integer))
            Me.lblMSDE.Cursor = System.Windows.Forms.Cursors.Default
            Me.lblMSDE.ForeColor = System.Drawing.SystemColors.ControlText
            Me.lblMSDE.Location = New System.Drawing.Point(48, 312)
            Me.lblMSDE.Name = "lblMSDE"
            Me.lblMSDE.RightToLeft = System.Windows.Forms.RightToLeft.No
            Me.lblMSDE.Size = New System.Drawing.Size(368, 16)
            Me.lblMSDE.TabIndex = 17
            Me.lblMSDE.Text = "Start SQL Server/MSDE if it is not started (only works for ""(local)"" server)"
            Me.lblMSDE.Visible = False
            '
            'lblOptionDatabase
            '
            Me.lblOptionDatabase.BackColor = System.Drawing.SystemColors.Control
            Me.lblOptionDatabase.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
            Me.lblOptionDatabase.Cursor = System.Windows.Forms.Cursors.Default
            Me.lblOptionDatabase.ForeColor = System.Drawing.SystemColors.ControlText
            Me.lblOptionDatabase.Location = New System.Drawing.Point(104, 88)
            Me.lblOptionDatabase.Name = "lblOptionDatabase"
            Me.lblOptionDatabase.RightToLeft = System.Windows.Forms.RightToLeft.No
            Me.lblOptionDatabase.Size = New System.Drawing.Size(392, 16)
            Me.lblOptionDatabase.TabIndex = 13
            '
            'lblConnection
            '
            Me.lblConnection.BackColor = System.Drawing.SystemColors.Control
            Me.lblConnection.Cursor = System.Windows.Forms.Cursors.Default
            Me.lblConnection.ForeColor = System.Drawing.SystemColors.ControlText
            Me.lblConnection.Location = New System.Drawing.Point(8, 48)
            Me.lblConnection.Name = "lblConnection"
            Me.lblConnection.RightToLeft = System.Windows.Forms.RightToLeft.No
            Me.lblConnection.Size = New System.Drawing.Size(160, 17)
            Me.lblConnection.TabIndex = 9
            Me.lblConnection.Text = "SQL connection string"
            '
            'lblTimeOut
            '
            Me.lblTimeOut.BackColor = System.Drawing.SystemColors.Control
            Me.lblTimeOut.Cursor = System.Windows.Forms.Cursors.Default
            Me.lblTimeOut.ForeColor = System.Drawing.SystemColors.ControlText
            Me.lblTimeOut.Location = New System.Drawing.Point(24, 256)
            Me.lblTimeOut.Name = "lblTimeOut"
            Me.lblTimeOut.RightToLeft = System.Windows.Forms.RightToLeft.No
            Me.lblTimeOut.Size = New System.Drawing.Size(72, 13)
            Me.lblTimeOut.TabIndex = 7
            Me.lblTimeOut.Text = "Time Out:"
            Me.lblTimeOut.TextAlign = System.Drawing.ContentAlignment.MiddleRight
            '
            'lblInfo
            '
            Me.lblInfo.BackColor = System.Drawing.SystemColors.Control
            Me.lblInfo.Cursor = System.Windows.Forms.Cursors.Default
            Me.lblInfo.ForeColor = System.Drawing.SystemColors.ControlText
            Me.lblInfo.Location = New System.Drawing.Point(96, 24)
            Me.lblInfo.Name = "lblInfo"
            Me.lblInfo.RightToLeft = System.Windows.Forms.RightToLeft.No
            Me.lblInfo.Size = New System.Drawing.Size(273, 32)
            Me.lblInfo.TabIndex = 6
            Me.lblInfo.Text = "Please specify the login and password of an account with CREATE DATABASE privileg" & _
            "es on this server."
            '
            'lblInfoTimeOut
            '
            Me.lblInfoTimeOut.BackColor = System.Drawing.SystemColors.Control
            Me.lblInfoTimeOut.Cursor = System.Windows.Forms.Cursors.Default
            Me.lblInfoTimeOut.ForeColor = System.Drawing.SystemColors.ControlText
            Me.lblInfoTimeOut.Location = New System.Drawing.Point(160, 252)
            Me.lblInfoTimeOut.Name = "lblInfoTimeOut"
            Me.lblInfoTimeOut.RightToLeft = System.Windows.Forms.RightToLeft.No
            Me.lblInfoTimeOut.Size = New System.Drawing.Size(376, 32)
            Me.lblInfoTimeOut.TabIndex = 5
            Me.lblInfoTimeOut.Text = "Sets or returns a Long value that indicates, in seconds, how long to wait for a c" & _
            "onnection to be executed. Default is 5."
            '
            'lblPassword
            '
            Me.lblPassword.BackColor = System.Drawing.SystemColors.Control
            Me.lblPassword.Cursor = System.Windows.Forms.Cursors.Default
            Me.lblPassword.Enabled = False
            Me.lblPassword.ForeColor = System.Drawing.SystemColors.ControlText
            Me.lblPassword.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
            Me.lblPassword.Location = New System.Drawing.Point(92, 116)
            Me.lblPassword.Name = "lblPassword"
            Me.lblPassword.RightToLeft = System.Windows.Forms.RightToLeft.No
            Me.lblPassword.Size = New System.Drawing.Size(76, 17)
            Me.lblPassword.TabIndex = 4
            Me.lblPassword.Text = "Password:"
            Me.lblPassword.TextAlign = System.Drawing.ContentAlignment.TopRight
            '
            'ctlPassword
            '
            Me.ctlPassword.Enabled = False
            Me.ctlPassword.Location = New System.Drawing.Point(176, 116)
            Me.ctlPassword.Name = "ctlPassword"
            Me.ctlPassword.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
            Me.ctlPassword.Size = New System.Drawing.Size(196, 20)
            Me.ctlPassword.TabIndex = 22
            Me.ctlPassword.Text = ""
            '
            'btnUDL
            '
            Me.btnUDL.FlatStyle = System.Windows.Forms.FlatStyle.System
            Me.btnUDL.Image = CType(resources.GetObject("btnUDL.Image"), System.Drawing.Image)
            Me.btnUDL.Location = New System.Drawing.Point(496, 80)
            Me.btnUDL.Name = "btnUDL"
            Me.btnUDL.Size = New System.Drawing.Size(32, 24)
            Me.btnUDL.TabIndex = 23
            Me.btnUDL.Text = "&..."
            '
            'rdoSQLPermissionsNT
            '
            Me.rdoSQLPermissionsNT.Checked = True
            Me.rdoSQLPermissionsNT.Location = New System.Drawing.Point(88, 56)
            Me.rdoSQLPermissionsNT.Name = "rdoSQLPermissionsNT"
            Me.rdoSQLPermissionsNT.Size = New System.Drawing.Size(284, 16)
            Me.rdoSQLPermissionsNT.TabIndex = 24
            Me.rdoSQLPermissionsNT.TabStop = True
            Me.rdoSQLPermissionsNT.Text = "Use Windows NT Integrated security"
            '
            'rdoSQLPermissionsPassword
            '
            Me.rdoSQLPermissionsPassword.Location = New System.Drawing.Point(88, 72)
            Me.rdoSQLPermissionsPassword.Name = "rdoSQLPermissionsPassword"
            Me.rdoSQLPermissionsPassword.Size = New System.Drawing.Size(284, 16)
            Me.rdoSQLPermissionsPassword.TabIndex = 25
            Me.rdoSQLPermissionsPassword.Text = "Use a specific user name and password"
            '
            'Label1
            '
            Me.Label1.Location = New System.Drawing.Point(8, 0)
            Me.Label1.Name = "Label1"
            Me.Label1.Size = New System.Drawing.Size(88, 16)
            Me.Label1.TabIndex = 26
            Me.Label1.Text = "Server Name:"
            Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleRight
            '
            'Label2
            '
            Me.Label2.Location = New System.Drawing.Point(-8, 24)
            Me.Label2.Name = "Label2"
            Me.Label2.Size = New System.Drawing.Size(104, 16)
            Me.Label2.TabIndex = 26
            Me.Label2.Text = "Database Name:"
            Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleRight
            '
            'pnlExistingConnection
            '
            Me.pnlExistingConnection.Controls.Add(Me.ctlServerName)
            Me.pnlExistingConnection.Controls.Add(Me.ctlDatabaseName)
            Me.pnlExistingConnection.Controls.Add(Me.ctlConnection)
            Me.pnlExistingConnection.Controls.Add(Me.lblConnection)
            Me.pnlExistingConnection.Controls.Add(Me.Label2)
            Me.pnlExistingConnection.Controls.Add(Me.Label1)
            Me.pnlExistingConnection.Controls.Add(Me.btnUDL)
            Me.pnlExistingConnection.Controls.Add(Me.lnkPoolingInfo)
            Me.pnlExistingConnection.Location = New System.Drawing.Point(8, 112)
            Me.pnlExistingConnection.Name = "pnlExistingConnection"
            Me.pnlExistingConnection.Size = New System.Drawing.Size(528, 136)
            Me.pnlExistingConnection.TabIndex = 30
            '
            'ctlServerName
            '
            Me.ctlServerName.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
            Me.ctlServerName.Location = New System.Drawing.Point(96, 0)
            Me.ctlServerName.Name = "ctlServerName"
            Me.ctlServerName.Size = New System.Drawing.Size(392, 20)
            Me.ctlServerName.TabIndex = 28
            '
            'ctlDatabaseName
            '
            Me.ctlDatabaseName.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
            Me.ctlDatabaseName.Location = New System.Drawing.Point(96, 24)
            Me.ctlDatabaseName.Name = "ctlDatabaseName"
            Me.ctlDatabaseName.Size = New System.Drawing.Size(392, 20)
            Me.ctlDatabaseName.TabIndex = 29
            '
            'pnlSQLServer
            '
            Me.pnlSQLServer.Controls.Add(Me.rdoSQLPermissionsPassword)
            Me.pnlSQLServer.Controls.Add(Me.ctlLogin)
            Me.pnlSQLServer.Controls.Add(Me.ctlServer)
            Me.pnlSQLServer.Controls.Add(Me.rdoSQLPermissionsNT)
            Me.pnlSQLServer.Controls.Add(Me.ctlPassword)
            Me.pnlSQLServer.Controls.Add(Me.lblPassword)
            Me.pnlSQLServer.Controls.Add(Me.lblLogIn)
            Me.pnlSQLServer.Controls.Add(Me.lblSQLServer)
            Me.pnlSQLServer.Controls.Add(Me.lblInfo)
            Me.pnlSQLServer.Location = New System.Drawing.Point(16, 108)
            Me.pnlSQLServer.Name = "pnlSQLServer"
            Me.pnlSQLServer.Size = New System.Drawing.Size(480, 140)
            Me.pnlSQLServer.TabIndex = 31
            '
            'lblUpdateVersionTable
            '
            Me.lblUpdateVersionTable.Location = New System.Drawing.Point(80, 304)
            Me.lblUpdateVersionTable.Name = "lblUpdateVersionTable"
            Me.lblUpdateVersionTable.Size = New System.Drawing.Size(448, 52)
            Me.lblUpdateVersionTable.TabIndex = 33
            Me.lblUpdateVersionTable.Text = "The ‘_zsDataVersion’ table in your database allows SQL Deploy to keep a record o" & _
            "f the script files that have been run against the database. It allows you to keep" & _
            " version history and will allow SQL Deploy to detect new SQL files which should b" & _
            "e run against the database. This table will be created for you if it does not ex" & _
            "ist."
            Me.lblUpdateVersionTable.Visible = False
            '
            'chkUpdateVersionTable
            '
            Me.chkUpdateVersionTable.Checked = True
            Me.chkUpdateVersionTable.CheckState = System.Windows.Forms.CheckState.Checked
            Me.chkUpdateVersionTable.Location = New System.Drawing.Point(48, 288)
            Me.chkUpdateVersionTable.Name = "chkUpdateVersionTable"
            Me.chkUpdateVersionTable.Size = New System.Drawing.Size(224, 16)
            Me.chkUpdateVersionTable.TabIndex = 32
            Me.chkUpdateVersionTable.Text = "Update the _zsDataVersion table"
            Me.chkUpdateVersionTable.Visible = False
            '
            'pnlNOUDL
            '
            Me.pnlNOUDL.Controls.Add(Me.cmdRulesLink)
            Me.pnlNOUDL.Controls.Add(Me.Label3)
            Me.pnlNOUDL.Controls.Add(Me.PictureBox1)
            Me.pnlNOUDL.Location = New System.Drawing.Point(32, 360)
            Me.pnlNOUDL.Name = "pnlNOUDL"
            Me.pnlNOUDL.Size = New System.Drawing.Size(512, 24)
            Me.pnlNOUDL.TabIndex = 34
            Me.pnlNOUDL.Visible = False
            '
            'cmdRulesLink
            '
            Me.cmdRulesLink.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!)
            Me.cmdRulesLink.Location = New System.Drawing.Point(344, 0)
            Me.cmdRulesLink.Name = "cmdRulesLink"
            Me.cmdRulesLink.Size = New System.Drawing.Size(152, 12)
            Me.cmdRulesLink.TabIndex = 35
            Me.cmdRulesLink.TabStop = True
            Me.cmdRulesLink.Text = "Rules To Better Interfaces"
            '
            'Label3
            '
            Me.Label3.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
            Me.Label3.Location = New System.Drawing.Point(40, 0)
            Me.Label3.Name = "Label3"
            Me.Label3.Size = New System.Drawing.Size(472, 24)
            Me.Label3.TabIndex = 18
            Me.Label3.Text = "Note: People ask us ""Why don’t we follow our own advice as per our " & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "The a" & _
            "nswer is, in this case there is no database to select, so we had to make our own" & _
            " custom form."
            '
            'PictureBox1
            '
            Me.PictureBox1.Image = CType(resources.GetObject("PictureBox1.Image"), System.Drawing.Image)
            Me.PictureBox1.Location = New System.Drawing.Point(8, 0)
            Me.PictureBox1.Name = "PictureBox1"
            Me.PictureBox1.Size = New System.Drawing.Size(25, 24)
            Me.PictureBox1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
            Me.PictureBox1.TabIndex = 19
            Me.PictureBox1.TabStop = False
            '
            'Label4
            '
            Me.Label4.Location = New System.Drawing.Point(32, 88)
            Me.Label4.Name = "Label4"
            Me.Label4.Size = New System.Drawing.Size(64, 16)
            Me.Label4.TabIndex = 35
            Me.Label4.Text = "Action:"
            Me.Label4.TextAlign = System.Drawing.ContentAlignment.MiddleRight
            '
            'lnkPoolingInfo
            '
            Me.lnkPoolingInfo.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
            Me.lnkPoolingInfo.Font = New System.Drawing.Font("Tahoma", 7.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
            Me.lnkPoolingInfo.LinkArea = New System.Windows.Forms.LinkArea(54, 7)
            Me.lnkPoolingInfo.Location = New System.Drawing.Point(96, 122)
            Me.lnkPoolingInfo.Name = "lnkPoolingInfo"
            Me.lnkPoolingInfo.Size = New System.Drawing.Size(332, 15)
            Me.lnkPoolingInfo.TabIndex = 36
            Me.lnkPoolingInfo.TabStop = True
            Me.lnkPoolingInfo.Tag = "http://www.vendor.example/KB/KB.aspx?KBID=Q600469"
            Me.lnkPoolingInfo.Text = "See our Knowledge Base on why do we use pooling=false more..."
            '
            'frmStep60ValidateConnection
            '
            Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
            Me.ClientSize = New System.Drawing.Size(546, 448)
            Me.Controls.Add(Me.lblOptionDatabase)
            Me.Controls.Add(Me.Label4)
            Me.Controls.Add(Me.pnlNOUDL)
            Me.Controls.Add(Me.lblUpdateVersionTable)
            Me.Controls.Add(Me.chkUpdateVersionTable)
            Me.Controls.Add(Me.ctlMSDE)
            Me.Controls.Add(Me.ctlTimeOut)
            Me.Controls.Add(Me.lblTimeOut)
            Me.Controls.Add(Me.lblInfoTimeOut)
            Me.Controls.Add(Me.lblMSDE)
            Me.Controls.Add(Me.pnlExistingConnection)
            Me.Controls.Add(Me.pnlSQLServer)
            Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
            Me.Location = New System.Drawing.Point(3, 22)
            Me.Name = "frmStep60ValidateConnection"
            Me.Controls.SetChildIndex(Me.pnlSQLServer, 0)
            Me.Controls.SetChildIndex(Me.pnlExistingConnection, 0)
            Me.Controls.SetChildIndex(Me.lblMSDE, 0)
            Me.Controls.SetChildIndex(Me.lblInfoTimeOut, 0)
            Me.Controls.SetChildIndex(Me.lblTimeOut, 0)
            Me.Controls.SetChildIndex(Me.ctlTimeOut, 0)
            Me.Controls.SetChildIndex(Me.ctlMSDE, 0)
            Me.Controls.SetChildIndex(Me.chkUpdateVersionTable, 0)
            Me.Controls.SetChildIndex(Me.lblUpdateVersionTable, 0)
            Me.Controls.SetChildIndex(Me.pnlNOUDL, 0)
            Me.Controls.SetChildIndex(Me.Label4, 0)
            Me.Controls.SetChildIndex(Me.lblOptionDatabase, 0)
            Me.pnlExistingConnection.ResumeLayout(False)
            Me.pnlSQLServer.ResumeLayout(False)
            Me.pnlNOUDL.ResumeLayout(False)
            Me.ResumeLayout(False)

        End Sub

#End Region

End Class
