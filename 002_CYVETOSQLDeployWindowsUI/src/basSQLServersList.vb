Option Strict On
Option Explicit On 

Imports System.Runtime.InteropServices
Imports System.Math
Imports System.Drawing.Graphics

''' <summary>
''' ODBC entry points and the server enumeration. Handles are plain Integers allocated by the
''' ODBC calls, and each call's Short result is compared with the SQL_ codes below.
''' </summary>
Friend Module basSQLServersList

    ''' <summary>
    ''' Return codes of the ODBC calls. Only SQL_SUCCESS and SQL_NEED_DATA are tested, because a
    ''' browse request that still lacks attributes answers with NEED_DATA and lists the
    ''' attributes it needs in the output string.
    ''' </summary>
    Private Const SQL_ERROR As Integer = (-1)
    Private Const SQL_INVALID_HANDLE As Integer = (-2)
    Private Const SQL_NEED_DATA As Integer = 99
    Private Const SQL_NO_DATA_FOUND As Integer = 100
    Private Const SQL_SUCCESS As Integer = 0
    Private Const SQL_SUCCESS_WITH_INFO As Integer = 1
    Private Const SQL_NULL_HENV As Integer = 0
    Private Const SQL_NULL_HDBC As Integer = 0
    Private Const SQL_NULL_HSTMT As Integer = 0
    '**************************************************************************************************
    'Allocate handle that defines the environment
    Private Declare Function SQLAllocEnv Lib "odbc32.dll" (ByRef phenv As Integer) As Short
    '**************************************************************************************************
    'Allocate handle that defines the environment and Connects to a DataSource by use of ODBC
    Private Declare Function SQLAllocConnect Lib "odbc32.dll" (ByVal henv As Integer, ByRef phdbc As Integer) As Short
    '**************************************************************************************************
    Private Declare Function SQLDisconnect Lib "odbc32.dll" (ByVal hDbc As Integer) As Short
    ''' <summary>
    ''' The release order matters: a connection handle has to be freed before the environment it
    ''' was allocated from, as strServerList does.
    ''' </summary>
    Private Declare Function SQLFreeConnect Lib "odbc32.dll" (ByVal hDbc As Integer) As Short
    Private Declare Function SQLFreeEnv Lib "odbc32.dll" (ByVal henv As Integer) As Short
    '**************************************************************************************************
    'Connects to a DataSource by use of ODBC and is available in an do... while... loop, retrieving all rows
    Private Declare Function SQLBrowseConnect Lib "odbc32.dll" (ByVal hDbc As Integer, _
                <MarshalAs(UnmanagedType.VBByRefStr)> ByRef szConnStrIn As String, _
                ByVal cbConnStrIn As Short, <MarshalAs(UnmanagedType.VBByRefStr)> ByRef szConnStrOut As String, _
                ByVal cbConnStrOutMax As Short, ByRef pcbconnstrout As Short) As Short
    '**************************************************************************************************
    'Obtaining multiple errors and warnings
    Private Declare Function SQLError Lib "odbc32.dll" (ByVal henv As Integer, ByVal hDbc As Integer, _
                ByVal hStmt As Integer, <MarshalAs(UnmanagedType.VBByRefStr)> ByRef szSqlState As String, _
                ByRef pfNativeError As Integer, <MarshalAs(UnmanagedType.VBByRefStr)> ByRef szErrorMsg As String, _
                ByVal cbErrorMsgMax As Short, ByRef pcbErrorMsg As Short) As Short
    '**************************************************************************************************
    'Return the list of available servers
    Public Function strServerList() As String

        ' If any step fails, execution moves on to the next line, so the handles are still
        ' released and the cursor restored. The result is a semicolon-separated list of server
        ' names.
        On Error Resume Next

        Dim strConnSelectStr As String
        Dim pdHdbc As Integer
        Dim phenv As Integer

        Dim strNewConnStrOut, strServersList As String
        Dim intOpenBracePos, intCloseBracePos As Short
        Dim intLen As Short

        Dim sResult As Short

        Windows.Forms.Cursor.Current = Cursors.WaitCursor

        ' The environment handle comes first because the connection handle is allocated from
        ' it.
        sResult = SQLAllocEnv(phenv)
        sResult = SQLAllocConnect(phenv, pdHdbc)

        ' The request names only the driver, so the browse answer asks for the server
        ' attribute and offers its possible values inside braces.
        strConnSelectStr = "DRIVER=SQL Server"
        strNewConnStrOut = String.Empty

        ' This first pass uses an empty output buffer and only reports, through intLen, how
        ' many characters the full answer needs.
        sResult = SQLBrowseConnect(pdHdbc, _
                                    strConnSelectStr, _
                                    CShort(Len(strConnSelectStr)), _
                                    strNewConnStrOut, _
                                    CShort(Len(strNewConnStrOut) + 2), _
                                    intLen)
        ' The buffer is sized to the reported length plus two null characters. The second pass
        ' gives that length plus two as its maximum and fills the buffer.
        strNewConnStrOut = New String(Chr(0), intLen + 2)

        ' Lets pending window messages run between the two browse calls.
        Application.DoEvents()


        sResult = SQLBrowseConnect(pdHdbc, _
                                    strConnSelectStr, _
                                    CShort(Len(strConnSelectStr)), _
                                    strNewConnStrOut, _
                                    CShort(Len(strNewConnStrOut) + 2), _
                                    intLen)

        If (sResult = SQL_SUCCESS) Or (sResult = SQL_NEED_DATA) Then

            'Determine starting point
            intOpenBracePos = CShort(InStr(InStr(1, strNewConnStrOut, "server="), strNewConnStrOut, "{"))

            'Get the set of servers within the braces
            strServersList = Mid(strNewConnStrOut, (intOpenBracePos + 1))

            'Determine end of set of servers
            intCloseBracePos = CShort(InStr(1, strServersList, "}"))

            'Get set of servers
            strServersList = Left(strServersList, (intCloseBracePos - 1)) + ";"

        End If

        ' Disconnect first, then free the connection, then the environment: the reverse of
        ' allocation.
        sResult = SQLDisconnect(pdHdbc)
        sResult = SQLFreeConnect(pdHdbc)
        sResult = SQLFreeEnv(phenv)

        ' Drops the first 15 characters of the extracted list before the separators are
        ' rewritten.
        strServersList = Right(strServersList, Len(strServersList) - 15)
        ' Every ",." pair is removed and the remaining commas become semicolons, so X,Y; turns
        ' into X;Y;.
        strServersList = Replace(strServersList, ",.", "")
        strServersList = Replace(strServersList, ",", ";")

        ' Restores the default cursor set at the start. This line is reached even when an
        ' earlier step failed, because errors resume at the next line.
        Windows.Forms.Cursor.Current = Cursors.Default

        Return strServersList
    End Function

End Module
