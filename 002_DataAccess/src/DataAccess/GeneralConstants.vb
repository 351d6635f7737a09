Option Strict On

Imports System.Data.OleDb

Namespace DataAccess
Friend Module GeneralConstants
    Private Const DefaultSize As Integer = &H32
End Module
End Namespace
