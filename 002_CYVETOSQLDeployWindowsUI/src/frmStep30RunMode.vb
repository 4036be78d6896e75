Imports CYVETO.SQLDeploy.Business
''' <summary>
''' Lets the user pick how scripts are applied, stores the choice in gsettings.Mode and moves to the
''' matching next wizard step. One shared instance is reached through Instance, so its radio buttons
''' and intLastOpened keep their state across back and forward moves. OnLoad copies the saved mode
''' onto the radio buttons. OnNext writes the selection back and reloads the next form only when the
''' mode differs from the one it was last loaded for.
''' </summary>
Public Class frmStep30RunMode
    Inherits frmBase

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    ''' <summary>
    ''' Type code (1 directory, 2 reconcile, 3 single file) last passed to a next form's LoadForm; 0
    ''' means none yet, so the first Next always loads.
    ''' </summary>
    Private intLastOpened As Integer = 0

    Private Shared frmThis As frmStep30RunMode

    ''' <summary>
    ''' Creates the single instance on first access; every later call returns that same form.
    ''' </summary>
    Public Shared ReadOnly Property Instance() As frmStep30RunMode
        Get
            If frmThis Is Nothing Then
                frmThis = New frmStep30RunMode()
            End If

            Return frmThis
        End Get
    End Property

    Protected Overrides Sub OnLoad(ByVal e As System.EventArgs)
        MyBase.OnLoad(e)
        'reset labels for title and description
        FillTitleDescription()

        ' All buttons are cleared first, so a mode matching no case leaves none checked, which
        ' OnNext then treats as single file.
        rdoReconcile.Checked = False
        rdoAutomatic.Checked = False
        rdoManual.Checked = False

        Select Case gsettings.Mode
            Case UserModeEnum.AutomaticMode
                rdoAutomatic.Checked = True
            Case UserModeEnum.SingleFileMode
                rdoManual.Checked = True
            Case UserModeEnum.ReconcileMode
                rdoReconcile.Checked = True
        End Select
    End Sub

    Protected Overrides Sub OnBack()
        If Not gbolFreeMode Then
            Dim formPrevious As frmStep20XMLFile = frmStep20XMLFile.Instance()
            ' Prefill the previous step with the XML file held in settings.
            formPrevious.ctlIniFile.Text = gsettings.XMLFileInfo.FullName
            OnBack(formPrevious)
        Else
            Dim formPrevious As frmStep10StartUp = frmStep10StartUp.Instance()
            GetFormLocationSizeAll(formPrevious)
            formPrevious.lblTitle.Text = "Welcome to CYVETO SQL Deploy Wizard"
            formPrevious.lblDescription.Text = "Automatically Update SQL Server or MSDE Applications with CYVETO SQL Deploy "
            formPrevious.FillProdVersion()
            OnBack(formPrevious)
        End If

    End Sub

    Protected Overrides Sub OnNext()
        Dim intType As Integer = -1

        If rdoAutomatic.Checked Then
            gsettings.Mode = UserModeEnum.AutomaticMode
            intType = 1
        ElseIf rdoReconcile.Checked Then
            gsettings.Mode = UserModeEnum.ReconcileMode
            intType = 2
        ElseIf rdoServer2Server.Checked Then
            Dim formNext As frmStep35PickServers = frmStep35PickServers.Instance()
            MyBase.OnNext(formNext)
            Exit Sub
        Else
            gsettings.Mode = UserModeEnum.SingleFileMode
            intType = 3
        End If

        If gsettings.Mode = UserModeEnum.AutomaticMode Or gsettings.Mode = UserModeEnum.ReconcileMode Then
            Dim formNext As frmStep40SelectSQLFiles = frmStep40SelectSQLFiles.Instance()
            ' Picking directory upgrade (1) and later reconcile (2) reloads the form, since 2 <>
            ' 1, while picking 1 again keeps its earlier state.
            If intType <> intLastOpened Then
                formNext.LoadForm()
                intLastOpened = intType
            End If
            MyBase.OnNext(formNext)
        ElseIf gsettings.Mode = UserModeEnum.SingleFileMode Then
            Dim formNext As frmStep40SelectOneFile = frmStep40SelectOneFile.Instance()
            If intType <> intLastOpened Then
                formNext.LoadForm()
                intLastOpened = intType
            End If
            formNext.btnNext.Focus()
            MyBase.OnNext(formNext)

        End If
    End Sub

    'fill the title and description label
    Protected Overrides Sub FillTitleDescription()
        lblTitle.Text = "Select a mode you want SQL Deploy to run in"
        lblDescription.Text = ""
    End Sub

    ''' <summary>
    ''' Opens the user guide page through the system's default handler.
    ''' </summary>
    Private Sub llbzsDataVersionLink_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles llbzsDataVersionLink.LinkClicked
        System.Diagnostics.Process.Start("xdg-open", "http://www.vendor.example/sqldeploy/UserGuide.aspx#SavingXmlAndSqlFiles")
    End Sub
End Class
