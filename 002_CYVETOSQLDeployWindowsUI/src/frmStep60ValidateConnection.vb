''' <summary>
''' Wizard page that collects and tests the database connection, then passes control to the finish
''' page. LoadForm copies the shared Loader.gsettings into the controls and calls
''' VisibleInvisibleControls, which shows either the new-server panel or the existing-connection
''' panel. OnNext checks the inputs in a fixed order, writes the connection string, timeout and
''' flags back to gsettings, and tests the connection; only a passing test loads and shows the next
''' page. Loader.gsettings is the state shared between pages, so what this page stores is what later
''' steps read. Navigation between pages uses the cached Instance, which is a separate
''' object from DefInstance.
''' </summary>
Friend Class frmStep60ValidateConnection

    Private Const cstrSQLCNNBASE As String = ""

    Public Sub New()
        MyBase.New()

        ' Marks this object as the default instance only while DefInstance is building it, or when
        ' this form's type holds the program's entry point. In every other case the default
        ' instance is left unset.
        If m_vb6FormDefInstance Is Nothing Then
            If m_bolInitializingDefInstance Then
                m_vb6FormDefInstance = Me
            Else
                Try
                    ' For a library assembly EntryPoint is Nothing, so this line throws, and the
                    ' empty Catch treats that as "not the entry form".
                    If System.Reflection.Assembly.GetExecutingAssembly.EntryPoint.DeclaringType Is Me.GetType Then
                        m_vb6FormDefInstance = Me
                    End If
                Catch
                End Try
            End If
        End If

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Must come after InitializeComponent, because btnUDL is Nothing until that call creates
        ' it.
        AddHandler btnUDL.Click, AddressOf btnUDL_Click
    End Sub

    Private Shared m_vb6FormDefInstance As frmStep60ValidateConnection
    Private Shared m_bolInitializingDefInstance As Boolean
    ''' <summary>
    ''' Creates a new form whenever the cached one is missing or disposed, and sets the flag so the
    ''' constructor adopts the new object.
    ''' </summary>
    Public Shared Property DefInstance() As frmStep60ValidateConnection
        Get
            If m_vb6FormDefInstance Is Nothing OrElse m_vb6FormDefInstance.IsDisposed Then
                m_bolInitializingDefInstance = True
                m_vb6FormDefInstance = New frmStep60ValidateConnection
                m_bolInitializingDefInstance = False
            End If
            DefInstance = m_vb6FormDefInstance
        End Get
        Set(ByVal Value As frmStep60ValidateConnection)
            m_vb6FormDefInstance = Value
        End Set
    End Property

    Private Shared frmThis As frmStep60ValidateConnection
    ''' <summary>
    ''' Lazily created shared instance that the wizard uses to move between pages. Unlike
    ''' DefInstance, it does not replace a form that has been disposed. A form built here becomes
    ''' DefInstance only when this is the entry form.
    ''' </summary>
    Public Shared ReadOnly Property Instance() As frmStep60ValidateConnection
        Get
            If frmThis Is Nothing Then frmThis = New frmStep60ValidateConnection
            Return frmThis
        End Get
    End Property

    ''' <summary>
    ''' Compares each item's text exactly with pstrDropDownValue. With duplicates, the last match
    ''' wins. With no match, the current selection is left unchanged.
    ''' </summary>
    Public Shared Sub SetSelectedOnDropDown( _
        ByVal pcboName As System.Windows.Forms.ComboBox, ByVal pstrDropDownValue As String)
        Dim i As Integer
        For i = 0 To pcboName.Items.Count - 1
            If pcboName.Items(i).ToString = pstrDropDownValue Then
                pcboName.SelectedIndex = i
            End If
        Next i
    End Sub
    ''' <summary>
    ''' Hides all three panels first, so exactly one of the two connection panels ends up visible.
    ''' For a new database the explanatory note panel is shown as well.
    ''' </summary>
    Public Function VisibleInvisibleControls()
        pnlExistingConnection.Visible = False
        pnlSQLServer.Visible = False
        pnlNOUDL.Visible = False

        If Loader.gsettings.IsNewDatabase Then
            pnlSQLServer.Visible = True
            pnlNOUDL.Visible = True
        ElseIf Loader.gsettings.IsNewDatabase = False Then
            pnlExistingConnection.Visible = True
            ' Assigning the text raises ctlConnection_TextChanged, which refreshes the server and
            ' database labels.
            ctlConnection.Text = Loader.gsettings.Connection
        Else
            Beep()
            MsgBox("Logic error")
        End If

        'hide action
        chkUpdateVersionTable.Visible = False
        lblUpdateVersionTable.Visible = False

        'show action on all other versions
        If Loader.gsettings.Mode <> CYVETO.SQLDeploy.Business.UserModeEnum.ReconcileMode Then
            ' The version-table option is shown in every mode except ReconcileMode.
            chkUpdateVersionTable.Visible = True
            lblUpdateVersionTable.Visible = True
        End If

        'even if it is not visible we still might need to check it
        chkUpdateVersionTable.Checked = Loader.gsettings.ShouldUpdateVersionTable

    End Function
    ''' <summary>
    ''' Splits strValue on ';' and adds each piece to the combo. Only pieces followed by a ';' are
    ''' added. For example "A;B;C" adds A and B, "A;B;C;" adds all three, and "A;;B;" also adds an
    ''' empty item.
    ''' </summary>
    Private Function FillInComboBox(ByRef strValue As String, ByRef ctlCombo As System.Windows.Forms.ComboBox)
        Try
            Dim nCount As Integer
            Dim strChar As String
            Dim strText As String

            strText = ""
            For nCount = 1 To Len(strValue)
                If Mid(strValue, nCount, 1) <> ";" Then
                    strChar = Mid(strValue, nCount, 1)
                    strText = strText & strChar
                ElseIf Mid(strValue, nCount, 1) = ";" Then
                    ctlCombo.Items.Add(strText)
                    strText = ""
                End If
            Next
        Catch eX As Exception
            Beep()
            MsgBox("Error: " & Err.Number & " " & Err.Description)
        End Try
    End Function
    ''' <summary>
    ''' Each failed check uses Exit Try, which skips saving and navigation and falls through to
    ''' resetting the cursor. Checks run in this order: timeout, login, server or connection string.
    ''' </summary>
    Protected Overrides Sub OnNext()
        Try
            Cursor = Cursors.WaitCursor

            ' IsNumeric accepts decimals, so "2.5" passes here; an empty box is rejected in the
            ' Else branch.
            If ctlTimeOut.Text <> "" Then
                If Not IsNumeric(ctlTimeOut.Text) Then
                    Beep()
                    MessageBox.Show("Please type numerical positive integer number in the text box", "Validation", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    ctlTimeOut.Focus()
                    ctlTimeOut.SelectionStart = 0
                    ctlTimeOut.SelectionLength = Len(ctlTimeOut.Text)
                    Exit Try
                ElseIf CDbl(ctlTimeOut.Text) < 0 Then
                    Beep()
                    MessageBox.Show("Please type numerical positive integer number in the text box", "Validation", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    ctlTimeOut.Focus()
                    ctlTimeOut.SelectionStart = 0
                    ctlTimeOut.SelectionLength = Len(ctlTimeOut.Text)
                    Exit Try
                End If
            Else
                Beep()
                MessageBox.Show("Please numerical positive integer number in the text box", "Validation", MessageBoxButtons.OK, MessageBoxIcon.Error)
                ctlTimeOut.Focus()
                ctlTimeOut.SelectionStart = 0
                ctlTimeOut.SelectionLength = Len(ctlTimeOut.Text)
                Exit Try
            End If
            'password or integrated security
            If Me.pnlSQLServer.Visible And Me.ctlLogin.Enabled And ctlLogin.Text = "" Then
                Beep()
                MessageBox.Show("Type an Login ID in the text box", "Validation", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Me.ctlLogin.Focus()
                Exit Try
            End If
            'servers
            If Me.pnlSQLServer.Visible And Me.ctlServer.Text = "" Then
                Beep()
                MessageBox.Show("Type an Server Name in the text box", "Validation", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Me.ctlServer.Focus()
                Exit Try
                'exsting connction loses focus permanently.
            ElseIf Me.pnlExistingConnection.Visible And Me.ctlConnection.Text = "" Then
                Beep()
                MessageBox.Show("Type an OLEDB Provider Connection string in the text box", "Validation", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Me.ctlConnection.Focus()
                Exit Try
            End If

            Cursor = Cursors.WaitCursor

            If Loader.gsettings.IsNewDatabase = True Then
                ' Appends to the base constant. With the password option, login "sa", password "x"
                ' and server "(local)", the text added is "Pooling=False;Password=x;Persist
                ' Security Info=True;User ID=sa;Data Source=(local)". The catalog is appended
                ' further down.
                Loader.gsettings.Connection = cstrSQLCNNBASE & "Pooling=False;"
                If rdoSQLPermissionsPassword.Checked Then
                    Loader.gsettings.Connection = Loader.gsettings.Connection & _
                     "Password=" & Me.ctlPassword.Text & _
                     ";Persist Security Info=True;User ID=" & Me.ctlLogin.Text
                Else
                    Loader.gsettings.Connection = Loader.gsettings.Connection & "Integrated Security=SSPI;Persist Security Info=False"
                End If
                Loader.gsettings.Connection = Loader.gsettings.Connection & ";Data Source=" & Me.ctlServer.Text

                ' Reconcile mode needs the database named by the first loaded script to exist
                ' already. If IsConnectionValid(False, 5) returns False, the page shows the error
                ' and stays where it is.
                If Loader.gsettings.Mode = CYVETO.SQLDeploy.Business.UserModeEnum.ReconcileMode Then
                    Dim strDatabaseName As String
                    Dim strConn As String
                    strDatabaseName = Loader.gsqlFiles(0).GetDatabaseName()
                    strConn = Loader.gsettings.Connection & ";Initial Catalog=" & strDatabaseName
                    Dim settingsCatalog As New CYVETO.SQLDeploy.Business.Settings
                    settingsCatalog.Connection = strConn

                    If Not settingsCatalog.IsConnectionValid(False, 5) Then
                        Beep()
                        MessageBox.Show("The database '" & strDatabaseName & "' was not found on this server. This database needs to exist so you can run Reconcile Script Mode.", "Validation", MessageBoxButtons.OK, MessageBoxIcon.Error)
                        Cursor = Cursors.Default
                        Exit Sub
                    End If

                End If

                ' For a new database the saved connection always points at the master catalog.
                Loader.gsettings.Connection = Loader.gsettings.Connection & ";Initial Catalog=" & "master"
            Else
                Loader.gsettings.Connection = Me.ctlConnection.Text
            End If
            Loader.gsettings.CanTurnOnMSDE = Me.ctlMSDE.CheckState
            ' CShort rounds, so "7.6" becomes 8. Text above 32767 makes CShort throw; the outer
            ' Catch then resets the cursor and shows the error, and the page stays.
            Loader.gsettings.TimeOut = System.Math.Abs(CShort(Me.ctlTimeOut.Text))

            Try
                ' Failure is detected only through an exception here, and the Boolean result is
                ' not read. Any exception counts as "server not found".
                Loader.gsettings.IsConnectionValid(True, 5)
            Catch eX As Exception
                Cursor = Cursors.Default
                If Loader.gsettings.IsNewDatabase Then
                    Beep()
                    MessageBox.Show("Specified SQL Server not found " & Chr(13) & Chr(10) & "Check your user name and password" & Chr(13) & Chr(10) & Chr(13) & Chr(10) & Loader.gsettings.Connection, "Validation", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Else
                    Beep()
                    MessageBox.Show("Specified SQL Server not found " & Chr(13) & Chr(10) & Chr(13) & Chr(10) & Loader.gsettings.Connection, "Validation", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Me.ctlConnection.Focus()
                    Me.ctlConnection.SelectionStart = 0
                    Me.ctlConnection.SelectionLength = Len(Me.ctlConnection.Text)
                End If
                Exit Sub
            End Try

            ' The stored flag changes only when the option is visible. In reconcile mode it keeps
            ' the value already in gsettings.
            If Me.chkUpdateVersionTable.Visible Then
                Loader.gsettings.ShouldUpdateVersionTable = Me.chkUpdateVersionTable.Checked
            End If

            Cursor = Cursors.Default
            With Loader.gsettings
                Loader.GetMyControlValue(.CanTurnOnMSDE, Me.ctlMSDE)
            End With
            ' The next page is refreshed through LoadForm from the settings just saved, and only
            ' then shown.
            Dim frmFinished As frmStep70Finished = frmStep70Finished.Instance
            frmFinished.LoadForm()
            MyBase.OnNext(CType(frmFinished, System.Windows.Forms.Form))

        Catch eX As Exception
            Cursor = Cursors.Default
            Beep()
            MsgBox("Error: " & Err.Number & " " & Err.Description)
        End Try
        Cursor = Cursors.Default
    End Sub

    Protected Overrides Sub OnBack()
        Try
            ' Goes back to the shared script-type page instance.
            MyBase.OnBack(CType(frmStep50ScriptType.Instance, System.Windows.Forms.Form))
        Catch eX As Exception
            Beep()
            MsgBox("Error: " & Err.Number & " " & Err.Description)
        End Try
    End Sub

    Protected Overrides Sub FillTitleDescription()
        lblTitle.Text = "Select connection to a new or existing database"
        lblDescription.Text = "This is going to validate connection to SQL Server database"
    End Sub

    Protected Overrides Sub OnLoad(ByVal e As EventArgs)
        MyBase.OnLoad(e)

        ' Sets focus so that pressing Enter goes to Next. DoEvents lets pending paint messages run
        ' while the wait cursor is shown.
        btnNext.Focus()

        FillTitleDescription()

        Try
            Cursor = Cursors.WaitCursor
            Application.DoEvents()
        Catch eX As Exception
            Beep()
            MsgBox("Error: " & Err.Number & " " & Err.Description)
        End Try

        Cursor = Cursors.Default

    End Sub
    ''' <summary>
    ''' Call before showing the page. Login, password and server are read back from the saved
    ''' connection string, so returning to this page refills what was entered before.
    ''' </summary>
    Public Sub LoadForm()
        VisibleInvisibleControls()
        Me.ctlMSDE.Checked = Loader.gsettings.CanTurnOnMSDE
        Me.ctlServer.Text = Loader.gsettings.GetValueFromConnectionString("Data Source")
        Me.ctlLogin.Text = Loader.gsettings.GetValueFromConnectionString("User ID")
        Me.ctlPassword.Text = Loader.gsettings.GetValueFromConnectionString("Password")
        Me.ctlTimeOut.Text = Loader.gsettings.TimeOut.ToString()
    End Sub
    ''' <summary>
    ''' The two radio buttons share a panel, so choosing integrated security unchecks this one and
    ''' raises this event too. One handler therefore covers both choices.
    ''' </summary>
    Private Sub rdoSQLPermissionsPassword_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rdoSQLPermissionsPassword.CheckedChanged
        If rdoSQLPermissionsPassword.Checked = True Then
            Me.ctlLogin.Enabled = True
            Me.lblLogIn.Enabled = True
            Me.ctlPassword.Enabled = True
            Me.lblPassword.Enabled = True
        Else
            Me.ctlLogin.Enabled = False
            Me.lblLogIn.Enabled = False
            Me.ctlPassword.Enabled = False
            Me.lblPassword.Enabled = False
        End If
    End Sub

    Private Sub ctlServer_DropDown(ByVal sender As Object, ByVal e As System.EventArgs) Handles ctlServer.DropDown
        ' The list is filled only on the first drop-down while the combo is empty, and the saved
        ' server is then selected if it is listed.
        If ctlServer.Items.Count = 0 Then
            Application.DoEvents()
            FillInComboBox(strServerList, ctlServer)
            SetSelectedOnDropDown(ctlServer, Loader.gsettings.GetValueFromConnectionString("Data Source"))
            ' Mono opens no list for a click on an empty combo: open it now that it is filled.
            ctlServer.DroppedDown = True
        End If
    End Sub

    Private Sub ctlConnection_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ctlConnection.TextChanged
        ' Both labels are read from the connection typed in the text box.
        Dim settingsTyped As New CYVETO.SQLDeploy.Business.Settings
        settingsTyped.Connection = Me.ctlConnection.Text
        Me.ctlServerName.Text = settingsTyped.GetValueFromConnectionString("Data Source")
        Me.ctlDatabaseName.Text = settingsTyped.GetValueFromConnectionString("Initial Catalog")
    End Sub

    Private Sub cmdRulesLink_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles cmdRulesLink.LinkClicked
        ' Opens a fixed address with the shell's default handler.
        System.Diagnostics.Process.Start("xdg-open", "http://www.vendor.example/Methodology/RulesToBetterInterfaces.aspx#DatabaseSettingsUdl")
    End Sub

    ''' <summary>
    ''' Opens the OLE DB Data Link Properties dialog on the connection string with the SQL Server
    ''' OLE DB provider. On OK the edited string goes back into the box without its Provider part,
    ''' which SqlClient refuses; on Cancel nothing changes.
    ''' </summary>
    Private Sub btnUDL_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim dataLinks As Object = CreateObject("DataLinks")
        Dim connection As Object = CreateObject("ADODB.Connection")
        connection.ConnectionString = "Provider=SQLOLEDB.1;" & Me.ctlConnection.Text
        If dataLinks.PromptEdit(connection) Then
            Me.ctlConnection.Text = System.Text.RegularExpressions.Regex.Replace(connection.ConnectionString, "(^|;)\s*Provider\s*=[^;]*", "", System.Text.RegularExpressions.RegexOptions.IgnoreCase).TrimStart(";"c)
        End If
    End Sub

    Private Sub lnkPoolingInfo_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lnkPoolingInfo.LinkClicked
        ' The target address is kept in the link's Tag.
        System.Diagnostics.Process.Start("xdg-open", Me.lnkPoolingInfo.Tag.ToString())
    End Sub

End Class
