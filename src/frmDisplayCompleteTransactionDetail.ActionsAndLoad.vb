' Screens for finding a completed bill and acting on it: reprinting it, voiding it, cloning it
' into a new sale, or picking it for a product change. The Load handler decides which action
' button and search controls are visible, then fills the receipt-type combo. Setting that combo's
' index fires LoadReceiptNumberHeader, which reads the visibility already set, so the order of
' steps in Load matters. The array receiptHeaderType runs parallel to the combo items and turns
' the chosen index into a PaymentBy value. Action handlers work on the sel* fields and on
' dtSelectedBillDetail, which hold the currently selected bill.
Imports System.Data
Imports System.Data.SqlClient

Imports POSTypeClass
Imports FrontUtil
Imports FrontUtil.clsUtilData
Imports POSDBSQLFront
Imports POSAuthorizeAndMessageModule

Partial Friend Class frmDisplayCompleteTransactionDetail
    Inherits System.Windows.Forms.Form

#Region "Method for Credit Money"
    ''' <summary>
    ''' Fills the header text boxes from row selReceiptIndex of dtSearchTransaction, then loads the
    ''' credit money payment and shows it as labelled rows in lvwCMDetail. Each row's text goes in
    ''' the second column and its amount in the third, because a new ListViewItem already owns the
    ''' first column. Only row 0 of the loaded detail is used.
    ''' </summary>
    Private Sub InsertCMDetailInListView(ByVal cmTransID As Integer, ByVal cmComID As Integer)

        If IsDBNull(dtSearchTransaction.Rows(selReceiptIndex).Item("TransactionName")) = False Then
            txtCustomerName.Text = dtSearchTransaction.Rows(selReceiptIndex).Item("TransactionName")
        Else
            txtCustomerName.Text = ""
        End If

        If IsDBNull(dtSearchTransaction.Rows(selReceiptIndex).Item("PaidTime")) = False Then
            txtPaidTime.Text = pRoMiSeUtil.pRoMiSeUtil.FormatDateTimeForDisplay(dtSearchTransaction.Rows(selReceiptIndex).Item("PaidTime"), clsUtilData.StringFormat_DateTime, clsUtilData.CurrentCultureString)
        Else
            txtPaidTime.Text = ""
        End If
        txtReceiptNumber.Text = selReceiptNo


        ' The list is cleared after the query, so a query that returns no rows leaves the list
        ' empty and exits early.
        dtSelectedBillDetail = POSCompleteMySQL.GetPayByCreditMoneyDetail(clsVariable.POSDBUtil, clsVariable.POSConn, cmTransID, cmComID, POSMainProperty("FrontSystemType"))
        lvwCMDetail.Items.Clear()

        If dtSelectedBillDetail.Rows.Count = 0 Then
            Exit Sub
        End If

        Dim objLvwItem As ListViewItem
        Dim strTextShow As String
        Dim decOutStanding As Decimal

        If IsDBNull(dtSelectedBillDetail.Rows(0).Item("DocumentTypeHeader")) Then
            strTextShow = ""
        Else
            strTextShow = dtSelectedBillDetail.Rows(0).Item("DocumentTypeHeader")
        End If

        objLvwItem = New ListViewItem
        ' First row: the payment sequence number (PayID) followed by whichever of member code,
        ' first name and last name are not null, each after a space.
        strTextShow = POSLanguageFunction.GetLanguageText(23, 50, "การจ่ายเงินค้างครั้งที่") & " " & dtSelectedBillDetail.Rows(0).Item("PayID") & " " & _
                                POSLanguageFunction.GetLanguageText(23, 51, "ของ")
        If IsDBNull(dtSelectedBillDetail.Rows(0).Item("MemberCode")) = False Then
            strTextShow &= " " & dtSelectedBillDetail.Rows(0).Item("MemberCode")
        End If

        If IsDBNull(dtSelectedBillDetail.Rows(0).Item("MemberFirstName")) = False Then
            strTextShow &= " " & dtSelectedBillDetail.Rows(0).Item("MemberFirstName")
        End If
        If IsDBNull(dtSelectedBillDetail.Rows(0).Item("MemberLastName")) = False Then
            strTextShow &= " " & dtSelectedBillDetail.Rows(0).Item("MemberLastName")
        End If

        objLvwItem.SubItems.Add(Trim(strTextShow))
        objLvwItem.SubItems.Add("")
        lvwCMDetail.Items.Add(objLvwItem)

        objLvwItem = New ListViewItem
        If IsDBNull(dtSelectedBillDetail.Rows(0).Item("TransHeader")) Then
            strTextShow = ""
        Else
            strTextShow = dtSelectedBillDetail.Rows(0).Item("TransHeader")
        End If
        ' Second row: the source receipt number, built by GetReceiptHeader from the header text,
        ' the shop's receipt reset type and the receipt year, month and ID columns.
        strTextShow = POSLanguageFunction.GetLanguageText(23, 52, "ยอดค้างชำระจากใบเสร็จ") & " " & _
                        pRoMiSeUtil.pRoMiSeUtil.GetReceiptHeader(strTextShow, clsUtilData.POSResetReceiptType, dtSelectedBillDetail.Rows(0).Item("TransReceiptYear"), _
                                                                 dtSelectedBillDetail.Rows(0).Item("TransReceiptMonth"), dtSelectedBillDetail.Rows(0).Item("TransReceiptID"))
        objLvwItem.SubItems.Add(Trim(strTextShow))
        objLvwItem.SubItems.Add("")
        lvwCMDetail.Items.Add(objLvwItem)

        objLvwItem = New ListViewItem
        objLvwItem.SubItems.Add(POSLanguageFunction.GetLanguageText(23, 53, "ยอดค้างชำระเดิม"))
        ' decOutStanding starts at the previous outstanding amount and has this payment
        ' subtracted, giving the remaining balance.
        decOutStanding = dtSelectedBillDetail.Rows(0).Item("PreviousCreditMoney")
        objLvwItem.SubItems.Add(Format(dtSelectedBillDetail.Rows(0).Item("PreviousCreditMoney"), clsUtilData.StringFormat_Price))
        lvwCMDetail.Items.Add(objLvwItem)

        objLvwItem = New ListViewItem
        objLvwItem.SubItems.Add(POSLanguageFunction.GetLanguageText(23, 54, "ยอดชำระในงวดนี้"))
        decOutStanding -= dtSelectedBillDetail.Rows(0).Item("PayAmount")
        objLvwItem.SubItems.Add(Format(dtSelectedBillDetail.Rows(0).Item("PayAmount"), clsUtilData.StringFormat_Price))
        lvwCMDetail.Items.Add(objLvwItem)

        ' The remaining row appears only for a positive balance. For example, previous 1,000.00
        ' and payment 400.00 gives a 600.00 row, while a payment of 1,000.00 leaves 0 and adds no
        ' row.
        If decOutStanding > 0 Then
            objLvwItem = New ListViewItem
            objLvwItem.SubItems.Add(POSLanguageFunction.GetLanguageText(23, 55, "คงเหลือ"))
            objLvwItem.SubItems.Add(Format(decOutStanding, clsUtilData.StringFormat_Price))
            lvwCMDetail.Items.Add(objLvwItem)
        End If


    End Sub

