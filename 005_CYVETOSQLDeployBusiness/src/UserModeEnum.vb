Imports Microsoft.VisualBasic
Imports System.Data.SqlClient

''' <summary>
''' Ways the user can run a deployment: automatically, one single file, or a reconcile.
''' </summary>
Public Enum UserModeEnum
    AutomaticMode
    SingleFileMode
    ReconcileMode
End Enum
