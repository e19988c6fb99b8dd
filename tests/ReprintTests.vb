''' <summary>
''' Reprinting a bill from the reprint screen and reprinting a deposit.
''' </summary>
Public Class ReprintTests
    Inherits TestCase

    Private Function History() As String
        ' CONCAT_WS skips NULLs, so NULLIF turns an empty reason into no field at all instead of a
        ' trailing space. The rows are joined with commas.
        Return CStr(Scalar("Select GROUP_CONCAT(CONCAT_WS(' ', TransactionID, StaffID, PrintComputerID, PrintType, NULLIF(Reason, ''))) From PrintReceiptHistory"))
    End Function

    Private Shared ReadOnly Deposit As New Data_DepositTransactionDetail With {.iTransactionID = 4, .iComputerID = 1, .szReceiptNo = "AB032017/130", .iDepositStatus = 1}

    Public Sub ReprintsBill()
        AddBill(1, 125)
        AddLine(1, 1, 101, 1, 150)
        ' With this shop property on, the small-receipt box is shown, as the screen step asserts.
        clsUtilData.POSShopProperty("CanCustomReceiptSelectPrinter") = 1
        Answer(Press("cmdSearchBill"),
               OnScreen(Sub(form)
                            AssertTrue(Ctl(Of CheckBox)(form, "chkPrintInSmallReceipt").Visible, "Small receipt offered")
                            Click(form, "xcmdReprintBill")
                        End Sub),
               Press("cmdClose"))
        ' Staff 7, the reason text and reason ID 1 are expected to show up in both the print
        ' history and OrderReasonDetail.
        POSModule.ReprintTransaction(New Data_POSAuthorize With {.AuthorizeStaffID = 7, .AllReasonText = "Lost receipt", .ReasonID = {1}})
        CheckAnswered()

        ' An ordinary reprint is recorded with print type 5.
        AssertEqual("1 7 1 5 Lost receipt", History(), "Print history")
        AssertEqual("1 5 7", Scalar("Select CONCAT_WS(' ', ReasonID, ReasonType, StaffID) From OrderReasonDetail Where TransactionID = 1"), "Reason row")
        AssertEqual("RePrintTransactionReceipt(1, 1, AB032017/125, 1, 1, 1)", String.Join(" | ", PrintLines()), "Print")
    End Sub

    ''' <summary>
    ''' Voided bills are listed, in red, only when asked for, and reprint as void receipts.
    ''' </summary>
    Public Sub ReprintsVoidedBillAsVoidReceipt()
        AddBill(2, 126, statusID:=5)
        AddLine(2, 1, 101, 1, 150)
        Answer(Press("cmdSearchBill"),
               OnScreen(Sub(form)
                            ' The only bill is voided, so the first search, without the
                            ' include-void box, lists nothing.
                            AssertEqual(0, Ctl(Of ListView)(form, "lvwBillNumber").Items.Count, "Voided bills listed unasked")
                            Ctl(Of CheckBox)(form, "chkIncludeVoidTransaction").Checked = True
                            Click(form, "cmdSearchBill")
                        End Sub),
               OnScreen(Sub(form)
                            AssertEqual(Color.Red, Ctl(Of ListView)(form, "lvwBillNumber").Items(0).ForeColor, "Colour of the voided bill")
                            Click(form, "xcmdReprintBill")
                        End Sub),
               Press("cmdClose"))
        POSModule.ReprintTransaction(New Data_POSAuthorize With {.AuthorizeStaffID = 7})
        CheckAnswered()

        ' The voided bill's reprint is recorded with print type 36.
        AssertEqual("2 7 1 36", History(), "Print history")
        AssertEqual("PrintVoidTransactionReceipt(2, 1, AB032017/126, 1, 1)", String.Join(" | ", PrintLines()), "Print")
    End Sub

    Public Sub ReprintsDeposit()
        ' No authorization is passed here, so the history records staff 0.
        POSModule.ReprintDepositTransaction(Deposit)

        AssertEqual("4 0 1 5", History(), "Print history")
        AssertEqual("RePrintTransactionReceipt(4, 1, AB032017/130, 4, 1, 1)", String.Join(" | ", PrintLines()), "Print")
    End Sub

    ''' <summary>
    ''' With the front program's own print function on, a reprint is only recorded, unless a small
    ''' receipt is asked for.
    ''' </summary>
    Public Sub PrintFunctionWritesHistoryButPrintsNothing()
        AddBill(1, 125)
        AddLine(1, 1, 101, 1, 150)
        ' With this print setting, the first reprint adds a history row but prints nothing.
        ' Ticking the small-receipt box and reprinting then prints, which gives two history rows
        ' but one print line.
        clsUtilData.POSPrintFunction = 1
        clsUtilData.POSShopProperty("CanCustomReceiptSelectPrinter") = 1
        Answer(Press("cmdSearchBill"), Press("xcmdReprintBill"),
               OnScreen(Sub(form)
                            AssertEqual(0, PrintLines().Length, "Prints without a small receipt")
                            Ctl(Of CheckBox)(form, "chkPrintInSmallReceipt").Checked = True
                            Click(form, "xcmdReprintBill")
                        End Sub),
               Press("cmdClose"))
        POSModule.ReprintTransaction(New Data_POSAuthorize With {.AuthorizeStaffID = 7})
        CheckAnswered()

        AssertEqual("1 7 1 5,1 7 1 5", History(), "Print history")
        AssertEqual("RePrintTransactionReceipt(1, 1, AB032017/125, 1, 1, 1)", String.Join(" | ", PrintLines()), "Prints")
    End Sub

    ''' <summary>
    ''' Under SML a bill without print history prints all its receipts as a first print (type 4).
    ''' </summary>
    Public Sub FirstSMLReprintPrintsAllReceipts()
        clsUtilData.POSMainSystemCompany = MainSystemForCompany.SML
        ' The first call finds no history, so it prints all receipts with type 4. The second call
        ' then sees that row and records an ordinary type 5 reprint.
        POSModule.ReprintDepositTransaction(Deposit)
        POSModule.ReprintDepositTransaction(Deposit)
        clsUtilData.POSMainSystemCompany = 0

        AssertEqual("4 0 1 4,4 0 1 5", History(), "Print history")
        AssertEqual("RePrintReceiptForAllTransaction(4, 1, AB032017/130, 4, 1, 1) | RePrintTransactionReceipt(4, 1, AB032017/130, 4, 1, 1)", String.Join(" | ", PrintLines()), "Prints")
    End Sub

End Class