#End Region


    Private Sub txtBillRearPart_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtBillRearPart.KeyPress

        ' Asc of the Enter key character is 13, the same value as Keys.Enter, so Enter starts a
        ' search even when the box is blank.
        Select Case Asc(e.KeyChar)
            Case Keys.Enter
                cmdSearchBill.PerformClick()
        End Select
    End Sub
    Private Sub xcmdSubmitVoidBill_ButtonClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles xcmdSubmitVoidBill.Click

        ' Credit money bills use their own void routine. Either routine returning False stops here
        ' and keeps the selection and the screen unchanged. Any other receipt type voids nothing
        ' but still goes on to reset and search again.
        Select Case selectSearchReceiptType
            Case PaymentBy.ByCash, PaymentBy.ByOtherPayment
                If ReprintAndVoidModule.VoidTransactionBill(clsVariable, Me, selTransID, selComID, selTransShopID, selReceiptNo, _
                                                            selectSearchReceiptType, chkPrintVoidReceipt.Checked) = False Then
                    Exit Sub
                End If
            Case PaymentBy.CreditMoney
                If ReprintAndVoidModule.VoidCreditMoneyBill(clsVariable, selTransID, selComID, selTransShopID, selReceiptNo, _
                                                         selectSearchReceiptType, chkPrintVoidReceipt.Checked) = False Then
                    Exit Sub
                End If
        End Select

        ClearTransactionControl()
        grbDisplayTransactionDetail.Text = POSLanguageFunction.GetLanguageText(23, 56, "รายละเอียดของบิลที่เลือก")

        lblBillPrice.Text = "0.00"
        ' Setting -1 clears the selected bill IDs. The void button stays off until another bill is
        ' selected.
        selTransID = -1
        selComID = -1
        xcmdSubmitVoidBill.Enabled = False


        ' Runs the search again so the list reflects the bill's new state.
        cmdSearchBill.PerformClick()

    End Sub
    Private Sub ClearTransactionControl()


        txtReceiptNumber.Text = ""
        txtCustomerName.Text = ""
        txtPaidTime.Text = ""
        lvwShowBillDetail.Items.Clear()

    End Sub

    ''' <summary>
    ''' Passes the current selection, the authorize setting and the small-receipt option through to
    ''' the shared reprint routine. No check is made here that a bill is selected.
    ''' </summary>
    Private Sub xcmdReprintBill_ButtonClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles xcmdReprintBill.Click

        ReprintAndVoidModule.ReprintTransaction(clsVariable, selTransID, selComID, selReceiptNo, selTransactionStatus, selSaleMode, _displayAuthorize, selectSearchReceiptType, chkPrintInSmallReceipt.Checked)

    End Sub

    ''' <summary>
    ''' Rejects the selected bill if a clone sale mode is set (non-zero) and differs from the bill's
    ''' sale mode. It also rejects it if the void-transaction lookup returns any row, or if any
    ''' detail line has one of the listed ProductSetType values. Only when every check passes does
    ''' it set the selection flags and close the form. The flags stay on the form after Close.
    ''' </summary>
    Private Sub xcmdCloneTransaction_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles xcmdCloneTransaction.Click
        Dim dtCheckTransaction As DataTable
        Dim i As Integer

        'Check if this transaction comes from create transaction from void order.

        If _cloneToSaleMode <> 0 And _cloneToSaleMode <> selSaleMode Then
            POSFrontAuthorizeAndMessage.MessageDialog(POSLanguageFunction.GetLanguageText(23, 72, "Can not select this bill because it is difference sale mode."), _
                                                       POSLanguageFunction.GetLanguageText(23, 64, "ผิดพลาด"), MessageBoxIcon.Exclamation)
            Exit Sub
        End If

        ' The receipt type is passed as its numeric value converted to a string. A single returned
        ' row is enough to block the clone.
        dtCheckTransaction = POSManageTransactionHistory.GetCreateTransactionFromVoidTransaction(clsVariable.POSDBUtil, clsVariable.POSConn, selTransID, selComID, CStr(ReceiptType.ReceivedChange))
        If dtCheckTransaction.Rows.Count <> 0 Then
            POSFrontAuthorizeAndMessage.MessageDialog(POSLanguageFunction.GetLanguageText(23, 65, "ใบเสร็จดังกล่าวมีการสร้างรายการให้ใบเสร็จอื่นเสร็จเรียบร้อยแล้ว ไม่สามารถให้เลือกได้"), _
                                                        POSLanguageFunction.GetLanguageText(23, 64, "ผิดพลาด"), MessageBoxIcon.Exclamation)

            Exit Sub
        End If

        ' Scans every line of the selected bill. The first line with a blocked ProductSetType
        ' shows its message and stops, so a bill with several such lines shows one message.
        For i = 0 To dtSelectedBillDetail.Rows.Count - 1
            Select Case dtSelectedBillDetail.Rows(i).Item("ProductSetType")
                Case 18, 17, 4
                    POSFrontAuthorizeAndMessage.MessageDialog(POSLanguageFunction.GetLanguageText(23, 62, "ใบเสร็จใบนี้มีรายการประเภท Package โปรแกรมไม่อนุญาตให้มีการสร้างรายการจากใบนี้ กรุณาเลือกใบเสร็จอื่น"), _
                                                        POSLanguageFunction.GetLanguageText(23, 64, "ผิดพลาด"), MessageBoxIcon.Exclamation)
                    Exit Sub
                Case -4, -17, -2, -15
                    POSFrontAuthorizeAndMessage.MessageDialog(POSLanguageFunction.GetLanguageText(23, 63, "ใบเสร็จใบนี้มีการใช้สินค้าใน Package โปรแกรมไม่อนุญาตให้มีการสร้างรายการจากใบนี้ กรุณาเลือกใบเสร็จอื่น"), _
                                                        POSLanguageFunction.GetLanguageText(23, 64, "ผิดพลาด"), MessageBoxIcon.Exclamation)
                    Exit Sub
            End Select
        Next

        _hasSelectTransaction = True

        ' Carries the checkbox state out with the selection.
        If chkAlreadyPrintCloneOrder.Checked = True Then
            _alreadySubmitCloneOrder = True
        Else
            _alreadySubmitCloneOrder = False
        End If

        Me.Close()
    End Sub

    Private Sub xcmdChangeProduct_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles xcmdChangeProduct.Click

        ' Unlike cloning, choosing a bill for a product change runs no checks before flagging the
        ' selection and closing.
        _hasSelectTransaction = True
        Me.Close()

    End Sub

    ''' <summary>
    ''' Used when the front program is the production variant. If the shop has no payment document
    ''' type, it falls back to the normal combo loading. Otherwise the combo gets a single entry
    ''' mapped to ByOtherPayment.
    ''' </summary>
    Private Sub LoadReceiptTypeIntoComboForProductionProgram()
        Dim dtResult As DataTable

        dtResult = POSManageTransaction.ProductionProgram_GetDocumentTypeForPayment(clsVariable.POSDBUtil, clsVariable.POSConn, clsUtilData.POSShopID)

        If dtResult.Rows.Count = 0 Then
            LoadReceiptTypeIntoCombo()
        Else
            cboReceiptType.Items.Add("Production Program")
            ' Keeps receiptHeaderType one-to-one with the combo items so that index 0 resolves to
            ' ByOtherPayment in SelectedIndexChanged.
            ReDim receiptHeaderType(0)
            receiptHeaderType(0) = PaymentBy.ByOtherPayment
            cboReceiptType.Visible = True

            ' Only the first returned row's document type is used, even if the query returns
            ' several.
            strOtherPaymentDocType = dtResult.Rows(0).Item("SaleDocumentTypeID")

            ' Fires SelectedIndexChanged, so receiptHeaderType must already be filled at this
            ' point.
            cboReceiptType.SelectedIndex = 0
        End If
    End Sub

    ''' <summary>
    ''' Adds the cash entry to the combo, then adds credit money and other-payment entries only when
    ''' the pay type table allows them for the current display purpose. Each combo entry gets a
    ''' matching PaymentBy value at the same index in receiptHeaderType.
    ''' </summary>
    Private Sub LoadReceiptTypeIntoCombo()
        Dim availCreditMoneyExist As Boolean = False
        Dim availOtherReceipt As Boolean = False
        Dim i As Integer

        For i = 0 To dtPOSPayType.Rows.Count - 1
            ' Pay type 5 makes the credit money entry available, except when the form is used for
            ' cloning.
            If dtPOSPayType.Rows(i).Item("PayTypeID") = 5 Then
                Select Case _displayFor
                    Case DisplayCompleteTransactionFor.ForCloneTransaction
                        ' Don't add credit money type. 
                        ' This user has no right to clone transaction from open credit money bill.
                    Case Else
                        availCreditMoneyExist = True

                End Select

            ElseIf dtPOSPayType.Rows(i).Item("IsOtherReceipt") <> PayTypeIsOtherReceipt.No Then
                Select Case _displayFor
                    Case DisplayCompleteTransactionFor.ForReprint
                        ' For reprint, an other-receipt pay type counts only if it is marked to
                        ' print its other receipt. For void, clone and change product, any
                        ' other-receipt pay type counts.
                        If dtPOSPayType.Rows(i).Item("IsPrintOtherReceipt") = PayTypeIsPrintOtherReceipt.Yes Then
                            availOtherReceipt = True
                        End If
                    Case DisplayCompleteTransactionFor.ForVoid, DisplayCompleteTransactionFor.ForCloneTransaction, DisplayCompleteTransactionFor.ForChangeProduct
                        ' Search in all paytype.
                        availOtherReceipt = True
                End Select
            End If
        Next

        ' When only the cash entry exists, a plain label is shown instead of the combo. The combo
        ' is still filled so that index 0 maps to ByCash.
        lblReceiptTypeNormal.Visible = Not (availCreditMoneyExist Or availOtherReceipt)
        cboReceiptType.Visible = availCreditMoneyExist Or availOtherReceipt

        cboReceiptType.Items.Add(POSLanguageFunction.GetLanguageText(23, 57, "ใบเสร็จรับเงินสินค้าและบริการ"))

        i = 0
        ReDim receiptHeaderType(i)
        receiptHeaderType(i) = PaymentBy.ByCash
        If availCreditMoneyExist = True Then
            cboReceiptType.Items.Add(POSLanguageFunction.GetLanguageText(23, 58, "ใบเสร็จรับเงินจากเงินเชื่อ"))
            i += 1
            ' ReDim Preserve grows the array by one while keeping earlier entries. This keeps the
            ' array aligned with the combo. For example, with other receipts but no credit money
            ' the array is {ByCash, ByOtherPayment}.
            ReDim Preserve receiptHeaderType(i)
            receiptHeaderType(i) = PaymentBy.CreditMoney
        End If
        If availOtherReceipt = True Then
            cboReceiptType.Items.Add(POSLanguageFunction.GetLanguageText(23, 59, "ใบเสร็จรับเงินจากการจ่ายเงินอื่นๆ "))
            i += 1
            ReDim Preserve receiptHeaderType(i)
            receiptHeaderType(i) = PaymentBy.ByOtherPayment

            ' The list of other-payment document types is built only when that entry exists.
            Call SetOtherPaymentDocTypeString()
        End If

        ' Selecting the first entry triggers LoadReceiptNumberHeader for ByCash.
        cboReceiptType.SelectedIndex = 0
    End Sub

    ''' <summary>
    ''' Builds strOtherPaymentDocType as a comma-separated list of SaleDocumentTypeID values allowed
    ''' for the current display purpose. It starts from an empty string, so the list ends up empty
    ''' when nothing qualifies.
    ''' </summary>
    Private Sub SetOtherPaymentDocTypeString()
        Dim dtResult As DataTable
        Dim i As Integer
        Dim blnChoose As Boolean
        Dim foundRow() As DataRow

        dtResult = POSCompleteMySQL.ListOfOtherPaymentReceiptDocType(clsVariable.POSDBUtil, clsVariable.POSConn)

        strOtherPaymentDocType = ""
        For i = 0 To dtResult.Rows.Count - 1

            Select Case _displayFor
                Case DisplayCompleteTransactionFor.ForReprint
                    'Check only valid paytype for this program for reprint only.
                    foundRow = dtPOSPayType.Select("PayTypeID = " & dtResult.Rows(i).Item("PayTypeID"))
                    ' For reprint, a document type whose pay type is missing from dtPOSPayType is
                    ' skipped. One whose pay type is flagged anything other than No for printing
                    ' other receipts is kept.
                    If foundRow.Length = 0 Then
                        blnChoose = False
                    Else
                        If foundRow(0).Item("IsPrintOtherReceipt") <> PayTypeIsPrintOtherReceipt.No Then
                            blnChoose = True
                        Else
                            blnChoose = False
                        End If
                    End If
                Case DisplayCompleteTransactionFor.ForVoid, DisplayCompleteTransactionFor.ForCloneTransaction, DisplayCompleteTransactionFor.ForChangeProduct
                    ' Look for all paytype.
                    blnChoose = True
            End Select


            If blnChoose = True Then
                strOtherPaymentDocType &= dtResult.Rows(i).Item("SaleDocumentTypeID") & ", "
            End If
        Next

        If strOtherPaymentDocType <> "" Then
            ' Drops the trailing ", ". For example, IDs 3 and 7 build "3, 7, ", which is trimmed
            ' to "3, 7".
            strOtherPaymentDocType = Mid(strOtherPaymentDocType, 1, Len(strOtherPaymentDocType) - 2)
        End If
    End Sub

    Private Sub txtBillReferenceNo_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtBillReferenceNo.Enter
        ' Clicking into the reference box switches the search to bill-number mode.
        optSearchBillByDate.Checked = False
        optSearchBillByBillNumber.Checked = True
    End Sub

    Private Sub txtBillReferenceNo_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtBillReferenceNo.KeyPress
        Select Case Asc(e.KeyChar)
            Case Keys.Enter
                ' A blank or all-space reference is ignored, so Enter does not search on empty
                ' input.
                If Trim(txtBillReferenceNo.Text) <> "" Then
                    cmdSearchBill.PerformClick()
                End If
        End Select
    End Sub

    ''' <summary>
    ''' Sets up the form for its display purpose. Each purpose shows one action button, disabled
    ''' until a bill is chosen, and picks the shop setting that limits the search time.
    ''' </summary>
    Private Sub frmDisplayCompleteTransactionDetail_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim blnUseBarCode As Boolean
        Dim intSearchTimeType As Integer

        dtpBillStartDate.Value = POSCurrentDate.Date
        dtpBillEndDate.Value = POSCurrentDate.Date

        cmdSelectBill.Enabled = False
        _hasSelectTransaction = False
        xcmdReprintBill.Visible = False
        xcmdSubmitVoidBill.Visible = False
        xcmdCloneTransaction.Visible = False
        xcmdChangeProduct.Visible = False

        Select Case _displayFor
            Case DisplayCompleteTransactionFor.ForReprint
                chkIncludeVoidTransaction.Visible = True

                xcmdReprintBill.Visible = True
                xcmdReprintBill.Enabled = False

                ' Only reprint can include voided bills and reads its own time setting. Void,
                ' clone and change product all share VoidSearchTimeCondition.
                intSearchTimeType = POSShopProperty("ReprintSearchTimeCondition")
            Case DisplayCompleteTransactionFor.ForVoid
                chkIncludeVoidTransaction.Visible = False
                xcmdSubmitVoidBill.Visible = True
                xcmdSubmitVoidBill.Enabled = False

                intSearchTimeType = POSShopProperty("VoidSearchTimeCondition")
            Case DisplayCompleteTransactionFor.ForCloneTransaction
                chkIncludeVoidTransaction.Visible = False
                xcmdCloneTransaction.Visible = True
                xcmdCloneTransaction.Enabled = False

                intSearchTimeType = POSShopProperty("VoidSearchTimeCondition")
            Case DisplayCompleteTransactionFor.ForChangeProduct
                chkIncludeVoidTransaction.Visible = False
                xcmdChangeProduct.Visible = True
                xcmdChangeProduct.Enabled = False

                intSearchTimeType = POSShopProperty("VoidSearchTimeCondition")
        End Select


        ' A setting of 0 means no barcode reference, so the split front/rear bill number fields
        ' stay in use. Any other value replaces them with the single reference box.
        Select Case POSShopProperty("PrintReferenceBarCodeInReceipt")
            Case 0
                blnUseBarCode = False
                txtBillReferenceNo.Visible = False
            Case Else
                optSearchBillByBillNumber.Visible = True
                cboBillFrontPart.Visible = False
                lblBillNumberSeparator.Visible = False
                txtBillRearPart.Visible = False
                txtBillReferenceNo.Visible = True

                blnUseBarCode = True

        End Select

        ' Time setting 1 or 2 locks the search to today and hides the split bill number fields.
        ' Without the barcode box, the bill-number option is hidden too, the bill list is
        ' stretched into the search button's place, and the button moves to where the end date
        ' picker was.
        Select Case intSearchTimeType
            Case 1, 2
                dtpBillStartDate.Value = POSCurrentDate.Date
                dtpBillEndDate.Value = POSCurrentDate.Date

                lblToDate.Visible = False
                dtpBillStartDate.Enabled = False
                dtpBillEndDate.Visible = False

                cboBillFrontPart.Visible = False
                lblBillNumberSeparator.Visible = False
                txtBillRearPart.Visible = False

                If blnUseBarCode = False Then
                    optSearchBillByBillNumber.Visible = False
                    lvwBillNumber.Top = cmdSearchBill.Top
                    lvwBillNumber.Height += cmdSearchBill.Height
                    cmdSearchBill.Location = dtpBillEndDate.Location

                    chkIncludeVoidTransaction.Top = cmdSearchBill.Top + cmdSearchBill.Height - chkIncludeVoidTransaction.Height
                End If

        End Select


        'Load Header of receipt into combo box
        Select Case POSFrontProgramFor
            Case 1
                ' Must run after the visibility changes above, because the combo selection calls
                ' LoadReceiptNumberHeader, which checks which search controls are visible.
                LoadReceiptTypeIntoComboForProductionProgram()
            Case Else
                Call LoadReceiptTypeIntoCombo()
        End Select

        grbNumberKeyPad.Visible = False

        ' The on-screen keyboard targets the rear bill number box first, then the reference box.
        ' It is hidden when neither box is visible.
        If txtBillRearPart.Visible = True Then
            txtTarget = txtBillRearPart
            cmdKeyBoard.Visible = True
        ElseIf txtBillReferenceNo.Visible = True Then
            txtTarget = txtBillReferenceNo
            cmdKeyBoard.Visible = True
        Else
            cmdKeyBoard.Visible = False
        End If

    End Sub

    ''' <summary>
    ''' Rebuilds the year-month list for the split bill number, then sets the search mode. It also
    ''' switches between the sale detail list and the credit money list to match the receipt type.
    ''' </summary>
    Private Sub LoadReceiptNumberHeader(ByVal receiptType As POSTypeClass.PaymentBy)

        Dim dtYearMonthOfReceiptNumber As DataTable
        Dim i As Integer
        Dim strYearMonth As String

        ' The year-month list is built only when bill-number search is shown with split fields
        ' rather than the barcode reference box.
        If optSearchBillByBillNumber.Visible = True And txtBillReferenceNo.Visible = False Then
            cboBillFrontPart.Items.Clear()

            Select Case receiptType
                Case POSTypeClass.PaymentBy.ByCash
                    dtYearMonthOfReceiptNumber = POSCompleteMySQL.GetAvailableYearMonthOfReceipt(clsVariable.POSDBUtil, clsVariable.POSConn, PaymentDetailType.Sale)
                Case POSTypeClass.PaymentBy.CreditMoney
                    dtYearMonthOfReceiptNumber = POSCompleteMySQL.GetAvailableYearMonthOfCreditMoneyReceipt(clsVariable.POSDBUtil, clsVariable.POSConn)
                Case POSTypeClass.PaymentBy.ByOtherPayment
                    dtYearMonthOfReceiptNumber = POSCompleteMySQL.GetAvailableYearMonthOfOtherReceiptHeader(clsVariable.POSDBUtil, clsVariable.POSConn)
                Case Else
                    ' An unknown receipt type gets an empty table, so the list holds only the
                    ' leading placeholder entry.
                    dtYearMonthOfReceiptNumber = New DataTable
            End Select

            If dtYearMonthOfReceiptNumber.Rows.Count > 0 Then
                For i = 0 To dtYearMonthOfReceiptNumber.Rows.Count - 1
                    ' Months below 10 get a leading zero so every entry starts with two month
                    ' digits. For example, month 3 gives "03" followed by the year, and month 11
                    ' gives "11" followed by the year.
                    If dtYearMonthOfReceiptNumber.Rows(i).Item("ReceiptMonth") < 10 Then
                        strYearMonth = "0" & dtYearMonthOfReceiptNumber.Rows(i).Item("ReceiptMonth") & dtYearMonthOfReceiptNumber.Rows(i).Item("ReceiptYear")
                    Else
                        strYearMonth = dtYearMonthOfReceiptNumber.Rows(i).Item("ReceiptMonth") & dtYearMonthOfReceiptNumber.Rows(i).Item("ReceiptYear")
                    End If

                    cboBillFrontPart.Items.Add(strYearMonth)
                Next i
            End If

            ' The placeholder text (language entry 23, 60) is inserted at index 0 and selected, so
            ' the real year-month values start at index 1.
            cboBillFrontPart.Items.Insert(0, POSLanguageFunction.GetLanguageText(23, 60, "ไม่ระบุ"))
            cboBillFrontPart.SelectedIndex = 0
            txtBillRearPart.Text = ""
        End If
        ' Without the reference box, the search falls back to date mode. With it, bill-number mode
        ' is chosen and the box gets focus.
        If txtBillReferenceNo.Visible = False Then
            optSearchBillByDate.Checked = True
        Else
            optSearchBillByBillNumber.Checked = True
            txtBillReferenceNo.Select()
        End If

        Select Case receiptType
            Case POSTypeClass.PaymentBy.ByCash, POSTypeClass.PaymentBy.ByOtherPayment
                lvwBillNumber.Items.Clear()

                'Show items into list view lvwShowBillDetail
                lvwShowBillDetail.Items.Clear()
                ' Cash and other-payment receipts show item lines and the total price. Credit
                ' money hides both and shows its own list instead.
                lvwShowBillDetail.Visible = True
                lvwCMDetail.Visible = False
                lblBillTotalPrice.Visible = True
                lblBillPrice.Visible = True
            Case POSTypeClass.PaymentBy.CreditMoney
                lvwCMDetail.Items.Clear()

                'Show detail of credit money into list view lvwCMDetail
                lvwShowBillDetail.Visible = False
                lvwCMDetail.Visible = True
                lblBillTotalPrice.Visible = False
                lblBillPrice.Visible = False
        End Select
    End Sub

    Private Sub cboReceiptType_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboReceiptType.SelectedIndexChanged
        ' Uses the parallel array to turn the combo index into a receipt type. The array must be
        ' filled before any index is set.
        Call LoadReceiptNumberHeader(receiptHeaderType(cboReceiptType.SelectedIndex))
    End Sub

    Private Sub SetControlPropertyInForm()
        Call SetTextInControl()
    End Sub


End Class
