''' <summary>
''' The lists the front program shows without a screen of this module: a customer's paid bills,
''' a bill's display lines and its payments.
''' </summary>
Public Class ListTests
    Inherits TestCase

    ''' <summary>
    ''' Each line as "type name amount total", lines separated by " / ".
    ''' </summary>
    Private Shared Function Describe(ByVal lines As List(Of Data_PaidOrderDetail)) As String
        ' The "0.##" format drops zero decimals, so 100.00 shows as 100 and 14.25 stays as it is.
        ' An empty product name is left out, so a blank line reads "2 0 0".
        Return String.Join(" / ", lines.Select(Function(d) CInt(d.DisplayLineType) & If(d.ProductName = "", "", " " & d.ProductName) & " " & d.Amount.ToString("0.##") & " " & d.TotalPrice.ToString("0.##")))
    End Function

    Public Sub ListsCustomerBills()
        ' Each triple is bill ID, status ID and paid hour after SaleDate; the receipt number is
        ' 120 plus the bill ID.
        For Each bill As Integer() In {New Integer() {1, 2, 10}, New Integer() {2, 2, 11}, New Integer() {3, 2, 12}, New Integer() {4, 2, 13}, New Integer() {5, 5, 14}, New Integer() {6, 11, 9}}
            AddBill(bill(0), 120 + bill(0), statusID:=bill(1))
            Exec("Update OrderTransaction Set PaidTime = @p0 Where TransactionID = @p1", SaleDate.AddHours(bill(2)), bill(0))
            ' Bill 4 goes to customer 2 and every other bill to customer 1.
            Exec("INSERT INTO OrderTransactionDeliveryDetail VALUES (@p0, 1, @p1)", bill(0), If(bill(0) = 4, 2, 1))
        Next
        ' The second argument caps the row count, and 0 returns every matching bill.
        Dim receipts = Function(customerID As Integer, rows As Integer) String.Join(",", POSModule.SearchTransactionListFromCustomerID(customerID, rows).Select(Function(b) b.ReceiptNo & " " & b.TransactionID))

        ' Bill 5, with status 5, is left out. Bill 6 comes after the status-2 bills even though
        ' its paid hour, 9, is the earliest.
        AssertEqual("AB032017/123 3,AB032017/122 2,AB032017/121 1,AB032017/126 6", receipts(1, 0), "All bills of customer 1")
        ' A cap of 2 keeps the first two bills of the uncapped order.
        AssertEqual("AB032017/123 3,AB032017/122 2", receipts(1, 2), "Newest two bills of customer 1")
        AssertEqual("AB032017/124 4", receipts(2, 0), "Bills of customer 2")
    End Sub

    ''' <summary>
    ''' Items with their sale-mode prefix and VAT mark, discount, service charge, other income,
    ''' rounding and the payments with change.
    ''' </summary>
    Public Sub ListsBillLines()
        AddBill(1, 125)
        AddLine(1, 1, 101, 2, 50)
        AddLine(1, 2, 102, 1, 50)
        Exec("Update OrderDetail Set SaleMode = 2 Where OrderDetailID = 1; Update OrderDetail Set VATType = 0 Where OrderDetailID = 2;" & _
             "Update OrderDiscountDetail Set SalePrice = 90 Where OrderDetailID = 1;" & _
             "Update OrderTransaction Set ServiceCharge = 14.25, ServiceChargePercent = 10;" & _
             "INSERT INTO OrderOtherIncome(TransactionID, ComputerID, OtherIncomeID, DisplayName, Income, IncomeAmount) VALUES (1, 1, 1, 'Delivery', 20, 1);" & _
             "INSERT INTO PayDetail(PayDetailID, TransactionID, ComputerID, PayTypeID, Amount, CreditCardType, CreditCardNo) VALUES (2, 1, 1, 2, 74.25, 1, '4111')")
        ' Cash is listed as amount plus change, 100 + 20 = 120, and the change also gets its own
        ' row.
        AddPay(1, 1, 1, 100, change:="20")
        ' With rounding to 0 digits, the bill total 100 + 50 − 10 + 14.25 + 20 = 174.25 rounds to
        ' 174, giving the −0.25 rounding row.
        clsUtilData.POSTotalTransactionRoundType = 1
        clsUtilData.POSNoDigitForRoundingDecimal = 0

        ' Display types: 1 is an item, 2 a blank separator, 3 an adjustment, 4 other income and 5
        ' a payment or summary row.
        AssertEqual("1 (T) Coffee 2 100 / 1 Cake(n) 1 50 / 2 0 0 / 3 Promotion & Discount : 0 10 / 3 Service charge 10% 0 14.25 / 4 Delivery 1 20 / " & _
                    "3 Rounding 0 -0.25 / 2 0 0 / 2 0 0 / 5 Cash 0 120 / 5 VISA 4111 0 74.25 / 5 Change : 0 20", Describe(POSModule.DisplayPaidOrderDetailList(1, 1)), "Bill lines")
    End Sub

    Public Sub ListsDepositBillLines()
        AddBill(4, 130, saleMode:=4, payPrice:=300)
        AddPay(4, 1, 1, 300)
        ' The second deposit line, with OrderStatusID 2, is absent from the expected output, which
        ' lists only the Cake line.
        Exec("INSERT INTO DepositTransaction(TransactionID, ComputerID, DepositStatus, SalePrice, DepositPrice) VALUES (4, 1, 1, 1000, 300);" & _
             "INSERT INTO DepositOrderDetail(TransactionID, ComputerID, DepositOrderID, ProductID, Amount, Price, TotalRetailPrice, SalePrice, TotalPrice) VALUES (4, 1, 1, 102, 10, 100, 1000, 1000, 1000);" & _
             "INSERT INTO DepositOrderDetail(TransactionID, ComputerID, DepositOrderID, ProductID, Amount, Price, TotalRetailPrice, OrderStatusID) VALUES (4, 1, 2, 101, 1, 50, 50, 2)")

        ' The outstanding amount of 700 is the sale price of 1000 minus the deposit of 300.
        AssertEqual("1 Cake 10 1000 / 2 0 0 / 2 0 0 / 2 0 0 / 5 ราคารวมทั้งหมด 0 1000 / 5 มัดจำล่วงหน้า 0 300 / 5 ค้างชำระ 0 700 / 2 0 0 / 5 Cash 0 300", _
                    Describe(POSModule.DisplayPaidOrderDetailList(4, 1)), "Deposit lines")
    End Sub

    ''' <summary>
    ''' With prices shown at the set's parent, the parent's price moves onto its linked line.
    ''' </summary>
    Public Sub MovesSetPriceToLinkedLine()
        AddBill(1, 125)
        AddLine(1, 1, 101, 1, 100, productSetType:=1)
        AddLine(1, 2, 102, 2, 0)
        Exec("INSERT INTO OrderProductLinkDetail VALUES (1, 1, 2, 1)")
        clsUtilData.POSDisplayPriceAtProductSetParent = True

        ' Coffee, the parent priced at 100, shows 0, and its linked Cake line shows the 100.
        AssertTrue(Describe(POSModule.DisplayPaidOrderDetailList(1, 1)).StartsWith("1 Coffee 1 0 / 1 Cake 2 100 / "), "Set lines")
    End Sub

    Public Sub ListsPaymentsFromFrontTable()
        ' This PayDetail row of 999 must not appear, since the True flag makes the list read
        ' PayDetailFront.
        AddPay(1, 1, 1, 999)
        AddPay(1, 1, 1, 50, change:="10", table:="PayDetailFront")
        AddPay(1, 2, 20, 20, table:="PayDetailFront")
        Exec("INSERT INTO PayDetailFront(PayDetailID, TransactionID, ComputerID, PayTypeID, Amount, CreditCardType, CreditCardNo) VALUES (3, 1, 1, 2, 30, 1, '4111')")

        ' The front cash of 50 plus its change of 10 lists as 60.
        AssertEqual("5 Cash 0 60 / 5 Coupon 0 20 / 5 VISA 4111 0 30 / 5 Change : 0 10", Describe(POSModule.RetrievePaymentDetailToPaidOrderDetailList(1, 1, True)), "Payments")
    End Sub

End Class
