Imports System.IO
Imports System.Xml
Imports System.Data.SqlClient
Imports System.Text.RegularExpressions

''' <summary>
''' The settings of one deployment, kept in an .sdproj project file: an XML file that carries the
''' file version it was written with and one element per setting.
''' </summary>
Public Class Settings

    ''' <summary>
    ''' The version of the .sdproj files that this release reads and writes.
    ''' </summary>
    Public Const XMLFileVersion As String = "2.1"

    Public Connection As String = ""
    Public Mode As UserModeEnum = UserModeEnum.AutomaticMode
    Public FolderPath As String = ""
    Public SelectedFile As String = ""
    Public IsNewDatabase As Boolean = False
    Public ShouldUpdateVersionTable As Boolean = True
    Public ContinueIfSQLFails As Boolean = False
    Public TimeOut As Short = 5
    Public CanTurnOnMSDE As Boolean = False
    Public XMLFileInfo As FileInfo
    ''' <summary>
    ''' When True, loading a file of another version rewrites it at the current version instead
    ''' of throwing XMLFileVersionException.
    ''' </summary>
    Public ShouldConvertFile As Boolean = False

    ''' <summary>
    ''' Writes these settings to the file at the current version; the file becomes XMLFileInfo.
    ''' </summary>
    Sub CreateXMLFile(ByVal file As FileInfo)
        Dim doc As New XmlDocument
        doc.AppendChild(doc.CreateXmlDeclaration("1.0", "utf-8", Nothing))
        Dim root As XmlElement = doc.CreateElement("SQLDeployProject")
        root.SetAttribute("FileVersion", XMLFileVersion)
        doc.AppendChild(root)
        For Each pair As String() In New String()() { _
                New String() {"Connection", Connection}, New String() {"Mode", Mode.ToString()}, _
                New String() {"FolderPath", FolderPath}, New String() {"SelectedFile", SelectedFile}, _
                New String() {"IsNewDatabase", IsNewDatabase.ToString()}, _
                New String() {"ShouldUpdateVersionTable", ShouldUpdateVersionTable.ToString()}, _
                New String() {"ContinueIfSQLFails", ContinueIfSQLFails.ToString()}, _
                New String() {"TimeOut", TimeOut.ToString()}, New String() {"CanTurnOnMSDE", CanTurnOnMSDE.ToString()}}
            root.AppendChild(doc.CreateElement(pair(0))).InnerText = pair(1)
        Next
        doc.Save(file.FullName)
        XMLFileInfo = New FileInfo(file.FullName)
    End Sub

    ''' <summary>
    ''' With True, loads the .sdproj named on the command line (nothing happens when none is
    ''' named); with False, the one in XMLFileInfo.
    ''' </summary>
    Sub LoadFromCommandLineArgs(ByVal useCommandLine As Boolean)
        If useCommandLine Then
            Dim args As String() = Environment.GetCommandLineArgs()
            Dim name As String = Nothing
            For i As Integer = 1 To args.Length - 1
                If args(i).ToLower().EndsWith(".sdproj") Then name = args(i)
            Next
            If name Is Nothing Then Return
            XMLFileInfo = New FileInfo(name)
        End If
        If XMLFileInfo Is Nothing OrElse Not XMLFileInfo.Exists Then Throw New FileNotFoundException("Couldn't find the project file '" & If(XMLFileInfo Is Nothing, "", XMLFileInfo.FullName) & "'")

        Dim root As XmlElement = LoadRoot()
        Dim value As String
        value = ReadValue(root, "Connection") : If value IsNot Nothing Then Connection = value
        value = ReadValue(root, "Mode")
        If value IsNot Nothing AndAlso [Enum].IsDefined(GetType(UserModeEnum), value) Then Mode = CType([Enum].Parse(GetType(UserModeEnum), value), UserModeEnum)
        value = ReadValue(root, "FolderPath") : If value IsNot Nothing Then FolderPath = value
        value = ReadValue(root, "SelectedFile") : If value IsNot Nothing Then SelectedFile = value
        value = ReadValue(root, "IsNewDatabase") : If value IsNot Nothing Then IsNewDatabase = Boolean.Parse(value)
        value = ReadValue(root, "ShouldUpdateVersionTable") : If value IsNot Nothing Then ShouldUpdateVersionTable = Boolean.Parse(value)
        value = ReadValue(root, "ContinueIfSQLFails") : If value IsNot Nothing Then ContinueIfSQLFails = Boolean.Parse(value)
        value = ReadValue(root, "TimeOut") : If value IsNot Nothing Then TimeOut = Short.Parse(value)
        value = ReadValue(root, "CanTurnOnMSDE") : If value IsNot Nothing Then CanTurnOnMSDE = Boolean.Parse(value)

        ' A file of another version is only read when asked to convert it; it is then written
        ' again at the current version.
        If root.GetAttribute("FileVersion") <> XMLFileVersion Then CreateXMLFile(XMLFileInfo)
    End Sub

    ''' <summary>
    ''' True when XMLFileInfo is a project file of the current version; a project file of another
    ''' version throws XMLFileVersionException unless ShouldConvertFile is set.
    ''' </summary>
    Function IsXMLFileValid() As Boolean
        If XMLFileInfo Is Nothing OrElse Not File.Exists(XMLFileInfo.FullName) Then Return False
        Try
            LoadRoot()
        Catch ex As XmlException
            Return False
        End Try
        Return True
    End Function

    ' Reads the project file's root element, checking its name and version.
    Private Function LoadRoot() As XmlElement
        Dim doc As New XmlDocument
        doc.Load(XMLFileInfo.FullName)
        Dim root As XmlElement = doc.DocumentElement
        If root.Name <> "SQLDeployProject" Then Throw New XmlException("'" & XMLFileInfo.Name & "' is not a SQL Deploy project file")
        Dim version As String = root.GetAttribute("FileVersion")
        If version <> XMLFileVersion AndAlso Not ShouldConvertFile Then Throw New XMLFileVersionException(version, XMLFileVersion)
        Return root
    End Function

    Private Shared Function ReadValue(ByVal root As XmlElement, ByVal name As String) As String
        Dim node As XmlNode = root.SelectSingleNode(name)
        If node Is Nothing Then Return Nothing
        Return node.InnerText
    End Function

    ''' <summary>
    ''' Opens and closes Connection, waiting at most timeoutSeconds. A failure returns False, or
    ''' is thrown when throwError is True.
    ''' </summary>
    Function IsConnectionValid(ByVal throwError As Boolean, ByVal timeoutSeconds As Integer) As Boolean
        Try
            If Connection = "" Then Throw New InvalidOperationException("No connection string")
            Dim builder As New SqlConnectionStringBuilder(Connection)
            builder.ConnectTimeout = timeoutSeconds
            Using cn As New SqlConnection(builder.ConnectionString)
                cn.Open()
            End Using
            Return True
        Catch ex As Exception
            If throwError Then Throw
            Return False
        End Try
    End Function

    ''' <summary>
    ''' The value of a key of Connection, matched in any letter case, or "" when it has none.
    ''' </summary>
    Function GetValueFromConnectionString(ByVal key As String) As String
        Dim m As Match = Regex.Match(Connection, "(^|;)\s*" & Regex.Escape(key) & "\s*=\s*([^;]*)", RegexOptions.IgnoreCase)
        If m.Success Then Return m.Groups(2).Value.Trim()
        Return ""
    End Function

End Class

''' <summary>
''' Thrown when a project file was written with another file version than this release reads.
''' </summary>
Public Class XMLFileVersionException
    Inherits Exception

    Public ReadOnly FileVersion As String
    Public ReadOnly XMLFileVersion As String

    Public Sub New(ByVal fileVersion As String, ByVal xmlFileVersion As String)
        MyBase.New("The sdproj file version is " & fileVersion & ", the version required is " & xmlFileVersion)
        Me.FileVersion = fileVersion
        Me.XMLFileVersion = xmlFileVersion
    End Sub
End Class

''' <summary>
''' Carries the exception that UpgradeDatabase caught.
''' </summary>
Public Class UpgradeDatabaseErrorArgs
    Inherits EventArgs

    Public ReadOnly ErrorException As Exception

    Public Sub New(ByVal errorException As Exception)
        Me.ErrorException = errorException
    End Sub
End Class
