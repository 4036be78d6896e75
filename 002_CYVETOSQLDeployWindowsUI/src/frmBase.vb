Imports CYVETO.SQLDeploy.Business
Imports CYVETO.SQLDeploy.UnitTests
Imports System.Reflection
Imports System.Windows.Forms
Imports System.IO


Public Class frmBase
    Inherits CYVETO.Framework.WindowsUI.BaseForm

    ' Clicking next button event
    ' Event is run on the next wizard from from, do always first job
    Protected Overridable Sub OnNext()
        ' Save the whole locations and sizes of all forms
        SetFormLocationSize(Me)
    End Sub

    ''' <summary>
    ''' Stores this form's position and size through Loader before hiding it, then shows the given
    ''' form. Geometry is saved first so that the form being left keeps the user's last layout.
    ''' </summary>
    Protected Overridable Sub OnNext(ByRef frm As Form)
        ' Save the whole locations and sizes of all forms
        SetFormLocationSize(Me)

        ' Hide the current form
        Me.Hide()
        ' Show the next form
        frm.Show()
    End Sub

    ''' <summary>
    ''' The Cancel button and File &gt; Exit both route here, so overriding this changes both.
    ''' Whether the application really exits is left to Loader's confirmation.
    ''' </summary>
    Protected Overridable Sub OnCancel()
        Loader.ApplicationExitConfirm()
    End Sub

    ' Clicking finish button event
    ' Event is run on the final wizard form, do the last job
    Protected Overridable Sub OnFinish()

    End Sub

    ''' <summary>
    ''' The parameterless Back and Next overloads only save geometry. The buttons and the hidden
    ''' menu items call these, so a step must override them, usually calling the form overload, for
    ''' any form switch to happen.
    ''' </summary>
    Protected Overridable Sub OnBack()
        ' Save the whole locations and sizes of all forms
        SetFormLocationSize(Me)
    End Sub

    ''' <summary>
    ''' Used to return to an earlier step. Saves geometry, hides this form and clears the target's
    ''' Tag so that it reloads its values when shown.
    ''' </summary>
    Protected Overridable Sub OnBack(ByRef frm As Form)
        ' Save the whole locations and sizes of all forms
        SetFormLocationSize(Me)
        ' Hide the current form
        Me.Hide()
        ' Let the form reload its tag value
        frm.Tag = ""
        ' Show the next form
        If Not frm.Visible Then
            ' Show is skipped when the target form is already visible.
            frm.Show()
        End If
    End Sub

    Private Sub frmBase_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles MyBase.Paint
        Dim asmTit As System.Reflection.AssemblyTitleAttribute
        Dim aTitle As String
        Try
            ' Draws two full-width separator lines. One is at y = 72, just inside the 74-pixel
            ' white header. The other is at Height - 100, which is 390 at the 490-pixel minimum
            ' height, just above the button panel at y = 392.
            Loader.DrawFrameBorderLine(e, New Point(0, 72), New Point(Me.Width, 72))
            Loader.DrawFrameBorderLine(e, New Point(0, Me.Height - 100), New Point(Me.Width, Me.Height - 100))

            ' GetCustomAttribute returns Nothing when the assembly has no title attribute, so
            ' reading .Title throws. This inner empty Catch leaves the caption as it was instead
            ' of reaching the message box below.
            Try
                asmTit = CType(System.Attribute.GetCustomAttribute(System.Reflection.Assembly.GetExecutingAssembly, GetType(System.Reflection.AssemblyTitleAttribute)), System.Reflection.AssemblyTitleAttribute)
                aTitle = asmTit.Title
                Me.Text = aTitle & " - www.vendor.example"
            Catch
            End Try

        Catch ex As Exception
            ' Any other failure while painting beeps and shows the exception message.
            Beep()
            MessageBox.Show(ex.Message)
        End Try
    End Sub

    Private Sub frmBase_Layout(ByVal sender As Object, ByVal layoutEA As System.Windows.Forms.LayoutEventArgs) Handles MyBase.Layout
        If layoutEA.AffectedControl Is Nothing Then Exit Sub
        If Not layoutEA.AffectedControl.Name.StartsWith("frm") Then Exit Sub
    End Sub


    ''' <summary>
    ''' Default header text, restored on each call. Overridable so each step can put its own title
    ''' and description in the white header.
    ''' </summary>
    Protected Overridable Sub FillTitleDescription()
        lblTitle.Text = "Title"
        lblDescription.Text = "Description"
    End Sub

    ' Retrieves the whole locations and sizes of the children forms
    Private Sub GetFormLocationSize(ByVal pfrmCurrent As Form)
        ' The saved position and size are read back through Loader.
        Loader.GetFormLocationSizeAll(pfrmCurrent)
    End Sub

    ' Sets the whole locations and sizes of the children forms
    Protected Sub SetFormLocationSize(ByVal pfrmCurrent As Form)
        ' Called by Next, Back and closing, so this form's geometry is stored through Loader
        ' before the form disappears.
        Loader.SetFormLocationSizeAll(pfrmCurrent)
    End Sub

    ''' <summary>
    ''' Restores the saved geometry through Loader. StartPosition is Manual in the designer, so the
    ''' restored Location is the one the window uses.
    ''' </summary>
    Protected Overrides Sub OnLoad(ByVal e As EventArgs)
        'Set the location and size of the current form before loading
        Loader.GetFormLocationSizeAll(Me)
        MyBase.OnLoad(e)
    End Sub

    ''' <summary>
    ''' The Next, Back, Finish and Cancel buttons and the matching File menu items all call the same
    ''' parameterless overridable methods.
    ''' </summary>
    Private Sub btnNext_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnNext.Click
        OnNext()
    End Sub

    Private Sub btnBack_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnBack.Click
        OnBack()
    End Sub

    Private Sub btnFinish_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnFinish.Click
        OnFinish()
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        OnCancel()
    End Sub

    ' Closing events
    ' Event is run when user clicks the formBox cancel icon
    ' http://msdn.microsoft.com/library/default.asp?url=/library/en-us/dv_vstechart/html/vbtskoverridingcloseform.asp
    Private Sub frmBase_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        SetFormLocationSize(Me)
        OnCancel()
    End Sub

    'Overide of OnClosing Event
    'Event run when the forms event is fired
    Protected Overrides Sub OnClosing(ByVal e As System.ComponentModel.CancelEventArgs)
        ' Hands the CancelEventArgs to Loader's exit confirmation, so setting e.Cancel there keeps
        ' the form open.
        Loader.ApplicationExitConfirm(e)
    End Sub

    Private Sub mnuNext_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuNext.Click
        OnNext()
    End Sub

    Private Sub mnuBack_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuBack.Click
        OnBack()
    End Sub

    Private Sub mnuExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuExit.Click
        OnCancel()
    End Sub

    Private Sub mnuAbout_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuAbout.Click
        ' The About box comes from Loader.
        Loader.About()
    End Sub

    Private Sub mnuKB_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuKB.Click
        ' Process.Start with a web address opens it in the default browser through the shell.
        ' Mono's shell execute never reaches xdg-open (the desktop's default handler): call it.
        System.Diagnostics.Process.Start("xdg-open", "http://www.vendor.example/KB/KBResult.aspx?searchOn=Products&searchFor=CYVETO%20SQL%20Deploy")
    End Sub

    Private Sub mnuOptions_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuOptions.Click
    End Sub

    ''' <summary>
    ''' Each sample item opens its folder in Explorer. The Access and WebForm paths add a leading
    ''' backslash to Application.StartupPath, which has no trailing separator.
    ''' Mono reads a started program's arguments as a shell would, so backslashes go as slashes.
    ''' </summary>
    Private Sub mnuSampleAccess_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuSampleAccess.Click
        Dim path As String
        path = Application.StartupPath & "\Samples\01Access\"
        Try
            Process.Start("explorer.exe", path.Replace("\", "/"))
        Catch
            Beep()
            ' Any exception from starting Explorer is reported as a missing directory.
            MessageBox.Show("Could not find the path " & path, "Missing directory", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
    End Sub

    Private Sub mnuSampleASPX_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuSampleASPX.Click
        Dim path As String
        path = Application.StartupPath & "\Samples\03WebForm\"
        Try
            Process.Start("explorer.exe", path.Replace("\", "/"))
        Catch
            Beep()
            MessageBox.Show("Could not find the path " & path, "Missing directory", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
    End Sub

    Private Sub mnuSampleWinform_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuSampleWinform.Click
        Dim path As String
        ' AppDomain BaseDirectory already ends with a separator, so no backslash is prefixed here.
        path = AppDomain.CurrentDomain.BaseDirectory & "Samples\02WinForm\"
        Try
            Process.Start("explorer.exe", path.Replace("\", "/"))
        Catch
            Beep()
            MessageBox.Show("Could not find the path " & path, "Missing directory", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
    End Sub

    Private Sub lblDescription_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblDescription.Click

    End Sub

    Private Sub lblTitle_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblTitle.Click

    End Sub

    ''' <summary>
    ''' Starts the NUnit GUI from NUnit\bin under the application folder and passes it the unit test
    ''' assembly.
    ''' </summary>
    Private Sub mnuRunUnitTests_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuRunUnitTests.Click
        Dim strBaseDirectory, pathArgs As String
        strBaseDirectory = System.AppDomain.CurrentDomain.BaseDirectory
        ' The assembly path is wrapped in quotes so that a folder with spaces stays one argument.
        ' For example, a base directory of C:\My App\ gives "C:\My
        ' App\CYVETO.SQLDeploy.UnitTests.dll".
        pathArgs = """" & strBaseDirectory & "CYVETO.SQLDeploy.UnitTests.dll" & """"
        Try
            Process.Start(strBaseDirectory & "NUnit\bin\nunit-gui.exe", pathArgs)
        Catch ex As Exception
            ' Shows the full exception and the command line that was tried, so the user can run it
            ' by hand.
            MessageBox.Show(ex.ToString & ", Can not run Unit Tests." & vbCrLf & vbCrLf & "nunit-gui.exe " & pathArgs, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
    End Sub

    Private Sub mnuUserGuide_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuUserGuide.Click
        ' The user guide opens in the default browser, like the knowledge base item.
        System.Diagnostics.Process.Start("xdg-open", "http://www.vendor.example/SQLDeploy/UserGuide.aspx")
    End Sub
End Class
