''' <summary>
''' Voiding a paid bill from the void screen (POSReprintAndVoid.VoidTransaction).
''' </summary>
Public Class VoidTests
    Inherits TestCase

    Private Function Status(ByVal transID As Integer) As Integer
        Return CInt(Scalar("Select TransactionStatusID From OrderTransaction Where TransactionID = " & transID))
    End Function

    Public Sub VoidsCashBillFoundByDate()
        AddBill(1, 125)
        AddLine(1, 1, 101, 2, 50)
        AddLine(1, 2, 102, 1, 50)
        AddPay(1, 1, 1, 150)
        Exec("INSERT INTO OrderProcessDetailFront(TransactionID, ComputerID, OrderDetailID, ProcessStatus) VALUES (1, 1, 1, 0), (1, 1, 2, 1)")
        clsUtilData.POSComputerProperty("PrintVoidBillOption") = 1
        clsUtilData.POSComputerProperty("PrintVoidOrderOption") = 1
        clsUtilData.POSDefaultComputerProperty("PrintToKitchen") = 1
        clsUtilData.POSShopProperty("HasCheckerSystem") = 2
        Answer(Press("cmdSearchBill"),
               OnScreen(Sub(form)
                            AssertEqual("AB032017/125", Ctl(Of ListView)(form, "lvwBillNumber").Items(0).SubItems(1).Text, "Bill found")
                            AssertEqual("Coffee", Ctl(Of ListView)(form, "lvwShowBillDetail").Items(0).SubItems(1).Text, "First line")
                            AssertEqual("150.00", Ctl(Of Label)(form, "lblBillPrice").Text, "Bill total")
                            Click(form, "xcmdSubmitVoidBill")
                        End Sub),
               Reply(VOID_BILL, DialogResult.Yes),
               Authorize("S07", reasonIndex:=0),
               OnScreen(Sub(form)
                            AssertEqual(0, Ctl(Of ListView)(form, "lvwBillNumber").Items.Count, "Bills listed after the void")
                            Click(form, "cmdClose")
                        End Sub))
        POSModule.VoidTransaction(New Data_POSAuthorize)
        CheckAnswered()

        AssertEqual(5, Status(1), "Bill status")
        AssertEqual("3,3", Scalar("Select GROUP_CONCAT(OrderStatusID ORDER BY OrderDetailID) From OrderDetail Where TransactionID = 1"), "Line statuses")
        AssertEqual("7 Wrong order", Scalar("Select CONCAT(VoidStaffID, ' ', VoidReason) From OrderTransaction Where TransactionID = 1"), "Void staff and reason")
        AssertEqual("1 22", Scalar("Select CONCAT(ReasonID, ' ', ReasonType) From OrderReasonDetail Where TransactionID = 1"), "Reason row")
        AssertEqual("99,1", Scalar("Select GROUP_CONCAT(ProcessStatus ORDER BY OrderDetailID) From OrderProcessDetailFront"), "Kitchen process statuses")
        Dim lines() As String = PrintLines()
        AssertTrue(lines.Contains("PrintVoidTransactionReceipt(1, 1, AB032017/125, 1, 1)"), "Void receipt printed: " & String.Join(" | ", lines))
        AssertTrue(lines.Any(Function(l) l.StartsWith("RePrintJobOrderFromFront(1, 1, 1, 0, , 0, , True, 7, S07, Somchai, Jaidee")), "Kitchen void slip: " & String.Join(" | ", lines))
    End Sub

End Class
