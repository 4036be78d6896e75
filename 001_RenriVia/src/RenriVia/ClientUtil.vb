Imports System.Data
Imports System.Data.SqlClient
Imports System.IO
Imports System.Collections

Namespace RenriVia.RenriVia
''' <summary>
''' Decides whether a database lags behind a script folder by comparing two file names. IsNewVersion
''' reads ScriptFile from the _zsDataVersion row with the highest ChangeId, then takes the last .sql
''' file name in sorted order from strSQLScriptPath. Both names are lower-cased, kept for the
''' read-only properties and compared, so any difference returns True, not only a newer file. Both
''' public fields must be set before the call.
''' </summary>
<Microsoft.VisualBasic.ComClass(ClientUtil.ClassId, ClientUtil.InterfaceId, ClientUtil.EventsId)> Public Class ClientUtil

#Region "COM GUIDs"
    ' These  GUIDs provide the COM identity for this class 
    ' and its COM interfaces. If you change them, existing 
    ' clients will no longer be able to access the class.
    Public Const ClassId As String = "EA998ECE-20EA-4A5F-8079-DD6D7DD3485B"
    Public Const InterfaceId As String = "776EF8C8-5574-4776-B136-CB78AD70DD93"
    Public Const EventsId As String = "2D29FEE2-5CCE-4435-B9A6-610885587F70"
#End Region

    ' A creatable COM class must have a Public Sub New() 
    ' with no parameters, otherwise, the class will not be 
    ' registered in the COM registry and cannot be created 
    ' via CreateObject.
    Public strCnn As String
    Public strSQLScriptPath As String

    ''' <summary>
    ''' These stay empty until IsNewVersion gets past its file check, so the properties show the
    ''' last such call.
    ''' </summary>
    Private mstrCurrentDatabaseVersion As String = ""
    Private mstrNewDatabaseVersion As String = ""

    Public ReadOnly Property CurrentDatabaseVersion() As String
        Get
            Return mstrCurrentDatabaseVersion
        End Get
    End Property

    Public ReadOnly Property NewDatabaseVersion() As String
        Get
            Return mstrNewDatabaseVersion
        End Get
    End Property

    Public Function IsNewVersion() As Boolean


        Dim dbCnn As New SqlConnection(Me.strCnn)
        Dim strCurrentScriptFile As String = ""
        Dim diScripts As DirectoryInfo
        Dim fiFile As FileInfo

        ' The connection is closed in the Finally, also when the query or the path fails.
        Try
            dbCnn.Open()


            ' get latest sql file in _ZSDataversion table
            Dim cmdSelect As New SqlClient.SqlCommand("SELECT ScriptFile FROM _zsDataVersion ORDER BY ChangeId DESC", dbCnn)
            Dim srdLatestFiles As SqlClient.SqlDataReader = cmdSelect.ExecuteReader

            ' Only the first row is read, which the DESC order makes the highest ChangeId. An empty
            ' table leaves this blank, so any script file counts as different.
            If srdLatestFiles.Read Then
                strCurrentScriptFile = srdLatestFiles("ScriptFile").ToString
            End If

            ' get latest sql file in this directory
            diScripts = New DirectoryInfo(Me.strSQLScriptPath)
        Finally
            dbCnn.Close()
        End Try

        Dim alFiles As New ArrayList

		For Each fiFile In diScripts.GetFiles("*.sql")
			' Trimming and lower-casing make the later comparison ignore case and surrounding
			' spaces.
			alFiles.Add(fiFile.Name.Trim.ToLower)
		Next

		If alFiles.Count = 0 Then
			Throw New Exception("There are no SQL files in Me directory")
		Else
			' Names sort as text, not numbers, so v10.sql comes before v9.sql and v9.sql is taken
			' as newest.
			alFiles.Sort()
			mstrNewDatabaseVersion = alFiles.Item(alFiles.Count - 1).ToString
			mstrCurrentDatabaseVersion = strCurrentScriptFile.Trim.ToLower

			Return (mstrNewDatabaseVersion <> mstrCurrentDatabaseVersion)
		End If

	End Function

End Class
End Namespace
