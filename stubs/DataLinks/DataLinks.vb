' A stand-in for the OLE DB Data Link Properties dialog (ProgId DataLinks), with only the member
' the wizard's "..." button calls: PromptEdit shows a plain modal form filled from the connection's
' string (server, Windows integrated security or user name and password, database). OK writes
' those fields back into the string, keeping the Provider and every other key, and answers True;
' Cancel leaves the string as it was and answers False.
Namespace MSDASC

    <Runtime.InteropServices.ProgId("DataLinks")> _
    Public Class DataLinks

        Public Function PromptEdit(ByRef connection As Object) As Boolean
            Using dialog As New DataLinkForm(connection.ConnectionString)
                If dialog.ShowDialog() <> DialogResult.OK Then Return False
                connection.ConnectionString = dialog.ConnectionString
                Return True
            End Using
        End Function

    End Class

    Friend Class DataLinkForm
        Inherits Form

        ' The string's keys in their order, looked up without regard to case.
        Private mParts As New Collections.Specialized.OrderedDictionary(StringComparer.OrdinalIgnoreCase)
        Private txtServer As New TextBox
        Private rdoIntegrated As New RadioButton With {.Text = "Use &Windows NT Integrated security"}
        Private rdoPassword As New RadioButton With {.Text = "Use a specific user name and password:"}
        Private txtUser As New TextBox
        Private txtPassword As New TextBox With {.PasswordChar = "*"c}
        Private txtDatabase As New TextBox

        ''' <summary>
        ''' This form has no Provider, Advanced or All tab and no Test Connection button, unlike the
        ''' OLE DB Data Link Properties dialog.
        ''' </summary>
        Public Sub New(ByVal connectionString As String)
            Text = "Data Link Properties"
            FormBorderStyle = FormBorderStyle.FixedDialog
            MaximizeBox = False
            MinimizeBox = False
            StartPosition = FormStartPosition.CenterScreen
            ClientSize = New Size(380, 330)
            ' This stub splits at every semicolon with no regard to quotes, so a quoted value
            ' holding a semicolon is cut apart, unlike the OLE DB dialog, which keeps quoted
            ' values whole.
            For Each part As String In connectionString.Split(";"c)
                Dim equals As Integer = part.IndexOf("="c)
                If equals > 0 Then mParts(part.Substring(0, equals).Trim()) = part.Substring(equals + 1).Trim()
            Next
            AddLabel("Specify the following to connect to SQL Server data:", 12)
            AddLabel("1. Select or enter a server &name:", 40)
            Place(txtServer, 30, 62, Value("Data Source"))
            AddLabel("2. Enter information to log on to the server:", 96)
            Place(rdoIntegrated, 30, 118, Nothing)
            Place(rdoPassword, 30, 142, Nothing)
            AddLabel("&User name:", 172, 50)
            Place(txtUser, 130, 168, Value("User ID"))
            AddLabel("&Password:", 200, 50)
            Place(txtPassword, 130, 196, Value("Password"))
            AddLabel("3. Enter the &database on the server:", 232)
            Place(txtDatabase, 30, 254, Value("Initial Catalog"))
            AddHandler rdoPassword.CheckedChanged, AddressOf LoginChanged
            rdoIntegrated.Checked = mParts.Contains("Integrated Security")
            rdoPassword.Checked = Not rdoIntegrated.Checked
            LoginChanged(Nothing, EventArgs.Empty)
            Dim ok As New Button With {.Text = "OK", .DialogResult = DialogResult.OK, .Location = New Point(200, 295)}
            Dim cancel As New Button With {.Text = "Cancel", .DialogResult = DialogResult.Cancel, .Location = New Point(290, 295)}
            AddHandler ok.Click, AddressOf OkClick
            Controls.AddRange(New Control() {ok, cancel})
            AcceptButton = ok
            CancelButton = cancel
        End Sub

        ' The string built from the fields, in the order of the given keys, new keys at the end.
        Public ReadOnly Property ConnectionString() As String
            Get
                Dim parts As New List(Of String)
                For Each part As Collections.DictionaryEntry In mParts
                    parts.Add(part.Key & "=" & part.Value)
                Next
                Return String.Join(";", parts)
            End Get
        End Property

        Private Function Value(ByVal key As String) As String
            If mParts.Contains(key) Then Return CStr(mParts(key))
            Return ""
        End Function

        Private Sub AddLabel(ByVal text As String, ByVal top As Integer, Optional ByVal left As Integer = 12)
            Controls.Add(New Label With {.Text = text, .Location = New Point(left, top), .AutoSize = True})
        End Sub

        Private Sub Place(ByVal control As Control, ByVal left As Integer, ByVal top As Integer, ByVal text As String)
            control.Location = New Point(left, top)
            control.Width = 360 - left
            If text IsNot Nothing Then control.Text = text
            Controls.Add(control)
        End Sub

        Private Sub LoginChanged(ByVal sender As Object, ByVal e As EventArgs)
            txtUser.Enabled = rdoPassword.Checked
            txtPassword.Enabled = rdoPassword.Checked
        End Sub

        Private Sub OkClick(ByVal sender As Object, ByVal e As EventArgs)
            mParts("Data Source") = txtServer.Text
            If rdoIntegrated.Checked Then
                mParts.Remove("User ID")
                mParts.Remove("Password")
                mParts("Integrated Security") = "SSPI"
            Else
                mParts.Remove("Integrated Security")
                mParts("User ID") = txtUser.Text
                mParts("Password") = txtPassword.Text
            End If
            mParts("Initial Catalog") = txtDatabase.Text
        End Sub

    End Class

End Namespace
