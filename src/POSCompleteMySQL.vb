' Builds and runs the MySQL statements used to look up and void sales transactions. Reads cover
' payments, order lines and receipt lists; writes set void or reset states on orders, packages,
' vouchers, credit-money rows, deposits, kitchen rows and linked external tables. Every method is
' Shared and takes a CDBUtil and an open MySqlConnection: reads go through List and return
' DataTables, and writes go through sqlExecute. Methods that change order, payment or status data
' also take a MySqlTransaction, so a caller can run several of them as one unit and commit or roll
' back the whole void. The class keeps no state; the only shared temporary object is the
' per-computer VoidTransList table that ReturnVoidTransactionThatCanBeCloned creates and drops.
' Date and time values for writes arrive as strings and are spliced into the SQL without quotes.
Imports POSMySQL.POSControl
Imports pRoMiSeUtil.pRoMiSeUtil
Imports pRoMiSeProgramProperty.pRoMiSeProgramProperty

''' <summary>
''' The class has no fields, so each Shared method works only from its arguments and the database,
''' and calls do not affect one another except through the rows they change.
''' </summary>
Friend Class POSCompleteMySQL

    ''' <summary>
    ''' Returns True when the transaction has at least one eActive link in OrderFullTaxInvoiceLink
    ''' whose invoice in OrderTransactionFullTaxInvoice has the given RefDocType. Pairing link and
    ''' invoice on both the invoice ID and the invoice computer ID stops a link from matching an
    ''' invoice with the same number issued on another computer.
    ''' </summary>
    Public Shared Function IsTransactionHasFullTaxInvoice(ByVal dbUtil As CDBUtil, ByVal objCnn As MySql.Data.MySqlClient.MySqlConnection, ByVal transID As Integer, ByVal transComID As Integer, ByVal refDocType As Integer) As Boolean
        Dim selectSQLStatement As String
        Dim objList As DataTable

        selectSQLStatement = "Select * From " & _
         "OrderFullTaxInvoiceLink " & _
         "Where TransactionID = " & transID _
         & " AND ComputerID = " & transComID _
         & " AND FullTaxStatus = " & ENum2FullTaxInvoiceStatus.eActive

        ' The link rows are limited to this transaction's TransactionID and ComputerID and to the
        ' active status, and refDocType then narrows them to invoices of one document type.
        selectSQLStatement = "Select ol.* From OrderFullTaxInvoiceLink ol, OrderTransactionFullTaxInvoice otf " & _
            "Where ol.TransactionID = " & transID _
         & " AND ol.ComputerID = " & transComID _
         & " AND  ol.FullTaxStatus = " & ENum2FullTaxInvoiceStatus.eActive _
        & " AND ol.FullTaxInvoiceID = otf.FullTaxInvoiceID AND  ol.FullTaxInvoiceComputerID = otf.FullTaxInvoiceComputerID AND otf.RefDocType = " & refDocType

        objList = dbUtil.List(selectSQLStatement, objCnn)

        ' Only the presence of a row matters and the ol.* columns are never read, so two active
        ' links give the same result as one.
        If objList.Rows.Count = 0 Then
            Return False
        Else
            Return True
        End If
    End Function

    ''' <summary>
    ''' Reads TransactionStatusID for one TransactionID and ComputerID pair. When no
    ''' OrderTransaction row matches it returns 0, so callers get 0 both for a missing transaction
    ''' and for a stored status of 0.
    ''' </summary>
    Public Shared Function GetCurrentTransactionStatus(ByVal dbUtil As CDBUtil, ByVal objCnn As MySql.Data.MySqlClient.MySqlConnection, ByVal transID As Integer, ByVal transComID As Integer) As Integer
        Dim selectSQLStatement As String
        Dim objList As DataTable

        selectSQLStatement = "Select TransactionStatusID From " & _
         "OrderTransaction " & _
         "Where TransactionID = " & transID _
         & " AND ComputerID = " & transComID

        objList = dbUtil.List(selectSQLStatement, objCnn)

        If objList.Rows.Count = 0 Then
            Return 0
        Else
            ' Only the first row is read; if the key pair matched several rows, the rest would be
            ' ignored.
            Return CInt(objList.Rows(0)("TransactionStatusID"))
        End If
    End Function

    ''' <summary>
    ''' Returns True when any PayByCreditMoney row belongs to the transaction by TransactionID and
    ''' ComputerID; the PayID values fetched are not examined.
    ''' </summary>
    Public Shared Function CheckTransactionHasPayByCreditMoney(ByVal dbUtil As CDBUtil, ByVal objCnn As MySql.Data.MySqlClient.MySqlConnection, ByVal transID As Integer, ByVal comID As Integer) As Boolean
        Dim selectSQLStatement As String
        Dim objList As DataTable

        selectSQLStatement = "Select PayID From " & _
         "PayByCreditMoney " & _
         "Where TransactionID = " & transID _
         & " AND ComputerID = " & comID

        objList = dbUtil.List(selectSQLStatement, objCnn)

        If objList.Rows.Count = 0 Then
            Return False
        Else
            Return True
        End If
    End Function

    ''' <summary>
    ''' Builds a fragment to append to a PayType select list so that a query works whether or not
    ''' the IsVoidFromEDC column exists. SHOW FIELDS returns one row per column with its name in
    ''' Field, and a missing column is replaced by a constant 0 under the same alias.
    ''' </summary>
    Private Shared Function StringForListPayTypeNewField(ByVal DBUtil As POSMySQL.POSControl.CDBUtil, ByVal objcnn As MySql.Data.MySqlClient.MySqlConnection) As String
        Dim objList As DataTable
        Dim rowData() As DataRow
        Dim result As String = ""
        Dim newSQStatement As String = "Show Fields From PayType "

        objList = DBUtil.List(newSQStatement, objcnn)

        rowData = objList.Select("Field = 'IsVoidFromEDC'")
        If rowData.Length = 0 Then
            ' The fragment starts with a comma, so it must follow at least one other column in the
            ' caller's select list; for example "Select TypeID" plus the fragment gives "Select
            ' TypeID, 0 as IsVoidFromEDC".
            result = result & ", 0 as IsVoidFromEDC "
        Else
            result = result & ", IsVoidFromEDC "
        End If

        Return result
    End Function

    ''' <summary>
    ''' Returns the stored IsVoidFromEDC flag of one pay type as an Integer. The Try around List
    ''' turns any query failure, for example when the column is absent in this database, into an
    ''' empty table, so the caller gets eNotVoidFromEDC instead of an exception. An unknown TypeID
    ''' gives the same result.
    ''' </summary>
    Public Shared Function IsPaymentVoidFromEDC(ByVal dbUtil As CDBUtil, ByVal objCnn As MySql.Data.MySqlClient.MySqlConnection, ByVal payTypeID As Integer) As Integer
        Dim selectSQLStatement As String
        Dim objList As DataTable

        Try
            selectSQLStatement = "Select IsVoidFromEDC From " & _
             "PayType " & _
             "Where TypeID = " & payTypeID

            objList = dbUtil.List(selectSQLStatement, objCnn)
        Catch ex As Exception
            objList = New DataTable
        End Try

        If objList.Rows.Count = 0 Then
            Return VoidEdcPayType.eNotVoidFromEDC
        Else
            ' CInt runs outside the Try, so a NULL flag on an existing row raises here instead of
            ' falling back to eNotVoidFromEDC.
            Return CInt(objList.Rows(0)("IsVoidFromEDC"))
        End If
    End Function

    ''' <summary>
    ''' Lists every PayDetail row of the transaction with its PayType's PayTypeFunction attached.
    ''' Because this is an inner join, a payment whose PayTypeID has no PayType row is left out.
    ''' Rows are grouped by PayTypeFunction, and rows that share a function have no defined order
    ''' among themselves.
    ''' </summary>
    Public Shared Function ListPaymentFromTransaction(ByVal dbUtil As CDBUtil, ByVal objCnn As MySql.Data.MySqlClient.MySqlConnection, ByVal transID As Integer, ByVal transComID As Integer) As DataTable
        Dim selectSQLStatement As String
        Dim objList As DataTable

        selectSQLStatement = "Select pd.*, pt.PayTypeFunction From " & _
         "PayDetail pd, PayType pt " & _
         "Where pd.TransactionID = " & transID _
         & " AND pd.ComputerID = " & transComID _
         & " AND  pd.PayTypeID = pt.TypeID Order by pt.PayTypeFunction "

        objList = dbUtil.List(selectSQLStatement, objCnn)

        Return objList
    End Function


    ''' <summary>
    ''' Sums Amount over the transaction's PayDetail rows with the fixed PayTypeID 1; for example,
    ''' amounts 100 and 50.25 give 150.25.
    ''' </summary>
    Public Shared Function GetTotalCashForThisTransaction(ByVal dbUtil As CDBUtil, ByVal objCnn As MySql.Data.MySqlClient.MySqlConnection, ByVal transID As Integer, ByVal transComID As Integer) As Decimal
        Dim selectSQLStatement As String
        Dim objList As DataTable

        selectSQLStatement = "Select Sum(Amount) as TotalCash From PayDetail " & _
            "Where TransactionID = " & transID _
         & " AND ComputerID = " & transComID _
         & " AND PayTypeID = 1 "

        objList = dbUtil.List(selectSQLStatement, objCnn)

        If objList.Rows.Count = 0 Then
            Return 0
        Else
            ' A SUM without GROUP BY returns one row even when nothing matches, with TotalCash
            ' NULL, so this DBNull check is what turns "no payments" into 0; the Rows.Count test
            ' covers an empty result from List.
            If Not (IsDBNull(objList.Rows(0)("TotalCash"))) Then
                Return CDec(objList.Rows(0)("TotalCash"))
            Else
                Return 0
            End If
        End If
    End Function


    ''' <summary>
    ''' Records in the current session an adjustment amount for a transaction paid in another
    ''' session. It first deletes any eFromPayment row for the same current session and transaction,
    ''' then inserts a fresh one, so calling it twice for the same pair leaves one row with the
    ''' latest adjustAmount instead of two. Both statements run inside objTrans, so the caller's
    ''' commit or rollback covers the pair.
    ''' </summary>
    Public Shared Function InsertAdjustAmountForAccountInSessionForVoidTransaction(ByVal dbUtil As CDBUtil, ByVal objcnn As MySql.Data.MySqlClient.MySqlConnection, ByVal objTrans As MySql.Data.MySqlClient.MySqlTransaction, ByVal transID As Integer, ByVal transComID As Integer, _
                                                                                   ByVal curSessionID As Integer, ByVal curSessionComputerID As Integer, ByVal transSessionID As Integer, ByVal transSessionComputerID As Integer, ByVal adjustAmount As Decimal, ByVal updateDate As String) As Integer
        Dim WSQLCommand As String
        'Delete existing SessionAdjustAmountInAccount for this PaidSession
        WSQLCommand = "Delete From " & _
        "SessionAdjustAmountInAccount " & _
        "Where SessionID = " & curSessionID & " AND SessionComputerID = " & curSessionComputerID & " AND " & _
        " TransactionID = " & transID _
         & " AND ComputerID = " & transComID _
         & " AND  AdjustFromType = " & eAdjustAmountFromType.eFromPayment
        ' The delete is keyed on the current session and the transaction, not on transSessionID,
        ' so an earlier adjustment for the same transaction that came from a different source
        ' session is also replaced.
        dbUtil.sqlExecute(WSQLCommand, objcnn, objTrans)


        ''Insert SessionAdjustAmountInAccount for this PaidSession
        WSQLCommand = "Insert INTO SessionAdjustAmountInAccount(" & _
                  "SessionID, " & _
                  "SessionComputerID, " & _
                  "TransactionID, " & _
                  "ComputerID, " & _
                  " AdjustAmount, " & _
                  "FromSessionID, " & _
                  "FromSessionComputerID, " & _
                  "AdjustFromType, " & _
                  "AdjustDateTime" & _
                  ") VALUES(" & _
                  curSessionID & ", " & _
                  curSessionComputerID & "," & _
                  transID & ", " & _
                  transComID & ", " & _
                  adjustAmount & "," & _
                  transSessionID & ", " & _
                  transSessionComputerID & ", " & _
                  CInt(eAdjustAmountFromType.eFromPayment) & ", " & _
                  updateDate & ")"
        ' updateDate goes into VALUES without quotes, so it must already be a complete SQL date
        ' literal or expression; adjustAmount is written in its default string form.
        dbUtil.sqlExecute(WSQLCommand, objcnn, objTrans)
    End Function

    ''' <summary>
    ''' Fetches a transaction's order lines with status, product, set-type and OtherFoodName
    ''' columns. No status filter is applied, so lines that are already voided are included.
    ''' </summary>
    Public Shared Function GetOrderDetailForVoidTransaction(ByVal dbUtil As CDBUtil, ByVal objCnn As MySql.Data.MySqlClient.MySqlConnection, ByVal transID As Integer, ByVal comID As Integer) As DataTable
        Dim selectSQLStatement As String
        Dim objList As DataTable

        selectSQLStatement = "Select TransactionID, ComputerID, OrderDetailID, ProductSetType, OrderStatusID, ProductID, OtherFoodName From OrderDetail " & _
            "Where TransactionID = " & transID & " AND " & _
            "ComputerID = " & comID
        objList = dbUtil.List(selectSQLStatement, objCnn)

        Return objList
    End Function

    ''' <summary>
    ''' Voids a whole transaction in two steps inside objTrans. First, order lines with
    ''' OrderStatusID 1 or 2 become eVoid with the void staff recorded, while lines in any other
    ''' status keep it. Then the OrderTransaction header gets the caller's transStatusID, the void
    ''' staff, time and reason, and AlreadyExportToHQ set to 0.
    ''' </summary>
    Public Shared Function VoidWholeAlreadyProduceTransaction(ByVal dbUtil As CDBUtil, ByVal objCnn As MySql.Data.MySqlClient.MySqlConnection, ByVal objTrans As MySql.Data.MySqlClient.MySqlTransaction, ByVal transID As Integer, ByVal transComID As Integer, ByVal transStatusID As Integer, ByVal staffID As Integer, ByVal voidDateTime As String, ByVal voidReason As String) As Integer
        Dim WSQLCommand As String
        Dim validRows As Integer

        WSQLCommand = " Update OrderDetail " & _
                      "Set OrderStatusID = " & ENumOrderStatus.eVoid & _
                      ", VoidStaffID = " & staffID & _
                      " Where TransactionID = " & transID & _
                      " AND ComputerID = " & transComID & _
                      " AND OrderStatusID In (1,2) "
        dbUtil.sqlExecute(WSQLCommand, objCnn, objTrans)

        ' voidDateTime is placed unquoted into both UpdateDate and VoidTime, so the caller must
        ' pass a ready SQL date-time literal. voidReason is passed through
        ' ReplaceSuitableStringForSQL and then wrapped in single quotes.
        WSQLCommand = " Update OrderTransaction " & _
                      "Set TransactionStatusID = " & transStatusID & _
                      " , VoidStaffID = " & staffID & _
                      ", UpdateDate = " & voidDateTime & _
                      ", VoidTime = " & voidDateTime & _
                      ",  " & _
                      " VoidReason = '" & ReplaceSuitableStringForSQL(voidReason) & "', " & _
                      "AlreadyExportToHQ = 0 " & _
                      " Where TransactionID = " & transID & _
                      " AND ComputerID = " & transComID
        ' The returned count comes only from the header update, so 0 means no OrderTransaction row
        ' matched, even if order lines were changed.
        validRows = dbUtil.sqlExecute(WSQLCommand, objCnn, objTrans)

        Return validRows
    End Function

    ''' <summary>
    ''' Performs the same two-step void as VoidWholeAlreadyProduceTransaction, differing only in the
    ''' status given to order lines: eNotProduceVoid instead of eVoid. The header update and the
    ''' returned row count work the same way.
    ''' </summary>
    Public Shared Function VoidWholeNotProduceTransaction(ByVal dbUtil As CDBUtil, ByVal objCnn As MySql.Data.MySqlClient.MySqlConnection, ByVal objTrans As MySql.Data.MySqlClient.MySqlTransaction, ByVal transID As Integer, ByVal transComID As Integer, ByVal transStatusID As Integer, ByVal staffID As Integer, ByVal voidDateTime As String, ByVal voidReason As String) As Integer
        Dim WSQLCommand As String
        Dim validRows As Integer

        WSQLCommand = " Update OrderDetail " & _
                      "Set OrderStatusID = " & ENumOrderStatus.eNotProduceVoid & _
                      ", VoidStaffID = " & staffID & _
                      " Where TransactionID = " & transID & _
                      " AND ComputerID = " & transComID & _
                      " AND OrderStatusID In (1,2) "
        dbUtil.sqlExecute(WSQLCommand, objCnn, objTrans)

        WSQLCommand = "Update OrderTransaction " & _
                      "Set TransactionStatusID = " & transStatusID & _
                      " , VoidStaffID = " & staffID & _
                      ", UpdateDate = " & voidDateTime & _
                      ", VoidTime = " & voidDateTime & _
                      ",  " & _
                      " VoidReason = '" & ReplaceSuitableStringForSQL(voidReason) & "', " & _
                      "AlreadyExportToHQ = 0 " & _
                      "Where TransactionID = " & transID & _
                      " AND ComputerID = " & transComID
        validRows = dbUtil.sqlExecute(WSQLCommand, objCnn, objTrans)

        Return validRows
    End Function

    ''' <summary>
    ''' Lists PackageHistory rows linked to the transaction's order lines. It runs through objTrans,
    ''' so inside an open transaction it sees rows changed earlier in that same transaction. After
    ''' ReSetStatusOfProductInPackageHistory has zeroed a row's TransactionID and ComputerID, that
    ''' row no longer appears here, so any listing has to happen first.
    ''' </summary>
    Public Shared Function GetOrderInPackage(ByVal dbUtil As CDBUtil, ByVal objCnn As MySql.Data.MySqlClient.MySqlConnection, ByVal objTrans As MySql.Data.MySqlClient.MySqlTransaction, ByVal transID As Integer, ByVal transComID As Integer) As DataTable
        Dim selectSQLStatement As String
        Dim objList As DataTable

        selectSQLStatement = "Select PackageHistoryID, PackageID, ProductLevelID, TransactionID, ComputerID, OrderDetailID From PackageHistory " & _
        "Where TransactionID = " & transID & _
            " AND ComputerID = " & transComID

        objList = dbUtil.List(selectSQLStatement, objCnn, objTrans)

        Return objList
    End Function

    ''' <summary>
    ''' Detaches one order line from its package usage. In both PackageHistory and
    ''' PackageHistoryTemp, the matching row gets PackageStatus 0 and has its TransactionID,
    ''' ComputerID and OrderDetailID set to 0. All three keys must match, so rows for other lines of
    ''' the same transaction are untouched.
    ''' </summary>
    Public Shared Function ReSetStatusOfProductInPackageHistory(ByVal dbUtil As CDBUtil, ByVal objCnn As MySql.Data.MySqlClient.MySqlConnection, ByVal objTrans As MySql.Data.MySqlClient.MySqlTransaction, ByVal transID As Integer, ByVal comID As Integer, ByVal orderID As Integer) As Integer
        Dim WSQLCommand As String
        Dim validRows As Integer

        WSQLCommand = " Update PackageHistory " & _
                            " Set PackageStatus = 0, " & _
                            "TransactionID = 0, " & _
                            "ComputerID = 0, " & _
                            "OrderDetailID = 0 " & _
                            " Where TransactionID = " & transID & _
                             " AND   ComputerID = " & comID & _
                             " AND OrderDetailID = " & orderID

        dbUtil.sqlExecute(WSQLCommand, objCnn, objTrans)

        ' The temp table is cleared with the same three keys, keeping both tables aligned; a row
        ' that exists in only one of them is still reset there.
        WSQLCommand = " Update PackageHistoryTemp " & _
                            " Set PackageStatus = 0, " & _
                            "TransactionID = 0, " & _
                            "ComputerID = 0, " & _
                            "OrderDetailID = 0 " & _
                            " Where TransactionID = " & transID & _
                             " AND   ComputerID = " & comID & _
                             " AND OrderDetailID = " & orderID

        dbUtil.sqlExecute(WSQLCommand, objCnn, objTrans)

        Return validRows
    End Function

    ''' <summary>
    ''' tableName holds the whole table name, padded with spaces so it stays separated from the
    ''' keywords around it.
    ''' </summary>
    Public Shared Function SetPackageUpdateDate(ByVal dbUtil As CDBUtil, ByVal objCnn As MySql.Data.MySqlClient.MySqlConnection, ByVal objTrans As MySql.Data.MySqlClient.MySqlTransaction, ByVal packageID As Integer, ByVal productLevelID As Integer, ByVal isTempTable As Boolean, ByVal updateDate As String) As Integer
        Dim WSQLCommand As String
        Dim tableName As String
        Dim validRows As Integer

        ' isTempTable selects PackageDetailTemp instead of PackageDetail; the rest of the
        ' statement is the same for both tables.
        If isTempTable Then
            tableName = " PackageDetailTemp "
        Else
            tableName = " PackageDetail "
        End If

        ' Only the UpdateDate of the rows keyed by PackageID and ProductLevelID changes.
        ' updateDate is spliced in unquoted and must already be a SQL date literal.
        WSQLCommand = "Update " & tableName & "Set UpdateDate = " & updateDate & "" & "Where PackageID = " & packageID & _
        " AND ProductLevelID = " & productLevelID
        dbUtil.sqlExecute(WSQLCommand, objCnn, objTrans)

        Return validRows
    End Function

    ''' <summary>
    ''' Marks a transaction's package usage as voided. It reads the PackageID and ProductLevelID
    ''' pairs from the transaction's PackageDetail rows, sets PackageStatus -1 on every
    ''' PackageHistory row with the same pair, and finally stamps UpdateDate on those PackageDetail
    ''' rows.
    ''' </summary>
    Public Shared Function VoidProductPackage(ByVal dbUtil As CDBUtil, ByVal objCnn As MySql.Data.MySqlClient.MySqlConnection, ByVal objTrans As MySql.Data.MySqlClient.MySqlTransaction, ByVal transID As Integer, ByVal comID As Integer, ByVal updateDate As String) As Integer
        Dim WSQLCommand As String
        Dim objList As DataTable
        Dim Loop1 As Integer

        WSQLCommand = "Select PackageID, ProductLevelID From PackageDetail Where TransactionID = " & transID & " AND ComputerID = " & comID
        objList = dbUtil.List(WSQLCommand, objCnn, objTrans)

        For Loop1 = 0 To objList.Rows.Count - 1
            ' The PackageHistory update is keyed only by package and product level, not by
            ' transaction, so every history row of that pair gets -1. For example, PackageDetail
            ' rows (PackageID 7, level 3) and (7, 4) cause two separate updates.
            WSQLCommand = "Update PackageHistory " & _
                        "Set PackageStatus = -1" & _
                        " Where ProductLevelID = " & objList.Rows(Loop1)("ProductLevelID") & " AND " & _
                        " PackageID = " & objList.Rows(Loop1)("PackageID")

            dbUtil.sqlExecute(WSQLCommand, objCnn, objTrans)

        Next

        ' UpdateDate is written only when at least one PackageDetail row was found, so a
        ' transaction without packages leaves both tables untouched.
        If objList.Rows.Count > 0 Then
            WSQLCommand = "Update PackageDetail " & _
                            "Set UpdateDate = " & updateDate & " Where TransactionID = " & transID & " AND ComputerID = " & comID
            dbUtil.sqlExecute(WSQLCommand, objCnn, objTrans)
        End If
    End Function

    ''' <summary>
    ''' Gives back a use for each voucher row a transaction paid with. PayByVoucher rows of the
    ''' transaction are joined to Vouchers on VoucherID, VoucherTypeID and the voucher's own
    ''' computer ID, and each matched row is then updated individually.
    ''' </summary>
    Public Shared Function VoidVoucherAndCouponUseByThisTransaction(ByVal dbUtil As CDBUtil, ByVal objCnn As MySql.Data.MySqlClient.MySqlConnection, ByVal objTrans As MySql.Data.MySqlClient.MySqlTransaction, ByVal transID As Integer, ByVal comID As Integer, ByVal updateDate As String) As Integer
        Dim WSQLCommand As String
        Dim objList As DataTable
        Dim Loop1 As Integer
        Dim usedSetClause As String

        ' Check PayByVoucher
        WSQLCommand = "Select v.VoucherID, v.VoucherTypeID, v.ComputerID, v.Used From " & _
                "Vouchers v, PayByVoucher pv " & _
                "Where pv.TransactionID = " & transID & _
                " AND pv.ComputerID = " & comID & _
                " AND  pv.VoucherID = v.VoucherID AND pv.VoucherTypeID = v.VoucherTypeID AND  " & _
        "pv.VoucherComputerID = v.ComputerID "

        objList = dbUtil.List(WSQLCommand, objCnn, objTrans)

        For Loop1 = 0 To objList.Rows.Count - 1
            ' Used is kept from going below 0: a voucher with Used 3 becomes 2, while one with
            ' Used 0 or a negative value is set to 0 instead of being decremented. The choice is
            ' made from the value read into objList, but "Used - 1" itself is evaluated by the
            ' database at update time.
            If objList.Rows(Loop1)("Used") <= 0 Then
                usedSetClause = "Used = 0 "
            ElseIf objList.Rows(Loop1)("Used") > 0 Then
                usedSetClause = "Used = Used - 1 "
            End If
            ' If the transaction paid with the same voucher twice, the voucher appears twice in
            ' objList, and each row read issues its own update.
            WSQLCommand = "Update Vouchers Set " & usedSetClause & _
            ", UpdateDate = " & updateDate & " " & _
             "Where VoucherID = " & objList.Rows(Loop1)("VoucherID") & _
            " AND VoucherTypeID = " & objList.Rows(Loop1)("VoucherTypeID") & " AND " & _
            " ComputerID = " & objList.Rows(Loop1)("ComputerID")

            dbUtil.sqlExecute(WSQLCommand, objCnn, objTrans)

        Next

    End Function

    ''' <summary>
    ''' Fetches all PayByCreditMoney rows stored under one credit-money transaction, keyed by
    ''' CMTransactionID and CMComputerID rather than by the paying transaction.
    ''' GetPayByCreditMoneyDetail below uses the same keys but adds member and receipt-header
    ''' columns.
    ''' </summary>
    Public Shared Function GetPayByCredtMoneyDetail(ByVal dbUtil As CDBUtil, ByVal objCnn As MySql.Data.MySqlClient.MySqlConnection, ByVal cmTransID As Integer, ByVal cmTransComID As Integer) As DataTable
        Dim WSQLCommand As String
        Dim objList As DataTable

        WSQLCommand = "Select * From PayByCreditMoney  " & _
            "Where CMTransactionID = " & cmTransID & " AND CMComputerID = " & cmTransComID
        objList = dbUtil.List(WSQLCommand, objCnn)

        Return objList
    End Function

    ''' <summary>
    ''' Sets every PayByCreditMoney row of a paying transaction to eVoidBeforeConfirm, with void
    ''' staff, time and reason, keyed by TransactionID and ComputerID. VoidCreditMoneyTransaction
    ''' writes the same columns but keys by the credit-money transaction instead. Returns the number
    ''' of rows the update changed.
    ''' </summary>
    Public Shared Function VoidAllPayByCreditMoneyFromTransaction(ByVal dbUtil As CDBUtil, ByVal objCnn As MySql.Data.MySqlClient.MySqlConnection, ByVal objTrans As MySql.Data.MySqlClient.MySqlTransaction, ByVal transID As Integer, ByVal comID As Integer, ByVal staffID As Integer, ByVal voidDateTime As String, ByVal voidReason As String) As Integer
        Dim WSQLCommand As String
        Dim validRows As Integer

        WSQLCommand = " Update PayByCreditMoney " & _
                      "Set CreditMoneyStatusID = " & ENumCreditMoneyStatus.eVoidBeforeConfirm & _
                      ", VoidStaffID = " & staffID & _
                      ",  UpdateDate = " & voidDateTime & _
                      ", VoidTime = " & voidDateTime & _
                      ",  VoidReason = '" & ReplaceSuitableStringForSQL(voidReason) & "' " & _
                      " Where TransactionID = " & transID & _
                      " AND ComputerID = " & comID
        validRows = dbUtil.sqlExecute(WSQLCommand, objCnn, objTrans)

        Return validRows
    End Function

    ''' <summary>
    ''' Voids the rows of one credit-money transaction, found by CMTransactionID and CMComputerID,
    ''' so every row stored under that key changes together, whatever paying transaction it belongs
    ''' to. It writes the same eVoidBeforeConfirm status as VoidAllPayByCreditMoneyFromTransaction.
    ''' </summary>
    Public Shared Function VoidCreditMoneyTransaction(ByVal dbUtil As CDBUtil, ByVal objCnn As MySql.Data.MySqlClient.MySqlConnection, ByVal objTrans As MySql.Data.MySqlClient.MySqlTransaction, ByVal cmTransID As Integer, ByVal cmComID As Integer, ByVal staffID As Integer, ByVal voidDateTime As String, ByVal voidReason As String) As Integer
        Dim WSQLCommand As String
        Dim validRows As Integer

        WSQLCommand = " Update PayByCreditMoney " & _
                      "Set CreditMoneyStatusID = " & ENumCreditMoneyStatus.eVoidBeforeConfirm & _
                      " , VoidStaffID = " & staffID & _
                      ",  UpdateDate = " & voidDateTime & _
                      ", VoidTime = " & voidDateTime & _
                      ",  VoidReason = '" & ReplaceSuitableStringForSQL(voidReason) & "' " & _
                      " Where CMTransactionID = " & cmTransID & _
                      " AND CMComputerID = " & cmComID
        validRows = dbUtil.sqlExecute(WSQLCommand, objCnn, objTrans)

        Return validRows
    End Function

    ''' <summary>
    ''' Sets Paid to 0 on the transaction's PayDetail rows with the fixed PayTypeID 5, leaving rows
    ''' of other pay types as they are.
    ''' </summary>
    Public Shared Function SetUnPaidInPayDetailForVoidCM(ByVal dbUtil As CDBUtil, ByVal objCnn As MySql.Data.MySqlClient.MySqlConnection, ByVal objTrans As MySql.Data.MySqlClient.MySqlTransaction, ByVal transID As Integer, ByVal comID As Integer) As Integer
        Dim WSQLCommand As String
        Dim validRows As Integer

        WSQLCommand = " Update PayDetail " & _
                       "Set Paid = 0 " & _
                       "  Where TransactionID = " & transID & _
                       " AND ComputerID = " & comID & _
                       " AND PayTypeID = 5 "

        validRows = dbUtil.sqlExecute(WSQLCommand, objCnn, objTrans)

        Return dbUtil.sqlExecute(WSQLCommand, objCnn, objTrans)
    End Function

    ''' <summary>
    ''' After a credit-money payment is voided, this rewrites PreviousCreditMoney on the later
    ''' payments of the same transaction so each one again starts from the balance left by the one
    ''' before it. previousAmount is the starting balance for the first later payment; each
    ''' following row gets that balance minus the PayAmount of every row before it.
    ''' </summary>
    Public Shared Function ReCalculatePreviousCreditMoneyAfterVoid(ByVal dbUtil As CDBUtil, ByVal objCnn As MySql.Data.MySqlClient.MySqlConnection, ByVal objTrans As MySql.Data.MySqlClient.MySqlTransaction, ByVal transID As Integer, ByVal comID As Integer, ByVal payID As Integer, ByVal previousAmount As Decimal, ByVal updateDateTime As String) As Integer
        Dim WSQLCommand As String
        Dim objList As DataTable
        Dim Loop1 As Integer
        Dim WPreviousCreditMoney As Decimal

        WPreviousCreditMoney = previousAmount

        ' Only rows with PayID greater than payID and CreditMoneyStatusID 2 are chained, and
        ' "Order by PayID" fixes the sequence the running balance follows. Rows in other statuses
        ' neither get a new value nor reduce the balance.
        WSQLCommand = "Select CMTransactionID, CMComputerID, PayID, PreviousCreditMoney, PayAmount From PayByCreditMoney Where TransactionID = " & transID _
         & " AND ComputerID = " & comID _
         & " AND  PayID > " & payID _
         & " AND CreditMoneyStatusID = 2" _
         & " Order by PayID "


        objList = dbUtil.List(WSQLCommand, objCnn, objTrans)

        For Loop1 = 0 To objList.Rows.Count - 1
            ' The update is keyed by the row's CMTransactionID and CMComputerID, so every
            ' PayByCreditMoney row that shares that credit-money key receives the same
            ' PreviousCreditMoney.
            WSQLCommand = "Update PayByCreditMoney Set " & _
                                                                      "PreviousCreditMoney = " & WPreviousCreditMoney & ", " & _
                                                                      " UpdateDate = " & updateDateTime & " " & _
                                                                      "Where CMTransactionID = " & objList.Rows(Loop1)("CMTransactionID") & _
                                                                      " AND " & _
                                                                      " CMComputerID = " & objList.Rows(Loop1)("CMComputerID")
            dbUtil.sqlExecute(WSQLCommand, objCnn, objTrans)

            ' Example: previousAmount 1000 and later rows with PayAmount 200 then 300 give
            ' PreviousCreditMoney 1000 on the first row and 800 on the second; the running value
            ' ends at 500 and is not stored.
            WPreviousCreditMoney = WPreviousCreditMoney - objList.Rows(Loop1)("PayAmount")

        Next
    End Function

    ''' <summary>
    ''' Lists one shop's credit-money receipts with PayDate between startDate and endDate inclusive,
    ''' together with the paying transaction's totals and the paid staff's name. Only rows with
    ''' CreditMoneyStatusID 2 and a non-zero receipt year and month are returned, sorted by receipt
    ''' year, month and number. Each optional filter is a text fragment appended to the WHERE
    ''' clause, so it is either blank or begins with AND.
    ''' </summary>
    Public Shared Function SearchListOfCreditMoneyBillByDate(ByVal dbUtil As CDBUtil, ByVal objCnn As MySql.Data.MySqlClient.MySqlConnection, ByVal startDate As Date, ByVal endDate As Date, ByVal curShopID As Integer, ByVal fSystemType As Integer, _
                                                  ByVal timeCondition As Integer, ByVal computerCondition As Integer, ByVal currentSessionID As Integer, ByVal searchFromComID As Integer) As DataTable
        Dim selectSQLStatement As String
        Dim objList As DataTable
        Dim timeSearchFromCondition, computerSearchFromCondition, fSystemCondition As String

        ' timeCondition 2 limits results to one session closed on searchFromComID. Values 0, 1 and
        ' any other value add no time filter, so the date range alone applies.
        Select Case timeCondition
            Case 0
                timeSearchFromCondition = " "
            Case 1
                timeSearchFromCondition = " "
            Case 2
                timeSearchFromCondition = " AND pc.SessionID = " & currentSessionID & " AND pc.CloseComputerID = " & searchFromComID & " "
            Case Else
                timeSearchFromCondition = ""
        End Select

        ' computerCondition 1 limits results to receipts closed on searchFromComID. Combined with
        ' timeCondition 2, the same CloseComputerID test appears twice and narrows nothing
        ' further.
        Select Case computerCondition
            Case 0
                computerSearchFromCondition = " "
            Case 1
                computerSearchFromCondition = " AND pc.CloseComputerID = " & searchFromComID & " "
            Case Else
                computerSearchFromCondition = ""
        End Select

        ' fSystemType decides which DocumentType row supplies the header. eFrontBackSystemType
        ' takes the row with ComputerID 0, and eFrontStandAlone takes the row whose ComputerID is
        ' the closing computer. Other values leave that join unrestricted, so one receipt can
        ' appear once per matching DocumentType row.
        If fSystemType = eFrontSystemType.eFrontBackSystemType Then
            fSystemCondition = " AND dt.ComputerID = 0 "
        ElseIf fSystemType = eFrontSystemType.eFrontStandAlone Then
            fSystemCondition = " AND dt.ComputerID = pc.CloseComputerID "
        Else
            fSystemCondition = ""
        End If

        ' Staffs is a left outer join, so a receipt whose PaidStaffID has no staff row still
        ' appears, with NULL staff columns. The date bounds are formatted by FormatDateForMySQL
        ' and compared with PayDate, and InsertDate is returned as PaidTime.
        selectSQLStatement = "Select DocumentTypeHeader, pc.CMTransactionID, pc.CMComputerID, ot.ShopID, ot.TransactionName, ot.QueueName, pc.InsertDate as PaidTime, " & _
            " pc.ReceiptYear, pc.ReceiptMonth, pc.ReceiptID, pc.PaidStaffID, s.StaffCode, s.StaffFirstName, s.StaffLastName, " & _
            " pc.CreditMoneyStatusID as TransactionStatusID, ot.SaleMode, pc.PayDate as SaleDate, ot.NoCustomer, ot.NoCustomerWhenOpen, ot.NoPrintBillDetail, " & _
            " ot.BillDetailReferenceNo, ot.ReferenceNo, ot.ReceiptProductRetailPrice, ot.OtherIncome, ot.OtherIncomeVAT, " & _
            " ot.ServiceCharge, ot.ServiceChargeVAT, ot.ReceiptSalePrice, ot.ReceiptPayPrice, ot.ReceiptDiscount, ot.ReceiptTotalAmount " & _
            "From PayByCreditMoney pc INNER JOIN OrderTransaction ot ON  " & _
            "pc.TransactionID = ot.TransactionID AND pc.ComputerID = ot.ComputerID  " & _
            "INNER JOIN DocumentType dt ON pc.DocType = dt.DocumentTypeID AND dt.LangID = 1  " & _
            "LEFT OUTER JOIN Staffs s ON pc.PaidStaffID = s.StaffID " & _
            "Where pc.ReceiptYear <> 0 AND pc.ReceiptMonth <> 0 AND dt.ShopID = 0 AND ot.ShopID = " & curShopID & _
                " AND CreditMoneyStatusID = 2" & _
                " AND   pc.PayDate >= " & FormatDateForMySQL(startDate) & " AND  pc.PayDate <= " & FormatDateForMySQL(endDate) & _
            fSystemCondition & timeSearchFromCondition & computerSearchFromCondition & " Order by pc.ReceiptYear, pc.ReceiptMonth, pc.ReceiptID "

        objList = dbUtil.List(selectSQLStatement, objCnn)

        Return objList
    End Function

    ''' <summary>
    ''' Looks up credit-money receipts by receipt-number parts instead of by date. It uses the same
    ''' columns, joins, and session, computer and system filters as
    ''' SearchListOfCreditMoneyBillByDate, and also requires the paying transaction's
    ''' TransactionStatusID to be 2.
    ''' </summary>
    Public Shared Function SearchListOfCreditMoneyByBillNumber(ByVal dbUtil As CDBUtil, ByVal objCnn As MySql.Data.MySqlClient.MySqlConnection, ByVal intYear As Integer, ByVal intMonth As Integer, ByVal intReceiptNo As Integer, ByVal curShopID As Integer, ByVal fSystemType As Integer, _
                                                  ByVal timeCondition As Integer, ByVal computerCondition As Integer, ByVal currentSessionID As Integer, ByVal searchFromComID As Integer) As DataTable
        Dim selectSQLStatement As String
        Dim objList As DataTable
        Dim timeSearchFromCondition, computerSearchFromCondition, fSystemCondition As String

        Select Case timeCondition
            Case 0
                timeSearchFromCondition = " "
            Case 1
                timeSearchFromCondition = " "
            Case 2
                timeSearchFromCondition = " AND pc.SessionID = " & currentSessionID & " AND pc.CloseComputerID = " & searchFromComID & " "
            Case Else
                timeSearchFromCondition = ""
        End Select

        Select Case computerCondition
            Case 0
                computerSearchFromCondition = " "
            Case 1
                computerSearchFromCondition = " AND pc.CloseComputerID = " & searchFromComID & " "
            Case Else
                computerSearchFromCondition = ""
        End Select

        If fSystemType = eFrontSystemType.eFrontBackSystemType Then
            fSystemCondition = " AND dt.ComputerID = 0 "
        ElseIf fSystemType = eFrontSystemType.eFrontStandAlone Then
            fSystemCondition = " AND dt.ComputerID = pc.CloseComputerID "
        Else
            fSystemCondition = ""
        End If

        selectSQLStatement = "Select DocumentTypeHeader, pc.CMTransactionID, pc.CMComputerID, ot.ShopID, ot.TransactionName, ot.QueueName, pc.InsertDate as PaidTime, " & _
            " pc.ReceiptYear, pc.ReceiptMonth, pc.ReceiptID, pc.PaidStaffID, s.StaffCode, s.StaffFirstName, s.StaffLastName, " & _
            " pc.CreditMoneyStatusID as TransactionStatusID, ot.SaleMode, pc.PayDate as SaleDate, ot.NoCustomer, ot.NoCustomerWhenOpen, ot.NoPrintBillDetail, " & _
            " ot.BillDetailReferenceNo, ot.ReferenceNo, ot.ReceiptProductRetailPrice, ot.OtherIncome, ot.OtherIncomeVAT, " & _
            " ot.ServiceCharge, ot.ServiceChargeVAT, ot.ReceiptSalePrice, ot.ReceiptPayPrice, ot.ReceiptDiscount, ot.ReceiptTotalAmount " & _
            "From PayByCreditMoney pc INNER JOIN OrderTransaction ot ON  " & _
            "pc.TransactionID = ot.TransactionID AND pc.ComputerID = ot.ComputerID  " & _
            "INNER JOIN DocumentType dt ON pc.DocType = dt.DocumentTypeID AND dt.LangID = 1  " & _
            "LEFT OUTER JOIN Staffs s ON pc.PaidStaffID = s.StaffID " & _
            "Where ot.ShopID = " & curShopID & " AND dt.ShopID = 0 AND   ot.TransactionStatusID IN (2" _
                 & ") AND CreditMoneyStatusID = 2 AND pc.ReceiptYear <> 0 AND   " _
                  & "pc.ReceiptMonth <> 0 " _
            & fSystemCondition & timeSearchFromCondition & computerSearchFromCondition

        ' Year, month and receipt number are each applied only when above 0, so 0 acts as a
        ' wildcard; for example, year 0, month 5 and receipt 12 match receipt 12 of month 5 in any
        ' year.
        If intYear > 0 Then
            selectSQLStatement = selectSQLStatement & " AND pc.ReceiptYear = " & intYear
        End If

        If intMonth > 0 Then
            selectSQLStatement = selectSQLStatement & " AND pc.ReceiptMonth = " & intMonth
        End If

        If intReceiptNo > 0 Then
            selectSQLStatement = selectSQLStatement & " AND pc.ReceiptID = " & intReceiptNo
        End If

        selectSQLStatement = selectSQLStatement & " Order by pc.ReceiptYear, pc.ReceiptMonth, pc.ReceiptID "

        objList = dbUtil.List(selectSQLStatement, objCnn)

        Return objList
    End Function


    ''' <summary>
    ''' Lists one shop's paid bills with SaleDate between startDate and endDate inclusive, with
    ''' document header, paid staff and table name. transStatus and receiptDocType are
    ''' comma-separated value lists placed inside IN (...), so each must hold at least one value.
    ''' Results are ordered by header, then by receipt year, month and number.
    ''' </summary>
    Public Shared Function SearchListOfPaidBillByDate(ByVal dbUtil As CDBUtil, ByVal objCnn As MySql.Data.MySqlClient.MySqlConnection, ByVal startDate As Date, ByVal endDate As Date, ByVal curShopID As Integer, ByVal fSystemType As Integer, ByVal isReceiptByComputerID As Boolean, ByVal receiptDocType As String, ByVal transStatus As String, _
                                                  ByVal timeCondition As Integer, ByVal computerCondition As Integer, ByVal currentSessionID As Integer, ByVal searchFromComID As Integer) As DataTable
        Dim selectSQLStatement As String
        Dim objList As DataTable
        Dim timeSearchFromCondition, computerSearchFromCondition, fSystemCondition As String

        Select Case timeCondition
            Case 0
                timeSearchFromCondition = " "
            Case 1
                timeSearchFromCondition = " "
            Case 2
                ' Here the session and closing-computer tests use OrderTransaction columns,
                ' because the bill row itself carries SessionID and CloseComputerID.
                timeSearchFromCondition = " AND ot.SessionID = " & currentSessionID & " AND ot.CloseComputerID = " & searchFromComID & " "
            Case Else
                timeSearchFromCondition = ""
        End Select

        Select Case computerCondition
            Case 0
                computerSearchFromCondition = " "
            Case 1
                computerSearchFromCondition = " AND ot.CloseComputerID = " & searchFromComID & " "
            Case Else
                computerSearchFromCondition = ""
        End Select


        ' isReceiptByComputerID decides how DocumentType rows are matched. When true, fSystemType
        ' selects the row through its ComputerID and dt.ShopID is not tested. When false, the row
        ' must belong to the bill's own shop and fSystemType is not used.
        If isReceiptByComputerID Then
            If fSystemType = eFrontSystemType.eFrontBackSystemType Then
                fSystemCondition = " AND dt.ComputerID = 0 "
            ElseIf fSystemType = eFrontSystemType.eFrontStandAlone Then
                fSystemCondition = " AND dt.ComputerID = ot.CloseComputerID "
            Else
                fSystemCondition = ""
            End If

            ' TableNo is joined only for a non-zero TableID and as an outer join, so bills without
            ' a table still appear with TableName NULL. ot.* adds every OrderTransaction column
            ' after the five named ones.
            selectSQLStatement = "Select dt.DocumentTypeHeader, s.StaffCode, s.StaffFirstName, s.StaffLastName, t.TableName, ot.* From OrderTransaction ot INNER JOIN DocumentType dt ON " & _
            " ot.DocType = dt.DocumentTypeID AND dt.LangID = 1 LEFT OUTER JOIN Staffs s ON s.StaffID = ot.PaidStaffID LEFT OUTER JOIN TableNo t ON ot.TableID = t.TableID AND ot.TableID <> 0 Where ot.TransactionStatusID IN (" & transStatus _
            & ") AND   ot.DocType IN (" & receiptDocType & ") AND ot.ReceiptYear <> 0 AND ot.ReceiptMonth <> 0 AND ot.ReceiptID <> 0 AND   ot.ShopID = " _
             & curShopID & " AND SaleDate >= " & FormatDateForMySQL(startDate) & "" _
             & " AND   SaleDate <= " & FormatDateForMySQL(endDate) & fSystemCondition & timeSearchFromCondition & computerSearchFromCondition _
             & " Order by DocumentTypeHeader, ReceiptYear, ReceiptMonth, ReceiptID "
        Else
            selectSQLStatement = "Select dt.DocumentTypeHeader, s.StaffCode, s.StaffFirstName, s.StaffLastName, t.TableName, ot.* From OrderTransaction ot INNER JOIN DocumentType dt ON " & _
            " ot.DocType = dt.DocumentTypeID AND dt.LangID = 1 LEFT OUTER JOIN Staffs s ON s.StaffID = ot.PaidStaffID LEFT OUTER JOIN TableNo t ON ot.TableID = t.TableID AND ot.TableID <> 0 Where ot.TransactionStatusID IN (" & transStatus _
            & ") AND  ot.DocType IN (" & receiptDocType & ") AND ot.ReceiptYear <> 0 AND ot.ReceiptMonth <> 0 AND ot.ReceiptID <> 0 AND  ot.ShopID = " _
              & curShopID & " AND ot.ShopID = dt.ShopID AND  SaleDate >= " & FormatDateForMySQL(startDate) & "" _
             & " AND SaleDate <= " & FormatDateForMySQL(endDate) & " " & timeSearchFromCondition & computerSearchFromCondition _
             & " Order by DocumentTypeHeader, ReceiptYear, ReceiptMonth, ReceiptID "
        End If

        objList = dbUtil.List(selectSQLStatement, objCnn)

        Return objList
    End Function

    ''' <summary>
    ''' Finds paid bills by any combination of receipt year, month, number, document header and sale
    ''' date, on top of the shop, document-type, status and session filters. Unlike
    ''' SearchListOfPaidBillByDate, the base statement does not exclude ReceiptID 0, and the date
    ''' filter is optional.
    ''' </summary>
    Public Shared Function SearchListOfPaidBillByBillNumber(ByVal dbUtil As CDBUtil, ByVal objCnn As MySql.Data.MySqlClient.MySqlConnection, ByVal intYear As Integer, ByVal intMonth As Integer, ByVal intReceiptNo As Integer, ByVal receiptHeader As String, ByVal curShopID As Integer, ByVal startDate As Date, ByVal endDate As Date, ByVal fSystemType As Integer, ByVal isReceiptByComputerID As Boolean, ByVal receiptDocType As String, ByVal transStatus As String, _
                                                  ByVal timeCondition As Integer, ByVal computerCondition As Integer, ByVal currentSessionID As Integer, ByVal searchFromComID As Integer) As DataTable
        Dim selectSQLStatement As String
        Dim objList As DataTable
        Dim timeSearchFromCondition, computerSearchFromCondition, fSystemCondition As String

        Select Case timeCondition
            Case 0
                timeSearchFromCondition = " "
            Case 1
                timeSearchFromCondition = " "
            Case 2
                timeSearchFromCondition = " AND ot.SessionID = " & currentSessionID & " AND ot.CloseComputerID = " & searchFromComID & " "
            Case Else
                timeSearchFromCondition = ""
        End Select

        Select Case computerCondition
            Case 0
                computerSearchFromCondition = " "
            Case 1
                computerSearchFromCondition = " AND ot.CloseComputerID = " & searchFromComID & " "
            Case Else
                computerSearchFromCondition = ""
        End Select

        ' When isReceiptByComputerID is true, DocumentType rows come from ShopID 0 and fSystemType
        ' picks their ComputerID. When false, the rows must belong to the bill's shop and have
        ' ComputerID 0.
        If isReceiptByComputerID Then
            If fSystemType = eFrontSystemType.eFrontBackSystemType Then
                fSystemCondition = " AND dt.ComputerID = 0 "
            ElseIf fSystemType = eFrontSystemType.eFrontStandAlone Then
                fSystemCondition = " AND dt.ComputerID = ot.CloseComputerID "
            Else
                fSystemCondition = ""
            End If

            selectSQLStatement = "Select dt.DocumentTypeHeader, s.StaffCode, s.StaffFirstName, s.StaffLastName, t.TableName, ot.* From OrderTransaction ot INNER JOIN DocumentType dt ON " & _
            " ot.DocType = dt.DocumentTypeID AND dt.LangID = 1 LEFT OUTER JOIN Staffs s ON s.StaffID = ot.PaidStaffID LEFT OUTER JOIN TableNo t ON ot.TableID = t.TableID AND ot.TableID <> 0 Where ot.ShopID = " & curShopID & " AND   dt.ShopID = 0 AND ot.DocType IN (" & receiptDocType & ") AND ot.TransactionStatusID IN (" & transStatus & ") AND   ot.ReceiptYear <> 0 AND ot.ReceiptMonth <> 0 " _
                 & fSystemCondition & timeSearchFromCondition & computerSearchFromCondition
        Else
            selectSQLStatement = "Select dt.DocumentTypeHeader, s.StaffCode, s.StaffFirstName, s.StaffLastName, t.TableName, ot.* From OrderTransaction ot INNER JOIN DocumentType dt ON " & _
            " ot.DocType = dt.DocumentTypeID AND dt.LangID = 1 LEFT OUTER JOIN Staffs s ON s.StaffID = ot.PaidStaffID LEFT OUTER JOIN TableNo t ON ot.TableID = t.TableID AND ot.TableID <> 0 Where ot.ShopID = " & curShopID & " AND   dt.ShopID = ot.ShopID AND ot.DocType IN (" & receiptDocType & ") AND dt.ComputerID = 0 AND   ot.TransactionStatusID IN (" & transStatus & ") AND   ot.ReceiptYear <> 0 AND ot.ReceiptMonth <> 0 " _
                & timeSearchFromCondition & computerSearchFromCondition
        End If

        If intYear > 0 Then
            selectSQLStatement = selectSQLStatement & " AND ot.ReceiptYear = " & intYear
        End If

        If intMonth > 0 Then
            selectSQLStatement = selectSQLStatement & " AND ot.ReceiptMonth = " & intMonth
        End If

        If intReceiptNo > 0 Then
            selectSQLStatement = selectSQLStatement & " AND ot.ReceiptID = " & intReceiptNo
        End If


        ' An empty receiptHeader adds no header filter. Otherwise the header text goes through
        ' ReplaceSuitableStringForSQL and is compared for exact equality.
        If receiptHeader <> "" Then
            selectSQLStatement = selectSQLStatement & " AND dt.DocumentTypeHeader = '" & ReplaceSuitableStringForSQL(receiptHeader) & "' "
        End If

        ' The default Date value (midnight of the minimum date) marks a date as not given. A start
        ' date alone selects one SaleDate, and both dates give an inclusive range. Without a start
        ' date, endDate is ignored and no date filter is added.
        If startDate <> #12:00:00 AM# And endDate = #12:00:00 AM# Then
            selectSQLStatement = selectSQLStatement & " AND ot.SaleDate = " & FormatDateForMySQL(startDate) & " "
        ElseIf startDate <> #12:00:00 AM# And endDate <> #12:00:00 AM# Then
            selectSQLStatement = selectSQLStatement & " AND ot.SaleDate >= " & FormatDateForMySQL(startDate) & _
                        " AND ot.SaleDate <= " & FormatDateForMySQL(endDate) & " "
        End If

        selectSQLStatement = selectSQLStatement & " Order by DocumentTypeHeader, ReceiptYear, ReceiptMonth, ReceiptID "

        objList = dbUtil.List(selectSQLStatement, objCnn)

        Return objList
    End Function

    ''' <summary>
    ''' Finds paid bills whose ReferenceNo equals billReferenceNo, using the same document-type,
    ''' status, session, computer and optional date handling as the bill-number search; here
    ''' ReceiptID must also be non-zero.
    ''' </summary>
    Public Shared Function SearchListOfPaidBillByBillReferenceNo(ByVal dbUtil As CDBUtil, ByVal objCnn As MySql.Data.MySqlClient.MySqlConnection, ByVal billReferenceNo As String, ByVal startDate As Date, ByVal endDate As Date, ByVal curShopID As Integer, ByVal fSystemType As Integer, ByVal isReceiptByComputerID As Boolean, ByVal receiptDocType As String, ByVal transStatus As String,
                                                  ByVal timeCondition As Integer, ByVal computerCondition As Integer, ByVal currentSessionID As Integer, ByVal searchFromComID As Integer) As DataTable
        Dim selectSQLStatement As String
        Dim objList As DataTable
        Dim timeSearchFromCondition, computerSearchFromCondition, fSystemCondition As String

        Select Case timeCondition
            Case 0
                timeSearchFromCondition = " "
            Case 1
                timeSearchFromCondition = " "
            Case 2
                timeSearchFromCondition = " AND ot.SessionID = " & currentSessionID & " AND ot.CloseComputerID = " & searchFromComID & " "
            Case Else
                timeSearchFromCondition = ""
        End Select

        Select Case computerCondition
            Case 0
                computerSearchFromCondition = " "
            Case 1
                computerSearchFromCondition = " AND ot.CloseComputerID = " & searchFromComID & " "
            Case Else
                computerSearchFromCondition = ""
        End Select

        If isReceiptByComputerID Then
            If fSystemType = eFrontSystemType.eFrontBackSystemType Then
                fSystemCondition = " AND dt.ComputerID = 0 "
            ElseIf fSystemType = eFrontSystemType.eFrontStandAlone Then
                fSystemCondition = " AND dt.ComputerID = ot.CloseComputerID "
            Else
                fSystemCondition = ""
            End If

            selectSQLStatement = "Select dt.DocumentTypeHeader, s.StaffCode, s.StaffFirstName, s.StaffLastName, t.TableName, ot.* From OrderTransaction ot INNER JOIN DocumentType dt ON " & _
            " ot.DocType = dt.DocumentTypeID AND dt.LangID = 1 LEFT OUTER JOIN Staffs s ON s.StaffID = ot.PaidStaffID LEFT OUTER JOIN TableNo t ON ot.TableID = t.TableID AND ot.TableID <> 0 Where ot.ShopID = " & curShopID & " AND   dt.ShopID = 0 AND ot.DocType IN (" & receiptDocType & ") AND ot.TransactionStatusID IN (" & transStatus & ") AND   ot.ReceiptYear <> 0 AND ot.ReceiptMonth <> 0 AND ot.ReceiptID <> 0 " _
                 & fSystemCondition & timeSearchFromCondition & computerSearchFromCondition
        Else
            selectSQLStatement = "Select dt.DocumentTypeHeader, s.StaffCode, s.StaffFirstName, s.StaffLastName, t.TableName, ot.* From OrderTransaction ot INNER JOIN DocumentType dt ON " & _
            " ot.DocType = dt.DocumentTypeID AND dt.LangID = 1 LEFT OUTER JOIN Staffs s ON s.StaffID = ot.PaidStaffID LEFT OUTER JOIN TableNo t ON ot.TableID = t.TableID AND ot.TableID <> 0 Where ot.ShopID = " & curShopID & " AND   dt.ShopID = ot.ShopID AND ot.DocType IN (" & receiptDocType & ") AND dt.ComputerID = 0 AND   ot.TransactionStatusID IN (" & transStatus & ") AND   ot.ReceiptYear <> 0 AND ot.ReceiptMonth <> 0 AND ot.ReceiptID <> 0 " _
                & timeSearchFromCondition & computerSearchFromCondition
        End If

        ' The reference filter is always added and compares for exact equality, so a partial
        ' reference number does not match.
        selectSQLStatement = selectSQLStatement & " AND ot.ReferenceNo = '" & ReplaceSuitableStringForSQL(billReferenceNo) & "' "

        If startDate <> #12:00:00 AM# And endDate = #12:00:00 AM# Then
            selectSQLStatement = selectSQLStatement & " AND ot.SaleDate = " & FormatDateForMySQL(startDate) & " "
        ElseIf startDate <> #12:00:00 AM# And endDate <> #12:00:00 AM# Then
            selectSQLStatement = selectSQLStatement & " AND ot.SaleDate >= " & FormatDateForMySQL(startDate) & _
                        " AND ot.SaleDate <= " & FormatDateForMySQL(endDate) & " "
        End If

        selectSQLStatement = selectSQLStatement & " Order by DocumentTypeHeader, ReceiptYear, ReceiptMonth, ReceiptID "

        objList = dbUtil.List(selectSQLStatement, objCnn)

        Return objList
    End Function

    ''' <summary>
    ''' Lists the paid bills that have delivery details for one customer, newest PaidTime first. The
    ''' delivery table drives the inner join, so a bill appears once for each matching
    ''' OrderTransactionDeliveryDetail row.
    ''' </summary>
    Public Shared Function SearchListOfDeliveryBillByCustomerID(ByVal dbUtil As CDBUtil, ByVal objCnn As MySql.Data.MySqlClient.MySqlConnection, ByVal curShopID As Integer, ByVal fSystemType As Integer, ByVal transStatus As String, ByVal searchSaleMode As String, ByVal customerID As Integer, ByVal limitRow As Integer) As DataTable
        Dim selectSQLStatement As String
        Dim objList As DataTable
        Dim fSystemCondition As String

        If fSystemType = eFrontSystemType.eFrontBackSystemType Then
            fSystemCondition = " AND dt.ComputerID = 0 "
        ElseIf fSystemType = eFrontSystemType.eFrontStandAlone Then
            fSystemCondition = " AND dt.ComputerID = ot.CloseComputerID "
        Else
            fSystemCondition = ""
        End If

        ' searchSaleMode is an optional comma-separated list of sale modes, and a blank or
        ' all-space value adds no filter. It is appended to fSystemCondition so both fragments
        ' reach the WHERE clause together.
        If Trim(searchSaleMode) <> "" Then
            fSystemCondition = fSystemCondition & " AND ot.SaleMode IN (" & searchSaleMode & ") "
        End If

        selectSQLStatement = "Select dt.DocumentTypeHeader, s.StaffCode, s.StaffFirstName, s.StaffLastName, t.TableName, ot.* From OrderTransactionDeliveryDetail odl " & _
            "INNER JOIN OrderTransaction ot ON  " & _
            "odl.TransactionID = ot.TransactionID AND odl.ComputerID = ot.ComputerID " & _
            "INNER JOIN DocumentType dt ON  " & _
        "ot.DocType = dt.DocumentTypeID AND dt.LangID = 1 " & _
            "LEFT OUTER JOIN Staffs s ON s.StaffID = ot.PaidStaffID " & _
            "LEFT OUTER JOIN TableNo t ON ot.TableID = t.TableID AND ot.TableID <> 0 " & _
            "Where ot.TransactionStatusID IN (" & transStatus & ")" & " AND   ot.ReceiptYear <> 0 AND ot.ReceiptMonth <> 0 AND ot.ReceiptID <> 0 AND   ot.ShopID = " & curShopID & " AND odl.DeliveryCustomerID = " & customerID & fSystemCondition & " Order by PaidTime DESC, ReceiptYear, ReceiptMonth, ReceiptID "

        ' limitRow 0 means no limit. Any other value n adds "LIMIT 0, n", keeping the n bills with
        ' the newest PaidTime.
        If limitRow <> 0 Then
            selectSQLStatement = selectSQLStatement & " Limit 0, " & limitRow & " "
        End If

        objList = dbUtil.List(selectSQLStatement, objCnn)

        Return objList
    End Function

    ''' <summary>
    ''' Returns a transaction's payment lines with every PayType column and the credit card type
    ''' name. isFrontTable reads PayDetailFront instead of PayDetail, and the rest of the query is
    ''' identical. The card-type join is outer, so payments without a card type keep their row with
    ''' CreditcardTypeName NULL; lines come in PayDetailID order.
    ''' </summary>
    Public Shared Function TransactionPayment(ByVal dbUtil As CDBUtil, ByVal objCnn As MySql.Data.MySqlClient.MySqlConnection, ByVal transID As Integer, ByVal transComID As Integer, ByVal isFrontTable As Boolean) As DataTable
        Dim selectSQLStatement As String
        Dim objList As DataTable
        Dim paymentTable As String

        If isFrontTable Then
            paymentTable = "PayDetailFront"
        Else
            paymentTable = "PayDetail"
        End If

        selectSQLStatement = "Select pd.*, pt.*, cc.CreditCardType as CreditcardTypeName From " & paymentTable & " pd INNER JOIN PayType pt ON " & _
         "pd.PayTypeID = pt.TypeID  " & _
         "LEFT OUTER JOIN CreditCardType cc ON cc.CCTypeID = pd.CreditCardType " & _
         "Where pd.TransactionID = " & transID & _
         " AND pd.ComputerID = " & transComID _
         & " Order by pd.PayDetailID "


        objList = dbUtil.List(selectSQLStatement, objCnn)

        Return objList
    End Function

    ''' <summary>
    ''' Returns a pay type's DisplayName, or an empty string when the TypeID has no row or its
    ''' DisplayName is NULL, so callers need no DBNull check.
    ''' </summary>
    Public Shared Function GetPaymentDisplayName(ByVal dbUtil As CDBUtil, ByVal objCnn As MySql.Data.MySqlClient.MySqlConnection, ByVal payTypeID As Integer) As String
        Dim selectSQLStatement As String
        Dim objList As DataTable

        selectSQLStatement = "Select DisplayName From PayType Where TypeID = " & payTypeID

        objList = dbUtil.List(selectSQLStatement, objCnn)

        If objList.Rows.Count = 0 Then
            Return ""
        Else
            If Not (IsDBNull(objList.Rows(0)("DisplayName"))) Then
                Return objList.Rows(0)("DisplayName")
            Else
                Return ""
            End If
        End If
    End Function

    ' This module will return all Void transaction that can be cloned.
    Public Shared Function ReturnVoidTransactionThatCanBeCloned(ByVal dbUtil As CDBUtil, ByVal objCnn As MySql.Data.MySqlClient.MySqlConnection, ByVal posComID As Integer, ByRef dtListOfVoidTransaction As DataTable) As Integer
        ' Filters dtListOfVoidTransaction in place, removing void transactions from which a new
        ' transaction was created that is still blocking. The candidate keys are copied into a
        ' work table named VoidTransList followed by posComID, so each computer uses its own
        ' table. That table is joined with HistoryOfCreateTransactionFromVoidTransaction, matching
        ' rows are deleted from the DataTable, and the work table is dropped. The DataTable must
        ' have TransactionID and ComputerID columns.
        Dim Loop1, Loop2 As Integer
        Dim objList As DataTable
        Dim newSQLStatement, WVoidStatusID, mySQLString As String
        Dim flagtoExecute As Boolean
        Dim rowVoidTrans() As DataRow
        Dim mySQLBuilder As Text.StringBuilder

        ' An empty list returns immediately, before the work table is created, so no statement
        ' reaches the database.
        If dtListOfVoidTransaction.Rows.Count = 0 Then Return 0

        '########################
        'Create temporary table to execute
        '###########################
        newSQLStatement = "Drop Table If Exists VoidTransList" & posComID & ";"
        ' Dropping first removes anything left from an earlier call that did not reach its final
        ' drop, so the new table starts empty.
        dbUtil.sqlExecute(newSQLStatement, objCnn)

        newSQLStatement = "Create Table If Not Exists VoidTransList" & posComID & " (TransactionID int, ComputerID int); "
        dbUtil.sqlExecute(newSQLStatement, objCnn)

        mySQLBuilder = New Text.StringBuilder

        ' The loop runs one step past the last row. Rows are collected as "(id, com), " tuples and
        ' flushed as one multi-row INSERT every 1000 rows and once more at the end. With 2500
        ' rows, flushes happen at steps 1000, 2000 and 2500, inserting rows 0-999, 1000-1999 and
        ' 2000-2499. Step 0 never flushes because nothing has been collected yet.
        For Loop1 = 0 To dtListOfVoidTransaction.Rows.Count
            'Set default value for flagtoExecute
            If Loop1 = 0 Then
                flagtoExecute = False
            ElseIf Loop1 = dtListOfVoidTransaction.Rows.Count Then
                flagtoExecute = True
            ElseIf Loop1 Mod 1000 = 0 Then
                flagtoExecute = True
            Else
                flagtoExecute = False
            End If

            If flagtoExecute Then
                ' Insert the collected void transactions into the temporary table
                mySQLString = mySQLBuilder.ToString
                ' Mid with Len - 2 removes the trailing ", " of the last tuple, so "(5, 1), (6,
                ' 1), " becomes "(5, 1), (6, 1)". Every flush holds at least one tuple, since
                ' flushes happen only at non-zero multiples of 1000 or at the end of a non-empty
                ' list.
                newSQLStatement = "Insert INTO " & _
                "VoidTransList" & posComID & "(" & _
                "TransactionID, " & _
                "ComputerID" & _
                ") VALUES" & Mid(mySQLString, 1, Len(mySQLString) - 2) & _
                "; "
                dbUtil.sqlExecute(newSQLStatement, objCnn)

                mySQLBuilder = New Text.StringBuilder
            End If

            ' The extra final step only flushes. It must exit before the Append, because
            ' Rows(Count) is past the end of the table.
            If Loop1 = dtListOfVoidTransaction.Rows.Count Then
                Exit For
            End If

            ' Values are taken from the DataTable as they are and inserted unquoted, so both
            ' columns must hold numbers.
            mySQLBuilder.Append("(" & dtListOfVoidTransaction.Rows(Loop1)("TransactionID") & ", " & dtListOfVoidTransaction.Rows(Loop1)("ComputerID") & "), ")
        Next

        ' Get list of void transaction that can NOT be cloned.
        ' 1. Void Transaction and Transaction HistoryOfCreateTransactionFromVoidTransaction should be MATCH.
        ' 2. Any transaction that was generated from a Void Transaction and is still incomplete or merged blocks the Void Transaction.

        'Get list of transaction Status that is incomplete transaction status (NOT SEND TO KITCHEN)
        WVoidStatusID = CStr(POSTypeClass.ReceiptType.ReceivedChange) & ", " & ENumTransactionStatus.eMergeOrderFromOtherTransaction
        ' Also any transaction still being ordered inside OrderTransactionFront.
        newSQLStatement = "Select v.TransactionID, v.ComputerID, h.TransactionStatusID " & _
        "From VoidTransList" & posComID & " v, HistoryOfCreateTransactionFromVoidTransaction h Where " & _
        "v.TransactionID = h.FromVoidTransactionID AND " & _
        "v.ComputerID = h.FromVoidComputerID AND  " & _
        "h.TransactionStatusID IN (" & WVoidStatusID & ")  " & _
        "UNION " & _
        "Select v.TransactionID, v.ComputerID, h.TransactionStatusID " & _
        "From VoidTransList" & posComID & " v, HistoryOfCreateTransactionFromVoidTransaction h, OrderTransactionFront ot Where " & _
        "v.TransactionID = h.FromVoidTransactionID AND " & _
        "v.ComputerID = h.FromVoidComputerID AND  " & _
        "h.TransactionID = ot.TransactionID AND " & _
        "h.ComputerID = ot.ComputerID AND " & _
        "h.TransactionStatusID = " & ENumTransactionStatus.eTransactionOrdering & " " ' for incomplete transaction inside OrderTransactionFront table.
        ' The first SELECT matches history rows in either listed status. The second matches
        ' history rows at eTransactionOrdering whose new transaction still exists in
        ' OrderTransactionFront. UNION merges both and drops identical rows, but one void
        ' transaction can still appear several times with different statuses.
        objList = dbUtil.List(newSQLStatement, objCnn)

        ' Remove void transaction that can NOT be cloned from list.
        For Loop1 = 0 To objList.Rows.Count - 1
            ' Repeated matches are harmless, because DataTable.Select skips rows already marked
            ' Deleted, so the second lookup finds nothing to delete.
            rowVoidTrans = dtListOfVoidTransaction.Select("TransactionID = " & objList.Rows(Loop1)("TransactionID") & " AND ComputerID = " & objList.Rows(Loop1)("ComputerID"))
            For Loop2 = 0 To rowVoidTrans.Length - 1
                ' Delete only marks the row; the AcceptChanges below removes it for good, and it
                ' also accepts any other pending changes in the caller's table.
                rowVoidTrans(Loop2).Delete()
            Next
        Next
        dtListOfVoidTransaction.AcceptChanges()

        ' Delete created temp table.
        newSQLStatement = "Drop Table If Exists VoidTransList" & posComID & ";"
        ' Dropping the per-computer table ends the call without leftovers; the drop at the start
        ' of each call covers runs that did not reach this line.
        dbUtil.sqlExecute(newSQLStatement, objCnn)

    End Function

    ''' <summary>
    ''' Returns True when the pay type's IsDisplayNameByOriginalPayType is set, and False for an
    ''' unknown TypeID. CBool turns any non-zero stored value into True, and a NULL value would make
    ''' CBool throw.
    ''' </summary>
    Public Shared Function IsDisplayNameFromOriginalPayment(ByVal dbUtil As CDBUtil, ByVal objCnn As MySql.Data.MySqlClient.MySqlConnection, ByVal payTypeID As Integer) As Boolean
        Dim selectSQLStatement As String
        Dim objList As DataTable

        selectSQLStatement = "Select IsDisplayNameByOriginalPayType From PayType Where TypeID = " & payTypeID

        objList = dbUtil.List(selectSQLStatement, objCnn)

        If objList.Rows.Count = 0 Then
            Return False
        Else
            If CBool(objList.Rows(0)("IsDisplayNameByOriginalPayType")) Then
                Return True
            Else
                Return False
            End If
        End If
    End Function

    ''' <summary>
    ''' Returns True when OrderTransactionFront still holds a transaction opened from the given
    ''' deposit in eTransactionOrdering or eOpenOrderToTransfer status; transactions in other
    ''' statuses do not count.
    ''' </summary>
    Public Shared Function HasTransactionFromThisDepositTransaction(ByVal dbUtil As CDBUtil, ByVal objCnn As MySql.Data.MySqlClient.MySqlConnection, ByVal transID As Integer, ByVal transComID As Integer) As Boolean
        Dim WSQLCommand As String
        Dim moduleResult As System.Data.DataTable

        WSQLCommand = "Select * From OrderTransactionFront Where FromDepositTransactionID = " & transID & " AND " & _
        "FromDepositComputerID = " & transComID & " AND  TransactionStatusID IN (" & ENumTransactionStatus.eTransactionOrdering & ", " & ENumTransactionStatus.eOpenOrderToTransfer & ") "

        moduleResult = dbUtil.List(WSQLCommand, objCnn)

        If moduleResult.Rows.Count = 0 Then
            Return False
        Else
            Return True
        End If

    End Function

    ''' <summary>
    ''' dtTransactionField is used only to check whether OrderTransaction has the optional columns
    ''' IsNoRoundingPriceForPayment and TransactionExemptVAT. A missing column is selected as
    ''' constant 0, so the result always has the same columns.
    ''' </summary>
    Public Shared Function GetOrderDetailOfPaidTransaction(ByVal dbUtil As CDBUtil, ByVal objCnn As MySql.Data.MySqlClient.MySqlConnection, ByVal dtTransactionField As DataTable, ByVal transID As Integer, ByVal transComID As Integer, ByVal fSystemType As Integer, ByVal isReceiptByComputerID As Boolean, ByVal receiptDocType As String, ByVal langIDForProductName As Integer) As DataTable

        ' Returns a paid transaction's order lines with prices, VAT and service-charge figures
        ' from the header and the sale-mode prefix. Each line comes from one of four SELECTs
        ' joined by UNION. Lines with an OrderDiscountDetail row take SalePrice and totals from
        ' it, split into catalogue products and ProductID 0 lines named by OtherFoodName. Lines
        ' without such a row have their totals computed from Price and RetailPrice times Amount.
        ' All parts must list the same columns in the same order, so a new column has to be added
        ' to all four.
        Dim Loop1 As Integer
        Dim objListDiscount As DataTable
        Dim selectSQLStatement, discountStr, mySQLString, fSystemCondition As String
        Dim fieldForProductName, fieldForTransactionOrder As String

        fieldForTransactionOrder = ""
        If HasFieldInDataTable(dtTransactionField, "IsNoRoundingPriceForPayment") Then
            fieldForTransactionOrder = ", ot.IsNoRoundingPriceForPayment "
        Else
            fieldForTransactionOrder = ", 0 as IsNoRoundingPriceForPayment "
        End If

        If HasFieldInDataTable(dtTransactionField, "TransactionExemptVAT") Then
            fieldForTransactionOrder = fieldForTransactionOrder & ", ot.TransactionExemptVAT "
        Else
            fieldForTransactionOrder = fieldForTransactionOrder & ", 0 as TransactionExemptVAT "
        End If


        ' With isReceiptByComputerID true, document types are limited to receiptDocType and, for
        ' the two known fSystemType values, to ShopID 0 with ComputerID 0 or the closing computer;
        ' any other fSystemType adds no ComputerID or ShopID test. With it false, the document
        ' type must belong to the bill's shop and have ComputerID 0.
        If isReceiptByComputerID Then
            fSystemCondition = " AND ot.DocType = dt.DocumentTypeID AND dt.LangID = 1 AND ot.DocType IN (" & receiptDocType & ") "
            If fSystemType = eFrontSystemType.eFrontBackSystemType Then
                fSystemCondition = fSystemCondition & " AND  dt.ComputerID = 0 AND dt.ShopID = 0 "
            ElseIf fSystemType = eFrontSystemType.eFrontStandAlone Then
                fSystemCondition = fSystemCondition & " AND  dt.ComputerID = ot.CloseComputerID AND dt.ShopID = 0 "
            End If
        Else
            fSystemCondition = " AND ot.DocType = dt.DocumentTypeID AND dt.LangID = 1 AND ot.ShopID = dt.ShopID AND  dt.ComputerID = 0 AND ot.DocType IN (" & receiptDocType & ") "
        End If

        ' Collects the OrderDetailIDs that have a discount-detail row, so the parts that compute
        ' totals can exclude them; for example, IDs 3 and 7 give discountStr "(3, 7)" once the
        ' trailing comma is trimmed.
        mySQLString = "Select OrderDetailID From OrderDiscountDetail odd " & _
            "Where odd.TransactionID = " & transID & _
             " AND odd.ComputerID = " & transComID

        objListDiscount = dbUtil.List(mySQLString, objCnn)
        discountStr = ""
        For Loop1 = 0 To objListDiscount.Rows.Count - 1
            discountStr = discountStr & objListDiscount.Rows(Loop1)("OrderDetailID") & ", "
        Next
        If discountStr <> "" Then
            discountStr = "(" & Mid(discountStr, 1, Len(discountStr) - 2) & ")"
        End If

        ' The product-name expression comes from StringForProductNameInSQLStatement for the
        ' requested language and is used in the two parts joined to Products.
        fieldForProductName = POSDBSQLFront.POSProductSQL.StringForProductNameInSQLStatement(langIDForProductName)


        selectSQLStatement = "Select od.TransactionID, od.OrderDetailID, od.ComputerID, od.ProductID, p.ProductCode, " & fieldForProductName & " as ProductName, od.Amount,  " & _
        " od.Price as PricePerUnit, od.RetailPrice, odd.SalePrice, odd.TotalPrice, " & _
        "  odd.TotalRetailPrice, od.OrderStatusID, od.ProductSetType,  " & _
        " dt.DocumentTypeHeader, ReceiptYear, ReceiptMonth, ReceiptID, od.VATType,  " & _
        " ot.ServiceCharge, ot.ServiceChargeVAT, ot.TransactionExcludeVAT, ot.ServiceChargePercent,  " & _
        " ot.VATPercent, ot.OtherAmountDiscount, od.SaleMode, s.PositionPrefix, s.PrefixTextPrinting, ot.TransactionStatusID " & fieldForTransactionOrder & _
        "From OrderDetail od, OrderDiscountDetail odd, Products p, OrderTransaction ot, DocumentType dt, SaleMode s " & _
        "Where od.OrderDetailID = odd.OrderDetailID AND od.TransactionID = odd.TransactionID AND  " & _
        " od.ComputerID = odd.ComputerID AND od.OrderStatusID <> 2" & _
        " AND od.SaleMode = s.SaleModeID AND  " & _
         " od.ProductID = p.ProductID AND od.TransactionID = ot.TransactionID AND od.ComputerID = ot.ComputerID AND  " & _
        " od.TransactionID = " & transID & _
         " AND od.ComputerID = " & transComID & fSystemCondition & _
        " UNION " & _
        "Select od.TransactionID, od.OrderDetailID, od.ComputerID, 0 as ProductID, '' as ProductCode, OtherFoodName as ProductName,  " & _
          " od.Amount, od.Price as PricePerUnit, od.RetailPrice, odd.SalePrice, odd.TotalPrice, " & _
          "  odd.TotalRetailPrice, od.OrderStatusID, od.ProductSetType,  " & _
         " dt.DocumentTypeHeader, ReceiptYear, ReceiptMonth, ReceiptID, od.VATType,  " & _
         " ot.ServiceCharge, ot.ServiceChargeVAT, ot.TransactionExcludeVAT, ot.ServiceChargePercent,  " & _
         " ot.VATPercent, ot.OtherAmountDiscount, od.SaleMode, s.PositionPrefix, s.PrefixTextPrinting, ot.TransactionStatusID " & fieldForTransactionOrder & _
         "From OrderDetail od, OrderDiscountDetail odd, OrderTransaction ot, DocumentType dt, SaleMode s " & _
        "Where od.OrderDetailID = odd.OrderDetailID AND od.TransactionID = odd.TransactionID AND  " & _
        " od.ComputerID = odd.ComputerID AND od.OrderStatusID <> 2" & _
        " AND od.SaleMode = s.SaleModeID AND  " & _
         " od.ProductID = 0 And od.TransactionID = ot.TransactionID AND od.ComputerID = ot.ComputerID AND  " & _
        " od.TransactionID = " & transID & _
         " AND od.ComputerID = " & transComID & fSystemCondition
        ' The two parts for lines without a discount row are added only when discountStr holds at
        ' least one ID, because NOT IN needs a non-empty list. They report SalePrice 0 and compute
        ' totals; for example, Price 50 and Amount 3 give TotalPrice 150.
        If discountStr <> "" Then
            selectSQLStatement = selectSQLStatement & " UNION " & _
            "Select od.TransactionID, od.OrderDetailID, od.ComputerID, p.ProductID, p.ProductCode, " & fieldForProductName & " as ProductName, od.Amount,  " & _
        " od.Price as PricePerUnit, od.RetailPrice, 0, (od.Price * od.Amount), " & _
    "  (od.RetailPrice * od.Amount), od.OrderStatusID, od.ProductSetType,  " & _
     " dt.DocumentTypeHeader, ReceiptYear, ReceiptMonth, ReceiptID, od.VATType,  " & _
     " ot.ServiceCharge, ot.ServiceChargeVAT, ot.TransactionExcludeVAT, ot.ServiceChargePercent,  " & _
     " ot.VATPercent, ot.OtherAmountDiscount, od.SaleMode, s.PositionPrefix, s.PrefixTextPrinting, ot.TransactionStatusID " & fieldForTransactionOrder & _
        "From OrderDetail od, Products p, OrderTransaction ot, DocumentType dt, SaleMode s " & _
        "Where od.OrderStatusID <> 2" & _
        " AND   od.ProductID = p.ProductID AND od.TransactionID = ot.TransactionID AND od.ComputerID = ot.ComputerID AND  " & _
        " od.TransactionID = " & transID & _
         " AND od.ComputerID = " & transComID & fSystemCondition & _
         "  AND od.SaleMode = s.SaleModeID AND od.OrderDetailID Not In " & discountStr & _
        " UNION " & _
        "Select od.TransactionID, od.OrderDetailID, od.ComputerID, 0 as ProductID, '' as ProductCode, OtherFoodName as ProductName,  " & _
          " od.Amount, od.Price as PricePerUnit, od.RetailPrice, 0, (od.Price * od.Amount), " & _
          "  (od.RetailPrice * od.Amount), od.OrderStatusID, od.ProductSetType,  " & _
         " dt.DocumentTypeHeader, ReceiptYear, ReceiptMonth, ReceiptID, od.VATType,  " & _
         " ot.ServiceCharge, ot.ServiceChargeVAT, ot.TransactionExcludeVAT, ot.ServiceChargePercent,  " & _
         " ot.VATPercent, ot.OtherAmountDiscount, od.SaleMode, s.PositionPrefix, s.PrefixTextPrinting, ot.TransactionStatusID " & fieldForTransactionOrder & _
        "From OrderDetail od, OrderTransaction ot, DocumentType dt, SaleMode s " & _
        "Where od.OrderStatusID <> 2 AND od.SaleMode = s.SaleModeID AND   od.ProductID = 0 And " & _
        "od.TransactionID = ot.TransactionID AND od.ComputerID = ot.ComputerID AND  " & _
        " od.TransactionID = " & transID & _
         " AND od.ComputerID = " & transComID & fSystemCondition & _
         " AND od.OrderDetailID Not In " & discountStr
        End If

        ' The ORDER BY applies to the whole UNION result, sorting by receipt number parts and then
        ' by OrderDetailID; UNION also drops rows that are identical in every column.
        selectSQLStatement = selectSQLStatement & " Order by ReceiptYear, ReceiptMonth, ReceiptID, OrderDetailID "

        Return dbUtil.List(selectSQLStatement, objCnn)

    End Function

    ''' <summary>
    ''' Returns a deposit's order lines, renaming DepositOrderID to OrderDetailID. RetailPrice is
    ''' derived per unit from the stored total; for example, TotalRetailPrice 300 over Amount 3
    ''' gives 100. SaleMode is joined on the fixed eServingSetProduct ID, so every line carries that
    ''' mode's prefix columns rather than its own sale mode's.
    ''' </summary>
    Public Shared Function GetOrderDetailFromDepositTransaction(ByVal dbUtil As CDBUtil, ByVal objCnn As MySql.Data.MySqlClient.MySqlConnection, ByVal transID As Integer, ByVal transComID As Integer, ByVal langIDForProductName As Integer) As DataTable
        Dim selectSQLStatement, fieldForDepositOrder As String
        Dim objList As DataTable

        fieldForDepositOrder = POSDBSQLFront.POSProductSQL.StringForProductNameInSQLStatement(langIDForProductName)

        selectSQLStatement = "Select od.TransactionID, od.DepositOrderID as OrderDetailID, od.ComputerID, od.ProductID, p.ProductCode, " & fieldForDepositOrder & " as ProductName, od.Amount," & _
        " od.Price as PricePerUnit, (od.TotalRetailPrice/od.Amount) as RetailPrice,  " & _
        " od.TotalRetailPrice, od.SalePrice, od.TotalPrice,  " & _
        " od.OrderStatusID, od.ProductSetType, od.VATType, s.PositionPrefix, s.PrefixTextPrinting " & _
        "From DepositOrderDetail od, Products p, SaleMode s " & _
        "Where od.OrderStatusID <> 2 AND s.SaleModeID = " & ENumSaleMode.eServingSetProduct & _
        " AND od.ProductID = p.ProductID AND  " & _
        " od.TransactionID = " & transID & _
         " AND od.ComputerID = " & transComID & _
        " UNION " & _
        "Select od.TransactionID, od.DepositOrderID as OrderDetailID, od.ComputerID, 0 as ProductID, '' as ProductCode, OtherProductName as ProductName,  " & _
          " od.Amount, od.Price as PricePerUnit, (od.TotalRetailPrice/od.Amount) as RetailPrice, od.TotalRetailPrice, od.SalePrice, od.TotalPrice,  " & _
          " od.OrderStatusID, od.ProductSetType, od.VATType, s.PositionPrefix, s.PrefixTextPrinting " & _
        "From DepositOrderDetail od, SaleMode s " & _
        "Where od.OrderStatusID <> 2 AND s.SaleModeID = " & ENumSaleMode.eServingSetProduct & " AND   od.ProductID = 0 And" & _
         " od.TransactionID = " & transID & _
         " AND od.ComputerID = " & transComID & _
         " Order By OrderDetailID "

        ' Lines with ProductID 0 come from the second part, using OtherProductName as their name,
        ' and the final Order By sorts the combined rows by OrderDetailID.
        objList = dbUtil.List(selectSQLStatement, objCnn)

        Return objList

    End Function


    ''' <summary>
    ''' Returns True when any payment of the transaction uses a pay type flagged IsOtherReceipt = 1
    ''' whose OtherReceiptHasCashInProductID is non-zero. Any exception from the query is caught and
    ''' treated as an empty result, which gives False.
    ''' </summary>
    Public Shared Function IsOtherReceiptPaymentHasCashInTransaction(ByVal dbUtil As CDBUtil, ByVal objCnn As MySql.Data.MySqlClient.MySqlConnection, ByVal transID As Integer, ByVal transComID As Integer) As Boolean
        Dim selectSQLStatement As String
        Dim objList As DataTable

        selectSQLStatement = "Select pt.* From PayDetail pd, PayType pt Where pd.TransactionID = " & transID & _
        " AND pd.ComputerID = " & transComID & " AND pd.PayTypeID = pt.TypeID AND  pt.IsOtherReceipt = 1 AND OtherReceiptHasCashInProductID <> 0 "

        Try
            objList = dbUtil.List(selectSQLStatement, objCnn)
        Catch ex As Exception
            objList = New DataTable
        End Try

        If objList.Rows.Count > 0 Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Returns every OrderProductLinkDetail row of the transaction in OrderLinkID order.
    ''' </summary>
    Public Shared Function GetOrderProductLinkDetail(ByVal dbUtil As CDBUtil, ByVal objCnn As MySql.Data.MySqlClient.MySqlConnection, ByVal transID As Integer, ByVal transComID As Integer) As DataTable
        Dim selectSQLStatement As String
        Dim objList As DataTable

        selectSQLStatement = "Select * From OrderProductLinkDetail Where TransactionID = " & transID & " AND ComputerID = " & transComID & " Order By OrderLinkID "
        objList = dbUtil.List(selectSQLStatement, objCnn)

        Return objList
    End Function

    ''' <summary>
    ''' Deposit counterpart of GetOrderProductLinkDetail, reading DepositOrderProductLinkDetail with
    ''' the same keys and ordering.
    ''' </summary>
    Public Shared Function GetDepositOrderProductLinkDetail(ByVal dbUtil As CDBUtil, ByVal objCnn As MySql.Data.MySqlClient.MySqlConnection, ByVal transID As Integer, ByVal transComID As Integer) As DataTable
        Dim selectSQLStatement As String
        Dim objList As DataTable

        selectSQLStatement = "Select * From DepositOrderProductLinkDetail Where TransactionID = " & transID & " AND ComputerID = " & transComID & " Order By OrderLinkID "
        objList = dbUtil.List(selectSQLStatement, objCnn)

        Return objList
    End Function


    ''' <summary>
    ''' Returns the member-paid rows of one credit-money transaction with the member code and names,
    ''' the credit-money document header, and the paying transaction's header and receipt number.
    ''' DocumentType is joined twice: dt for the credit-money document and dt2 for the transaction's
    ''' own receipt, both limited to LangID 1 and ShopID 0.
    ''' </summary>
    Public Shared Function GetPayByCreditMoneyDetail(ByVal dbUtil As CDBUtil, ByVal objCnn As MySql.Data.MySqlClient.MySqlConnection, ByVal cmTransID As Integer, ByVal cmComID As Integer, ByVal fSystemType As Integer) As DataTable
        Dim WSQLCommand As String
        Dim moduleResult As DataTable
        Dim whereCMFSystem, whereTransFSystem As String

        ' fSystemType applies the same ComputerID rule to both document joins, each checked
        ' against its own closing computer; other values add no filter.
        If fSystemType = eFrontSystemType.eFrontBackSystemType Then
            whereCMFSystem = " AND  dt.ComputerID = 0 "
            whereTransFSystem = " AND  dt2.ComputerID = 0 "
        ElseIf fSystemType = eFrontSystemType.eFrontStandAlone Then
            whereCMFSystem = " AND  dt.ComputerID = pc.CloseComputerID "
            whereTransFSystem = " AND  dt2.ComputerID = ot.CloseComputerID "
        Else
            whereCMFSystem = " "
            whereTransFSystem = " "
        End If


        ' All tables are inner joined and MemberOrStaff must be 0, so a row whose MemberID has no
        ' Members entry is left out.
        WSQLCommand = "Select pc.*, m.MemberCode, m.MemberFirstName, m.MemberLastName, dt.DocumentTypeHeader,   " & _
        " dt2.DocumentTypeHeader as TransHeader, ot.ReceiptYear as TransReceiptYear,   " & _
        " ot.ReceiptMonth as TransReceiptMonth, ot.ReceiptID as TransReceiptID " & _
         "From PayByCreditMoney pc, OrderTransaction ot, DocumentType dt, DocumentType dt2, Members m " & _
        "Where pc.CMTransactionID = " & cmTransID & " AND pc.CMComputerID = " & cmComID & " AND  pc.TransactionID = ot.TransactionID AND " & _
        "pc.ComputerID = ot.ComputerID AND  pc.DocType = dt.DocumentTypeID AND ot.DocType = " & _
        "dt2.DocumentTypeID AND pc.MemberID = m.MemberID AND  " & _
        "dt.LangID = 1 AND dt2.LangID = 1 AND pc.MemberOrStaff = 0 " & _
             whereCMFSystem & whereTransFSystem & _
             " AND  dt.ShopID = 0 AND dt2.ShopID = 0 "

        moduleResult = dbUtil.List(WSQLCommand, objCnn)

        Return moduleResult
    End Function


    ''' <summary>
    ''' Returns every pay type to sale document type mapping in PaymentTypeMaterialDocument,
    ''' unfiltered and unordered.
    ''' </summary>
    Public Shared Function ListOfOtherPaymentReceiptDocType(ByVal dbUtil As CDBUtil, ByVal objCnn As MySql.Data.MySqlClient.MySqlConnection) As DataTable
        Dim WSQLCommand As String
        Dim moduleResult As DataTable

        WSQLCommand = "Select PayTypeID, SaleDocumentTypeID From PaymentTypeMaterialDocument ptm "
        moduleResult = dbUtil.List(WSQLCommand, objCnn)

        Return moduleResult
    End Function

    ''' <summary>
    ''' Lists each distinct non-zero receipt year and month pair used by OrderTransaction rows whose
    ''' DocType is not 8 or 9, in ascending order.
    ''' </summary>
    Public Shared Function GetAvailableYearMonthOfOtherReceiptHeader(ByVal dbUtil As CDBUtil, ByVal objCnn As MySql.Data.MySqlClient.MySqlConnection) As DataTable
        Dim WSQLCommand As String
        Dim moduleResult As DataTable

        WSQLCommand = "Select Distinct ReceiptYear, ReceiptMonth From OrderTransaction ot Where ot.DocType NOT IN (8,9) AND ot.ReceiptYear <> 0 AND ot.ReceiptMonth <> 0 Order by ReceiptYear, ReceiptMonth "
        moduleResult = dbUtil.List(WSQLCommand, objCnn)

        Return moduleResult
    End Function

    ''' <summary>
    ''' Lists each distinct non-zero receipt year and month pair of PayByCreditMoney rows with
    ''' DocType 33, in ascending order.
    ''' </summary>
    Public Shared Function GetAvailableYearMonthOfCreditMoneyReceipt(ByVal dbUtil As CDBUtil, ByVal objCnn As MySql.Data.MySqlClient.MySqlConnection) As DataTable
        Dim WSQLCommand As String
        Dim moduleResult As DataTable

        WSQLCommand = "Select Distinct ReceiptYear, ReceiptMonth From PayByCreditMoney pc Where pc.DocType = 33 AND pc.ReceiptYear <> 0 AND pc.ReceiptMonth <> 0 Order by ReceiptYear, ReceiptMonth "
        moduleResult = dbUtil.List(WSQLCommand, objCnn)

        Return moduleResult
    End Function

    ''' <summary>
    ''' Lists each distinct non-zero receipt year and month pair of OrderTransaction rows of one
    ''' given DocType, in ascending order.
    ''' </summary>
    Public Shared Function GetAvailableYearMonthOfReceipt(ByVal dbUtil As CDBUtil, ByVal objCnn As MySql.Data.MySqlClient.MySqlConnection, ByVal receiptDocType As Integer) As DataTable
        Dim WSQLCommand As String
        Dim moduleResult As DataTable

        WSQLCommand = "Select Distinct ReceiptYear, ReceiptMonth From OrderTransaction ot Where ot.DocType = " & receiptDocType & " AND ot.ReceiptYear <> 0 AND ot.ReceiptMonth <> 0 Order by ReceiptYear, ReceiptMonth "
        moduleResult = dbUtil.List(WSQLCommand, objCnn)

        Return moduleResult
    End Function


    ''' <summary>
    ''' Sets a deposit's DepositStatus to the caller's depositStatusID with update time and staff,
    ''' and resets AlreadyExportToHQ to 0. Returns the number of rows updated, which is 0 when the
    ''' deposit keys match nothing.
    ''' </summary>
    Public Shared Function VoidDepositTransaction(ByVal dbUtil As CDBUtil, ByVal objCnn As MySql.Data.MySqlClient.MySqlConnection, ByVal objTrans As MySql.Data.MySqlClient.MySqlTransaction, ByVal depositTransID As Integer, ByVal depositTransComID As Integer, ByVal depositStatusID As Integer, _
                                                  ByVal voidStaffID As Integer, ByVal voidDateTime As String) As Integer
        Dim WSQLCommand As String
        Dim validRows As Integer

        ' Update existing records.
        WSQLCommand = " Update DepositTransaction " & _
                       "Set DepositStatus = " & depositStatusID & _
                       ", UpdateDate = " & voidDateTime & _
                       ", UpdateStaffID = " & voidStaffID & _
                       ", AlreadyExportToHQ = 0 " & _
                       " Where TransactionID = " & depositTransID & _
                       " AND ComputerID = " & depositTransComID

        validRows = dbUtil.sqlExecute(WSQLCommand, objCnn, objTrans)

        Return validRows
    End Function


    ''' <summary>
    ''' Puts a deposit back to the given status and clears DepositToTransactionID and
    ''' DepositToComputerID to 0, detaching it from the transaction those columns pointed to. Unlike
    ''' VoidDepositTransaction, it leaves AlreadyExportToHQ unchanged.
    ''' </summary>
    Public Shared Function ResetDepositTransactionStatus(ByVal dbUtil As CDBUtil, ByVal objCnn As MySql.Data.MySqlClient.MySqlConnection, ByVal objTrans As MySql.Data.MySqlClient.MySqlTransaction, ByVal depositTransID As Integer, ByVal depositTransComID As Integer, ByVal depositStatusID As Integer, _
                                                  ByVal updateStaffID As Integer, ByVal updateDateTime As String) As Integer
        Dim WSQLCommand As String
        Dim validRows As Integer

        ' Update existing records.
        WSQLCommand = " Update DepositTransaction " & _
                       "Set DepositStatus = " & depositStatusID & _
                       ", DepositToTransactionID = 0, " & _
                       "DepositToComputerID = 0, " & _
                       "UpdateDate = " & updateDateTime & _
                       ", UpdateStaffID = " & updateStaffID & _
                       " " & _
                       " Where TransactionID = " & depositTransID & _
                       " AND ComputerID = " & depositTransComID

        validRows = dbUtil.sqlExecute(WSQLCommand, objCnn, objTrans)

        Return validRows
    End Function


    ''' <summary>
    ''' Only the transaction's process lines still in eOrderInKitchenSystem get the new status,
    ''' finish staff and finish time. Lines already moved to another status keep their earlier
    ''' finish data, so a repeated call changes nothing.
    ''' </summary>
    Public Shared Function UpdateProcessStatusInOrderProcessDetail(ByVal dbUtil As CDBUtil, ByVal objCnn As MySql.Data.MySqlClient.MySqlConnection, ByVal objTrans As MySql.Data.MySqlClient.MySqlTransaction, ByVal transID As Integer, ByVal transComID As Integer, ByVal processStatus As Integer, _
        ByVal updateStaffID As Integer, ByVal updateDateTime As String) As Integer
        Dim WSQLCommand As String

        WSQLCommand = "Update OrderProcessDetailFront " & _
                      "Set ProcessStatus = " & processStatus & _
                      ", FinishStaffID = " & updateStaffID & _
                      ", FinishDateTime = " & updateDateTime & _
                      " Where TransactionID = " & transID & _
                      " AND ComputerID = " & transComID & _
                      " AND ProcessStatus = " & ENumOrderFromKitchenStatus.eOrderInKitchenSystem

        dbUtil.sqlExecute(WSQLCommand, objCnn, objTrans)

    End Function

    ''' <summary>
    ''' Returns every OrderProcessDetailFront row of the transaction, in any process status and
    ''' without ordering.
    ''' </summary>
    Public Shared Function GetOrderFromProcessDetailFront(ByVal dbUtil As CDBUtil, ByVal objCnn As MySql.Data.MySqlClient.MySqlConnection, ByVal transID As Integer, ByVal transComID As Integer) As DataTable
        Dim WSQLCommand As String
        Dim moduleResult As DataTable

        WSQLCommand = "Select * From OrderProcessDetailFront Where TransactionID = " & transID & " AND ComputerID = " & transComID

        moduleResult = dbUtil.List(WSQLCommand, objCnn)

        Return moduleResult
    End Function

    ''' <summary>
    ''' Sums the transaction's PayDetail amounts of pay type eCash, counting them only when the
    ''' matching OrderTransaction header exists. Like GetTotalCashForThisTransaction, it returns 0
    ''' when the SUM is NULL, which is what an aggregate without GROUP BY gives when no rows match.
    ''' </summary>
    Public Shared Function GetCashAmountForThisTransaction(ByVal dbUtil As CDBUtil, ByVal objCnn As MySql.Data.MySqlClient.MySqlConnection, ByVal transID As Integer, ByVal transComID As Integer) As Decimal
        Dim selectSQLStatement As String
        Dim objList As DataTable

        selectSQLStatement = "Select Sum(pd.Amount) as CashAmount From OrderTransaction ot, PayDetail pd Where ot.TransactionID = pd.TransactionID AND ot.ComputerID = pd.ComputerID AND " & _
            " ot.TransactionID = " & transID _
         & " AND ot.ComputerID = " & transComID _
         & " AND  pd.PayTypeID = " & ENumDefaultPayType.eCash

        objList = dbUtil.List(selectSQLStatement, objCnn)

        If objList.Rows.Count = 0 Then
            Return 0
        Else
            If Not (IsDBNull(objList.Rows(0)("CashAmount"))) Then
                Return CDec(objList.Rows(0)("CashAmount"))
            Else
                Return 0
            End If
        End If
    End Function

    ''' <summary>
    ''' Marks every KDSTransactionDetailFront row of the transaction as eCancelOrder with cancel
    ''' staff and time, whatever its current KDSStatus, and returns the number of rows changed.
    ''' </summary>
    Public Shared Function KDS_CancelKDSTransaction(ByVal dbUtil As CDBUtil, ByVal objCnn As MySql.Data.MySqlClient.MySqlConnection, ByVal objTrans As MySql.Data.MySqlClient.MySqlTransaction, ByVal transID As Integer, ByVal transComID As Integer, ByVal cancelStaffID As Integer, _
                                                 ByVal cancelDateTime As String) As Integer
        Dim WSQLCommand As String
        Dim validRows As Integer

        WSQLCommand = "Update KDSTransactionDetailFront " & _
                           "Set CancelStaffID = " & cancelStaffID & _
                           ", CancelDateTime = " & cancelDateTime & _
                           ", KDSStatus = " & ENumKDSTransactionDetailStatus.eCancelOrder & _
                           " Where TransactionID = " & transID & _
                           " AND ComputerID = " & transComID

        validRows = dbUtil.sqlExecute(WSQLCommand, objCnn, objTrans)

        Return validRows
    End Function

    ''' <summary>
    ''' Copies a transaction status into both VSmart_OrderMaster and VSmart_RedeemMaster, matched by
    ''' POS_TransactionID and POS_ComputerID.
    ''' </summary>
    Public Shared Function UpdateVSmartTransactionStatus(ByVal dbUtil As CDBUtil, ByVal objCnn As MySql.Data.MySqlClient.MySqlConnection, ByVal objTrans As MySql.Data.MySqlClient.MySqlTransaction, ByVal transID As Integer, ByVal transComID As Integer, ByVal transStatusID As Integer) As Integer
        Dim WSQLCommand As String
        Dim validRows As Integer

        WSQLCommand = "Update VSmart_OrderMaster " & _
                           "Set TransactionStatusID = " & transStatusID & _
                           " Where POS_TransactionID = " & transID & _
                           " AND POS_ComputerID = " & transComID

        dbUtil.sqlExecute(WSQLCommand, objCnn, objTrans)

        WSQLCommand = "Update VSmart_RedeemMaster " & _
                           "Set TransactionStatusID = " & transStatusID & _
                           " Where POS_TransactionID = " & transID & _
                           " AND POS_ComputerID = " & transComID

        ' The returned count comes only from the redeem update, so a transaction present only in
        ' the order table yields 0.
        validRows = dbUtil.sqlExecute(WSQLCommand, objCnn, objTrans)

        Return validRows
    End Function

    ''' <summary>
    ''' Sets AlreadySyncData to 0 on every PickTransactionDetail row of the transaction and returns
    ''' how many rows changed.
    ''' </summary>
    Public Shared Function ResetAlreadySyncInPickTransactionDetail(ByVal dbUtil As CDBUtil, ByVal objCnn As MySql.Data.MySqlClient.MySqlConnection, ByVal objTrans As MySql.Data.MySqlClient.MySqlTransaction, ByVal transID As Integer, ByVal transComID As Integer) As Integer
        Dim WSQLCommand As String
        Dim validRows As Integer

        WSQLCommand = "Update PickTransactionDetail " & _
                           "Set AlreadySyncData = 0" & _
                           " Where TransactionID = " & transID & _
                           " AND ComputerID = " & transComID

        validRows = dbUtil.sqlExecute(WSQLCommand, objCnn, objTrans)

        Return validRows
    End Function

    ''' <summary>
    ''' Writes voidOrderStatusID to every GP_OrderDetail line of the transaction, whatever its
    ''' current status; the status value comes from the caller.
    ''' </summary>
    Public Shared Function VoidOrderInGPTable(ByVal dbUtil As CDBUtil, ByVal objCnn As MySql.Data.MySqlClient.MySqlConnection, ByVal objTrans As MySql.Data.MySqlClient.MySqlTransaction, ByVal transID As Integer, ByVal comID As Integer, ByVal voidOrderStatusID As Integer) As Integer
        Dim WSQLCommand As String
        Dim validRows As Integer

        WSQLCommand = "Update GP_OrderDetail " & _
                           "Set OrderStatusID = " & voidOrderStatusID & _
                           " Where TransactionID = " & transID & _
                           " AND ComputerID = " & comID

        validRows = dbUtil.sqlExecute(WSQLCommand, objCnn, objTrans)

        Return validRows
    End Function

    ''' <summary>
    ''' Stamps the session in which the void happens onto the transaction's EDC_PaymentInfo rows,
    ''' along with the update time. The PayDetailID &gt;= 0 test leaves rows with a negative
    ''' PayDetailID unchanged.
    ''' </summary>
    Public Shared Function EDC_PTT_SetSessionIDForVoidEDCPaymentInfo(ByVal dbUtil As CDBUtil, ByVal objCnn As MySql.Data.MySqlClient.MySqlConnection, ByVal objTrans As MySql.Data.MySqlClient.MySqlTransaction, ByVal transID As Integer, ByVal transComID As Integer, ByVal sessionID As Integer, ByVal sessionComputerID As Integer, ByVal updateDate As String) As Integer
        Dim WSQLCommand As String
        Dim validRows As Integer

        WSQLCommand = "Update EDC_PaymentInfo " & _
                           "Set VoidSessionID = " & sessionID & _
                           ", VoidSessionComputerID = " & sessionComputerID & _
                           ", UpdateDateTime = " & updateDate & _
                           " Where TransactionID = " & transID & _
                           " AND ComputerID = " & transComID & _
                           " AND PayDetailID >= 0 "

        validRows = dbUtil.sqlExecute(WSQLCommand, objCnn, objTrans)

        Return validRows
    End Function

    ''' <summary>
    ''' Reads SendVoidTransactionToCMC from the first PMSCMC_ConfigSetting row and returns True only
    ''' when it equals 1. A failed query, an empty table or any other value gives False.
    ''' </summary>
    Public Shared Function IsSendVoidTransactionToCMC(ByVal dbUtil As CDBUtil, ByVal objCnn As MySql.Data.MySqlClient.MySqlConnection) As Boolean
        Dim selectSQLStatement As String
        Dim objList As DataTable

        selectSQLStatement = "Select SendVoidTransactionToCMC From PMSCMC_ConfigSetting "

        Try
            objList = dbUtil.List(selectSQLStatement, objCnn)
        Catch ex As Exception
            objList = New DataTable
        End Try

        If objList.Rows.Count = 0 Then
            Return False
        Else
            If objList.Rows(0)("SendVoidTransactionToCMC") = 1 Then
                Return True
            Else
                Return False
            End If
        End If
    End Function

    ''' <summary>
    ''' Follows the same pattern as IsSendVoidTransactionToCMC, but reads the setting per outlet
    ''' from PMS_OutletSetting, matching its ProductLevelID against shopID.
    ''' </summary>
    Public Shared Function IsSendVoidTransactionToPMSSymphony(ByVal dbUtil As CDBUtil, ByVal objCnn As MySql.Data.MySqlClient.MySqlConnection, ByVal shopID As Integer) As Boolean
        Dim selectSQLStatement As String
        Dim objList As DataTable

        selectSQLStatement = "Select SendVoidTransactionToPMS From PMS_OutletSetting Where ProductLevelID = " & shopID

        Try
            objList = dbUtil.List(selectSQLStatement, objCnn)
        Catch ex As Exception
            objList = New DataTable
        End Try

        If objList.Rows.Count = 0 Then
            Return False
        Else
            If objList.Rows(0)("SendVoidTransactionToPMS") = 1 Then
                Return True
            Else
                Return False
            End If
        End If
    End Function

    ''' <summary>
    ''' Returns every PMS_TransactionInfo row of the transaction; there is no Try here, so a query
    ''' failure reaches the caller, unlike the two setting readers above.
    ''' </summary>
    Public Shared Function GetPMSTransactionInfo(ByVal dbUtil As CDBUtil, ByVal objCnn As MySql.Data.MySqlClient.MySqlConnection, ByVal transID As Integer, ByVal transComID As Integer) As DataTable
        Dim selectSQLStatement As String
        Dim objList As DataTable

        selectSQLStatement = "Select * From PMS_TransactionInfo Where TransactionID = " & transID & " AND ComputerID = " & transComID

        objList = dbUtil.List(selectSQLStatement, objCnn)

        Return objList
    End Function
    ''' <summary>
    ''' Undoes a transaction's use of member promotion packages. Detail rows are grouped by
    ''' PackageID and VoucherTypeID, and each component's NoOfUseVoucher is reduced by its group
    ''' count. The touched packages then get AlreadyUseAll 0, and the detail rows are marked
    ''' ePackageStatusVoid. All statements run in objTrans, and promoPackageID hands the touched
    ''' PackageIDs back to the caller.
    ''' </summary>
    Public Shared Function MemberPromotionPackage_VoidUsePackage(ByVal dbUtil As CDBUtil, ByVal objCnn As MySql.Data.MySqlClient.MySqlConnection, ByVal objTrans As MySql.Data.MySqlClient.MySqlTransaction, ByVal transID As Integer, ByVal comID As Integer, ByVal updateShopID As Integer, ByVal updateDate As String, ByRef promoPackageID() As String) As Integer
        Dim selectSQLStatement As String
        Dim objList As DataTable
        Dim Loop1 As Integer
        Dim promoPackageList As String = ""
        ' ReDim with bound 0 leaves a one-element array whose element 0 is never filled, and each
        ' row appends one slot. With two groups the array has three elements, with IDs at indexes
        ' 1 and 2; a package used with two voucher types appears twice.
        ReDim promoPackageID(0)

        selectSQLStatement = "Select PackageID, VoucherTypeID, Count(*) as NoUse From MemberPromotionPackageDetail Where TransactionID = " & transID & " AND ComputerID = " & comID & " Group By PackageID, VoucherTypeID "
        objList = dbUtil.List(selectSQLStatement, objCnn, objTrans)

        For Loop1 = 0 To objList.Rows.Count - 1
            ReDim Preserve promoPackageID(promoPackageID.Length)
            promoPackageID(promoPackageID.Length - 1) = objList.Rows(Loop1)("PackageID")

            ' NoUse is the number of detail rows in the group; for example, three uses of
            ' VoucherTypeID 4 in package P1 lower that component's NoOfUseVoucher by 3. PackageID
            ' is quoted, so it is compared as text.
            selectSQLStatement = "Update MemberPromotionPackageComponent Set NoOfUseVoucher = NoOfUseVoucher - " & objList.Rows(Loop1)("NoUse") & " " & _
                                                                      "Where VoucherTypeID = " & objList.Rows(Loop1)("VoucherTypeID") & " AND " & _
                                                                      " PackageID = '" & ReplaceSuitableStringForSQL(objList.Rows(Loop1)("PackageID")) & "' "

            dbUtil.sqlExecute(selectSQLStatement, objCnn, objTrans)

            promoPackageList = promoPackageList & "'" & ReplaceSuitableStringForSQL(objList.Rows(Loop1)("PackageID")) & "', "
        Next

        ' The guard keeps Mid and the IN list from running on an empty string when the transaction
        ' used no package. A PackageID seen under two voucher types is listed twice in IN, which
        ' matches the same rows.
        If objList.Rows.Count > 0 Then
            selectSQLStatement = "Update MemberPromotionPackage Set AlreadyUseAll = 0, UpdateDate = " & updateDate & ", UpdateShopID = " & updateShopID & ", AlreadyExportToHQ = 0 Where PackageID IN (" & Mid(promoPackageList, 1, Len(promoPackageList) - 2) & ") "
            dbUtil.sqlExecute(selectSQLStatement, objCnn, objTrans)

            ' This update is keyed by the transaction, not by package, so every detail row of this
            ' transaction becomes ePackageStatusVoid whatever its PackageID.
            selectSQLStatement = "Update MemberPromotionPackageDetail Set PackageStatus = " & ENumMemberPromoPackageStatus.ePackageStatusVoid & ", UpdateDate = " & updateDate & ", AlreadyExportToHQ = 0 Where TransactionID = " & transID & " AND ComputerID = " & comID
            dbUtil.sqlExecute(selectSQLStatement, objCnn, objTrans)
        End If
    End Function
End Class
