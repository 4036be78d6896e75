Partial Class frmStep30RunMode
    Inherits frmBase

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents rdoAutomatic As System.Windows.Forms.RadioButton
    Friend WithEvents rdoManual As System.Windows.Forms.RadioButton
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents rdoReconcile As System.Windows.Forms.RadioButton
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents llbzsDataVersionLink As System.Windows.Forms.LinkLabel
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents rdoServer2Server As System.Windows.Forms.RadioButton
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.rdoReconcile = New System.Windows.Forms.RadioButton
        Me.Label4 = New System.Windows.Forms.Label
        Me.rdoServer2Server = New System.Windows.Forms.RadioButton
        Me.Label5 = New System.Windows.Forms.Label
        Me.llbzsDataVersionLink = New System.Windows.Forms.LinkLabel
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.rdoAutomatic = New System.Windows.Forms.RadioButton
        Me.rdoManual = New System.Windows.Forms.RadioButton
        Me.Label1 = New System.Windows.Forms.Label
        Me.GroupBox1.SuspendLayout()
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
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.rdoReconcile)
        Me.GroupBox1.Controls.Add(Me.Label4)
        Me.GroupBox1.Controls.Add(Me.rdoServer2Server)
        Me.GroupBox1.Controls.Add(Me.Label5)
        Me.GroupBox1.Controls.Add(Me.llbzsDataVersionLink)
        Me.GroupBox1.Controls.Add(Me.Label3)
        Me.GroupBox1.Controls.Add(Me.Label2)
        Me.GroupBox1.Controls.Add(Me.rdoAutomatic)
        Me.GroupBox1.Controls.Add(Me.rdoManual)
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.GroupBox1.Location = New System.Drawing.Point(16, 80)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(456, 304)
        Me.GroupBox1.TabIndex = 21
        Me.GroupBox1.TabStop = False
        '
        'rdoReconcile
        '
        Me.rdoReconcile.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.rdoReconcile.Location = New System.Drawing.Point(16, 152)
        Me.rdoReconcile.Name = "rdoReconcile"
        Me.rdoReconcile.Size = New System.Drawing.Size(304, 24)
        Me.rdoReconcile.TabIndex = 20
        Me.rdoReconcile.Text = "Reconcile scripts with database (from .sql files)"
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(40, 176)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(408, 48)
        Me.Label4.TabIndex = 24
        Me.Label4.Text = "Reconcile scripts mode allows you to replay all your scripts and create a Tempora" & _
        "ry database then compare the database structure to your existing database to fin" & _
        "d any items that are missing from your script files."
        '
        'rdoServer2Server
        '
        Me.rdoServer2Server.BackColor = System.Drawing.Color.FromArgb(CType(255, Byte), CType(192, Byte), CType(128, Byte))
        Me.rdoServer2Server.Location = New System.Drawing.Point(16, 152)
        Me.rdoServer2Server.Name = "rdoServer2Server"
        Me.rdoServer2Server.Size = New System.Drawing.Size(304, 24)
        Me.rdoServer2Server.TabIndex = 27
        Me.rdoServer2Server.Text = "Server to server (from .sql files)"
        Me.rdoServer2Server.Visible = False
        '
        'Label5
        '
        Me.Label5.BackColor = System.Drawing.Color.FromArgb(CType(255, Byte), CType(192, Byte), CType(128, Byte))
        Me.Label5.Location = New System.Drawing.Point(40, 176)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(408, 40)
        Me.Label5.TabIndex = 28
        Me.Label5.Text = "Server to server mode allows you to migrate Server B to the same version as Serve" & _
        "r A. This allows you to upgrade a test machine to the same version of SQL script" & _
        "s as the development machine."
        Me.Label5.Visible = False
        '
        'llbzsDataVersionLink
        '
        Me.llbzsDataVersionLink.Location = New System.Drawing.Point(296, 62)
        Me.llbzsDataVersionLink.Name = "llbzsDataVersionLink"
        Me.llbzsDataVersionLink.Size = New System.Drawing.Size(104, 16)
        Me.llbzsDataVersionLink.TabIndex = 26
        Me.llbzsDataVersionLink.TabStop = True
        Me.llbzsDataVersionLink.Text = "'_zsDataVersion'"
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(40, 64)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(360, 40)
        Me.Label3.TabIndex = 25
        Me.Label3.Text = "This process will become automated if there is a                              table in the database listing the scripts already run on the database. This table will be created for you if it does not exist."
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(40, 136)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(408, 16)
        Me.Label2.TabIndex = 24
        Me.Label2.Text = "Single file mode will allow you to run one script on the database."
        '
        'rdoAutomatic
        '
        Me.rdoAutomatic.Checked = True
        Me.rdoAutomatic.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.rdoAutomatic.Location = New System.Drawing.Point(16, 16)
        Me.rdoAutomatic.Name = "rdoAutomatic"
        Me.rdoAutomatic.Size = New System.Drawing.Size(200, 24)
        Me.rdoAutomatic.TabIndex = 21
        Me.rdoAutomatic.TabStop = True
        Me.rdoAutomatic.Text = "Directory Upgrade (.sql files)"
        '
        'rdoManual
        '
        Me.rdoManual.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.rdoManual.Location = New System.Drawing.Point(16, 112)
        Me.rdoManual.Name = "rdoManual"
        Me.rdoManual.Size = New System.Drawing.Size(152, 24)
        Me.rdoManual.TabIndex = 20
        Me.rdoManual.Text = "Single File (.sql)"
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(40, 40)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(384, 16)
        Me.Label1.TabIndex = 23
        Me.Label1.Text = "Directory Upgrade mode allows you to run multiple scripts on the database. "
        '
        'frmStep30RunMode
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(542, 463)
        Me.Controls.Add(Me.GroupBox1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Name = "frmStep30RunMode"
        Me.Controls.SetChildIndex(Me.GroupBox1, 0)
        Me.GroupBox1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
