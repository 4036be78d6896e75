Partial Class frmStep10StartUp
    Inherits CYVETO.SQLDeploy.WindowsUI.frmBase

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    Friend WithEvents lblVersion As System.Windows.Forms.Label
    Friend WithEvents PictureBox2 As System.Windows.Forms.PictureBox
    Public WithEvents lblWizardName As System.Windows.Forms.Label
    Friend WithEvents cmdCheckUpdate As System.Windows.Forms.LinkLabel
    Friend WithEvents lnkIntroduction As System.Windows.Forms.LinkLabel

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.Container

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmStep10StartUp))
        Me.lblWizardName = New System.Windows.Forms.Label
        Me.lblVersion = New System.Windows.Forms.Label
        Me.PictureBox2 = New System.Windows.Forms.PictureBox
        Me.cmdCheckUpdate = New System.Windows.Forms.LinkLabel
        Me.lnkIntroduction = New System.Windows.Forms.LinkLabel
        Me.SuspendLayout()
        '
        'btnCancel
        '
        Me.btnCancel.Name = "btnCancel"
        '
        'btnBack
        '
        Me.btnBack.Name = "btnBack"
        '
        'btnNext
        '
        Me.btnNext.Name = "btnNext"
        '
        'btnFinish
        '
        Me.btnFinish.Name = "btnFinish"
        '
        'lblWizardName
        '
        Me.lblWizardName.BackColor = System.Drawing.Color.White
        Me.lblWizardName.Font = New System.Drawing.Font("Verdana", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblWizardName.Location = New System.Drawing.Point(160, 13)
        Me.lblWizardName.Name = "lblWizardName"
        Me.lblWizardName.Size = New System.Drawing.Size(416, 52)
        Me.lblWizardName.TabIndex = 0
        '
        'lblVersion
        '
        Me.lblVersion.Location = New System.Drawing.Point(16, 400)
        Me.lblVersion.Name = "lblVersion"
        Me.lblVersion.Size = New System.Drawing.Size(112, 20)
        Me.lblVersion.TabIndex = 0
        Me.lblVersion.Text = "Version 1.0"
        '
        'PictureBox2
        '
        Me.PictureBox2.BackColor = System.Drawing.Color.White
        Me.PictureBox2.Image = CType(resources.GetObject("PictureBox2.Image"), System.Drawing.Image)
        Me.PictureBox2.Location = New System.Drawing.Point(0, 0)
        Me.PictureBox2.Name = "PictureBox2"
        Me.PictureBox2.Size = New System.Drawing.Size(552, 384)
        Me.PictureBox2.TabIndex = 13
        Me.PictureBox2.TabStop = False
        '
        'cmdCheckUpdate
        '
        Me.cmdCheckUpdate.Location = New System.Drawing.Point(16, 416)
        Me.cmdCheckUpdate.Name = "cmdCheckUpdate"
        Me.cmdCheckUpdate.Size = New System.Drawing.Size(120, 17)
        Me.cmdCheckUpdate.TabIndex = 29
        Me.cmdCheckUpdate.TabStop = True
        Me.cmdCheckUpdate.Text = "Check for Update"
        '
        'lnkIntroduction
        '
        Me.lnkIntroduction.BackColor = System.Drawing.Color.White
        Me.lnkIntroduction.LinkArea = New System.Windows.Forms.LinkArea(498, 7)
        Me.lnkIntroduction.Location = New System.Drawing.Point(168, 96)
        Me.lnkIntroduction.Name = "lnkIntroduction"
        Me.lnkIntroduction.Size = New System.Drawing.Size(352, 176)
        Me.lnkIntroduction.TabIndex = 31
        Me.lnkIntroduction.TabStop = True
        Me.lnkIntroduction.Text = "How many times have you deployed an initial version of your SQL Server or MSDE Da" & _
            "tabase application to your clients or departments, then wondered how you are goi" & _
            "ng to make updates to the Database schema in the future without hassle?" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "SQL Deploy solv" & _
            "es this problem by automatically performing Database updates as a part of your a" & _
            "pplication deployment. Bundle CYVETO SQL Deploy when you distribute a new version o" & _
            "f your application to clients and all your database changes will happen automati" & _
            "cally. More..."
        '
        'frmStep10StartUp
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(544, 470)
        Me.Controls.Add(Me.cmdCheckUpdate)
        Me.Controls.Add(Me.lnkIntroduction)
        Me.Controls.Add(Me.lblWizardName)
        Me.Controls.Add(Me.lblVersion)
        Me.Controls.Add(Me.PictureBox2)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Name = "frmStep10StartUp"
        Me.Controls.SetChildIndex(Me.PictureBox2, 0)
        Me.Controls.SetChildIndex(Me.lblVersion, 0)
        Me.Controls.SetChildIndex(Me.lblWizardName, 0)
        Me.Controls.SetChildIndex(Me.lnkIntroduction, 0)
        Me.Controls.SetChildIndex(Me.cmdCheckUpdate, 0)
        Me.ResumeLayout(False)

    End Sub

End Class
