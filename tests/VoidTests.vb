''' <summary>
''' Voiding a paid bill from the void screen (POSReprintAndVoid.VoidTransaction).
''' </summary>
Public Class VoidTests
    Inherits TestCase

    Private Function Status(ByVal transID As Integer) As Integer
        Return CInt(Scalar("Select TransactionStatusID From OrderTransaction Where TransactionID = " & transID))
    End Function

    Private Shared Function Listed(ByVal form As Form) As ListView
        Return Ctl(Of ListView)(form, "lvwBillNumber")
    End Function

    ''' <summary>
    ''' Bill 125 has lines of 2 × 50 and 1 × 50, so 150 is paid in cash. The settings turn on
    ''' void-bill and void-order prints, kitchen printing, checker system value 2 and a required
    ''' note.
    ''' </summary>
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
        clsUtilData.POSShopProperty("RequiredNoteForVoidTransaction") = 1
        ' The steps follow the dialogs in the order they open: search, check the found bill and
        ' void it, confirm, authorize with reason index 0 and a note, then close the emptied list.
        Answer(Press("cmdSearchBill"),
               OnScreen(Sub(form)
                            AssertEqual("AB032017/125", Listed(form).Items(0).SubItems(1).Text, "Bill found")
                            AssertEqual("Coffee", Ctl(Of ListView)(form, "lvwShowBillDetail").Items(0).SubItems(1).Text, "First line")
                            ' 150.00 is the sum of the two lines, 2 × 50 + 1 × 50.
                            AssertEqual("150.00", Ctl(Of Label)(form, "lblBillPrice").Text, "Bill total")
                            Click(form, "xcmdSubmitVoidBill")
                        End Sub),
               Reply(VOID_BILL, DialogResult.Yes),
               Authorize("S07", note:="Customer's mistake", reasonIndex:=0),
               OnScreen(Sub(form)
                            AssertEqual(0, Listed(form).Items.Count, "Bills listed after the void")
                            Click(form, "cmdClose")
                        End Sub))
        ' Blocks while the screen and its dialogs are shown. The timer's script drives it, and
        ' closing the screen hands control back to CheckAnswered.
        POSModule.VoidTransaction(New Data_POSAuthorize)
        CheckAnswered()

        ' Status 2 becomes 5, and each line's OrderStatusID becomes 3.
        AssertEqual(5, Status(1), "Bill status")
        AssertEqual("3,3", Scalar("Select GROUP_CONCAT(OrderStatusID ORDER BY OrderDetailID) From OrderDetail Where TransactionID = 1"), "Line statuses")
        ' The text of ReasonID 1 comes first, followed by a comma and the typed note. The
        ' authorizing staff 7 becomes the void staff, and the reason row carries type 22.
        AssertEqual("7 Wrong order, Customer's mistake", Scalar("Select CONCAT(VoidStaffID, ' ', VoidReason) From OrderTransaction Where TransactionID = 1"), "Void staff and reason")
        AssertEqual("1 22", Scalar("Select CONCAT(ReasonID, ' ', ReasonType) From OrderReasonDetail Where TransactionID = 1"), "Reason row")
        AssertEqual("99,1", Scalar("Select GROUP_CONCAT(ProcessStatus ORDER BY OrderDetailID) From OrderProcessDetailFront"), "Kitchen process statuses")
        Dim lines() As String = PrintLines()
        AssertTrue(lines.Contains("PrintVoidTransactionReceipt(1, 1, AB032017/125, 1, 1)"), "Void receipt printed: " & String.Join(" | ", lines))
        ' Only the start of the kitchen slip line is pinned, up to the authorizer's code and name.
        AssertTrue(lines.Any(Function(l) l.StartsWith("RePrintJobOrderFromFront(1, 1, 1, 0, , 0, , True, 7, S07, Somchai, Jaidee")), "Kitchen void slip: " & String.Join(" | ", lines))
    End Sub

    ''' <summary>
    ''' The void also gives back the vouchers the bill used, voids its credit-money payments after
    ''' asking, and voids the deposit the bill was made from when told to. The stock setting's No
    ''' keeps the bill on the not-produced path whatever the deposit answer.
    ''' </summary>
    Public Sub VoidsBillWithVoucherCreditMoneyAndDeposit()
        ' One line of 150 on a bill made from deposit 40 (status 3). The bill is paid partly by
        ' voucher 5, marked as used, and partly by a credit-money payment of 50.
        AddBill(1, 125)
        AddLine(1, 1, 101, 1, 150)
        Exec("Update OrderTransaction Set FromDepositTransactionID = 40, FromDepositComputerID = 1 Where TransactionID = 1;" & _
             "INSERT INTO DepositTransaction(TransactionID, ComputerID, DepositStatus) VALUES (40, 1, 3);" & _
             "INSERT INTO Vouchers(VoucherID, VoucherTypeID, ComputerID, Used) VALUES (5, 1, 1, 1); INSERT INTO PayByVoucher VALUES (1, 1, 5, 1, 1);" & _
             "INSERT INTO PayByCreditMoney(CMTransactionID, CMComputerID, TransactionID, ComputerID, PayAmount) VALUES (100, 1, 1, 1, 50)")
        ' Real-time stock value 3 with VoidBillProduceProductOption 1. The script answers four
        ' VOID_BILL messages with Yes around the authorization.
        clsUtilData.POSShopProperty("IsStockAtRealTime") = 3
        clsUtilData.POSShopProperty("VoidBillProduceProductOption") = 1
        Answer(Press("cmdSearchBill"), Press("xcmdSubmitVoidBill"),
               Reply(VOID_BILL, DialogResult.Yes), Reply(VOID_BILL, DialogResult.Yes), Authorize("S07"), Reply(VOID_BILL, DialogResult.Yes),
               Press("cmdClose"))
        POSModule.VoidTransaction(New Data_POSAuthorize)
        CheckAnswered()

        ' This path ends at status 8, where the cash test ends at 5. The voucher's Used returns to
        ' 0, the credit-money payment gets status 3, and the deposit gets status 4 with staff 7 as
        ' updater.
        AssertEqual(8, Status(1), "Bill status")
        AssertEqual(0, Scalar("Select Used From Vouchers"), "Voucher uses")
        AssertEqual(3, Scalar("Select CreditMoneyStatusID From PayByCreditMoney"), "Credit-money payment")
        AssertEqual("4 7", Scalar("Select CONCAT(DepositStatus, ' ', UpdateStaffID) From DepositTransaction"), "Deposit the bill was made from")
    End Sub

    ''' <summary>
    ''' An other-payment receipt, voided on the not-produced path that real-time stock opens.
    ''' </summary>
    Public Sub VoidsOtherPaymentBillAsNotProduced()
        ' Status 11 with docType 20 gives receipt OR032017/7, since header OR belongs to shop 1.
        ' Pay type 20 is the seeded coupon type, flagged as an other receipt that prints one.
        AddBill(7, 7, statusID:=11, docType:=20)
        AddLine(7, 1, 101, 1, 80)
        AddPay(7, 1, 20, 80)
        ' Real-time stock value 1 here, with the same produce option as the deposit test.
        clsUtilData.POSShopProperty("IsStockAtRealTime") = 1
        clsUtilData.POSShopProperty("VoidBillProduceProductOption") = 1
        Answer(OnScreen(Sub(form)
                            ' Receipt type index 2 is the entry under which the OR receipt is
                            ' expected to be found.
                            Ctl(Of ComboBox)(form, "cboReceiptType").SelectedIndex = 2
                            Click(form, "cmdSearchBill")
                        End Sub),
               OnScreen(Sub(form)
                            AssertEqual("OR032017/7", Listed(form).Items(0).SubItems(1).Text, "Other-payment bill found")
                            AssertTrue(Ctl(Of CheckBox)(form, "chkPrintVoidReceipt").Checked, "Void receipt asked for")
                            Click(form, "xcmdSubmitVoidBill")
                        End Sub),
               Reply(VOID_BILL, DialogResult.Yes),
               Authorize("S07"),
               Press("cmdClose"))
        POSModule.VoidTransaction(New Data_POSAuthorize)
        CheckAnswered()

        ' The other-payment bill ends at status 13, its line at 4, and the void receipt is logged
        ' with its OR number.
        AssertEqual(13, Status(7), "Bill status")
        AssertEqual(4, Scalar("Select OrderStatusID From OrderDetail Where TransactionID = 7"), "Line status")
        AssertTrue(PrintLines().Contains("PrintVoidTransactionReceipt(7, 1, OR032017/7, 1, 1)"), "Void receipt printed")
    End Sub

    ''' <summary>
    ''' The production program searches the sale document type of the shop's payments only.
    ''' </summary>
    Public Sub SearchesProductionProgramReceipts()
        ' An AB bill and an OR bill both exist. With POSFrontProgramFor 1, the type list holds
        ' only the production entry and the search finds only OR032017/7.
        AddBill(1, 125)
        AddBill(7, 7, statusID:=11, docType:=20)
        clsUtilData.POSFrontProgramFor = 1
        Answer(OnScreen(Sub(form)
                            AssertEqual("Production Program", String.Join(",", Ctl(Of ComboBox)(form, "cboReceiptType").Items.Cast(Of String)), "Receipt types")
                            Click(form, "cmdSearchBill")
                        End Sub),
               OnScreen(Sub(form)
                            AssertEqual("OR032017/7", ListedReceipts(form), "Bills found")
                            Click(form, "cmdClose")
                        End Sub))
        POSModule.VoidTransaction(New Data_POSAuthorize)
        CheckAnswered()
    End Sub

    ''' <summary>
    ''' Member 1 has two credit-money payments: payment 100 of 60 on the sale date with 100 before
    ''' it, and payment 101 of 40 the next day with 40 before it. Voiding receipt CM032017/1
    ''' (payment 100) should give 101 back the 60, so 40 + 60 = 100. The bill paid by credit (pay
    ''' type 5) keeps status 2.
    ''' </summary>
    Public Sub VoidsCreditMoneyBill()
        AddBill(3, 127)
        AddLine(3, 1, 102, 2, 50)
        AddPay(3, 1, 5, 100)
        Exec("INSERT INTO Members VALUES (1, 'M001', 'Anong', 'Sukjai');" & _
             "INSERT INTO PayByCreditMoney(CMTransactionID, CMComputerID, TransactionID, ComputerID, PayID, PayAmount, PreviousCreditMoney, ReceiptYear, ReceiptMonth, ReceiptID, " & _
             "PaidStaffID, InsertDate, PayDate, MemberID) VALUES (100, 1, 3, 1, 1, 60, 100, 2017, 3, 1, 7, @p0, @p0, 1), (101, 1, 3, 1, 2, 40, 40, 2017, 3, 2, 7, @p1, @p1, 1)", _
             SaleDate, SaleDate.AddDays(1))
        Answer(OnScreen(Sub(form)
                            ' Index 1 of the receipt type list searches credit-money receipts.
                            Ctl(Of ComboBox)(form, "cboReceiptType").SelectedIndex = 1
                            Click(form, "cmdSearchBill")
                        End Sub),
               OnScreen(Sub(form)
                            AssertEqual("CM032017/1", Listed(form).Items(0).SubItems(1).Text, "Credit-money receipt found")
                            ' The third row, third column of the credit-money detail shows payment
                            ' 100's previous credit money.
                            AssertEqual("100.00", Ctl(Of ListView)(form, "lvwCMDetail").Items(2).SubItems(2).Text, "Previous credit money")
                            Click(form, "xcmdSubmitVoidBill")
                        End Sub),
               Reply(VOID_BILL, DialogResult.Yes),
               Authorize("S07", reasonIndex:=1),
               OnScreen(Sub(form)
                            AssertEqual(0, Listed(form).Items.Count, "Receipts listed after the void")
                            Click(form, "cmdClose")
                        End Sub))
        POSModule.VoidTransaction(New Data_POSAuthorize)
        CheckAnswered()

        ' Reason index 1 is ReasonID 2, whose text alone becomes VoidReason, since no note is
        ' typed here.
        AssertEqual("3 7 Customer left", Scalar("Select CONCAT(CreditMoneyStatusID, ' ', VoidStaffID, ' ', VoidReason) From PayByCreditMoney Where CMTransactionID = 100"), "Voided credit money")
        AssertEqual(100, Scalar("Select PreviousCreditMoney From PayByCreditMoney Where CMTransactionID = 101"), "Later payment's previous credit money")
        ' The bill's credit pay row reads Paid 0 after the void.
        AssertEqual(0, Scalar("Select Paid From PayDetail Where TransactionID = 3"), "Credit pay of the bill")
        ' The reason row is keyed by credit-money transaction 100, not by the bill.
        AssertEqual("2 22", Scalar("Select CONCAT(ReasonID, ' ', ReasonType) From OrderReasonDetail Where TransactionID = 100"), "Reason row")
        AssertEqual(2, Status(3), "The bill itself")
    End Sub

    ''' <summary>
    ''' A staff without the permission, a wrong password, a missing required note and a cancel
    ''' each end with the refusal and leave the bill as it was.
    ''' </summary>
    Public Sub RefusedAuthorizationChangesNothing()
        ' Four attempts on one bill, none of which voids it. Staff 8 lacks the permission, staff 7
        ' gives a wrong password, the note is left empty, and the last confirmation gets No. The
        ' first three each end with a NOT_ALLOWED message.
        AddBill(1, 125)
        AddLine(1, 1, 101, 1, 150)
        clsUtilData.POSShopProperty("RequiredNoteForVoidTransaction") = 1
        ' This is a custom step because Authorize always clicks OK when given a staff code, so it
        ' cannot check that OK stays disabled without the note.
        Dim noteMissing As Func(Of Form, Boolean) =
            Function(form As Form)
                If form.GetType().Name <> "frmAuthorizeStaff" Then
                    Return False
                End If
                Ctl(Of TextBox)(form, "txtStaffCode").Text = "S07"
                Ctl(Of TextBox)(form, "txtPassword").Text = "1234"
                AssertTrue(Not Ctl(Of Button)(form, "cmdOK").Enabled, "OK allowed without the required note")
                Click(form, "cmdCancel")
                Return True
            End Function
        Answer(Press("cmdSearchBill"),
               Press("xcmdSubmitVoidBill"), Reply(VOID_BILL, DialogResult.Yes), Authorize("S08", "5678", "note"), Reply(NOT_ALLOWED, DialogResult.OK),
               Press("xcmdSubmitVoidBill"), Reply(VOID_BILL, DialogResult.Yes), Authorize("S07", "wrong", "note"), Reply(NOT_ALLOWED, DialogResult.OK),
               Press("xcmdSubmitVoidBill"), Reply(VOID_BILL, DialogResult.Yes), noteMissing, Reply(NOT_ALLOWED, DialogResult.OK),
               Press("xcmdSubmitVoidBill"), Reply(VOID_BILL, DialogResult.No),
               Press("cmdClose"))
        POSModule.VoidTransaction(New Data_POSAuthorize)
        CheckAnswered()

        ' Nothing is written: status 2, line status 1, no reason rows and an empty print log.
        AssertEqual(2, Status(1), "Bill status")
        AssertEqual(1, Scalar("Select OrderStatusID From OrderDetail Where TransactionID = 1"), "Line status")
        AssertEqual(0, Scalar("Select Count(*) From OrderReasonDetail"), "Reason rows")
        AssertEqual(0, PrintLines().Length, "Prints")
    End Sub

    Public Sub AlreadyVoidedBillIsLeftAsItIs()
        AddBill(1, 125)
        AddLine(1, 1, 101, 1, 150)
        Answer(Press("cmdSearchBill"),
               OnScreen(Sub(form)
                            ' Another terminal voids the bill while it is on this screen.
                            Exec("Update OrderTransaction Set TransactionStatusID = 5 Where TransactionID = 1")
                            Click(form, "xcmdSubmitVoidBill")
                        End Sub),
               Reply(NOT_ALLOWED, DialogResult.OK),
               OnScreen(Sub(form)
                            ' The refused bill is dropped from the list.
                            AssertEqual(0, Listed(form).Items.Count, "Bills listed after the refusal")
                            Click(form, "cmdClose")
                        End Sub))
        POSModule.VoidTransaction(New Data_POSAuthorize)
        CheckAnswered()

        ' The refusal writes nothing: VoidStaffID stays 0, the line keeps status 1, and nothing
        ' prints.
        AssertEqual(0, Scalar("Select VoidStaffID From OrderTransaction Where TransactionID = 1"), "Void staff")
        AssertEqual(1, Scalar("Select OrderStatusID From OrderDetail Where TransactionID = 1"), "Line status")
        AssertEqual(0, PrintLines().Length, "Prints")
    End Sub

    ''' <summary>
    ''' A bill marked with a full tax invoice cannot be picked; one linked to an active full tax
    ''' invoice can be picked but not voided.
    ''' </summary>
    Public Sub FullTaxInvoiceBlocksTheBill()
        ' Bill 125 carries the full-tax flag, while bill 126 is linked to full tax invoice 9
        ' instead. POSCancelReceiptWhenNewFullTax is on for this test.
        AddBill(1, 125)
        AddLine(1, 1, 101, 1, 150)
        AddBill(2, 126)
        AddLine(2, 1, 101, 1, 150)
        Exec("Update OrderTransaction Set HasFullTaxInvoice = 1 Where TransactionID = 1;" & _
             "INSERT INTO OrderFullTaxInvoiceLink VALUES (2, 1, 1, 9, 1); INSERT INTO OrderTransactionFullTaxInvoice VALUES (9, 1, 8)")
        clsUtilData.POSCancelReceiptWhenNewFullTax = True
        ' Selecting index 0 shows the message, leaves the void button disabled and colours the
        ' bill red. Index 1 can be selected, but pressing void is refused.
        Answer(Press("cmdSearchBill"),
               SelectBill(0), Reply("ใบเสร็จมีการออกใบกำกับภาษีแล้ว", DialogResult.OK),
               OnScreen(Sub(form)
                            AssertTrue(Not Ctl(Of Button)(form, "xcmdSubmitVoidBill").Enabled, "Void allowed on a bill with a full tax invoice")
                            AssertEqual(Color.Red, Listed(form).Items(0).ForeColor, "Colour of the blocked bill")
                        End Sub),
               SelectBill(1), Press("xcmdSubmitVoidBill"), Reply(NOT_ALLOWED, DialogResult.OK),
               Press("cmdClose"))
        POSModule.VoidTransaction(New Data_POSAuthorize)
        CheckAnswered()

        ' Both bills keep status 2.
        AssertEqual(2, Status(1), "Bill marked with a full tax invoice")
        AssertEqual(2, Status(2), "Bill linked to a full tax invoice")
    End Sub

    ''' <summary>
    ''' The month and year come from the receipts on file, the number from the keypad, whose OK
    ''' searches.
    ''' </summary>
    Public Sub SearchesByBillNumberWithKeypad()
        ' The keys type 1, 2 and 6, then back drops the 6 and 5 follows, so the box reads 125. OK
        ' searches without a separate search click.
        AddBill(1, 125)
        AddLine(1, 1, 101, 1, 150)
        AddBill(2, 126)
        AddLine(2, 1, 101, 1, 150)
        Answer(OnScreen(Sub(form)
                            Dim monthYear As ComboBox = Ctl(Of ComboBox)(form, "cboBillFrontPart")
                            ' The list starts with a fixed first entry, followed by one month-year
                            ' per month with receipts, here only 032017.
                            AssertEqual("ไม่ระบุ,032017", String.Join(",", monthYear.Items.Cast(Of String)), "Months with receipts")
                            monthYear.SelectedIndex = 1
                            Ctl(Of RadioButton)(form, "optSearchBillByBillNumber").Checked = True
                            For Each key As String In {"cmdKeyBoard", "xcmdOne", "xcmdTwo", "xcmdSix", "xcmdKeypadBack", "xcmdFive", "xcmdKeypadOk"}
                                Ctl(Of Button)(form, key).PerformClick()
                            Next
                        End Sub),
               OnScreen(Sub(form)
                            AssertEqual("125", Ctl(Of TextBox)(form, "txtBillRearPart").Text, "Number typed")
                            AssertEqual("AB032017/125", ListedReceipts(form), "Bills found")
                            Click(form, "cmdClose")
                        End Sub))
        POSModule.VoidTransaction(New Data_POSAuthorize)
        CheckAnswered()
    End Sub

    ''' <summary>
    ''' With reference barcodes on, the search takes the typed reference: empty is refused, a
    ''' printed receipt number is parsed into its parts, and text that is not one finds nothing.
    ''' </summary>
    Public Sub SearchesByReference()
        ' Bill 126 has no lines but still counts as found.
        AddBill(1, 125)
        AddLine(1, 1, 101, 1, 150)
        AddBill(2, 126)
        clsUtilData.POSShopProperty("PrintReferenceBarCodeInReceipt") = ReferenceBarCodeSetting.enumHardwrite
        ' Each search switches to bill-number mode, types the reference and presses search.
        Dim searchFor = Function(reference As String) OnScreen(Sub(form)
                                                                   Ctl(Of RadioButton)(form, "optSearchBillByBillNumber").Checked = True
                                                                   Ctl(Of TextBox)(form, "txtBillReferenceNo").Text = reference
                                                                   Click(form, "cmdSearchBill")
                                                               End Sub)
        ' This step only counts the listed bills and clicks nothing, leaving the screen ready for
        ' the next search.
        Dim found = Function(count As Integer) OnScreen(Sub(form) AssertEqual(count, Listed(form).Items.Count, "Bills found"))
        ' An empty reference gives the FAILED message, and AB032017/125 finds and selects the
        ' bill. Header XY and the short month AB0317 find nothing, while AB032017-126, with a
        ' dash, finds one bill.
        Answer(searchFor(""), Reply(FAILED, DialogResult.OK),
               searchFor("AB032017/125"),
               OnScreen(Sub(form)
                            AssertEqual("AB032017/125", Listed(form).Items(0).SubItems(1).Text, "Bill found")
                            AssertEqual("AB032017/125", Ctl(Of Label)(form, "txtReceiptNumber").Text, "Bill selected")
                        End Sub),
               searchFor("XY032017/125"), found(0),
               searchFor("AB0317/125"), found(0),
               searchFor("AB032017-126"), found(1),
               Press("cmdClose"))
        POSModule.VoidTransaction(New Data_POSAuthorize)
        CheckAnswered()
    End Sub

End Class
