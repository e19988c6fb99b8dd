Imports POSMySQL.POSControl

Namespace POSDBSQLFront

    ''' <summary>
    ''' Runs SQL with its values passed as the parameters @p0, @p1, ... in the order given.
    ''' </summary>
    Friend Module SQLWithParameter
        ''' <summary>
        ''' Fills a new table from a parameterised command. Passing Nothing for trans runs the
        ''' statement outside any transaction.
        ''' </summary>
        Friend Function ListData(ByVal conn As MySqlConnection, ByVal trans As MySqlTransaction, ByVal sqlStatement As String, ByVal ParamArray values() As Object) As DataTable
            Dim result As New DataTable
            Using adapter As New MySqlDataAdapter(NewCommand(conn, trans, sqlStatement, values))
                adapter.Fill(result)
            End Using
            Return result
        End Function

        ''' <summary>
        ''' Returns the number of rows the statement changed.
        ''' </summary>
        Friend Function Execute(ByVal conn As MySqlConnection, ByVal trans As MySqlTransaction, ByVal sqlStatement As String, ByVal ParamArray values() As Object) As Integer
            Using cmd As MySqlCommand = NewCommand(conn, trans, sqlStatement, values)
                Return cmd.ExecuteNonQuery()
            End Using
        End Function

        Private Function NewCommand(ByVal conn As MySqlConnection, ByVal trans As MySqlTransaction, ByVal sqlStatement As String, ByVal values() As Object) As MySqlCommand
            Dim cmd As New MySqlCommand(sqlStatement, conn, trans)
            For i As Integer = 0 To values.Length - 1
                cmd.Parameters.AddWithValue("@p" & i, values(i))
            Next
            Return cmd
        End Function
    End Module

    ''' <summary>
    ''' Reads transactions and their deposits. isFrontTable reads the table of transactions still
    ''' open at the front (OrderTransactionFront) instead of the closed ones.
    ''' </summary>
    Public Class POSManageTransaction

        ''' <summary>
        ''' The table, or its twin of open transactions (the same name ending in Front).
        ''' </summary>
        Private Shared Function FrontOrClosed(ByVal tableName As String, ByVal isFrontTable As Boolean) As String
            ' For example, "OrderTransaction" with isFrontTable True becomes
            ' "OrderTransactionFront". Only the table name is built into the SQL text; the IDs
            ' stay parameters.
            Return tableName & If(isFrontTable, "Front", "")
        End Function

        ''' <summary>
        ''' The first row's text in the column, or "" when there is none.
        ''' </summary>
        Private Shared Function FirstText(ByVal dt As DataTable, ByVal columnName As String) As String
            ' An empty table and a null value both give "", so a caller cannot tell a missing row
            ' from an empty value.
            If dt.Rows.Count = 0 OrElse IsDBNull(dt.Rows(0)(columnName)) Then
                Return ""
            End If
            Return CStr(dt.Rows(0)(columnName))
        End Function

        ''' <summary>
        ''' Rows are matched on the TransactionID and ComputerID pair, and every column is returned.
        ''' </summary>
        Public Shared Function GetTransactionDetail(ByVal dbUtil As CDBUtil, ByVal conn As MySqlConnection, ByVal transID As Integer, ByVal transComID As Integer, ByVal isFrontTable As Boolean) As DataTable
            Return ListData(conn, Nothing, "Select * From " & FrontOrClosed("OrderTransaction", isFrontTable) & " Where TransactionID = @p0 AND ComputerID = @p1", transID, transComID)
        End Function

        ''' <summary>
        ''' 0 when the transaction does not exist.
        ''' </summary>
        Public Shared Function GetTransactionSaleMode(ByVal dbUtil As CDBUtil, ByVal conn As MySqlConnection, ByVal transID As Integer, ByVal transComID As Integer, ByVal isFrontTable As Boolean) As Integer
            ' Reuses the full-row query and reads only SaleMode.
            Dim dt As DataTable = GetTransactionDetail(dbUtil, conn, transID, transComID, isFrontTable)
            If dt.Rows.Count = 0 Then
                Return 0
            End If
            ' CInt throws here if SaleMode is null.
            Return CInt(dt.Rows(0)("SaleMode"))
        End Function

        Public Shared Function GetTransactionName(ByVal dbUtil As CDBUtil, ByVal conn As MySqlConnection, ByVal transID As Integer, ByVal transComID As Integer, ByVal isFrontTable As Boolean) As String
            ' Gives "" when the transaction is missing or its name is null.
            Return FirstText(GetTransactionDetail(dbUtil, conn, transID, transComID, isFrontTable), "TransactionName")
        End Function

        Public Shared Function GetNameAndNumberOfCustomer(ByVal dbUtil As CDBUtil, ByVal conn As MySqlConnection, ByVal transID As Integer, ByVal transComID As Integer, ByVal isFrontTable As Boolean) As DataTable
            Return ListData(conn, Nothing, "Select TransactionName, NoCustomer From " & FrontOrClosed("OrderTransaction", isFrontTable) & " Where TransactionID = @p0 AND ComputerID = @p1", transID, transComID)
        End Function

        Public Shared Function GetTableName(ByVal dbUtil As CDBUtil, ByVal conn As MySqlConnection, ByVal tableID As Integer) As String
            ' Gives "" for an unknown table ID or a null name.
            Return FirstText(ListData(conn, Nothing, "Select TableName From TableNo Where TableID = @p0", tableID), "TableName")
        End Function

        ''' <summary>
        ''' The deposit row, with its status also under the name DepositStatusID.
        ''' </summary>
        Public Shared Function GetDepositTransactionDetail(ByVal dbUtil As CDBUtil, ByVal conn As MySqlConnection, ByVal transID As Integer, ByVal transComID As Integer) As DataTable
            ' Deposits have no Front table, so DepositTransaction is always the table read.
            Return ListData(conn, Nothing, "Select *, DepositStatus as DepositStatusID From DepositTransaction Where TransactionID = @p0 AND ComputerID = @p1", transID, transComID)
        End Function

        Public Shared Function ListOtherIncomeDetail(ByVal dbUtil As CDBUtil, ByVal conn As MySqlConnection, ByVal transID As Integer, ByVal transComID As Integer, ByVal isFrontTable As Boolean) As DataTable
            ' isFrontTable picks OrderOtherIncomeFront or OrderOtherIncome, and rows come back in
            ' OtherIncomeID order.
            Return ListData(conn, Nothing, "Select * From " & FrontOrClosed("OrderOtherIncome", isFrontTable) & " Where TransactionID = @p0 AND ComputerID = @p1 Order by OtherIncomeID", transID, transComID)
        End Function

        Public Shared Function ListDepositOtherIncomeDetail(ByVal dbUtil As CDBUtil, ByVal conn As MySqlConnection, ByVal transID As Integer, ByVal transComID As Integer) As DataTable
            Return ListData(conn, Nothing, "Select * From DepositOtherIncome Where TransactionID = @p0 AND ComputerID = @p1 Order by OtherIncomeID", transID, transComID)
        End Function

        ''' <summary>
        ''' True when the transaction was paid with a PTT loyalty card (smart card 13, card type 2).
        ''' </summary>
        Public Shared Function PTT_TransactionHasLoyaltyCard(ByVal dbUtil As CDBUtil, ByVal conn As MySqlConnection, ByVal transID As Integer, ByVal transComID As Integer, ByVal isFrontTable As Boolean) As Boolean
            ' Only whether at least one payment row matches counts, not how many match.
            Return ListData(conn, Nothing, "Select PayDetailID From " & FrontOrClosed("PayDetail", isFrontTable) & " Where TransactionID = @p0 AND ComputerID = @p1 AND SmartCardID = 13 AND CreditCardType = 2", _
                            transID, transComID).Rows.Count > 0
        End Function

        ''' <summary>
        ''' The sale document types that this shop's payments are written to.
        ''' </summary>
        Public Shared Function ProductionProgram_GetDocumentTypeForPayment(ByVal dbUtil As CDBUtil, ByVal conn As MySqlConnection, ByVal shopID As Integer) As DataTable
            ' Distinct makes a document type linked to several payment types appear once. The join
            ' reads only the LangID 1 rows of DocumentType, so other languages add no duplicates.
            Return ListData(conn, Nothing, "Select Distinct ptm.SaleDocumentTypeID From PaymentTypeMaterialDocument ptm INNER JOIN DocumentType dt ON " & _
                            "dt.DocumentTypeID = ptm.SaleDocumentTypeID AND dt.LangID = 1 Where dt.ShopID = @p0 Order by ptm.SaleDocumentTypeID", shopID)
        End Function

    End Class

    ''' <summary>
    ''' Print history, reasons and the links between a voided bill and the bills cloned from it.
    ''' </summary>
    Public Class POSManageTransactionHistory

        Public Shared Function IsTransactionPrintReceiptInHistoryTable(ByVal dbUtil As CDBUtil, ByVal conn As MySqlConnection, ByVal transID As Integer, ByVal transComID As Integer) As Boolean
            ' A row of any print type counts as printed.
            Return ListData(conn, Nothing, "Select PrintType From PrintReceiptHistory Where TransactionID = @p0 AND ComputerID = @p1", transID, transComID).Rows.Count > 0
        End Function

        Public Shared Sub InsertPrintBillHistory(ByVal dbUtil As CDBUtil, ByVal conn As MySqlConnection, ByVal transID As Integer, ByVal transComID As Integer, ByVal staffID As Integer, _
                                                 ByVal printComputerID As Integer, ByVal printDateTime As Date, ByVal printType As Integer, ByVal reason As String)
            ' The print time comes from the caller, unlike InsertErrorDetail, which uses the
            ' server's NOW().
            Execute(conn, Nothing, "Insert INTO PrintReceiptHistory(TransactionID, ComputerID, StaffID, PrintComputerID, PrintDateTime, PrintType, Reason) " & _
                    "VALUES(@p0, @p1, @p2, @p3, @p4, @p5, @p6)", transID, transComID, staffID, printComputerID, printDateTime, printType, reason)
        End Sub

        ''' <summary>
        ''' One row per reason; reasonType tells what the reasons were given for (5 reprint, 22 void).
        ''' </summary>
        Public Shared Sub InsertReasonOrderDetail(ByVal dbUtil As CDBUtil, ByVal conn As MySqlConnection, ByVal transID As Integer, ByVal transComID As Integer, ByVal staffID As Integer, _
                                                  ByVal reasonID() As Integer, ByVal reasonType As Integer, ByVal insertDate As Date)
            ' Runs without a transaction.
            InsertReasonOrderDetail(dbUtil, conn, Nothing, transID, transComID, staffID, reasonID, reasonType, insertDate)
        End Sub

        Public Shared Sub InsertReasonOrderDetail(ByVal dbUtil As CDBUtil, ByVal conn As MySqlConnection, ByVal trans As MySqlTransaction, ByVal transID As Integer, ByVal transComID As Integer, _
                                                  ByVal staffID As Integer, ByVal reasonID() As Integer, ByVal reasonType As Integer, ByVal insertDate As Date)
            ' Each reason ID becomes its own row, so an empty array inserts nothing and a repeated
            ' ID inserts twice. With trans, the rows commit or roll back together; without it, a
            ' failure partway through keeps the rows already written.
            For Each oneReasonID As Integer In reasonID
                Execute(conn, trans, "Insert INTO OrderReasonDetail(TransactionID, ComputerID, StaffID, ReasonID, ReasonType, InsertDate) VALUES(@p0, @p1, @p2, @p3, @p4, @p5)", _
                        transID, transComID, staffID, oneReasonID, reasonType, insertDate)
            Next
        End Sub

        ''' <summary>
        ''' Records the new status of a bill that was cloned from a voided one.
        ''' </summary>
        Public Shared Sub UpdateTransactionStatusFromVoidHistory(ByVal dbUtil As CDBUtil, ByVal conn As MySqlConnection, ByVal trans As MySqlTransaction, ByVal transID As Integer, _
                                                                 ByVal transComID As Integer, ByVal transStatusID As Integer)
            ' The row is found by the cloned bill's own key, not by the voided bill it came from.
            Execute(conn, trans, "Update HistoryOfCreateTransactionFromVoidTransaction Set TransactionStatusID = @p0 Where TransactionID = @p1 AND ComputerID = @p2", _
                    transStatusID, transID, transComID)
        End Sub

        ''' <summary>
        ''' The bills cloned from a voided bill whose status is in transStatusList ("2" or "2, 11").
        ''' </summary>
        Public Shared Function GetCreateTransactionFromVoidTransaction(ByVal dbUtil As CDBUtil, ByVal conn As MySqlConnection, ByVal voidTransID As Integer, _
                                                                       ByVal voidComID As Integer, ByVal transStatusList As String) As DataTable
            ' FIND_IN_SET needs a comma list without spaces, so the spaces are removed first. For
            ' example, "2, 11" becomes "2,11" and is passed as one parameter.
            Return ListData(conn, Nothing, "Select * From HistoryOfCreateTransactionFromVoidTransaction Where FromVoidTransactionID = @p0 AND FromVoidComputerID = @p1 " & _
                            "AND FIND_IN_SET(TransactionStatusID, @p2) > 0", voidTransID, voidComID, Replace(transStatusList, " ", ""))
        End Function

    End Class

    Public Class POSProductSQL
        ''' <summary>
        ''' The product name column for a language, on alias p (Products); a language without its
        ''' own name falls back to the main name.
        ''' </summary>
        Public Shared Function StringForProductNameInSQLStatement(ByVal langID As Integer) As String
            ' For example, langID 2 gives IFNULL(NULLIF(p.ProductName2, ''), p.ProductName), so a
            ' null or empty second name falls back to the main name. Any other langID, including
            ' 1, gives the main name. The leading and trailing spaces let the text be joined
            ' straight into a statement.
            Select Case langID
                Case 2, 3
                    Return " IFNULL(NULLIF(p.ProductName" & langID & ", ''), p.ProductName) "
                Case Else
                    Return " p.ProductName "
            End Select
        End Function
    End Class

    Public Class POSUtilSQL

        Public Shared Function GetServerCurrentDateTime(ByVal dbUtil As CDBUtil, ByVal conn As MySqlConnection) As Date
            ' The time is read from the database server's clock, not the terminal's.
            Return CDate(ListData(conn, Nothing, "Select NOW() as ServerTime").Rows(0)("ServerTime"))
        End Function

        Public Shared Sub InsertErrorDetail(ByVal dbUtil As CDBUtil, ByVal conn As MySqlConnection, ByVal errorMessage As String)
            ' The error time is taken from the server with NOW().
            Execute(conn, Nothing, "Insert INTO ErrorLog(ErrorDateTime, ErrorMessage) VALUES(NOW(), @p0)", errorMessage)
        End Sub

        Public Shared Function GetCurrencyDetail(ByVal dbUtil As CDBUtil, ByVal conn As MySqlConnection, ByVal currencyID As Integer) As DataTable
            ' Gives an empty table when the currency ID does not exist.
            Return ListData(conn, Nothing, "Select * From Currency Where CurrencyID = @p0", currencyID)
        End Function

    End Class

End Namespace
