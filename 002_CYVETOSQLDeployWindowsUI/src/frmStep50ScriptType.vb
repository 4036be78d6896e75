Option Strict On
Option Explicit On 
Imports CYVETO.SQLDeploy.Business
''' <summary>
''' Wizard page that decides whether the scripts run on an existing database or a new one. The
''' choice depends on whether the first selected script yields a database name. LoadForm sets up
''' the page, OnNext passes the choice to the connection-validation page, and OnBack returns to
''' the file-selection page that matches the mode.
''' </summary>
Friend Class frmStep50ScriptType
	Inherits frmBase
#Region "Default Code"
   ''' <summary>
   ''' One shared instance, created on first access by Instance, so the page keeps its radio-button
   ''' state when the user moves back and forth.
   ''' </summary>
   Private Shared frmThis As frmStep50ScriptType
   Public Shared ReadOnly Property Instance() As frmStep50ScriptType
       Get
           If frmThis Is Nothing Then
               frmThis = New frmStep50ScriptType
           End If

           Return frmThis
       End Get
   End Property
#End Region

   Protected Overrides Sub OnNext()
       Try
           Me.Cursor = Cursors.WaitCursor

           Dim frm As frmStep60ValidateConnection = frmStep60ValidateConnection.Instance

           ' Each radio button is tested explicitly. If neither or both are checked, the last
           ' branch only beeps and shows a message, and the code then carries on to the next
           ' page.
           If ctlOptionExisting.Checked And ctlOptionNew.Checked = False Then
               gsettings.IsNewDatabase = False
               frm.ctlConnection.Text = gsettings.Connection
               frm.lblOptionDatabase.Text = "Using Existing Database"
           ElseIf ctlOptionNew.Checked And ctlOptionExisting.Checked = False Then
               'we use a new database based on the create database found in the first file
               Dim objSQLFile As SQLFile = gsqlFiles.Item(0)
               ' Only the first selected file is checked, and an empty name means no CREATE
               ' DATABASE statement was found.
               Dim strDatabaseFromSql As String = objSQLFile.GetDatabaseName()
               If strDatabaseFromSql.Length > 0 Then

                   gsettings.IsNewDatabase = True
                   Dim strTEMP As String = ""
                   ' In reconcile mode the scripts target a copy, so the label shows the name with
                   ' "_TEMP" appended; for example "Sales" becomes "Sales_TEMP". In other modes
                   ' the bare name is shown.
                   If gsettings.Mode = UserModeEnum.ReconcileMode Then
                       strTEMP = "_TEMP"
                   End If
                   frm.lblOptionDatabase.Text = "Creating New Database Called '" & strDatabaseFromSql & strTEMP & "'"
               Else
                   'We cannot create a new database
                   gsettings.IsNewDatabase = False
                   ' Resets the page to the existing option so the radio buttons agree with
                   ' IsNewDatabase = False. Exit Sub keeps the user on this page.
                   ctlOptionExisting.Checked = True
                   ctlOptionNew.Checked = False
                   ' The cursor is reset here because Exit Sub leaves before the reset after the
                   ' Try block.
                   Me.Cursor = Cursors.Default
                   Beep()
                   MessageBox.Show("There is no CREATE DATABASE statement in the first selected SQL script file." & ControlChars.NewLine & "You cannot run in this mode without one.", _
                               "Missing Create Database statement", MessageBoxButtons.OK, MessageBoxIcon.Information)
                   Exit Sub
               End If
           Else
               Beep()
               MessageBox.Show("Logic error")
           End If

           ' The next page is prepared before it is shown: first its controls are toggled, then
           ' its form is loaded, and then the base class navigates to it.
           frm.VisibleInvisibleControls()
           frm.LoadForm()

           MyBase.OnNext(CType(frm, Form))
       Catch exp As Exception
           Beep()
           ' Err.Number and Err.Description come from the VB Err object, which holds the
           ' exception just caught.
           MsgBox("Error: " & Err.Number & " " & Err.Description)
       End Try
       Cursor = Cursors.Default
   End Sub

   Protected Overrides Sub OnBack()
       Dim frmPrevious As Form
       ' Automatic and reconcile modes pick several files, so going back refreshes and returns to the
       ' multi-file page. Other modes return to the single-file page.
       If gsettings.Mode = UserModeEnum.AutomaticMode Or gsettings.Mode = UserModeEnum.ReconcileMode Then
           frmStep40SelectSQLFiles.Instance.RefreshExistingList()
           frmPrevious = frmStep40SelectSQLFiles.Instance
       Else
           frmPrevious = frmStep40SelectOneFile.Instance
       End If
       MyBase.OnBack(frmPrevious)
   End Sub

   Protected Overrides Sub FillTitleDescription()
       'Do not need
   End Sub

   Protected Overrides Sub OnLoad(ByVal e As EventArgs)
       MyBase.OnLoad(e)
       ' Focus on Next lets a keyboard user move on with Enter.
       btnNext.Focus()
   End Sub

   ''' <summary>
   ''' Rebuilds the page from the first script each time it runs. A database name found in that
   ''' script fixes the choice to a new database and hides the existing-database panel. Otherwise
   ''' the user chooses with the radio buttons.
   ''' </summary>
   Public Sub LoadForm()

       'we use a new database based on the create database found in the first file
       Dim objSQLFile As SQLFile = gsqlFiles.Item(0)
       Dim strDatabaseFromSql As String = objSQLFile.GetDatabaseName()

       If strDatabaseFromSql.Length > 0 Then

           lblTitle.Text = "Infomation"
           If gsettings.Mode = UserModeEnum.ReconcileMode Then
               lblDescription.Text = "A temporary database will be created so that a comparison can be performed"
           Else
               lblDescription.Text = "A new database will be created"
           End If

           gsettings.IsNewDatabase = True
           lblInfo2.Visible = False
           lblExistingDatabase.Visible = False
           lblExistingDatabaseName.Visible = False
           picExistingDatabase.Visible = False
           ' Only reconcile mode shows the original database name and the step list in lblInfo2;
           ' the lines above hide them in every other case.
           Dim strTEMP As String = ""
           If gsettings.Mode = UserModeEnum.ReconcileMode Then
               strTEMP = "_TEMP"
               lblExistingDatabase.Visible = True
               picExistingDatabase.Visible = True
               lblExistingDatabaseName.Visible = True
               lblExistingDatabaseName.Text = strDatabaseFromSql
               lblInfo2.Text = ""
               lblInfo2.Text &= "SQL Deploy will perform the following steps:" & vbNewLine
               lblInfo2.Text &= "  1. Create a new temporary database named " & strDatabaseFromSql & "_TEMP" & vbNewLine
               ' The count of gsqlFiles gives the number of scripts run, so three files read "Run
               ' the 3 selected SQL Scripts".
               lblInfo2.Text &= "  2. Run the " & gsqlFiles.Count.ToString & " selected SQL Scripts on this temporary database" & vbNewLine
               lblInfo2.Text &= "  3. Compare this temporary database with the original database (" & strDatabaseFromSql & ")" & vbNewLine
               lblInfo2.Text &= "  4. Display any database objects that are different between the original database and the temporary database " & vbNewLine & vbNewLine
               lblInfo2.Text &= "With this information you can create script files to keep the databases in sync."
               lblInfo2.Visible = True

           End If

           lblCreateFoundInSQLFile.Text = "The SQL File [" & gsqlFiles.Item(0).SQLFileInfo.Name & "] contains a Create Database statement"
           lblNewDatabaseName.Text = strDatabaseFromSql & strTEMP
           ctlOptionExisting.Checked = False
           ' Setting Checked here also fires the CheckedChanged handlers below, which set
           ' IsNewDatabase again to the same value.
           ctlOptionNew.Checked = True
           gpbNewDatabase.Visible = True
           pnlExistingDatabase.Visible = False
       Else
           lblTitle.Text = "Select database type (a new or existing)"
           lblDescription.Text = ""
           gsettings.IsNewDatabase = False
           lblInfo2.Visible = False
           gpbNewDatabase.Visible = False
           pnlExistingDatabase.Visible = True
       End If
   End Sub

   ''' <summary>
   ''' The two handlers keep IsNewDatabase in step with the checked button. Both buttons sit in one
   ''' group box, so a switch fires both handlers and they agree on the result.
   ''' </summary>
   Private Sub ctlOptionExisting_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ctlOptionExisting.CheckedChanged
       If ctlOptionExisting.Checked Then
           gsettings.IsNewDatabase = False
       Else
           gsettings.IsNewDatabase = True
       End If
   End Sub

   Private Sub ctlOptionNew_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ctlOptionNew.CheckedChanged
       If ctlOptionNew.Checked Then
           gsettings.IsNewDatabase = True
       Else
           gsettings.IsNewDatabase = False
       End If
   End Sub
End Class
