''' <summary>
''' Picking a voided bill to clone, or a closed bill to change products.
''' </summary>
Public Class CloneTests
    Inherits TestCase

    ''' <summary>
    ''' Each starting value matches no expected result, so an assertion passes only if the call
    ''' under test set that value.
    ''' </summary>
    Private transID As Integer = -1
    Private comID As Integer = -1
    Private receiptNo As String = "unset"
    Private alreadySubmitted As Boolean = True

    ''' <summary>
    ''' All four values are compared as one joined string, so one mismatch shows the whole pick. The
    ''' computer ID is expected to be 1 when a bill is picked and 0 when none is. For example, (2,
    ''' "AB032017/126", False) expects "2 1 AB032017/126 False".
    ''' </summary>
    Private Sub AssertPicked(ByVal expectedTransID As Integer, ByVal expectedReceiptNo As String, ByVal expectedSubmitted As Boolean)
        AssertEqual(expectedTransID & " " & If(expectedTransID = 0, 0, 1) & " " & expectedReceiptNo & " " & expectedSubmitted, _
                    transID & " " & comID & " " & receiptNo & " " & alreadySubmitted, "Picked bill")
    End Sub

    Public Sub ClonePickReturnsBill()
        AddBill(2, 126, statusID:=5)
        AddLine(2, 1, 101, 1, 150)
        ' The kitchen-print property is on here, and the screen step below clears the
        ' already-printed box before searching. So the picked result reports the bill as not
        ' submitted.
        clsUtilData.POSComputerProperty("PrintToKitchen") = 1
        ' The screen steps are set up before the module call that opens the screen and are taken
        ' in the listed order: search with the box cleared, then clone the listed bill.
        Answer(OnScreen(Sub(form)
                            Ctl(Of CheckBox)(form, "chkAlreadyPrintCloneOrder").Checked = False
                            Click(form, "cmdSearchBill")
                        End Sub),
               Press("xcmdCloneTransaction"))
        POSModule.CloneTransaction(New Data_POSAuthorize, transID, comID, receiptNo, alreadySubmitted)
        CheckAnswered()

        ' The receipt text is built from the bill number 126 given to AddBill.
        AssertPicked(2, "AB032017/126", False)
    End Sub

    ''' <summary>
    ''' A bill already cloned is not offered; one of another sale mode and one with package lines
    ''' are refused with the screen's message.
    ''' </summary>
    Public Sub RefusedClonesReturnZeros()
        AddBill(2, 126, statusID:=5)
        AddLine(2, 1, 101, 1, 150)
        AddBill(3, 127, statusID:=5, saleMode:=2)
        AddLine(3, 1, 101, 1, 150)
        AddBill(4, 128, statusID:=5, saleMode:=2)
        AddLine(4, 1, 101, 1, 150, productSetType:=18)
        ' This history row marks bill 3 as already cloned, so receipt 127 is missing from the
        ' offered list.
        Exec("INSERT INTO HistoryOfCreateTransactionFromVoidTransaction VALUES (3, 1, 30, 1, 2)")
        ' The first listed bill keeps the default sale mode, and the second has a line of
        ' product-set type 18. Each is refused with an OK reply before the screen is closed, so
        ' nothing is picked.
        Answer(Press("cmdSearchBill"),
               OnScreen(Sub(form) AssertEqual("AB032017/126,AB032017/128", ListedReceipts(form), "Bills offered")),
               SelectBill(0), Press("xcmdCloneTransaction"), Reply(FAILED, DialogResult.OK),
               SelectBill(1), Press("xcmdCloneTransaction"), Reply(FAILED, DialogResult.OK),
               Press("cmdClose"))
        ' This overload takes a leading 2, the sale mode given to bills 3 and 4.
        POSModule.CloneTransaction(2, New Data_POSAuthorize, transID, comID, receiptNo, alreadySubmitted)
        CheckAnswered()

        AssertPicked(0, "", False)
    End Sub

    ''' <summary>
    ''' A bill added with the default status is offered by the change-product screen.
    ''' </summary>
    Public Sub ChangeProductPickReturnsBill()
        AddBill(1, 125)
        AddLine(1, 1, 101, 1, 150)
        Answer(Press("cmdSearchBill"), Press("xcmdChangeProduct"))
        POSModule.ChangeProductFromCloseTransaction(New Data_POSAuthorize, transID, comID, receiptNo)
        CheckAnswered()

        ' The change-product call is not given alreadySubmitted, so it keeps its starting True.
        AssertPicked(1, "AB032017/125", True)
    End Sub

    Public Sub ClosingReturnsZeros()
        AddBill(1, 125)
        AddLine(1, 1, 101, 1, 150)
        Answer(Press("cmdSearchBill"), Press("cmdClose"))
        POSModule.ChangeProductFromCloseTransaction(New Data_POSAuthorize, transID, comID, receiptNo)
        CheckAnswered()
        ' After closing, the IDs are zero and the receipt is empty, while alreadySubmitted still
        ' holds its starting True.
        AssertPicked(0, "", True)

        Answer(Press("cmdClose"))
        ' Unlike the change-product call, the clone call writes alreadySubmitted, turning it to
        ' False even when the screen is closed.
        POSModule.CloneTransaction(New Data_POSAuthorize, transID, comID, receiptNo, alreadySubmitted)
        CheckAnswered()
        AssertPicked(0, "", False)
    End Sub

End Class
