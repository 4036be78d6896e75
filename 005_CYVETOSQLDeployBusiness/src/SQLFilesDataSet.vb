''' <summary>
''' A typed DataSet with one table, SQLFiles, that the wizard's grid shows.
''' </summary>
<System.ComponentModel.DesignerCategory("Code")> _
Public Class SQLFilesDataSet
    Inherits DataSet

    ''' <summary>
    ''' The set's only table. The constructor adds it to Tables, so this field and Tables reach the
    ''' same instance.
    ''' </summary>
    Private mSQLFiles As SQLFilesDataTable

    Public Sub New()
        DataSetName = "SQLFilesDataSet"
        mSQLFiles = New SQLFilesDataTable
        Tables.Add(mSQLFiles)
    End Sub

    ReadOnly Property SQLFiles() As SQLFilesDataTable
        Get
            Return mSQLFiles
        End Get
    End Property

    Public Class SQLFilesDataTable
        Inherits DataTable
        Implements IEnumerable

        Public Sub New()
            MyBase.New("SQLFiles")
            ' The column order must match the object array in AddSQLFilesRow, which fills the
            ' columns by position.
            Columns.Add("IsEnabled", GetType(Boolean))
            Columns.Add("FileName", GetType(String))
            Columns.Add("Lines", GetType(Integer))
            Columns.Add("GOStatements", GetType(Integer))
            Columns.Add("UseTransaction", GetType(Boolean))
        End Sub

        Sub AddSQLFilesRow(ByVal isEnabled As Boolean, ByVal fileName As String, ByVal lines As Integer, ByVal goStatements As Integer, ByVal useTransaction As Boolean)
            Rows.Add(New Object() {isEnabled, fileName, lines, goStatements, useTransaction})
        End Sub

        ''' <summary>
        ''' Enumerates the plain DataRow objects; callers cast each one to SQLFilesRow.
        ''' </summary>
        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return Rows.GetEnumerator()
        End Function

        ''' <summary>
        ''' Together with GetRowType, makes every row of this table a SQLFilesRow, which is what
        ''' lets the row casts in SQLFileFinder and the tests succeed.
        ''' </summary>
        Protected Overrides Function NewRowFromBuilder(ByVal builder As DataRowBuilder) As DataRow
            Return New SQLFilesRow(builder)
        End Function

        Protected Overrides Function GetRowType() As Type
            Return GetType(SQLFilesRow)
        End Function
    End Class

    Public Class SQLFilesRow
        Inherits DataRow

        Friend Sub New(ByVal builder As DataRowBuilder)
            MyBase.New(builder)
        End Sub

        Property IsEnabled() As Boolean
            Get
                ' CBool throws if the cell holds DBNull.
                Return CBool(Me("IsEnabled"))
            End Get
            Set(ByVal Value As Boolean)
                Me("IsEnabled") = Value
            End Set
        End Property

        ReadOnly Property FileName() As String
            Get
                Return CStr(Me("FileName"))
            End Get
        End Property
    End Class

End Class
