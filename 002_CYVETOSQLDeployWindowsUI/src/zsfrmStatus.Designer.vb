Option Strict Off
Option Explicit On
Partial Friend Class zsfrmStatus
#Region "Windows Form Designer generated code "
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.lblText = New System.Windows.Forms.Label()
        Me.lblPercentAmount = New System.Windows.Forms.Label()
        Me.prgDeployProgress = New System.Windows.Forms.ProgressBar()
        Me.SuspendLayout()
        '
        'btnCancel
        '
        Me.btnCancel.BackColor = System.Drawing.SystemColors.Control
        Me.btnCancel.Cursor = System.Windows.Forms.Cursors.Default
        Me.btnCancel.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnCancel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.btnCancel.Location = New System.Drawing.Point(359, 87)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.btnCancel.Size = New System.Drawing.Size(83, 23)
        Me.btnCancel.TabIndex = 1
        Me.btnCancel.Text = "&Cancel"
        '
        'lblText
        '
        Me.lblText.BackColor = System.Drawing.SystemColors.Control
        Me.lblText.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblText.Font = New System.Drawing.Font("Tahoma", 8.0!)
        Me.lblText.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblText.Location = New System.Drawing.Point(11, 8)
        Me.lblText.Name = "lblText"
        Me.lblText.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblText.Size = New System.Drawing.Size(431, 72)
        Me.lblText.TabIndex = 2
        Me.lblText.Text = "Splitting File into Statements... Please wait..."
        '
        'lblPercentAmount
        '
        Me.lblPercentAmount.BackColor = System.Drawing.Color.Transparent
        Me.lblPercentAmount.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblPercentAmount.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblPercentAmount.ForeColor = System.Drawing.Color.Black
        Me.lblPercentAmount.Location = New System.Drawing.Point(320, 90)
        Me.lblPercentAmount.Name = "lblPercentAmount"
        Me.lblPercentAmount.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblPercentAmount.Size = New System.Drawing.Size(37, 16)
        Me.lblPercentAmount.TabIndex = 5
        Me.lblPercentAmount.Text = "100%"
        '
        'prgDeployProgress
        '
        Me.prgDeployProgress.Location = New System.Drawing.Point(8, 87)
        Me.prgDeployProgress.Name = "prgDeployProgress"
        Me.prgDeployProgress.Size = New System.Drawing.Size(304, 22)
        Me.prgDeployProgress.TabIndex = 6
        '
        'zsfrmStatus
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(451, 120)
        Me.Controls.Add(Me.prgDeployProgress)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.lblText)
        Me.Controls.Add(Me.lblPercentAmount)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Fixed3D
        Me.Location = New System.Drawing.Point(3, 22)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "zsfrmStatus"
        Me.ShowInTaskbar = False
        Me.Text = "Status - www.vendor.example"
        Me.ResumeLayout(False)

    End Sub
	Protected Overrides Sub Dispose(ByVal disposing As Boolean)
		If disposing Then
			If Not components Is Nothing Then
				components.Dispose()
			End If
		End If
		MyBase.Dispose(disposing)
	End Sub
	'Required by the Windows Form Designer
	Private components As System.ComponentModel.IContainer
	Public ToolTip1 As System.Windows.Forms.ToolTip
    Public WithEvents btnCancel As System.Windows.Forms.Button
    Public WithEvents lblText As System.Windows.Forms.Label
    Public WithEvents lblPercentAmount As System.Windows.Forms.Label
    Friend WithEvents prgDeployProgress As System.Windows.Forms.ProgressBar
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
#End Region 
End Class
