Imports CYVETO.SQLDeploy.Business
Public Class frmStep10StartUp

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
        MyBase.StartPosition = FormStartPosition.CenterScreen
    End Sub

#Region " Code I added "
    ''' <summary>
    ''' Shared cached welcome form that Instance returns. OnLoad also stores the first loaded
    ''' instance here, so later lookups reuse the form already shown instead of building a second
    ''' one.
    ''' </summary>
    Private Shared frmThis As frmStep10StartUp
    ''' <summary>
    ''' Creates the welcome form on first access and returns the same instance after that. The step
    ''' forms that OnNext moves to are reached through their own Instance in the same way.
    ''' </summary>
    Public Shared ReadOnly Property Instance() As frmStep10StartUp
        Get
            If frmThis Is Nothing Then
                frmThis = New frmStep10StartUp
            End If
            Instance = frmThis
        End Get
    End Property


#End Region


#Region "Next Click"


    Protected Overrides Sub OnNext()
        ' gbolFreeMode picks the next step: when it is false the wizard goes to the XML file step,
        ' otherwise it goes straight to the run mode step.
        If Not gbolFreeMode Then
            OnNext(frmStep20XMLFile.Instance)
        Else
            OnNext(frmStep30RunMode.Instance)
        End If
    End Sub

    ''' <summary>
    ''' Saves this form's position and size through SetFormLocationSize before showing the target
    ''' form. The step is hidden rather than closed, so its cached instance can be shown again.
    ''' </summary>
    Protected Overloads Sub OnNext(ByRef frm As System.Windows.Forms.Form)
        SetFormLocationSize(Me)
        Me.Hide()
        frm.Show()
    End Sub

    Protected Overrides Sub OnLoad(ByVal e As System.EventArgs)
        MyBase.OnLoad(e)
        FillTitleDescription()

        btnBack.Enabled = False
        btnNext.Focus()
        If frmThis Is Nothing Then
            frmThis = Me
        End If

        ' Version compares component by component, so 2.8 passes while 2.6 or the 1.1 fallback
        ' fails. End then stops the whole application at once.
        If MDACVersion() < New Version(2, 7) Then
            Beep()
            Windows.Forms.MessageBox.Show("CYVETO SQL Deploy requires MDAC 2.7 or later to run. Please install and try again.")
            End
        End If

        FillProdVersion()
    End Sub

    Public Sub FillProdVersion()
        Dim objUpgrader As New DatabaseUpgrader
        lblVersion.Text = "Version " & objUpgrader.BusinessVersion.Major.ToString & "." & objUpgrader.BusinessVersion.Minor.ToString
    End Sub


#End Region

#Region " User Actions "
    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Loader.ApplicationExitConfirm()
    End Sub

    ''' <summary>
    ''' Hides the base form's title, description and background so that the welcome label takes
    ''' their place.
    ''' </summary>
    Protected Overrides Sub FillTitleDescription()
        MyBase.lblTitle.Visible = False
        MyBase.lblDescription.Visible = False
        MyBase.picBackGround.Visible = False
        Me.lblWizardName.Visible = True

        Me.lblWizardName.Text = "Welcome to CYVETO SQL Deploy Wizard"
    End Sub

    Private Sub cmdCheckUpdate_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCheckUpdate.Click
        ' Builds the updater path in the running assembly's folder by cutting Location at its last
        ' separator. If that file is absent, the product page opens in the default browser
        ' instead.
        Dim strPath As String = System.Reflection.Assembly.GetExecutingAssembly.Location.Substring(0, System.Reflection.Assembly.GetExecutingAssembly.Location.LastIndexOf(System.IO.Path.DirectorySeparatorChar)) & "\WiseUpdt.exe"

        If System.IO.File.Exists(strPath) Then
            System.Diagnostics.Process.Start(strPath)
        Else
            System.Diagnostics.Process.Start("xdg-open", "http://www.deploytools.example/sqldeploy/")
        End If
    End Sub

    ''' <summary>
    ''' Any failure, such as a missing key, no dot in the value or non-digit text, is swallowed, and
    ''' the 1.1 default is returned, which OnLoad rejects.
    ''' </summary>
    Private Function MDACVersion() As Version
        Dim returnVersion As New Version(1, 1)

        Try
            Dim strMDAC As String
            Using keyDataAccess As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.LocalMachine.OpenSubKey( _
                    "SOFTWARE\Microsoft\DataAccess")
                strMDAC = keyDataAccess.GetValue("FullInstallVer", "0.0").ToString.Trim()
            End Using

            Dim iMajVer As Integer = Convert.ToInt32(strMDAC.Substring(0, strMDAC.IndexOf(".")))
            ' Only the one character after the first dot becomes the minor number, so
            ' "2.81.1117.0" gives 2.8.
            Dim iMinVer As Integer = Convert.ToInt32( _
                                    strMDAC.Substring(strMDAC.IndexOf(".") + 1, 1))

            returnVersion = New Version(iMajVer, iMinVer)
        Catch ex As Exception
        End Try

        Return (returnVersion)
    End Function

    Private Sub lnkIntroduction_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lnkIntroduction.LinkClicked
        System.Diagnostics.Process.Start("xdg-open", "http://www.deploytools.example/sqldeploy/")
    End Sub

#End Region


End Class
