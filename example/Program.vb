Imports POSMySQL.POSControl

''' <summary>
''' Runs one entry point of POSReprintAndVoid the way the front program does. The database is
''' POS_DB (a MySql connection string), this terminal is shop POS_SHOP and computer POS_COMPUTER
''' (both 1 when unset).
''' </summary>
Module Program
    ''' <summary>
    ''' The same usage text is printed when no command is given and when the command is not one of
    ''' those below, and both cases return exit code 2.
    ''' </summary>
    Private Const USAGE As String = "Usage: POSExample.exe void | reprint | clone [saleMode] | change-product" & vbLf & _
        "       | void-deposit <transID> <computerID> <receiptNo> <status> | reprint-deposit <transID> <computerID> <receiptNo> <status>" & vbLf & _
        "       | customer-bills <customerID> <rows> | order-lines <transID> <computerID> | payments <transID> <computerID>"

    ''' <summary>
    ''' Returns 0 once a command has run. Numeric arguments after the command go through CInt
    ''' without checks, so a missing argument or a non-numeric one throws instead of returning 2.
    ''' </summary>
    Function Main(ByVal args() As String) As Integer
        If args.Length = 0 Then
            Console.WriteLine(USAGE)
            Return 2
        End If
        ' When POS_DB is not set, this falls back to a local connection string. The connection is
        ' opened here because LoadFrontSetting reads through it before any command runs.
        Dim conn As New MySqlConnection(If(Environment.GetEnvironmentVariable("POS_DB"), "Server=localhost;Database=posfront;Uid=pos;Pwd=pos;SslMode=None"))
        conn.Open()
        ' The clsUtilData settings are filled before the POSReprintAndVoid object is created,
        ' following the front program's start order. POS_SHOP and POS_COMPUTER are each 1 when
        ' unset.
        LoadFrontSetting(conn, CInt(If(Environment.GetEnvironmentVariable("POS_SHOP"), "1")), CInt(If(Environment.GetEnvironmentVariable("POS_COMPUTER"), "1")))
        Dim reprintAndVoid As New POSReprintAndVoidModule.POSReprintAndVoid(New CDBUtil, conn)
        ' These are printed after clone and change-product. They start at 0, "" and False, so
        ' those values are what prints if the call leaves them unchanged.
        Dim transID, comID As Integer
        Dim receiptNo As String = ""
        Dim alreadySubmitCloneOrder As Boolean

        Select Case args(0)
            Case "void"
                ' Each command gets a fresh Data_POSAuthorize with its defaults: AuthorizeStaffID
                ' 0 and an empty ReasonID array.
                reprintAndVoid.VoidTransaction(New Data_POSAuthorize)
            Case "reprint"
                reprintAndVoid.ReprintTransaction(New Data_POSAuthorize)
            Case "clone"
                ' An optional second argument picks the overload that takes a sale mode. For
                ' example, "clone 2" passes 2, and a bare "clone" calls the overload without it.
                If args.Length > 1 Then
                    reprintAndVoid.CloneTransaction(CInt(args(1)), New Data_POSAuthorize, transID, comID, receiptNo, alreadySubmitCloneOrder)
                Else
                    reprintAndVoid.CloneTransaction(New Data_POSAuthorize, transID, comID, receiptNo, alreadySubmitCloneOrder)
                End If
                Console.WriteLine("TransactionID=" & transID & " ComputerID=" & comID & " ReceiptNo=" & receiptNo & " AlreadySubmitCloneOrder=" & alreadySubmitCloneOrder)
            Case "change-product"
                reprintAndVoid.ChangeProductFromCloseTransaction(New Data_POSAuthorize, transID, comID, receiptNo)
                Console.WriteLine("TransactionID=" & transID & " ComputerID=" & comID & " ReceiptNo=" & receiptNo)
            Case "void-deposit", "reprint-deposit"
                ' The arguments are positional: transaction ID, computer ID, receipt number and
                ' deposit status. For example, "void-deposit 15 3 R0001 1" fills the four fields
                ' in that order.
                Dim deposit As New Data_DepositTransactionDetail With {.iTransactionID = CInt(args(1)), .iComputerID = CInt(args(2)), .szReceiptNo = args(3), .iDepositStatus = CInt(args(4))}
                If args(0) = "void-deposit" Then
                    reprintAndVoid.VoidDepositTransaction(deposit)
                Else
                    reprintAndVoid.ReprintDepositTransaction(deposit)
                End If
            Case "customer-bills"
                ' The second argument is the row count passed to the search. Each bill prints as
                ' receipt number, then TransactionID:ComputerID, the paid time and the pay price.
                For Each bill As Data_PaidTransactionDetail In reprintAndVoid.SearchTransactionListFromCustomerID(CInt(args(1)), CInt(args(2)))
                    Console.WriteLine(bill.ReceiptNo & vbTab & bill.TransactionID & ":" & bill.ComputerID & vbTab & bill.PaidTime.ToString("yyyy-MM-dd HH:mm") & vbTab & bill.ReceiptPayPrice.ToString("0.00"))
                Next
            ' Both commands print the same five columns. The payments command passes False as the
            ' third argument of RetrievePaymentDetailToPaidOrderDetailList.
            Case "order-lines", "payments"
                Dim lines As List(Of Data_PaidOrderDetail)
                If args(0) = "order-lines" Then
                    lines = reprintAndVoid.DisplayPaidOrderDetailList(CInt(args(1)), CInt(args(2)))
                Else
                    lines = reprintAndVoid.RetrievePaymentDetailToPaidOrderDetailList(CInt(args(1)), CInt(args(2)), False)
                End If
                For Each line As Data_PaidOrderDetail In lines
                    ' The "0.##" format drops trailing zeros, so an amount of 2.50 prints as 2.5
                    ' and 3 prints as 3.
                    Console.WriteLine(line.DisplayLineType.ToString() & vbTab & line.ProductName & vbTab & line.Amount.ToString("0.##") & vbTab & line.PricePerUnit.ToString("0.00") & vbTab & line.TotalPrice.ToString("0.00"))
                Next
            Case Else
                Console.WriteLine(USAGE)
                Return 2
        End Select
        Return 0
    End Function

    ''' <summary>
    ''' The settings the front program loads at start: shop, computer (0 is the default computer)
    ''' and program properties, the pay types, the OrderTransaction columns and today's date.
    ''' </summary>
    Private Sub LoadFrontSetting(ByVal conn As MySqlConnection, ByVal shopID As Integer, ByVal computerID As Integer)
        ' These module-wide values are the ones the rest of the front code reads as the current
        ' shop, computer and date.
        clsUtilData.POSShopID = shopID
        clsUtilData.POSComputerID = computerID
        clsUtilData.POSCurrentDate = Today
        LoadProperty(conn, clsUtilData.POSShopProperty, "Select PropertyName, PropertyValue From ShopProperty Where ShopID = @p0", shopID)
        LoadProperty(conn, clsUtilData.POSComputerProperty, "Select PropertyName, PropertyValue From ComputerProperty Where ComputerID = @p0", computerID)
        ' Computer 0 holds the default computer properties. They are kept in their own table,
        ' apart from this computer's properties.
        LoadProperty(conn, clsUtilData.POSDefaultComputerProperty, "Select PropertyName, PropertyValue From ComputerProperty Where ComputerID = @p0", 0)
        ' This statement has no @p0, so the 0 passed here only fills LoadProperty's id parameter.
        LoadProperty(conn, clsUtilData.POSMainProperty, "Select PropertyName, PropertyValue From ProgramProperty", 0)
        clsUtilData.dtPOSPayType = New CDBUtil().List("Select TypeID as PayTypeID, IsOtherReceipt, IsPrintOtherReceipt From PayType", conn)
        ' Limit 0 returns the OrderTransaction columns with no rows, which is all that
        ' dtOrderTransactionField needs.
        clsUtilData.dtOrderTransactionField = New CDBUtil().List("Select * From OrderTransaction Limit 0", conn)
    End Sub

    ''' <summary>
    ''' Rows are added to the given table by property name. A name returned twice keeps its last
    ''' value, and existing entries that no row matches stay. Values are read with GetInt32, so
    ''' PropertyValue must hold integers.
    ''' </summary>
    Private Sub LoadProperty(ByVal conn As MySqlConnection, ByVal properties As Hashtable, ByVal sqlStatement As String, ByVal id As Integer)
        Dim cmd As New MySqlCommand(sqlStatement, conn)
        cmd.Parameters.AddWithValue("@p0", id)
        Using reader As MySqlDataReader = cmd.ExecuteReader()
            While reader.Read()
                properties(reader.GetString(0)) = reader.GetInt32(1)
            End While
        End Using
    End Sub
End Module
