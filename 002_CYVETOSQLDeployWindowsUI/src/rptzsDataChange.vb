Option Strict Off
Option Explicit On
Partial Public Class rptzsDataChange
	
	Inherits System.Windows.Forms.Form
	''' <summary>
	''' Builds the form through InitializeComponent, which only sets its caption.
	''' </summary>
	Public Sub New()
		MyBase.New()
		'This call is required by the Windows Form Designer.
		InitializeComponent()
	End Sub
End Class
