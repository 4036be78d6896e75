Option Strict On
Option Explicit On 

Imports CYVETO.SQLDeploy.Business
Imports System.IO
Imports System.Runtime.InteropServices
Imports Microsoft.ApplicationBlocks.ExceptionManagement

''' <summary>
''' Module-level state shared by all forms, plus startup, registration, exit-confirmation,
''' drawing, window-position and file helpers. Because it is a Module, every Public field is one
''' global instance.
''' </summary>
Module Loader


    ''' <summary>
    ''' Exit-prompt state for CancelUnloadAll: 0 means not yet confirmed. Yes sets it to 1, and
    ''' from then on the prompt is skipped.
    ''' </summary>
    Public gintMsg As Int16
    Public gsettings As Settings = New Settings
    Public gsqlFiles As SQLFileCollection = New SQLFileCollection
    Public gstrLastScriptRun As String = ""
    ''' <summary>
    ''' Set to True by Initialize only when a command-line project file validates. In that mode
    ''' the registration check is skipped.
    ''' </summary>
    Public gbolFreeMode As Boolean = False
    ''' <summary>
    ''' Becomes True once the user confirms exit in either ApplicationExitConfirm overload.
    ''' Later calls then exit without asking again.
    ''' </summary>
    Public m_bolConfirmAsked As Boolean = False

    'Registration Constants
    Public Const cyvetoRegistrationProductName As String = "CYVETO SQL Deploy"
    Public Const cyvetoRegistrationProductDescription As String = "Automatically Update SQL Server or MSDE Applications"
    Public Const cyvetoRegistrationProductsURL As String = "http://www.vendor.example/Products/ProdCategoryList.aspx"
    Public Const cyvetoRegistrationProductURL As String = "http://www.vendor.example/SQLDeploy"
    Public Const cyvetoRegistrationUserGuideURL As String = "http://www.vendor.example/SQLDeploy/UserGuide.aspx"
    ''' <summary>
    ''' Number of trial uses passed to the registration object in both IsProductRegistrationOK
    ''' and About.
    ''' </summary>
    Public Const cyvetoRegistrationNoOfTrialUses As Integer = 60

#Region "BrowseForFolder Api Support..."
    'Structure to hold folder browser data...
    Private Structure BROWSEINFO
        ''' <summary>
        ''' Fields follow the order of the shell's BROWSEINFO structure. Window handles and
        ''' item-list pointers are held as Int32.
        ''' </summary>
        Public hOwner As Int32
        Public pidlRoot As Int32
        Public pszDisplayName As String
        Public lpszTitle As String
        Public ulFlags As Int32
        Public lpfn As Int32
        Public lParam As Int32
        Public iImage As Int32
    End Structure

    ''' <summary>
    ''' The path parameter is written by native code, so the caller must pre-size the string;
    ''' BrowseFolder fills it with 1024 spaces. The call returns nonzero on success.
    ''' </summary>
    Private Declare Function SHGetPathFromIDList Lib "shell32.dll" Alias "SHGetPathFromIDListA" (ByVal pidl As Int32, <MarshalAs(UnmanagedType.VBByRefStr)> ByRef pszPath As String) As Int32
    ''' <summary>
    ''' Returns the item-list pointer of the chosen folder, or 0 when the dialog is cancelled.
    ''' </summary>
    Private Declare Function SHBrowseForFolder Lib "shell32.dll" Alias "SHBrowseForFolderA" (ByRef lpBrowseInfo As BROWSEINFO) As Int32

    'Flags to control the style and options of folder dialog...
    Public Enum BffStyles

        ''' <summary>
        ''' Bit flags that are combined with Or into BROWSEINFO.ulFlags.
        ''' </summary>
        RestrictToFilesystem = &H1
        RestrictToDomain = &H2
        RestrictToSubfolders = &H8
        ShowTextBox = &H10
        ValidateSelection = &H20
        NewDialogStyle = &H40

        BrowseForComputer = &H1000
        BrowseForPrinter = &H2000
        BrowseForEverything = &H4000

    End Enum

#End Region

#Region "Called by Main()..."


    ''' <summary>
    ''' Startup sequence: exception handlers are wired first so failures during initialisation
    ''' are reported. Initialize decides whether to continue, then the settings file is ensured,
    ''' the first form is shown and the message loop starts.
    ''' </summary>
    Sub Main()

        ExceptionManager.ApplicationName = Application.ProductName
        ExceptionManager.ApplicationVersion = Application.ProductVersion
        AddHandler AppDomain.CurrentDomain.UnhandledException, AddressOf _
        ExceptionManager.UnhandledExceptionHandler
        AddHandler Application.ThreadException, AddressOf ExceptionManager.ThreadExceptionHandler

        ' Initialize returns False when the command-line project is not converted, or when
        ' registration fails or the trial has expired.
        If Not Initialize() Then
            'Quit...
            Application.Exit()

        Else
            ' Writes a default Settings.config before any form is shown, if none exists yet.
            CheckForSettingsDotConfig()
            'Start creates an instance of the form...
            Application.EnableVisualStyles()
            Application.DoEvents()
            ' The form is shown modelessly and only kept alive by the message loop started
            ' below.
            With frmStep10StartUp.Instance
                .Tag = "SQL Deploy"
                .Show()
            End With

            ' Run is called without a main form, so closing a window does not end the loop. It
            ' only ends when Application.Exit is called, as the exit-confirm helpers do.
            Application.Run()
            'Don't put any code here since it won't be executed (the Run Method should be Modal).

        End If

    End Sub

    Private Sub CheckForSettingsDotConfig()
        ' An existing Settings.config is never overwritten. Otherwise the embedded resource of
        ' that name is copied next to the executable.
        If Not File.Exists(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Settings.config")) Then

            ' The resource name must be the assembly's default namespace plus the file name,
            ' or no stream is found.
            Dim stream As Stream = _
                System.Reflection.Assembly.GetExecutingAssembly.GetManifestResourceStream("CYVETO.SQLDeploy.WindowsUI.Settings.config")
            Dim tr As New StreamReader(stream)

            Dim sw As New StreamWriter(File.Create(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Settings.config")))
            sw.WriteLine(tr.ReadToEnd)
            tr.Close()
            sw.Close()
        End If

    End Sub
#End Region

#Region "        Validation Routines..."
    ''' <summary>
    ''' Returns False to stop startup. A file-version exception offers conversion, and any other
    ''' load error is only shown while startup goes on. A valid project file then switches to
    ''' free mode; otherwise the registration check must pass.
    ''' </summary>
    Private Function Initialize() As Boolean
        'Used to parse the Command Line Arguments...
        Try
            gsettings.LoadFromCommandLineArgs(True)
        Catch ex As XMLFileVersionException

            Dim strXMLFileVersionMessage As String
            Dim result As DialogResult


            strXMLFileVersionMessage = "The sdproj file version is " & ex.FileVersion & ", the version required is " & _
                                    ex.XMLFileVersion
            Beep()

            result = MessageBox.Show("SQL Deploy cannot open the sdprodj file. " & strXMLFileVersionMessage & _
            ". Would you like to convert the file now to version " & ex.XMLFileVersion & "?", "File Version", _
             MessageBoxButtons.YesNo, MessageBoxIcon.Warning, _
            MessageBoxDefaultButton.Button1)

            If result = DialogResult.Yes Then
                ' The flag is set only around this second load, so later loads do not convert
                ' again. A file that cannot be converted is reported and ends startup.
                gsettings.ShouldConvertFile = True
                Try
                    gsettings.LoadFromCommandLineArgs(True)
                Catch exConvert As Exception
                    Beep()
                    Windows.Forms.MessageBox.Show(exConvert.Message, "File Version", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    Return False
                Finally
                    gsettings.ShouldConvertFile = False
                End Try
            Else
                ' Declining the conversion ends startup.
                Return False
            End If

        Catch ex As Exception

            ' Other load failures are reported as a warning, but Initialize does not return
            ' here, so startup continues to the mode check.
            Beep()
            Windows.Forms.MessageBox.Show(ex.Message, "Validation", MessageBoxButtons.OK, MessageBoxIcon.Warning)


        End Try

        ' Free mode needs both a loaded project file and a successful validation; without a
        ' file the registration check always runs.
        If Not gsettings.XMLFileInfo Is Nothing Then
            If gsettings.IsXMLFileValid Then gbolFreeMode = True
        End If

        If Not gbolFreeMode Then
            Try
                If Not IsProductRegistrationOK() Then
                    Return False
                End If
            Catch ex As Exception
                Beep()
                Windows.Forms.MessageBox.Show(ex.Message, "Error!", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)

                Return False

            End Try

        End If
        Return True
    End Function
    ''' <summary>
    ''' Returns True for free-to-use or registered status, and throws when the trial has
    ''' expired. Any other status reaches End Function and returns the default False.
    ''' </summary>
    Private Function IsProductRegistrationOK() As Boolean

        'New Registration 
        Dim objUpgrader As New DatabaseUpgrader
        ' The version comes from the business layer's Major and Minor numbers joined as text
        ' and parsed, e.g. 2 and 1 give "2.1" and then 2.1.
        Dim dblVersionNumber As Double = Convert.ToDouble(objUpgrader.BusinessVersion.Major.ToString() & _
             "." & _
                objUpgrader.BusinessVersion.Minor.ToString())

        Dim objRegistration As CYVETO.Registration2003.Registration
        Dim enuRegStatus As CYVETO.Registration2003.RegistrationStatus

        Try
            ' Registration is per machine, using the product constants and trial count defined
            ' at the top of the module.
            objRegistration = _
                New CYVETO.Registration2003.Registration( _
                                    CYVETO.Registration2003.enumRegisterType.RegisterMachine, _
                                    cyvetoRegistrationNoOfTrialUses, _
                                    cyvetoRegistrationProductName, _
                                    dblVersionNumber, _
                                    cyvetoRegistrationProductDescription, _
                                    cyvetoRegistrationProductURL, _
                                    cyvetoRegistrationProductsURL)

            'Set the product's 32-byte registration key here
            Dim password As Byte() = New Byte(31) {}

            ' The status comes from Decrypt, fed with the object's IsRegistered value and the
            ' key array. Only the status is used afterwards.
            enuRegStatus = _
                    objRegistration.Decrypt(objRegistration.IsRegistered, password)

            Console.WriteLine(enuRegStatus)

        Catch ex As Exception
            ' Any failure while building or decrypting is reported as a missing registration
            ' library and stops startup.
            Beep()
            MessageBox.Show("The CYVETO Registration DLL could not be located. This  application cannot continue")
            Return False

        End Try

        Select Case enuRegStatus
            Case CYVETO.Registration2003.RegistrationStatus.FreeToUse
                Return True
            Case CYVETO.Registration2003.RegistrationStatus.Registered
                Return True
            Case CYVETO.Registration2003.RegistrationStatus.TrialExpired
                ' Initialize catches this exception and shows its message as the reason for
                ' refusing to start.
                Throw New Exception( _
                  "This product can no longer be used, as it's trial period has expired." _
                  & ControlChars.CrLf & ControlChars.CrLf & "To register your version of the " _
                  & cyvetoRegistrationProductName & " please visit our web site: http://www.vendor.example/")
        End Select

    End Function
    ''' <summary>
    ''' Meant for Closing handlers: Cancel keeps the form open by setting e.Cancel. After one
    ''' confirmation, later calls exit at once.
    ''' </summary>
    Public Sub ApplicationExitConfirm(ByVal e As System.ComponentModel.CancelEventArgs)
        If Not m_bolConfirmAsked Then
            Dim res As DialogResult
            Beep()
            res = MessageBox.Show("Do you want to Exit " & cyvetoRegistrationProductName & "?", cyvetoRegistrationProductName, _
                    MessageBoxButtons.OKCancel, MessageBoxIcon.Question)

            If res = DialogResult.OK Then
                m_bolConfirmAsked = True
                Application.Exit()
            Else
                e.Cancel = True

            End If
        Else
            ' Already confirmed: Application.Exit raises this for each form it closes, so calling
            ' it again here would recurse; the form just closes.
        End If
    End Sub

    ''' <summary>
    ''' Same prompt without event arguments. Choosing Cancel simply returns, leaving the
    ''' application running.
    ''' </summary>
    Public Sub ApplicationExitConfirm()
        If Not m_bolConfirmAsked Then
            Dim res As DialogResult
            Beep()
            res = MessageBox.Show("Do you want to Exit " & cyvetoRegistrationProductName & "?", cyvetoRegistrationProductName, _
                    MessageBoxButtons.OKCancel, MessageBoxIcon.Question)

            If res = DialogResult.OK Then
                m_bolConfirmAsked = True
                Application.Exit()
            End If
        Else
            Application.Exit()
        End If
    End Sub

#End Region


#Region "GRAPHICS..."


    Public Sub DrawFrameBorderLine(ByRef e As System.Windows.Forms.PaintEventArgs, ByVal pntStart As Point, _
                                  ByVal pntEnd As Point)
        ' A 2-pixel dark line is drawn first, then a 1-pixel light line on the same points.
        ' Part of the dark line stays visible beside the light one, giving an etched border.
        Dim myPen As New Pen(Drawing.Color.FromKnownColor(KnownColor.ControlDark), _
        2)

        e.Graphics.DrawLine(myPen, pntStart, pntEnd)

        Dim myPen1 As New Pen(Drawing.Color.FromKnownColor(KnownColor.ControlLightLight), _
        1)

        e.Graphics.DrawLine(myPen1, pntStart, pntEnd)
        myPen.Dispose()
        myPen1.Dispose()

    End Sub

    ''' <summary>
    ''' Pads the form caption with spaces so the site text sits near the right end of the title
    ''' bar. Any failure leaves the caption unchanged.
    ''' </summary>
    Public Sub KeepWWWTextRight(ByRef frm As System.Windows.Forms.Form)
        Dim attTitle As Reflection.AssemblyTitleAttribute
        Dim strTitle As String
        Dim longTitleBarWidth As Integer
        Dim longTitleWidth As Integer
        Dim longwwwWidth As Integer
        Dim longWidthOfSpace As Integer
        Dim longNoOfSpaces As Integer
        Dim strNewString As String
        Dim longMargin As Integer

        Try

            ' If the assembly has no title attribute, this yields Nothing and the next line
            ' throws into the empty Catch.
            attTitle = CType( _
                 Attribute.GetCustomAttribute(Reflection.Assembly.GetExecutingAssembly, _
                 GetType(Reflection.AssemblyTitleAttribute)), _
                 Reflection.AssemblyTitleAttribute)
            strTitle = attTitle.Title

            longTitleBarWidth = frm.Width
            Dim grfTitle As Graphics = Graphics.FromHwnd(frm.Handle)
            longWidthOfSpace = CInt(grfTitle.MeasureString(Space(1), frm.Font).Width)
            longTitleWidth = CInt(grfTitle.MeasureString(strTitle & " ", frm.Font).Width)
            longwwwWidth = CInt(grfTitle.MeasureString("www.vendor.example", frm.Font).Width)
            grfTitle.Dispose()
            ' Example: a form 600 wide, title 200, site text 150 and a 4-pixel space give
            ' (600-200-150)/4 = 62.5, which CInt rounds to 62 spaces.
            longNoOfSpaces = CInt((longTitleBarWidth - longTitleWidth - longwwwWidth) / longWidthOfSpace)
            ' The margin starts at five space widths; the border style below adds pixels, or
            ' replaces it with a fixed 15.
            longMargin = longWidthOfSpace * 5


            If frm.FormBorderStyle = FormBorderStyle.FixedSingle Then
                longMargin = longMargin + 5
            ElseIf frm.FormBorderStyle = FormBorderStyle.FixedDialog Or _
                 frm.FormBorderStyle = FormBorderStyle.Sizable Then
                longMargin = longMargin + 5
                If frm.MaximizeBox Or frm.MinimizeBox Then longMargin = longMargin + 10
            Else
                longMargin = 15
            End If

            ' The margin is subtracted from the space count; without room for it, the site text
            ' follows the title after one space.
            If longNoOfSpaces > longMargin Then
                strNewString = strTitle & " " & Space(longNoOfSpaces - longMargin) & "www.vendor.example"
            Else
                strNewString = strTitle & " " & "www.vendor.example"
            End If
            frm.Text = strNewString
        Catch ex As Exception

        Finally
        End Try

    End Sub

#End Region

#Region "Position and Size..."

    ''' <summary>
    ''' Saves the form's location and size into the module fields and always clears the
    ''' maximized flag. GetFormLocationSizeAll reads them back.
    ''' </summary>
    Public Sub SetFormLocationSizeAll(ByVal pfrmCurrent As Form)
        Dim pntCurrent As Point
        Dim szeCurrent As Size
        pntCurrent = pfrmCurrent.Location
        szeCurrent = pfrmCurrent.Size


        m_bolMaximized = False

        m_intLocationX = pntCurrent.X
        m_intLocationY = pntCurrent.Y
        m_intSizeW = szeCurrent.Width
        m_intSizeH = szeCurrent.Height

    End Sub
    Public m_bolMaximized As Boolean
    Public m_intLocationX As Integer
    Public m_intLocationY As Integer
    Public m_intSizeW As Integer
    Public m_intSizeH As Integer
    ''' <summary>
    ''' Restores the saved values. Before any save they are all zero, giving location 0,0 and a
    ''' zero size.
    ''' </summary>
    Public Sub GetFormLocationSizeAll(ByVal pfrmCurrent As Form)

        Dim pntCurrent As New Point
        Dim szeCurrent As New Size

        pntCurrent.X = m_intLocationX
        pntCurrent.Y = m_intLocationY

        pfrmCurrent.Location = pntCurrent

        szeCurrent.Width = m_intSizeW
        szeCurrent.Height = m_intSizeH

        ' The size is clamped so the right and bottom edges stay on the primary screen.
        ' Example: X 900 with width 300 on a screen 1024 wide becomes width 124.
        If pntCurrent.X + szeCurrent.Width > Screen.PrimaryScreen.Bounds.Width Then
            szeCurrent.Width = Screen.PrimaryScreen.Bounds.Width - pntCurrent.X
        End If

        If pntCurrent.Y + szeCurrent.Height > Screen.PrimaryScreen.Bounds.Height Then
            szeCurrent.Height = CInt(Screen.PrimaryScreen.Bounds.Height) - pntCurrent.Y
        End If

        pfrmCurrent.Size = szeCurrent

        ' Maximizes only if other code set the public flag after the last save, because a save
        ' always clears it.
        If m_bolMaximized Then
            pfrmCurrent.WindowState = FormWindowState.Maximized
        End If

    End Sub

#End Region

#Region "About reference..."
    ''' <summary>
    ''' Builds the same registration object as the startup check, with the version number read
    ''' in any culture as written (2.1), only to show its About box.
    ''' </summary>
    Public Sub About()
        Dim objRegistration As CYVETO.Registration2003.Registration

        Dim objUpgrader As New DatabaseUpgrader
        Dim dblVersionNumber As Double = Convert.ToDouble(objUpgrader.BusinessVersion.Major.ToString() & _
             "." & _
                objUpgrader.BusinessVersion.Minor.ToString(), Globalization.CultureInfo.InvariantCulture)


        objRegistration = _
            New CYVETO.Registration2003.Registration( _
                     CYVETO.Registration2003.enumRegisterType.RegisterMachine, _
                     cyvetoRegistrationNoOfTrialUses, _
                     cyvetoRegistrationProductName, _
                     dblVersionNumber, _
                     cyvetoRegistrationProductDescription, _
                     cyvetoRegistrationProductURL, _
                     cyvetoRegistrationProductsURL)

        objRegistration.ShowAbout()

    End Sub
#End Region

#Region "File functions..."
    ' Does the specified file exist?
    Public Function bolFileExists(ByRef strFileName As String) As Boolean

        ' Errors do not throw here: an invalid or inaccessible path simply gives False.
        If File.Exists(strFileName) Then
            Return True
        Else
            Return False
        End If

    End Function
    Public Function bolFolderExists(ByRef strFolderName As String) As Boolean

        ' Does the specified folder exist?

        If Directory.Exists(strFolderName) Then
            Return True
        Else
            Return False
        End If

    End Function
    Public Function bolCreateFolder(ByRef strFolderName As String) As Boolean

        '  Create the specified folder

        Dim di As DirectoryInfo = Directory.CreateDirectory(strFolderName)
        ' CreateDirectory also creates missing parent folders and succeeds when the folder
        ' already exists. Failures throw to the caller.
        Return di.Exists

    End Function

#End Region

#Region "File Extentions, Folder browse and folders..."

    ' Return the file extension (incl the 'dot')
    Public Function strFileExtension(ByRef strFileName As String) As String

        ' The caller's variable is trimmed in place, because it is passed ByRef. The result
        ' includes the dot, or is empty when there is no extension.
        Try
            strFileName = strFileName.Trim
            Return Path.GetExtension(strFileName)
        Catch errError As Exception
            Beep()
            MessageBox.Show("Error: " & CInt(Err.Number) & " " & Err().Description, "strFileExtension", _
                    MessageBoxButtons.OK, MessageBoxIcon.Error)
            ' For a path with invalid characters, the error is shown and an empty string is
            ' returned.
            Return ""
        End Try

    End Function

    ' This function is called by the 'Folder' browser dialog...
    Public Function BrowseFolder(ByVal strTitle As String, ByVal intHOwner As IntPtr) As String

        ' Shows the shell folder dialog owned by the given window. Returns the chosen path, or
        ' Nothing when cancelled or when the choice has no file-system path.
        Dim bInfo As BROWSEINFO
        Dim strPath As String
        Dim r As Int32
        Dim pos As Int16
        Dim pidl As Int32

        bInfo.hOwner = intHOwner.ToInt32
        bInfo.lpszTitle = strTitle
        ' Only file-system folders can be chosen, and an edit box for the folder name is
        ' shown.
        bInfo.ulFlags = BffStyles.RestrictToFilesystem Or BffStyles.ShowTextBox
        'Disk file system only, with an edit box for the folder name

        pidl = SHBrowseForFolder(bInfo)

        ' Make a string long enough to hold the path
        strPath = Space(1024)

        ' Get the path from the IDList
        r = SHGetPathFromIDList(pidl, strPath)

        ' The native call writes a null-terminated path into the padded buffer. Example:
        ' "C:\Temp" followed by a null gives InStr 8, so Substring(0, 7) returns C:\Temp.
        If Convert.ToBoolean(r) Then

            ' Find the terminating Nul
            pos = CShort(InStr(strPath, vbNullChar))

            ' Return the folder
            BrowseFolder = strPath.Substring(0, pos - 1)
        Else
            BrowseFolder = vbNullString
        End If

    End Function

#End Region

#Region "TBC..."

    ' If 'OK' to end the application
    Public Function CancelUnloadAll() As Object
        ' On the first call it asks the user. Yes records the choice in gintMsg and ends the
        ' process with End, which terminates immediately without form closing events. No
        ' returns Nothing, and a later call with gintMsg at 1 ends at once.
        Try

            If gintMsg = 0 Then
                Beep()
                Dim result2 As DialogResult = MessageBox.Show("This will end CYVETO SQL Script Wizard session", "CYVETO SQL Script Wizard", _
                MessageBoxButtons.YesNo, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1)
                If result2 = DialogResult.Yes Then
                    gintMsg = 1
                ElseIf result2 = DialogResult.No Then
                    Exit Function
                Else
                    Beep()
                    MsgBox("Logic error")
                End If
            ElseIf gintMsg = 1 Then
                ' Nop - allow the application to end
            End If
            End

        Catch errError As Exception
            Beep()
            MessageBox.Show("Error: " & CInt(Err.Number) & " " & Err().Description, "CancelUnloadAll", _
                    MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Function

    ''' <summary>
    ''' Maps the Boolean onto the check box: True gives Checked, False gives Unchecked.
    ''' </summary>
    Public Function SetMyControl(ByVal bolValue As Boolean, ByRef ctlCheckbox As CheckBox) As Boolean

        Try
            If bolValue = True Then
                ctlCheckbox.CheckState = CheckState.Checked
            ElseIf bolValue = False Then
                ctlCheckbox.CheckState = CheckState.Unchecked
            Else
                Beep()
                MsgBox("Logic error")
            End If
        Catch errError As Exception
            Beep()
            MessageBox.Show("Error: " & CInt(Err.Number) & " " & Err().Description, "SetMyControl", _
                    MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Function

    ''' <summary>
    ''' The result goes back through ByRef bolValue. An Indeterminate check box leaves bolValue
    ''' unchanged and shows a message.
    ''' </summary>
    Public Function GetMyControlValue(ByRef bolValue As Boolean, ByRef ctlCheckbox As CheckBox) As Boolean
        Try
            If ctlCheckbox.CheckState = CheckState.Checked Then
                bolValue = True
            ElseIf ctlCheckbox.CheckState = CheckState.Unchecked Then
                bolValue = False
            Else
                Beep()
                MsgBox("Logic error")
            End If
        Catch errError As Exception
            Beep()
            MessageBox.Show("Error: " & CInt(Err.Number) & " " & Err().Description, "GetMyControlValue", _
                    MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Function

#End Region


End Module
