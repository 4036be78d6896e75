Friend Class frmReport

	Public Sub New()
		MyBase.New()
		' An instance becomes the default only while DefInstance is constructing it, or when this
		' form type declares the entry point. Any other instance stays independent.
		If m_vb6FormDefInstance Is Nothing Then
			If m_InitializingDefInstance Then
				m_vb6FormDefInstance = Me
			Else
				Try 
					'For the start-up form, the first instance created is the default instance.
					If System.Reflection.Assembly.GetExecutingAssembly.EntryPoint.DeclaringType Is Me.GetType Then
						m_vb6FormDefInstance = Me
					End If
				Catch
				End Try
			End If
		End If
		'This call is required by the Windows Form Designer.
		InitializeComponent()
	End Sub

	Private Shared m_vb6FormDefInstance As frmReport
	Private Shared m_InitializingDefInstance As Boolean
	''' <summary>
	''' Builds a new default instance when none exists or the previous one was disposed, for example
	''' after btnClose closed it, so callers get a live form.
	''' </summary>
	Public Shared Property DefInstance() As frmReport
		Get
			If m_vb6FormDefInstance Is Nothing OrElse m_vb6FormDefInstance.IsDisposed Then
				m_InitializingDefInstance = True
				m_vb6FormDefInstance = New frmReport()
				m_InitializingDefInstance = False
			End If
			DefInstance = m_vb6FormDefInstance
		End Get
        Set(ByVal Value As frmReport)
            m_vb6FormDefInstance = Value
        End Set
	End Property
	

    Private Sub btnClose_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles btnClose.Click
        Me.Close()
    End Sub
	
	''' <summary>
	''' Shows the path first, then reads the file line by line into a buffer, putting a CRLF before
	''' each line. ctlReport is filled only after a full read, and True is returned. On any open or
	''' read error, ctlReport stays empty, a message box shows the error and False is returned.
	''' </summary>
	Public Function bolPreviewSQLFile(ByRef strFilePath As String) As Boolean

		ctlReport.Text = ""
		ctlPath.Text = strFilePath
		
		Dim f As System.IO.StreamReader
		Try
            Dim strResult As New Text.StringBuilder
            Dim strLine As String
			
			ctlReport.Text = ""
			f = New System.IO.StreamReader(System.IO.File.OpenRead(strFilePath))
			
			Do 
				strLine = f.ReadLine
                strResult.Append(vbCrLf & strLine)
			Loop Until strLine Is Nothing
			
            ctlReport.Text = strResult.ToString
            bolPreviewSQLFile = True
		Catch ex As Exception
			Beep()
			MessageBox.Show("Error: " & CStr(Err.Number) & " " & Err.Description, "bolPreviewSQLFile", MessageBoxButtons.OK, MessageBoxIcon.Error)
		Finally
			If Not f Is Nothing Then f.Close()
		End Try
	End Function
	
End Class
