Option Strict On
Option Explicit On 

Imports CYVETO.SQLDeploy.Business
Imports System.IO
Imports System.Runtime.InteropServices

''' <summary>
''' Handles UI-thread exceptions. A missing assembly with one particular file name only gets an
''' install hint; any other exception is shown in full and then ends the application.
''' </summary>
Public Class CustomExceptionHandler
    Public Sub OnThreadException(ByVal sender As Object, ByVal t As Threading.ThreadExceptionEventArgs)
        ' The outer Try swallows failures while the message is shown, so Application.Exit below
        ' still runs.
        Try
            Dim e As System.IO.FileNotFoundException

            Try
                ' CType throws when the exception is of another type. The empty Catch then leaves
                ' e as Nothing, so the name test below fails.
                e = CType(t.Exception, IO.FileNotFoundException)
            Catch ex As Exception
            End Try

            ' An assembly's FileName is its display name, "ADODB, Version=...".
            If Not e Is Nothing AndAlso Split(e.FileName, ",")(0) = "ADODB" Then
                Beep()
                MessageBox.Show("Please Install MDAC 2.7 to get this feature", "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                ' Returns without reaching Application.Exit, so the application keeps running
                ' after this hint.
                Exit Sub

            Else
                Beep()
                MessageBox.Show("Fatal Error" + ControlChars.NewLine + ControlChars.NewLine + _
                    t.Exception.GetType.ToString() + ControlChars.NewLine + ControlChars.NewLine + _
                    t.Exception.Message + ControlChars.NewLine + ControlChars.NewLine + t.Exception.StackTrace, _
                    "Fatal Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End If

        Catch ex As Exception

        End Try
        'this function is called when unHandled Error occurs.

        Application.Exit()
    End Sub

End Class
