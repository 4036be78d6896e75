Partial Class frmReport
	Inherits CYVETO.Framework.WindowsUI.BaseForm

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
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.btnClose = New System.Windows.Forms.Button
        Me.ctlPath = New System.Windows.Forms.TextBox
        Me.ctlPicture = New System.Windows.Forms.Panel
        Me.ctlReport = New System.Windows.Forms.TextBox
        Me.lblPath = New System.Windows.Forms.Label
        Me.ctlPicture.SuspendLayout()
        Me.SuspendLayout()
        '
        'btnClose
        '
        Me.btnClose.Anchor = (System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right)
        Me.btnClose.BackColor = System.Drawing.SystemColors.Control
        Me.btnClose.Cursor = System.Windows.Forms.Cursors.Default
        Me.btnClose.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnClose.ForeColor = System.Drawing.SystemColors.ControlText
        Me.btnClose.Location = New System.Drawing.Point(486, 360)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.btnClose.TabIndex = 6
        Me.btnClose.Text = "&Close"
        '
        'ctlPath
        '
        Me.ctlPath.AcceptsReturn = True
        Me.ctlPath.Anchor = (((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right))
        Me.ctlPath.AutoSize = False
        Me.ctlPath.BackColor = System.Drawing.Color.FromArgb(CType(192, Byte), CType(192, Byte), CType(192, Byte))
        Me.ctlPath.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.ctlPath.ForeColor = System.Drawing.SystemColors.WindowText
        Me.ctlPath.Location = New System.Drawing.Point(8, 24)
        Me.ctlPath.MaxLength = 0
        Me.ctlPath.Name = "ctlPath"
        Me.ctlPath.ReadOnly = True
        Me.ctlPath.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ctlPath.Size = New System.Drawing.Size(553, 21)
        Me.ctlPath.TabIndex = 4
        Me.ctlPath.Text = ""
        '
        'ctlPicture
        '
        Me.ctlPicture.Anchor = ((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right))
        Me.ctlPicture.BackColor = System.Drawing.SystemColors.Control
        Me.ctlPicture.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.ctlPicture.Controls.Add(Me.ctlReport)
        Me.ctlPicture.Cursor = System.Windows.Forms.Cursors.Default
        Me.ctlPicture.ForeColor = System.Drawing.SystemColors.ControlText
        Me.ctlPicture.Location = New System.Drawing.Point(8, 48)
        Me.ctlPicture.Name = "ctlPicture"
        Me.ctlPicture.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ctlPicture.Size = New System.Drawing.Size(553, 304)
        Me.ctlPicture.TabIndex = 2
        Me.ctlPicture.TabStop = True
        '
        'ctlReport
        '
        Me.ctlReport.AcceptsReturn = True
        Me.ctlReport.Anchor = ((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right))
        Me.ctlReport.AutoSize = False
        Me.ctlReport.BackColor = System.Drawing.Color.FromArgb(CType(192, Byte), CType(192, Byte), CType(192, Byte))
        Me.ctlReport.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.ctlReport.ForeColor = System.Drawing.SystemColors.WindowText
        Me.ctlReport.Location = New System.Drawing.Point(0, 0)
        Me.ctlReport.MaxLength = 0
        Me.ctlReport.Multiline = True
        Me.ctlReport.Name = "ctlReport"
        Me.ctlReport.ReadOnly = True
        Me.ctlReport.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ctlReport.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.ctlReport.Size = New System.Drawing.Size(553, 320)
        Me.ctlReport.TabIndex = 3
        Me.ctlReport.Text = ""
        Me.ctlReport.WordWrap = False
        '
        'lblPath
        '
        Me.lblPath.BackColor = System.Drawing.SystemColors.Control
        Me.lblPath.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblPath.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblPath.Location = New System.Drawing.Point(8, 8)
        Me.lblPath.Name = "lblPath"
        Me.lblPath.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblPath.Size = New System.Drawing.Size(553, 13)
        Me.lblPath.TabIndex = 5
        Me.lblPath.Text = "Full Path to the file"
        '
        'frmReport
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(570, 392)
        Me.Controls.Add(Me.btnClose)
        Me.Controls.Add(Me.ctlPath)
        Me.Controls.Add(Me.ctlPicture)
        Me.Controls.Add(Me.lblPath)
        Me.Location = New System.Drawing.Point(3, 22)
        Me.MinimizeBox = False
        Me.Name = "frmReport"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "CYVETO SQL Deploy - Info"
        Me.ctlPicture.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Public WithEvents ctlPath As System.Windows.Forms.TextBox
    Public WithEvents ctlReport As System.Windows.Forms.TextBox
    Public WithEvents ctlPicture As System.Windows.Forms.Panel
    Public WithEvents lblPath As System.Windows.Forms.Label
    Public WithEvents btnClose As System.Windows.Forms.Button
End Class
