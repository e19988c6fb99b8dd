Namespace POSMySQL.POSControl

    ''' <summary>
    ''' Runs the SQL text it is given on the caller's connection, inside the caller's transaction
    ''' when one is passed.
    ''' </summary>
    Public Class CDBUtil

        Public Function List(ByVal sqlStatement As String, ByVal conn As MySqlConnection) As DataTable
            Return List(sqlStatement, conn, Nothing)
        End Function

        Public Function List(ByVal sqlStatement As String, ByVal conn As MySqlConnection, ByVal trans As MySqlTransaction) As DataTable
            Dim result As New DataTable
            Using adapter As New MySqlDataAdapter(New MySqlCommand(sqlStatement, conn, trans))
                adapter.Fill(result)
            End Using
            Return result
        End Function

        ''' <summary>
        ''' Returns the number of rows the statement changed.
        ''' </summary>
        Public Function sqlExecute(ByVal sqlStatement As String, ByVal conn As MySqlConnection) As Integer
            Return sqlExecute(sqlStatement, conn, Nothing)
        End Function

        Public Function sqlExecute(ByVal sqlStatement As String, ByVal conn As MySqlConnection, ByVal trans As MySqlTransaction) As Integer
            Using cmd As New MySqlCommand(sqlStatement, conn, trans)
                Return cmd.ExecuteNonQuery()
            End Using
        End Function

    End Class

End Namespace
