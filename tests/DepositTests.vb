''' <summary>
''' Voiding a deposit (POSReprintAndVoid.VoidDepositTransaction).
''' </summary>
Public Class DepositTests
    Inherits TestCase

    Private Sub AddDeposit(ByVal transID As Integer, ByVal depositStatus As Integer)
        ' Each deposit has a sale price of 1000 and a deposit of 300 on computer 1; only the
        ' status varies between tests.
        Exec("INSERT INTO DepositTransaction(TransactionID, ComputerID, DepositStatus, SalePrice, DepositPrice) VALUES (@p0, 1, @p1, 1000, 300)", transID, depositStatus)
    End Sub

    Private Sub VoidDeposit(ByVal transID As Integer, ByVal depositStatus As Integer)
        ' The receipt is built as "AB032017/" plus the transaction ID, which is the receipt text
        ' the print lines are expected to carry.
        POSModule.VoidDepositTransaction(New Data_DepositTransactionDetail With {.iTransactionID = transID, .iComputerID = 1, .szReceiptNo = "AB032017/" & transID, .iDepositStatus = depositStatus})
    End Sub

    Private Function DepositStatus(ByVal transID As Integer) As Integer
        Return CInt(Scalar("Select DepositStatus From DepositTransaction Where TransactionID = " & transID))
    End Function

    Public Sub VoidsOpenDeposit()
        AddDeposit(4, 1)
        ' Pay type 30 is given function 3, which the payment-void line below reports for the
        ' gift-card payment.
        Exec("INSERT INTO PayType(TypeID, DisplayName, PayTypeFunction) VALUES (30, 'Gift card', 3)")
        AddPay(4, 1, 1, 100)
        AddPay(4, 2, 30, 200)
        clsUtilData.POSComputerProperty("PrintVoidBillOption") = 1
        Answer(Reply(VOID_BILL, DialogResult.Yes), Authorize("S07"))
        VoidDeposit(4, 1)
        CheckAnswered()

        ' An open deposit (status 1) moves to 4, the status the next test treats as already
        ' voided. The update staff is the 7 answered by the authorization step.
        AssertEqual("4 7", Scalar("Select CONCAT(DepositStatus, ' ', UpdateStaffID) From DepositTransaction Where TransactionID = 4"), "Deposit status and staff")
        ' Only the payment-void line listed here is expected for the two payments, followed by the
        ' void receipt print.
        AssertEqual("VoidTransactionPayTypeFunction(4, 1, 1, 1, 7, 3, AB032017/4) | PrintVoidTransactionReceipt(4, 1, AB032017/4, 4, 1)", String.Join(" | ", PrintLines()), "Payment void and print")
    End Sub

    ''' <summary>
    ''' A voided deposit gets the "already voided" message, one waiting for pickup is refused.
    ''' </summary>
    Public Sub VoidedOrTakenDepositIsLeft()
        AddDeposit(5, 4)
        AddDeposit(6, 2)
        ' Each refused deposit gets exactly one not-allowed reply.
        Answer(Reply(NOT_ALLOWED, DialogResult.OK))
        VoidDeposit(5, 4)
        CheckAnswered()
        Answer(Reply(NOT_ALLOWED, DialogResult.OK))
        VoidDeposit(6, 2)
        CheckAnswered()

        AssertEqual(4, DepositStatus(5), "Voided deposit")
        AssertEqual(2, DepositStatus(6), "Deposit waiting for pickup")
        ' The refused deposit keeps UpdateStaffID 0, so it was not written to.
        AssertEqual(0, Scalar("Select UpdateStaffID From DepositTransaction Where TransactionID = 6"), "Update staff")
    End Sub

End Class
