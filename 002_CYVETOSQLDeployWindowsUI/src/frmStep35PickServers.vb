''' <summary>
''' The step that step 30 names behind its server-to-server radio button, which the designer keeps
''' hidden: only the shared instance that line reaches through Instance.
''' </summary>
Public Class frmStep35PickServers
    Inherits frmBase

    Private Shared frmThis As frmStep35PickServers

    Public Shared ReadOnly Property Instance() As frmStep35PickServers
        Get
            If frmThis Is Nothing Then
                frmThis = New frmStep35PickServers()
            End If
            Return frmThis
        End Get
    End Property
End Class
