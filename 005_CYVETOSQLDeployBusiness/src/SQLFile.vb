Imports System.IO
Imports System.Text.RegularExpressions

''' <summary>
''' One SQL script file, split into the steps between its GO lines.
''' </summary>
Public Class SQLFile

    Private mFileInfo As FileInfo
    Private mSteps As New ArrayList

    Public Sub New()
    End Sub

    Public Sub New(ByVal file As FileInfo)
        SQLFileInfo = file
    End Sub

    ''' <summary>
    ''' Setting the file reads it and splits it into SQLFileSteps.
    ''' </summary>
    Property SQLFileInfo() As FileInfo
        Get
            Return mFileInfo
        End Get
        Set(ByVal Value As FileInfo)
            mFileInfo = Value
            ReloadFileContent()
        End Set
    End Property

    ''' <summary>
    ''' The statements of the file: the text between lines that hold only GO (any case), with
    ''' empty steps left out.
    ''' </summary>
    ReadOnly Property SQLFileSteps() As ArrayList
        Get
            Return mSteps
        End Get
    End Property

    ''' <summary>
    ''' Reads the file again, e.g. after the user edited it.
    ''' </summary>
    Sub ReloadFileContent()
        mFileInfo.Refresh()
        mSteps.Clear()
        Dim current As New System.Text.StringBuilder
        For Each line As String In File.ReadAllLines(mFileInfo.FullName)
            If line.Trim().ToUpper() = "GO" Then
                AddStep(current.ToString())
                current.Length = 0
            Else
                current.Append(line).Append(Environment.NewLine)
            End If
        Next
        AddStep(current.ToString())
    End Sub

    Private Sub AddStep(ByVal text As String)
        If text.Trim().Length > 0 Then mSteps.Add(text)
    End Sub

    ''' <summary>
    ''' Replaces text in every step.
    ''' </summary>
    Sub SQLFileStepsReplace(ByVal oldValue As String, ByVal newValue As String)
        For i As Integer = 0 To mSteps.Count - 1
            mSteps(i) = CStr(mSteps(i)).Replace(oldValue, newValue)
        Next
    End Sub

    ''' <summary>
    ''' The name in the file's CREATE DATABASE statement, without brackets, or "" when it has
    ''' none.
    ''' </summary>
    Function GetDatabaseName() As String
        For Each sqlStep As String In mSteps
            Dim m As Match = Regex.Match(sqlStep, "CREATE\s+DATABASE\s+(\[([^\]]+)\]|([^\s;]+))", RegexOptions.IgnoreCase)
            If m.Success Then Return m.Groups(2).Value & m.Groups(3).Value
        Next
        Return ""
    End Function

    ''' <summary>
    ''' False for a file that creates, alters or drops a database, which SQL Server does not
    ''' allow inside a transaction.
    ''' </summary>
    ReadOnly Property CanUseTransaction() As Boolean
        Get
            For Each sqlStep As String In mSteps
                If Regex.IsMatch(sqlStep, "\b(CREATE|ALTER|DROP)\s+DATABASE\b", RegexOptions.IgnoreCase) Then Return False
            Next
            Return True
        End Get
    End Property

End Class

''' <summary>
''' A list of SQL files in run order.
''' </summary>
Public Class SQLFileCollection
    Inherits CollectionBase

    Sub Add(ByVal file As SQLFile)
        List.Add(file)
    End Sub

    Sub Remove(ByVal file As SQLFile)
        List.Remove(file)
    End Sub

    Default ReadOnly Property Item(ByVal index As Integer) As SQLFile
        Get
            Return CType(List(index), SQLFile)
        End Get
    End Property

End Class
