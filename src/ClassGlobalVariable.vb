' Holds the CDBUtil helper and MySQL connection given at construction, plus a new, empty DataTable
' in dtDisplayLang.
Imports System.Windows.Forms
Imports MySql.Data.MySqlClient
Imports POSMySQL.POSControl

Class ClassGlobalVariable
    Friend POSDBUtil As CDBUtil
    Friend POSConn As MySqlConnection
    Friend dtDisplayLang As DataTable

    Public Sub New(ByVal dbUtil As CDBUtil, ByVal conn As MySqlConnection)
        POSDBUtil = dbUtil
        POSConn = conn
        dtDisplayLang = New DataTable
    End Sub

End Class
