' A stand-in for ADODB.Connection (ProgId ADODB.Connection), with only the member the wizard's
' "..." button uses: the connection string that the Data Link dialog edits.
Namespace ADODB

    <Runtime.InteropServices.ProgId("ADODB.Connection")> _
    Public Class Connection
        Public Property ConnectionString As String = ""
    End Class

End Namespace
