Partial Class frmStep40SelectOneFile
#Region "Windows Form Designer generated code "
    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
        If Disposing Then
            If Not components Is Nothing Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(Disposing)
    End Sub

    'Required for Win Form Designer support
    Private components As System.ComponentModel.IContainer
    Public ToolTip1 As System.Windows.Forms.ToolTip

	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(components)
        Me.btnPreview = New System.Windows.Forms.Button
        Me.ctlFileSQL = New System.Windows.Forms.TextBox
        Me.lblFileSQL = New System.Windows.Forms.Label
        Me.dlgOpenFile = New System.Windows.Forms.OpenFileDialog
        Me.btnBrowse = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'btnNext
        '
        Me.btnNext.Name = "btnNext"
        '
        'btnFinish
        '
        Me.btnFinish.Name = "btnFinish"
        '
        'btnBack
        '
        Me.btnBack.Name = "btnBack"
        '
        'btnCancel
        '
        Me.btnCancel.Name = "btnCancel"
        '
        'btnPreview
        '
        Me.btnPreview.BackColor = System.Drawing.SystemColors.Control
        Me.btnPreview.Cursor = System.Windows.Forms.Cursors.Default
        Me.btnPreview.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnPreview.ForeColor = System.Drawing.SystemColors.ControlText
        Me.btnPreview.Location = New System.Drawing.Point(232, 144)
        Me.btnPreview.Name = "btnPreview"
        Me.btnPreview.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.btnPreview.Size = New System.Drawing.Size(131, 23)
        Me.btnPreview.TabIndex = 8
        Me.btnPreview.Text = "&Preview SQL Script"
        '
        'ctlFileSQL
        '
        Me.ctlFileSQL.AcceptsReturn = True
        Me.ctlFileSQL.AutoSize = False
        Me.ctlFileSQL.BackColor = System.Drawing.SystemColors.Window
        Me.ctlFileSQL.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.ctlFileSQL.ForeColor = System.Drawing.SystemColors.WindowText
        Me.ctlFileSQL.Location = New System.Drawing.Point(32, 112)
        Me.ctlFileSQL.MaxLength = 0
        Me.ctlFileSQL.Name = "ctlFileSQL"
        Me.ctlFileSQL.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ctlFileSQL.Size = New System.Drawing.Size(329, 19)
        Me.ctlFileSQL.TabIndex = 2
        Me.ctlFileSQL.Text = ""
        '
        'lblFileSQL
        '
        Me.lblFileSQL.BackColor = System.Drawing.SystemColors.Control
        Me.lblFileSQL.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblFileSQL.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblFileSQL.Location = New System.Drawing.Point(32, 96)
        Me.lblFileSQL.Name = "lblFileSQL"
        Me.lblFileSQL.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblFileSQL.Size = New System.Drawing.Size(289, 17)
        Me.lblFileSQL.TabIndex = 7
        Me.lblFileSQL.Text = "Full path to sql file"
        '
        'btnBrowse
        '
        Me.btnBrowse.BackColor = System.Drawing.SystemColors.Control
        Me.btnBrowse.Cursor = System.Windows.Forms.Cursors.Default
        Me.btnBrowse.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnBrowse.ForeColor = System.Drawing.SystemColors.ControlText
        Me.btnBrowse.Location = New System.Drawing.Point(360, 112)
        Me.btnBrowse.Name = "btnBrowse"
        Me.btnBrowse.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.btnBrowse.Size = New System.Drawing.Size(32, 19)
        Me.btnBrowse.TabIndex = 16
        Me.btnBrowse.Text = "&..."
        Me.btnBrowse.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        '
        'frmStep40SelectOneFile
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(506, 443)
        Me.Controls.Add(ctlFileSQL)
        Me.Controls.Add(btnBrowse)
        Me.Controls.Add(btnPreview)
        Me.Controls.Add(lblFileSQL)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Location = New System.Drawing.Point(3, 22)
        Me.Name = "frmStep40SelectOneFile"
        Me.Controls.SetChildIndex(Me.lblFileSQL, 0)
        Me.Controls.SetChildIndex(Me.btnPreview, 0)
        Me.Controls.SetChildIndex(Me.btnBrowse, 0)
        Me.Controls.SetChildIndex(Me.ctlFileSQL, 0)
        Me.ResumeLayout(False)

    End Sub
    Public WithEvents btnPreview As System.Windows.Forms.Button
    Public WithEvents ctlFileSQL As System.Windows.Forms.TextBox
    Public WithEvents lblFileSQL As System.Windows.Forms.Label
    Friend WithEvents dlgOpenFile As System.Windows.Forms.OpenFileDialog
    Public WithEvents btnBrowse As System.Windows.Forms.Button
#End Region
End Class
