Partial Class frmStep40SelectSQLFiles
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

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Public WithEvents btnBrowse As System.Windows.Forms.Button
    Public WithEvents lblFileSQL As System.Windows.Forms.Label
    Public WithEvents btnPreview As System.Windows.Forms.Button
    Public WithEvents ctlSQLScriptFolder As System.Windows.Forms.TextBox
    Public WithEvents btnSelectAll As System.Windows.Forms.Button
    Public WithEvents btnSelectNone As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents pnlNoDatabase As System.Windows.Forms.Panel
    Public WithEvents btnDefaultFiles As System.Windows.Forms.Button
    Friend WithEvents dgSQLScriptFiles As CYVETO.SQLDeploy.WindowsUI.MyDataGrid
    Friend WithEvents lblFileRunCount As System.Windows.Forms.Label
    Friend WithEvents llTransaction As System.Windows.Forms.LinkLabel
    Friend WithEvents folderBrowserDialog As System.Windows.Forms.FolderBrowserDialog
    Friend WithEvents OpenFileDialog1 As System.Windows.Forms.OpenFileDialog
    Friend WithEvents DataGridTableStyle1 As System.Windows.Forms.DataGridTableStyle
    Friend WithEvents DataGridBoolColumn1 As System.Windows.Forms.DataGridBoolColumn
    Friend WithEvents DataGridTextBoxColumn1 As System.Windows.Forms.DataGridTextBoxColumn
    Friend WithEvents DataGridTextBoxColumn2 As System.Windows.Forms.DataGridTextBoxColumn
    Friend WithEvents DataGridTextBoxColumn3 As System.Windows.Forms.DataGridTextBoxColumn
    Friend WithEvents DataGridTextBoxColumn4 As System.Windows.Forms.DataGridTextBoxColumn
    Friend WithEvents SqlFilesDataSet1 As CYVETO.SQLDeploy.Business.SQLFilesDataSet
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmStep40SelectSQLFiles))
        Me.btnBrowse = New System.Windows.Forms.Button
        Me.ctlSQLScriptFolder = New System.Windows.Forms.TextBox
        Me.lblFileSQL = New System.Windows.Forms.Label
        Me.btnPreview = New System.Windows.Forms.Button
        Me.btnSelectAll = New System.Windows.Forms.Button
        Me.btnSelectNone = New System.Windows.Forms.Button
        Me.Label1 = New System.Windows.Forms.Label
        Me.PictureBox1 = New System.Windows.Forms.PictureBox
        Me.pnlNoDatabase = New System.Windows.Forms.Panel
        Me.btnDefaultFiles = New System.Windows.Forms.Button
        Me.dgSQLScriptFiles = New CYVETO.SQLDeploy.WindowsUI.MyDataGrid
        Me.SqlFilesDataSet1 = New CYVETO.SQLDeploy.Business.SQLFilesDataSet
        Me.DataGridTableStyle1 = New System.Windows.Forms.DataGridTableStyle
        Me.DataGridBoolColumn1 = New System.Windows.Forms.DataGridBoolColumn
        Me.DataGridTextBoxColumn1 = New System.Windows.Forms.DataGridTextBoxColumn
        Me.DataGridTextBoxColumn2 = New System.Windows.Forms.DataGridTextBoxColumn
        Me.DataGridTextBoxColumn3 = New System.Windows.Forms.DataGridTextBoxColumn
        Me.DataGridTextBoxColumn4 = New System.Windows.Forms.DataGridTextBoxColumn
        Me.lblFileRunCount = New System.Windows.Forms.Label
        Me.llTransaction = New System.Windows.Forms.LinkLabel
        Me.folderBrowserDialog = New System.Windows.Forms.FolderBrowserDialog
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog
        Me.pnlNoDatabase.SuspendLayout()
        CType(Me.dgSQLScriptFiles, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SqlFilesDataSet1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'btnFinish
        '
        Me.btnFinish.Location = New System.Drawing.Point(192, 10)
        Me.btnFinish.Name = "btnFinish"
        Me.btnFinish.Size = New System.Drawing.Size(75, 26)
        '
        'btnCancel
        '
        Me.btnCancel.Location = New System.Drawing.Point(272, 10)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 26)
        '
        'btnNext
        '
        Me.btnNext.Location = New System.Drawing.Point(112, 10)
        Me.btnNext.Name = "btnNext"
        Me.btnNext.Size = New System.Drawing.Size(75, 26)
        '
        'btnBack
        '
        Me.btnBack.Location = New System.Drawing.Point(32, 10)
        Me.btnBack.Name = "btnBack"
        Me.btnBack.Size = New System.Drawing.Size(75, 26)
        '
        'btnBrowse
        '
        Me.btnBrowse.BackColor = System.Drawing.SystemColors.Control
        Me.btnBrowse.Cursor = System.Windows.Forms.Cursors.Default
        Me.btnBrowse.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnBrowse.ForeColor = System.Drawing.SystemColors.ControlText
        Me.btnBrowse.Location = New System.Drawing.Point(408, 121)
        Me.btnBrowse.Name = "btnBrowse"
        Me.btnBrowse.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.btnBrowse.Size = New System.Drawing.Size(32, 21)
        Me.btnBrowse.TabIndex = 2
        Me.btnBrowse.Text = "&..."
        Me.btnBrowse.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        '
        'ctlSQLScriptFolder
        '
        Me.ctlSQLScriptFolder.AcceptsReturn = True
        Me.ctlSQLScriptFolder.AutoSize = False
        Me.ctlSQLScriptFolder.BackColor = System.Drawing.SystemColors.Window
        Me.ctlSQLScriptFolder.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.ctlSQLScriptFolder.ForeColor = System.Drawing.SystemColors.WindowText
        Me.ctlSQLScriptFolder.Location = New System.Drawing.Point(8, 121)
        Me.ctlSQLScriptFolder.MaxLength = 0
        Me.ctlSQLScriptFolder.Name = "ctlSQLScriptFolder"
        Me.ctlSQLScriptFolder.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ctlSQLScriptFolder.Size = New System.Drawing.Size(392, 21)
        Me.ctlSQLScriptFolder.TabIndex = 1
        Me.ctlSQLScriptFolder.Text = ""
        '
        'lblFileSQL
        '
        Me.lblFileSQL.BackColor = System.Drawing.SystemColors.Control
        Me.lblFileSQL.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblFileSQL.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblFileSQL.Location = New System.Drawing.Point(16, 102)
        Me.lblFileSQL.Name = "lblFileSQL"
        Me.lblFileSQL.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblFileSQL.Size = New System.Drawing.Size(289, 20)
        Me.lblFileSQL.TabIndex = 17
        Me.lblFileSQL.Text = "Directory with the sql files:"
        '
        'btnPreview
        '
        Me.btnPreview.BackColor = System.Drawing.SystemColors.Control
        Me.btnPreview.Cursor = System.Windows.Forms.Cursors.Default
        Me.btnPreview.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnPreview.ForeColor = System.Drawing.SystemColors.ControlText
        Me.btnPreview.Location = New System.Drawing.Point(408, 288)
        Me.btnPreview.Name = "btnPreview"
        Me.btnPreview.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.btnPreview.Size = New System.Drawing.Size(131, 27)
        Me.btnPreview.TabIndex = 4
        Me.btnPreview.Text = "&Preview SQL Script"
        '
        'btnSelectAll
        '
        Me.btnSelectAll.BackColor = System.Drawing.SystemColors.Control
        Me.btnSelectAll.Cursor = System.Windows.Forms.Cursors.Default
        Me.btnSelectAll.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnSelectAll.ForeColor = System.Drawing.SystemColors.ControlText
        Me.btnSelectAll.Location = New System.Drawing.Point(408, 200)
        Me.btnSelectAll.Name = "btnSelectAll"
        Me.btnSelectAll.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.btnSelectAll.Size = New System.Drawing.Size(128, 27)
        Me.btnSelectAll.TabIndex = 4
        Me.btnSelectAll.Text = "&Check All"
        '
        'btnSelectNone
        '
        Me.btnSelectNone.BackColor = System.Drawing.SystemColors.Control
        Me.btnSelectNone.Cursor = System.Windows.Forms.Cursors.Default
        Me.btnSelectNone.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnSelectNone.ForeColor = System.Drawing.SystemColors.ControlText
        Me.btnSelectNone.Location = New System.Drawing.Point(408, 232)
        Me.btnSelectNone.Name = "btnSelectNone"
        Me.btnSelectNone.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.btnSelectNone.Size = New System.Drawing.Size(128, 27)
        Me.btnSelectNone.TabIndex = 4
        Me.btnSelectNone.Text = "&Uncheck All"
        '
        'Label1
        '
        Me.Label1.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label1.Font = New System.Drawing.Font("Tahoma", 6.75!)
        Me.Label1.Location = New System.Drawing.Point(40, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(448, 28)
        Me.Label1.TabIndex = 18
        Me.Label1.Text = "As you are not using a existing xml file, the database connection string cannot b" & _
        "e determined. " & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Without a connection string this applicati" & _
        "on cannot determine what files are needed to be run automatically."
        '
        'PictureBox1
        '
        Me.PictureBox1.Image = CType(resources.GetObject("PictureBox1.Image"), System.Drawing.Image)
        Me.PictureBox1.Location = New System.Drawing.Point(8, 0)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(25, 28)
        Me.PictureBox1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.PictureBox1.TabIndex = 19
        Me.PictureBox1.TabStop = False
        '
        'pnlNoDatabase
        '
        Me.pnlNoDatabase.Anchor = (System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left)
        Me.pnlNoDatabase.Controls.Add(Me.Label1)
        Me.pnlNoDatabase.Controls.Add(Me.PictureBox1)
        Me.pnlNoDatabase.Location = New System.Drawing.Point(16, 446)
        Me.pnlNoDatabase.Name = "pnlNoDatabase"
        Me.pnlNoDatabase.Size = New System.Drawing.Size(496, 27)
        Me.pnlNoDatabase.TabIndex = 20
        Me.pnlNoDatabase.Visible = False
        '
        'btnDefaultFiles
        '
        Me.btnDefaultFiles.BackColor = System.Drawing.SystemColors.Control
        Me.btnDefaultFiles.Cursor = System.Windows.Forms.Cursors.Default
        Me.btnDefaultFiles.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnDefaultFiles.ForeColor = System.Drawing.SystemColors.ControlText
        Me.btnDefaultFiles.Location = New System.Drawing.Point(408, 167)
        Me.btnDefaultFiles.Name = "btnDefaultFiles"
        Me.btnDefaultFiles.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.btnDefaultFiles.Size = New System.Drawing.Size(128, 27)
        Me.btnDefaultFiles.TabIndex = 4
        Me.btnDefaultFiles.Text = "&Reset"
        '
        'dgSQLScriptFiles
        '
        Me.dgSQLScriptFiles.AllowNavigation = False
        Me.dgSQLScriptFiles.AllowSorting = False
        Me.dgSQLScriptFiles.AlternatingBackColor = System.Drawing.Color.LightGray
        Me.dgSQLScriptFiles.Anchor = (((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right)
        Me.dgSQLScriptFiles.BackColor = System.Drawing.Color.LightGray
        Me.dgSQLScriptFiles.CaptionForeColor = System.Drawing.SystemColors.ActiveCaption
        Me.dgSQLScriptFiles.DataMember = ""
        Me.dgSQLScriptFiles.DataSource = Me.SqlFilesDataSet1.SQLFiles
        Me.dgSQLScriptFiles.HeaderBackColor = System.Drawing.Color.LightGray
        Me.dgSQLScriptFiles.HeaderForeColor = System.Drawing.SystemColors.ControlText
        Me.dgSQLScriptFiles.Location = New System.Drawing.Point(16, 157)
        Me.dgSQLScriptFiles.Name = "dgSQLScriptFiles"
        Me.dgSQLScriptFiles.ParentRowsBackColor = System.Drawing.Color.LightGray
        Me.dgSQLScriptFiles.ParentRowsVisible = False
        Me.dgSQLScriptFiles.RowHeadersVisible = False
        Me.dgSQLScriptFiles.SelectionForeColor = System.Drawing.Color.LightGray
        Me.dgSQLScriptFiles.Size = New System.Drawing.Size(384, 269)
        Me.dgSQLScriptFiles.TabIndex = 22
        Me.dgSQLScriptFiles.TableStyles.AddRange(New System.Windows.Forms.DataGridTableStyle() {Me.DataGridTableStyle1})
        '
        'SqlFilesDataSet1
        '
        Me.SqlFilesDataSet1.DataSetName = "SQLFilesDataSet"
        Me.SqlFilesDataSet1.Locale = New System.Globalization.CultureInfo("en-US")
        '
        'DataGridTableStyle1
        '
        Me.DataGridTableStyle1.AlternatingBackColor = System.Drawing.Color.LightGray
        Me.DataGridTableStyle1.BackColor = System.Drawing.Color.LightGray
        Me.DataGridTableStyle1.DataGrid = Me.dgSQLScriptFiles
        Me.DataGridTableStyle1.GridColumnStyles.AddRange(New System.Windows.Forms.DataGridColumnStyle() {Me.DataGridBoolColumn1, Me.DataGridTextBoxColumn1, Me.DataGridTextBoxColumn2, Me.DataGridTextBoxColumn3, Me.DataGridTextBoxColumn4})
        Me.DataGridTableStyle1.HeaderForeColor = System.Drawing.SystemColors.ControlText
        Me.DataGridTableStyle1.MappingName = "SQLFiles"
        Me.DataGridTableStyle1.SelectionBackColor = System.Drawing.Color.LightGray
        '
        'DataGridBoolColumn1
        '
        Me.DataGridBoolColumn1.FalseValue = False
        Me.DataGridBoolColumn1.HeaderText = "Enabled"
        Me.DataGridBoolColumn1.MappingName = "IsEnabled"
        Me.DataGridBoolColumn1.NullValue = resources.GetObject("DataGridBoolColumn1.NullValue")
        Me.DataGridBoolColumn1.TrueValue = True
        Me.DataGridBoolColumn1.Width = 50
        '
        'DataGridTextBoxColumn1
        '
        Me.DataGridTextBoxColumn1.Format = ""
        Me.DataGridTextBoxColumn1.FormatInfo = Nothing
        Me.DataGridTextBoxColumn1.HeaderText = "File name"
        Me.DataGridTextBoxColumn1.MappingName = "FileName"
        Me.DataGridTextBoxColumn1.ReadOnly = True
        Me.DataGridTextBoxColumn1.Width = 120
        '
        'DataGridTextBoxColumn2
        '
        Me.DataGridTextBoxColumn2.Format = ""
        Me.DataGridTextBoxColumn2.FormatInfo = Nothing
        Me.DataGridTextBoxColumn2.HeaderText = "Lines"
        Me.DataGridTextBoxColumn2.MappingName = "Lines"
        Me.DataGridTextBoxColumn2.ReadOnly = True
        Me.DataGridTextBoxColumn2.Width = 35
        '
        'DataGridTextBoxColumn3
        '
        Me.DataGridTextBoxColumn3.Format = ""
        Me.DataGridTextBoxColumn3.FormatInfo = Nothing
        Me.DataGridTextBoxColumn3.HeaderText = "GO Statements"
        Me.DataGridTextBoxColumn3.MappingName = "GOStatements"
        Me.DataGridTextBoxColumn3.ReadOnly = True
        Me.DataGridTextBoxColumn3.Width = 85
        '
        'DataGridTextBoxColumn4
        '
        Me.DataGridTextBoxColumn4.Format = ""
        Me.DataGridTextBoxColumn4.FormatInfo = Nothing
        Me.DataGridTextBoxColumn4.HeaderText = "Use Transaction"
        Me.DataGridTextBoxColumn4.MappingName = "UseTransaction"
        Me.DataGridTextBoxColumn4.ReadOnly = True
        Me.DataGridTextBoxColumn4.Width = 90
        '
        'lblFileRunCount
        '
        Me.lblFileRunCount.Anchor = (System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right)
        Me.lblFileRunCount.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lblFileRunCount.Location = New System.Drawing.Point(224, 426)
        Me.lblFileRunCount.Name = "lblFileRunCount"
        Me.lblFileRunCount.Size = New System.Drawing.Size(176, 20)
        Me.lblFileRunCount.TabIndex = 23
        Me.lblFileRunCount.Text = "0 file(s) to run"
        Me.lblFileRunCount.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'llTransaction
        '
        Me.llTransaction.Anchor = (System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left)
        Me.llTransaction.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.llTransaction.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.llTransaction.Location = New System.Drawing.Point(16, 426)
        Me.llTransaction.Name = "llTransaction"
        Me.llTransaction.Size = New System.Drawing.Size(296, 20)
        Me.llTransaction.TabIndex = 24
        Me.llTransaction.TabStop = True
        Me.llTransaction.Text = "When does SQL Deploy run a .sql inside a transaction?"
        '
        'frmStep40SelectSQLFiles
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 14)
        Me.ClientSize = New System.Drawing.Size(542, 535)
        Me.Controls.Add(Me.llTransaction)
        Me.Controls.Add(Me.dgSQLScriptFiles)
        Me.Controls.Add(Me.lblFileRunCount)
        Me.Controls.Add(Me.btnPreview)
        Me.Controls.Add(Me.btnBrowse)
        Me.Controls.Add(Me.ctlSQLScriptFolder)
        Me.Controls.Add(Me.lblFileSQL)
        Me.Controls.Add(Me.btnSelectAll)
        Me.Controls.Add(Me.btnSelectNone)
        Me.Controls.Add(Me.btnDefaultFiles)
        Me.Controls.Add(Me.pnlNoDatabase)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Name = "frmStep40SelectSQLFiles"
        Me.Controls.SetChildIndex(Me.pnlNoDatabase, 0)
        Me.Controls.SetChildIndex(Me.btnDefaultFiles, 0)
        Me.Controls.SetChildIndex(Me.btnSelectNone, 0)
        Me.Controls.SetChildIndex(Me.btnSelectAll, 0)
        Me.Controls.SetChildIndex(Me.lblFileSQL, 0)
        Me.Controls.SetChildIndex(Me.ctlSQLScriptFolder, 0)
        Me.Controls.SetChildIndex(Me.btnBrowse, 0)
        Me.Controls.SetChildIndex(Me.btnPreview, 0)
        Me.Controls.SetChildIndex(Me.lblFileRunCount, 0)
        Me.Controls.SetChildIndex(Me.dgSQLScriptFiles, 0)
        Me.Controls.SetChildIndex(Me.llTransaction, 0)
        Me.pnlNoDatabase.ResumeLayout(False)
        CType(Me.dgSQLScriptFiles, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.SqlFilesDataSet1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

End Class
