Option Strict Off
Option Explicit On
Partial Friend Class zsfrmStatus
	Inherits System.Windows.Forms.Form
	
	''' <summary>
	''' Raised after a Cancel click, with the second argument carrying the Cancelled value read at
	''' that moment rather than an event-args object.
	''' </summary>
	Public Event CancelButtonClick(ByVal sender As Object, ByVal e As System.Boolean)
	
	'Member Variables
	Private mIsCancelled As Boolean
	''' <summary>
	''' Both percent setters keep the current value at or below this total, which starts at 100 so
	''' values map straight to percent.
	''' </summary>
	Private mlngPercentTotal As Integer 'The maximum value for the progress bar
	Private mlngPercentValue As Integer 'The CurrentValue for the progress bar
	
	Public Sub New()
		MyBase.New()
		
		InitializeComponent()
		
		'Initialise Variables
        Me.btnCancel.Enabled = True
        ' Starts uncancelled, and the Closing handler uses this flag to decide whether to hide the
        ' form or let it close.
        Me.mIsCancelled = False
        Me.mlngPercentTotal = 100
        Me.mlngPercentValue = 0
		
    End Sub
	
	Protected Overridable Sub OnCancelButtonClick(ByVal e As Boolean)
		RaiseEvent CancelButtonClick(Me, e)
	End Sub
	
	'**********************************************************************
	' Property     : Cancelled
	' Description  : Property - Boolean
	'**********************************************************************
	Public Property Cancelled() As Boolean
		Get
			' Pumps pending messages before reading, so a loop polling this property on the UI
			' thread lets a queued Cancel click run and set the flag first.
			System.Windows.Forms.Application.DoEvents()
			Return mIsCancelled
		End Get
		Set(ByVal Value As Boolean)
			mIsCancelled = Value
			System.Windows.Forms.Application.DoEvents()
		End Set
	End Property
	
	'**********************************************************************
	' Property     : FormText
	' Description  : Property - String
	'**********************************************************************
	Public Property FormText() As String
		Get
			Return Me.lblText.Text
		End Get
		Set(ByVal Value As String)
			' Repaints the message at once, even while the caller keeps the UI thread busy with
			' its own work.
			Me.lblText.Text = Value
			System.Windows.Forms.Application.DoEvents()
		End Set
	End Property
	
	'**********************************************************************
	' Property     : CancelEnabled
	' Description  : Shows whether the cancel button is enabled
	'**********************************************************************
	Public Property CancelEnabled() As Boolean
		Get
			Return Me.btnCancel.Enabled
		End Get
		Set(ByVal Value As Boolean)
			
            'Make sure to show the form first
            Me.FormShow()
			
            'Enable the cancel button
			Me.btnCancel.Enabled = Value
			
			'Enable the control box if cancel button is enabled
			Me.ControlBox = Value
			
            ' The setter shows the form first and ties the title-bar close box to the same value,
            ' so disabling cancel also removes the close box.
            System.Windows.Forms.Application.DoEvents()
		End Set
	End Property
	
	'**********************************************************************
	' Property     : PercentTotal
	' Description  : Property - Integer
	'**********************************************************************
	Public Property PercentTotal() As Integer
		Get
			Return Me.mlngPercentTotal
		End Get
		Set(ByVal Value As Integer)
			' Lowering the total pulls the current value down with it: a value of 80 with a new
			' total of 50 becomes 50 and shows 100%.
			Me.mlngPercentTotal = Value
			'Need to autoset the value if the current value is larger than the
			'maximum total
			If Me.mlngPercentValue > Me.mlngPercentTotal Then
				Me.mlngPercentValue = Me.mlngPercentTotal
			End If
			'Update the percent value on the screen
			Me.PercentUpdate()
		End Set
	End Property
	
	'**********************************************************************
	' Property     : PercentValue
	' Description  : Property - Integer
	'**********************************************************************
	Public Property PercentValue() As Integer
		Get
            Return Me.mlngPercentValue
		End Get
		Set(ByVal Value As Integer)
			' Values above the total are capped at it, so a value of 150 against a total of 100 is
			' stored and shown as 100.
			If Value <= Me.mlngPercentTotal Then
                Me.mlngPercentValue = Value
			Else
				Me.mlngPercentValue = Me.mlngPercentTotal
			End If
			'Update the percent value on the screen
			Me.PercentUpdate()
		End Set
	End Property
	
	'**********************************************************************
	' Method       : FormShow
	' Description  : Makes the Status page visible on the screen and sets
	'              : the focus to it.
	'**********************************************************************
	Public Sub FormShow()
		
        ' Shown modelessly, so the caller keeps running and must keep updating the form itself.
        Me.Show()
		Me.Focus()
		System.Windows.Forms.Application.DoEvents()
	End Sub
	
	'**********************************************************************
	' Method       : PercentUpdate
	' Description  : Shows the loading status in the Percent text
	'**********************************************************************
	Private Sub PercentUpdate()
		
		Dim dblPercentValue As Double
		
		'The percentage value needs to be calculated from the
        'PercentValue and PercentTotal property; a total of 0 shows 0%
        If Me.mlngPercentTotal <> 0 Then dblPercentValue = (Me.mlngPercentValue / Me.mlngPercentTotal) * 100
		' The label truncates but the bar rounds: a value of 2 against a total of 3 gives 66.67,
		' so the label reads 66% while CInt puts the bar at 67.
		Me.lblPercentAmount.Text = Int(dblPercentValue) & "%"
		' The setters' caps keep the ratio at or below 100, the bar's default maximum.
		Me.prgDeployProgress.Value = CInt(dblPercentValue)
		
		System.Windows.Forms.Application.DoEvents()
	End Sub
	
	'**********************************************************************
	' Event        : btnCancel_Click
	' Description  : Cancels the deployment
	'**********************************************************************
	Private Sub btnCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles btnCancel.Click
		
		' Sets the same flag the Closing handler checks, so once cancelled the window can really
		' close.
		Me.Cancelled = True
		System.Windows.Forms.Application.DoEvents()
		System.Windows.Forms.Application.DoEvents()
        System.Windows.Forms.Application.DoEvents()
        ' Need to raise this event as a parameter is being passed.
        Me.OnCancelButtonClick(Me.Cancelled)
	End Sub
	
	'**********************************************************************
	' Event        : zsfrmStatus_Closing
	' Description  : Stops the form from closing so that we can hide it.
	'**********************************************************************
    Private Sub zsfrmStatus_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing

        'Stops the form from closing so we can re-use it
        'between several files.
        ' Once the exit is confirmed (Application.Exit raises Closing for every form), it closes.
        If Not mIsCancelled And Not m_bolConfirmAsked Then
            ' A first close from the title bar becomes a hide and counts as a cancel; with the
            ' flag now set, the next close goes through and the form is disposed.
            Me.Hide()
            mIsCancelled = True
            e.Cancel = True
        End If

    End Sub
End Class
