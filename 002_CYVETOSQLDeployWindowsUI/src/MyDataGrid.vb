Option Strict Off
Option Explicit On
Public Class MyDataGrid
	Inherits System.Windows.Forms.DataGrid
	
	Public Sub ScrollToRow(ByVal row As Integer)
		If Not DataSource Is Nothing Then
			' Hands row to the grid's vertical-scroll handler as the scroll bar's new position,
			' and is ignored when no data source is bound.
			Me.GridVScrolled(Me, New System.Windows.Forms.ScrollEventArgs(System.Windows.Forms.ScrollEventType.LargeIncrement, row))
		End If
	End Sub
End Class
