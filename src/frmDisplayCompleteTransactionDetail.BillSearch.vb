' Lets the user find a completed bill for reprint, void, product change or cloning, then choose
' one to see its detail. The search button picks time and computer limits from shop settings,
' builds a list of allowed receipt types, and runs one of three searches: by reference or barcode
' text, by bill number parts, or by date range. Results go into the shared table
' dtSearchTransaction and into lvwBillNumber row for row. Selecting a list row reads that same
' table row by index, loads its detail and enables or blocks the action buttons. The search must
' therefore run before a selection, and selectSearchReceiptType must stay as the search left it.
Imports POSMySQL.POSCompleteMySQL
Imports POSMySQL.POSWarehouseMySQL
Imports POSMySQL.POSCurrencyExchangeMySQL
Imports POSMySQL.POSMessageMySQL
Imports POSMySQL.POSRedeemPointMySQL
Imports POSMySQL.POSTableMySQL
Imports POSMySQL.POSUtil
Imports pRoMiSeUtil.pRoMiSeUtil
Imports pRoMiSeProgramProperty.pRoMiSeProgrameConstant
Imports pRoMiSeProgramProperty.POSFrontTableConstant
Imports pRoMiSeProgramProperty.POSFrontUpdateinMySQLConstant
Imports POSTypeClass.POSConstantClass
Imports FrontUtil
Imports FrontUtil.clsUtilData
Imports FrontUtil.POSShopType
Imports POSTypeClass
Imports POSAuthorizeAndMessageModule
Imports POSManagePTTFeature.ManagePTTFormFunc
Imports POSCAsianFeature.clsCAsianFunction
Imports POSExportDataToOtherSystem.POSOrderProcessMySQL.clsOrderProcessMySQL

Partial Class frmDisplayCompleteTransactionDetail
    Inherits System.Windows.Forms.Form

    'Copy variable pointer

    Private Sub cmdClose_ButtonClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdClose.Click
        ' Clears the selection flag so that closing through this button leaves no transaction
        ' marked as chosen.
        _hasSelectTransaction = False
        Me.Close()
    End Sub

    ''' <summary>
    ''' Runs a full search. It checks input, sets the time and computer limits and the allowed
    ''' receipt types, and calls the search that fits the chosen mode and payment kind. It then
    ''' post-processes the table, rebuilds the list, and selects the bill itself when exactly one is
    ''' found.
    ''' </summary>
    Private Sub cmdSearchBill_ButtonClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSearchBill.Click
        ' A single space is kept as the receipt-type filter whenever no case below matches, for
        ' example for credit money or for a purpose that is not listed.
        Const ALL_RECEIPT_TYPE As String = " "
        Dim strAllowReceiptType As String
        Dim receiptHeaderColor As System.Drawing.Color
        Dim i As Integer

        Dim tmpReceiptHeader As String
        Dim tmpReceiptNo As Integer
        Dim tmpReceiptMonth As Integer
        Dim tmpReceiptYear As Integer

        Dim tmppaiddate As String
        Dim tmptableno As String
        Dim tmpReceiptID As String
        Dim strListReceiptDocType As String

        Dim tmpdtFromBill, tmpdtToBill As Date

        Dim timeCondition As Integer
        Dim computerCondition As Integer

        ' In reference-number mode, empty text is rejected before any search runs, and focus goes
        ' back to the text box.
        If optSearchBillByBillNumber.Checked = True And Trim(txtBillReferenceNo.Text) = "" And txtBillReferenceNo.Visible = True Then
            POSFrontAuthorizeAndMessage.MessageDialog( _
                                            POSLanguageFunction.GetLanguageText(23, 74, "กรุณาใส่หมายเลขอ้างอิงที่ต้องการค้นหาก่อน"), _
                                            POSLanguageFunction.GetLanguageText(23, 64, "ผิดพลาด"), _
                                            MessageBoxIcon.Exclamation)
            txtBillReferenceNo.Select()
            Exit Sub
        End If

        ' The combo's index is mapped through receiptHeaderType, so the combo items must stay in
        ' the same order as that array. The result is kept in a field because
        ' cmdSelectBill_ButtonClick branches on it later.
        selectSearchReceiptType = receiptHeaderType(cboReceiptType.SelectedIndex)
        ' A fresh empty table replaces the old results. Any path below that assigns nothing, such
        ' as neither search option being checked, ends with an empty list.
        dtSearchTransaction = New DataTable
        ' Reprint and change product read one pair of shop settings, while void and clone read
        ' another. For any other purpose both limits stay 0.
        Select Case _displayFor
            Case DisplayCompleteTransactionFor.ForReprint, DisplayCompleteTransactionFor.ForChangeProduct
                timeCondition = POSShopProperty("ReprintSearchTimeCondition")
                computerCondition = POSShopProperty("ReprintSearchComputerCondition")
            Case DisplayCompleteTransactionFor.ForVoid, DisplayCompleteTransactionFor.ForCloneTransaction
                timeCondition = POSShopProperty("VoidSearchTimeCondition")
                computerCondition = POSShopProperty("VoidSearchComputerCondition")
        End Select

        strAllowReceiptType = ALL_RECEIPT_TYPE

        ' Builds a comma-separated list of receipt type codes. For example, cash with ForVoid and
        ' the void box checked gives "ReceivedChange, ReceivedChangeVoid, PaidReceiptVoid" as
        ' numbers. Clone searches only voided types, and change product never includes voided
        ' ones.
        Select Case selectSearchReceiptType
            Case PaymentBy.Cash
                Select Case _displayFor
                    Case DisplayCompleteTransactionFor.ForVoid, DisplayCompleteTransactionFor.ForReprint
                        strAllowReceiptType = CStr(ReceiptType.ReceivedChange)
                        If chkIncludeVoidTransaction.Checked Then
                            strAllowReceiptType = strAllowReceiptType & ", " & CStr(ReceiptType.ReceivedChangeVoid) & ", " & CStr(ReceiptType.PaidReceiptVoid)
                        End If
                    Case DisplayCompleteTransactionFor.ForChangeProduct
                        strAllowReceiptType = CStr(ReceiptType.ReceivedChange)
                    Case DisplayCompleteTransactionFor.ForCloneTransaction
                        strAllowReceiptType = CStr(ReceiptType.ReceivedChangeVoid) & ", " & CStr(ReceiptType.PaidReceiptVoid)
                End Select
            ' For other payments, only reprint can add voided receipts. Void and change product
            ' see only normal receipts, and clone sees only voided ones.
            Case PaymentBy.Other
                Select Case _displayFor
                    Case DisplayCompleteTransactionFor.ForReprint
                        strAllowReceiptType = CStr(ReceiptType.NormalGiveCash)
                        If chkIncludeVoidTransaction.Checked Then
                            strAllowReceiptType = strAllowReceiptType & ", " & CStr(ReceiptType.VoidGiveCash) & ", " & CStr(ReceiptType.VoidTaxInvoiceBill)
                        End If
                    Case DisplayCompleteTransactionFor.ForVoid, DisplayCompleteTransactionFor.ForChangeProduct
                        strAllowReceiptType = CStr(ReceiptType.NormalGiveCash)
                    Case DisplayCompleteTransactionFor.ForCloneTransaction
                        strAllowReceiptType = CStr(ReceiptType.VoidGiveCash) & ", " & CStr(ReceiptType.VoidTaxInvoiceBill)
                End Select
        End Select

        ' Reference mode is used when the text box is visible. Otherwise the number is built from
        ' the front-part combo and the rear-part text box.
        If optSearchBillByBillNumber.Checked Then
            If txtBillReferenceNo.Visible = True Then

                '27 Oct 2017
                If dtpBillStartDate.Visible = True Then
                    tmpdtFromBill = dtpBillStartDate.Value
                Else
                    tmpdtFromBill = Nothing
                End If

                If dtpBillEndDate.Visible = True Then
                    tmpdtToBill = dtpBillEndDate.Value
                Else
                    tmpdtToBill = Nothing
                End If

                ' The shop setting decides whether the reference text is parsed as a printed
                ' barcode (header, six digits, separator, number) or passed through unchanged as a
                ' reference number.
                Select Case POSShopProperty("PrintReferenceBarCodeInReceipt")
                    Case ReferenceBarCodeSetting.enumHardwrite, ReferenceBarCodeSetting.enumPrintSaleDate
                        tmpReceiptID = ""
                        ' If the text does not parse, the table is left empty. The list then stays
                        ' blank and the text is selected for retyping further down.
                        If RetrieveReceiptNoDetailFromBarCode(tmpReceiptID, tmpReceiptYear, tmpReceiptMonth, tmpReceiptNo) = False Then
                            'Clear datatable
                            dtSearchTransaction = New DataTable
                        Else
                            Select Case selectSearchReceiptType
                                Case PaymentBy.Cash
                                    ' Every cash search sends the same two document types as a
                                    ' comma-separated list.
                                    strListReceiptDocType = CStr(PaymentDetailType.Sale) & ", " & CStr(PaymentDetailType.User)
                                    ' The cash search passes True with sale and user document
                                    ' types, while the other-payment call passes False with
                                    ' strOtherPaymentDocType. Both use the parsed year, month,
                                    ' number and header.
                                    dtSearchTransaction = SearchListOfPaidBillByBillNumber(clsVariable.POSDBUtil, clsVariable.POSConn, _
                                                                                              tmpReceiptYear, tmpReceiptMonth, _
                                                                                              tmpReceiptNo, tmpReceiptID, _
                                                                                              POSShopID, _
                                                                                              tmpdtFromBill, tmpdtToBill, _
                                                                                              POSMainProperty("FrontSystemType"), _
                                                                                              True, strListReceiptDocType, _
                                                                                              strAllowReceiptType, timeCondition, _
                                                                                              computerCondition, POSCurrentSessionID, POSComputerID)

                                ' Credit money has no reference search, so this mode always gives
                                ' an empty result for it.
                                Case PaymentBy.CreditMoney
                                    dtSearchTransaction = New DataTable

                                Case PaymentBy.Other
                                    dtSearchTransaction = SearchListOfPaidBillByBillNumber(clsVariable.POSDBUtil, clsVariable.POSConn, _
                                                                                            tmpReceiptYear, tmpReceiptMonth, _
                                                                                            tmpReceiptNo, tmpReceiptID, _
                                                                                            POSShopID, _
                                                                                            tmpdtFromBill, tmpdtToBill, _
                                                                                            POSMainProperty("FrontSystemType"), _
                                                                                            False, strOtherPaymentDocType, strAllowReceiptType, _
                                                                                            timeCondition, computerCondition, POSCurrentSessionID, POSComputerID)
                            End Select
                        End If
                    ' Any other barcode setting sends the trimmed text as a whole reference
                    ' number, with no parsing.
                    Case Else
                        Select Case selectSearchReceiptType
                            Case PaymentBy.Cash
                                strListReceiptDocType = CStr(PaymentDetailType.Sale) & ", " & CStr(PaymentDetailType.User)
                                dtSearchTransaction = SearchListOfPaidBillByBillReferenceNo(clsVariable.POSDBUtil, clsVariable.POSConn, _
                                                                         Trim(txtBillReferenceNo.Text), _
                                                                         tmpdtFromBill, tmpdtToBill, _
                                                                         POSShopID, _
                                                                         POSMainProperty("FrontSystemType"), _
                                                                         True, strListReceiptDocType, _
                                                                         strAllowReceiptType, timeCondition, _
                                                                         computerCondition, POSCurrentSessionID, POSComputerID)

                            Case PaymentBy.CreditMoney
                                dtSearchTransaction = New DataTable

                            Case PaymentBy.Other
                                dtSearchTransaction = SearchListOfPaidBillByBillReferenceNo(clsVariable.POSDBUtil, clsVariable.POSConn, _
                                                                         Trim(txtBillReferenceNo.Text), _
                                                                         tmpdtFromBill, tmpdtToBill, _
                                                                         POSShopID, _
                                                                         POSMainProperty("FrontSystemType"), _
                                                                         False, strOtherPaymentDocType, strAllowReceiptType, _
                                                                         timeCondition, computerCondition, POSCurrentSessionID, POSComputerID)
                        End Select
                End Select
            Else
                ' Index 0 stands for any month and year, sent as 0. Otherwise the item's first two
                ' characters are the month and the rest the year, so "0317" gives month 3 and year
                ' 17.
                If cboBillFrontPart.SelectedIndex = 0 Then
                    tmpReceiptMonth = 0
                    tmpReceiptYear = 0
                Else
                    tmpReceiptMonth = Mid(cboBillFrontPart.SelectedItem, 1, 2)
                    tmpReceiptYear = Mid(cboBillFrontPart.SelectedItem, 3)
                End If
                ' Empty rear text means number 0. Text that is not an integer makes
                ' Convert.ToInt32 throw instead of searching.
                If txtBillRearPart.Text = "" Then
                    tmpReceiptNo = 0
                Else
                    tmpReceiptNo = Convert.ToInt32(txtBillRearPart.Text)
                End If
                Select Case selectSearchReceiptType
                    Case PaymentBy.Cash
                        strListReceiptDocType = CStr(PaymentDetailType.Sale) & ", " & CStr(PaymentDetailType.User)
                        ' This mode sends no receipt header and no date range, only year, month
                        ' and number.
                        dtSearchTransaction = SearchListOfPaidBillByBillNumber(clsVariable.POSDBUtil, clsVariable.POSConn, _
                                                                                  tmpReceiptYear, tmpReceiptMonth, _
                                                                                  tmpReceiptNo, "", _
                                                                                  POSShopID, _
                                                                                  Nothing, _
                                                                                  Nothing, _
                                                                                  POSMainProperty("FrontSystemType"), _
                                                                                  True, strListReceiptDocType, strAllowReceiptType, timeCondition, _
                                                                                  computerCondition, POSCurrentSessionID, POSComputerID)

                    ' Credit money documents have their own search, which takes no receipt-type or
                    ' document-type list.
                    Case PaymentBy.CreditMoney
                        'Get credit money document
                        dtSearchTransaction = SearchListOfCreditMoneyByBillNumber(clsVariable.POSDBUtil, clsVariable.POSConn, _
                                                     tmpReceiptYear, tmpReceiptMonth, tmpReceiptNo, _
                                                     POSShopID, _
                                                     POSMainProperty("FrontSystemType"), _
                                                     timeCondition, computerCondition, POSCurrentSessionID, POSComputerID)

                    Case PaymentBy.Other
                        dtSearchTransaction = SearchListOfPaidBillByBillNumber(clsVariable.POSDBUtil, clsVariable.POSConn, _
                                                                                tmpReceiptYear, tmpReceiptMonth, _
                                                                                tmpReceiptNo, "", _
                                                                                POSShopID, _
                                                                                Nothing, Nothing, _
                                                                                POSMainProperty("FrontSystemType"), _
                                                                                False, strOtherPaymentDocType, strAllowReceiptType, _
                                                                                timeCondition, computerCondition, POSCurrentSessionID, POSComputerID)
                End Select
            End If 'End of search by ID
        Else
            ' Date mode always uses both pickers, whether or not they are visible.
            If optSearchBillByDate.Checked Then
                Select Case selectSearchReceiptType
                    Case PaymentBy.Cash
                        strListReceiptDocType = CStr(PaymentDetailType.Sale) & ", " & CStr(PaymentDetailType.User)
                        dtSearchTransaction = SearchListOfPaidBillByDate(clsVariable.POSDBUtil, clsVariable.POSConn, _
                                                    dtpBillStartDate.Value, _
                                                dtpBillEndDate.Value, POSShopID, _
                                                POSMainProperty("FrontSystemType"), _
                                                True, strListReceiptDocType, strAllowReceiptType, timeCondition, _
                                                computerCondition, POSCurrentSessionID, POSComputerID)

                    Case PaymentBy.CreditMoney
                        dtSearchTransaction = SearchListOfCreditMoneyBillByDate(clsVariable.POSDBUtil, clsVariable.POSConn, _
                                                            dtpBillStartDate.Value, dtpBillEndDate.Value, POSShopID, _
                                                            POSMainProperty("FrontSystemType"), timeCondition, _
                                                            computerCondition, POSCurrentSessionID, POSComputerID)

                    Case PaymentBy.Other
                        dtSearchTransaction = SearchListOfPaidBillByDate(clsVariable.POSDBUtil, clsVariable.POSConn, _
                                                    dtpBillStartDate.Value, _
                                                    dtpBillEndDate.Value, POSShopID, _
                                                    POSMainProperty("FrontSystemType"), _
                                                    False, strOtherPaymentDocType, strAllowReceiptType, timeCondition, _
                                                    computerCondition, POSCurrentSessionID, POSComputerID)

                End Select
            End If 'End of search by date
        End If

        ' When cloning, cash and credit money results are passed through
        ' ReturnVoidTransactionThatCanBeCloned before listing. Other-payment results are not.
        Select Case selectSearchReceiptType
            Case PaymentBy.Cash, PaymentBy.CreditMoney
                If _displayFor = DisplayCompleteTransactionFor.ForCloneTransaction Then
                    ReturnVoidTransactionThatCanBeCloned(clsVariable.POSDBUtil, clsVariable.POSConn, POSComputerID, dtSearchTransaction)
                End If
        End Select

        ' The last argument is True only for credit money, so the detail lookup knows which kind
        ' of rows the table holds.
        RetrievePaidTransactionDetailList(clsVariable, dtSearchTransaction, selectSearchReceiptType = PaymentBy.CreditMoney)

        ' The old list and the detail controls are cleared even when the new search finds nothing,
        ' so no stale selection stays on screen.
        lvwBillNumber.Items.Clear()

        'Clear transaction control
        ClearTransactionControl()

        'Add bill into list view
        If dtSearchTransaction.Rows.Count = 0 Then
            ' Selecting the reference text lets the user type over it right away after a search
            ' with no results.
            If optSearchBillByBillNumber.Checked And txtBillReferenceNo.Visible = True Then
                txtBillReferenceNo.SelectAll()
            End If
            Exit Sub
        Else
            For i = 0 To dtSearchTransaction.Rows.Count - 1

                ' A null document header becomes an empty string before GetReceiptHeader joins it
                ' with the reset type, year, month and ID to form the displayed number.
                If IsDBNull(dtSearchTransaction.Rows(i)("DocumentTypeHeader")) Then
                    tmpReceiptHeader = ""
                Else
                    tmpReceiptHeader = CStr(dtSearchTransaction.Rows(i)("DocumentTypeHeader"))
                End If
                tmpReceiptID = GetReceiptHeader(tmpReceiptHeader, POSResetReceiptType, _
                                                dtSearchTransaction.Rows(i)("ReceiptYear"), _
                                                dtSearchTransaction.Rows(i)("ReceiptMonth"), _
                                                dtSearchTransaction.Rows(i)("ReceiptID"))

                Select Case selectSearchReceiptType
                    Case PaymentBy.Cash, PaymentBy.Other
                        ' A missing paid time is shown as blank, not as an error.
                        If IsDBNull(dtSearchTransaction.Rows(i)("PaidTime")) = False Then
                            tmppaiddate = FormatDateTimeForDisplay(dtSearchTransaction.Rows(i)("PaidTime"), StringFormat_DateTime, CurrentCultureString)
                        Else
                            tmppaiddate = ""
                        End If

                        ' Null name columns are overwritten in the table row itself, because
                        ' GetTransactionDisplayName receives only the row index and reads the row.
                        If IsDBNull(dtSearchTransaction.Rows(i)("TableName")) Then
                            dtSearchTransaction.Rows(i)("TableName") = ""
                        End If
                        If IsDBNull(dtSearchTransaction.Rows(i)("TransactionName")) Then
                            dtSearchTransaction.Rows(i)("TransactionName") = ""
                        End If
                        If IsDBNull(dtSearchTransaction.Rows(i)("QueueName")) Then
                            dtSearchTransaction.Rows(i)("QueueName") = ""
                        End If

                        tmptableno = GetTransactionDisplayName(i)

                        ' Older result sets may lack this column, and then the header is black.
                        ' This test must match the one in cmdSelectBill_ButtonClick that blocks
                        ' actions.
                        If dtSearchTransaction.Columns.Contains("HasFullTaxInvoice") Then
                            'Check if receipt has full tax invoice
                            If POSCancelReceiptWhenNewFullTax And dtSearchTransaction.Rows(i)("HasFullTaxInvoice") <> 0 Then
                                receiptHeaderColor = Color.Red
                            Else
                                receiptHeaderColor = Color.Black
                            End If
                        Else
                            receiptHeaderColor = Color.Black
                        End If

                        ' Cash and other payments are listed by TransactionID and ComputerID from
                        ' the row.
                        InsertReceiptDataIntoBillNumberListview(tmpReceiptID, tmppaiddate, tmptableno, _
                                                       CInt(dtSearchTransaction.Rows(i)("TransactionID")), _
                                                       CInt(dtSearchTransaction.Rows(i)("ComputerID")), CInt(dtSearchTransaction.Rows(i)("ShopID")), _
                                                       CInt(dtSearchTransaction.Rows(i)("TransactionStatusID")), receiptHeaderColor)

                    ' Credit money rows are keyed by CMTransactionID and CMComputerID, have no
                    ' table name, and are always listed in black.
                    Case PaymentBy.CreditMoney
                        If IsDBNull(dtSearchTransaction.Rows(i)("PaidTime")) = False Then
                            'Use paid time instead of session record time
                            tmppaiddate = FormatDateTimeForDisplay(dtSearchTransaction.Rows(i)("PaidTime"), StringFormat_DateTime, CurrentCultureString)
                        Else
                            tmppaiddate = ""
                        End If
                        tmptableno = ""

                        InsertReceiptDataIntoBillNumberListview(tmpReceiptID, tmppaiddate, tmptableno, _
                                               CInt(dtSearchTransaction.Rows(i)("CMTransactionID")), _
                                               CInt(dtSearchTransaction.Rows(i)("CMComputerID")), CInt(dtSearchTransaction.Rows(i)("ShopID")), _
                                               CInt(dtSearchTransaction.Rows(i)("TransactionStatusID")), Color.Black)
                End Select

            Next
            ' Void, reprint and clone stay disabled until a row is chosen. Only the select button
            ' is enabled after a search that found rows.
            xcmdSubmitVoidBill.Enabled = False
            xcmdReprintBill.Enabled = False
            xcmdCloneTransaction.Enabled = False
            cmdSelectBill.Enabled = True

            ' A single match is selected automatically, and PerformClick runs
            ' cmdSelectBill_ButtonClick for it.
            If dtSearchTransaction.Rows.Count = 1 Then
                lvwBillNumber.Items(0).Selected = True
                cmdSelectBill.PerformClick()
            End If
            Exit Sub
        End If
    End Sub

    ''' <summary>
    ''' Adds one row to lvwBillNumber. Rows are added in table order, so list index i is table row
    ''' i. cmdSelectBill_ButtonClick relies on this to read dtSearchTransaction by the selected
    ''' index, and sorting or filtering the list would break that match.
    ''' </summary>
    Private Sub InsertReceiptDataIntoBillNumberListview(ByVal receiptNo As String, ByVal paidTime As String, ByVal tableNo As String, _
                                        ByVal transID As Integer, ByVal transComID As Integer, ByVal shopID As Integer, _
                                   ByVal transStatus As Integer, ByVal foreColor As Color)
        Dim tmpListViewItem As New ListViewItem

        ' The item's own text is left empty, so the receipt number lands in SubItems(1), paid time
        ' in 2, table name in 3, transaction ID in 4, computer ID in 5 and shop ID in 6.
        ' cmdSelectBill_ButtonClick reads those indices back, so this order and the empty first
        ' column must stay as they are.
        tmpListViewItem.SubItems.Add(receiptNo)
        tmpListViewItem.SubItems.Add(paidTime)
        tmpListViewItem.SubItems.Add(tableNo)
        tmpListViewItem.SubItems.Add(CStr(transID))
        tmpListViewItem.SubItems.Add(CStr(transComID))
        tmpListViewItem.SubItems.Add(CStr(shopID))

        ' The colour passed in can be overridden. When reprinting, voided statuses always show in
        ' red, whatever the tax-invoice check decided.
        tmpListViewItem.ForeColor = foreColor
        Select Case _displayFor
            Case DisplayCompleteTransactionFor.ForReprint
                Select Case transStatus
                    Case ReceiptType.PaidReceiptVoid, ReceiptType.ReceivedChangeVoid, ReceiptType.VoidTaxInvoiceBill
                        tmpListViewItem.ForeColor = Color.Red
                End Select
        End Select

        lvwBillNumber.Items.Add(tmpListViewItem)
    End Sub

    ''' <summary>
    ''' Runs on a double-click, on the button, or through PerformClick after a single-result search.
    ''' It uses the first selected row and does nothing when no row is selected.
    ''' </summary>
    Private Sub cmdSelectBill_ButtonClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lvwBillNumber.DoubleClick, cmdSelectBill.Click
        Dim errorMsg As String

        Dim unverifyStatus As Boolean

        If lvwBillNumber.SelectedIndices.Count = 0 Then
            Exit Sub
        End If

        ' For this company's void flow, receipts of the member-privilege or member-invoice
        ' additional types are refused with a message naming the reason, and nothing is selected.
        If POSMainSystemCompany = MainSystemForCompany.CAsianCompany And _displayFor = DisplayCompleteTransactionFor.ForVoid Then
            Select Case selectSearchReceiptType
                Case PaymentBy.Cash, PaymentBy.Other
                    Select Case dtSearchTransaction.Rows(lvwBillNumber.SelectedIndices(0))("TransactionAdditionalType")
                        Case ReceiptAdditionalType.SpecialReceiptType_PaidMemberPrivilege, ReceiptAdditionalType.SpecialReceiptType_PaidMemberInvoice
                            errorMsg = "ไม่อนุญาตให้ทำการยกเลิกใบเสร็จนี้ได้"
                            Select Case dtSearchTransaction.Rows(lvwBillNumber.SelectedIndices(0))("TransactionAdditionalType")
                                Case ReceiptAdditionalType.SpecialReceiptType_PaidMemberPrivilege
                                    errorMsg = errorMsg & "เนื่องจากเป็นการมาใช้ Privilege ของสมาชิก กรุณาไปยกเลิกที่อีกระบบหนึ่งแทน"
                                Case ReceiptAdditionalType.SpecialReceiptType_PaidMemberInvoice
                                    errorMsg = errorMsg & "เนื่องจากเป็นการจ่าย Invoice ของสมาชิก กรุณาไปยกเลิกที่อีกระบบหนึ่งแทน"
                            End Select
                            POSFrontAuthorizeAndMessage.MessageDialog( _
                                                    errorMsg, _
                                                    POSLanguageFunction.GetLanguageText(23, 64, "ผิดพลาด"), _
                                                    MessageBoxIcon.Exclamation)
                            Exit Sub
                    End Select

            End Select
        End If

        ' Keys are read back from the sub-item positions filled by
        ' InsertReceiptDataIntoBillNumberListview, so the POSITION_ constants must match that
        ' order. Status and sale mode come from the table row with the same index.
        selTransID = lvwBillNumber.Items(lvwBillNumber.SelectedIndices(0)).SubItems(POSITION_TRANSID).Text
        selComID = lvwBillNumber.Items(lvwBillNumber.SelectedIndices(0)).SubItems(POSITION_COMID).Text
        selTransShopID = lvwBillNumber.Items(lvwBillNumber.SelectedIndices(0)).SubItems(POSITION_SHOPID).Text
        selReceiptNo = lvwBillNumber.Items(lvwBillNumber.SelectedIndices(0)).SubItems(POSITION_RECEIPTNO).Text
        selTransactionStatus = dtSearchTransaction.Rows(lvwBillNumber.SelectedIndices(0))("TransactionStatusID")
        selSaleMode = CInt(dtSearchTransaction.Rows(lvwBillNumber.SelectedIndices(0))("SaleMode"))
        ' The selected list index is kept with the other selection fields, and it matches the
        ' table row index.
        selReceiptIndex = lvwBillNumber.SelectedIndices(0)

        ' The group caption is the localized label followed by the displayed receipt number.
        grbDisplayTransactionDetail.Text = POSLanguageFunction.GetLanguageText(23, 37, "รายละเอียดของใบเสร็จหมายเลข ") & selReceiptNo
        'Retrieve bill detail
        Select Case selectSearchReceiptType
            Case PaymentBy.Cash, PaymentBy.Other
                InsertOrderTransactionDetail(selTransID, selComID)
            Case PaymentBy.CreditMoney
                InsertCMDetailInListView(selTransID, selComID)
        End Select
        'ต้องกำหนด column ให้เป็น column name นี้ด้วย
        If dtSearchTransaction.Columns.Contains("HasFullTaxInvoice") Then
            'Check if receipt has full tax invoice
            If POSCancelReceiptWhenNewFullTax And dtSearchTransaction.Rows(lvwBillNumber.SelectedIndices(0))("HasFullTaxInvoice") <> 0 Then
                unverifyStatus = True
            Else
                unverifyStatus = False
            End If
        Else
            unverifyStatus = False
        End If

        ' A receipt that already has a full tax invoice disables all four action buttons.
        ' Otherwise all four are enabled, whatever the form's purpose.
        If unverifyStatus = True Then
            POSFrontAuthorizeAndMessage.MessageDialog( _
            POSLanguageFunction.GetLanguageText(22, 16, "เนื่องจากใบเสร็จนี้มีการออกใบกำกับภาษีแล้ว จึงไม่สามารถให้ทำรายการต่อได้"), _
            POSLanguageFunction.GetLanguageText(22, 17, "ใบเสร็จมีการออกใบกำกับภาษีแล้ว"), _
            MessageBoxIcon.Exclamation)
            xcmdSubmitVoidBill.Enabled = False
            xcmdReprintBill.Enabled = False
            xcmdCloneTransaction.Enabled = False
            xcmdChangeProduct.Enabled = False
        Else
            xcmdSubmitVoidBill.Enabled = True
            xcmdReprintBill.Enabled = True
            xcmdCloneTransaction.Enabled = True
            xcmdChangeProduct.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' Splits txtBillReferenceNo into header, year, month and number, and returns False when the
    ''' text has no such shape. For example, "AB120345/7" gives number 7, six digits "120345" (month
    ''' 12, year 345) and header "AB".
    ''' </summary>
    Private Function RetrieveReceiptNoDetailFromBarCode(ByRef receiptHeader As String, _
                                                        ByRef receiptYear As Integer, ByRef receiptMonth As Integer, _
                                                        ByRef receiptNo As Integer) As Boolean
        Const POSFRONT_NORMALBILLDIGITLENGTH As Integer = 6
        Dim tmpString As String
        Dim tmpPosition As Integer

        ' Outputs are reset first, so a False return always leaves an empty header and zero
        ' numbers.
        receiptHeader = ""
        receiptYear = 0
        receiptMonth = 0
        receiptNo = 0

        tmpString = Trim(txtBillReferenceNo.Text)
        ' A "/" takes priority. A "-" is looked for only when there is no "/", and in each case
        ' the first match is used.
        tmpPosition = InStr(tmpString, "/")
        If tmpPosition = 0 Then
            tmpPosition = InStr(tmpString, "-")
        End If

        If tmpPosition = 0 Then
            Return False
        End If

        Dim rearString As String
        Dim frontString As String

        rearString = Mid(tmpString, tmpPosition + 1)
        frontString = Mid(tmpString, 1, tmpPosition - 1)
        tmpPosition = POSFRONT_NORMALBILLDIGITLENGTH
        ' The part before the separator must hold at least the six date digits. Any characters
        ' before those six form the header.
        If Len(frontString) < tmpPosition Then
            Return False
        End If

        ' The text after the separator must be numeric before it is converted to the receipt
        ' number.
        If IsNumeric(rearString) = False Then
            Return False
        End If

        receiptNo = rearString

        ' The variable is reused to hold the last six characters of the front part, which must be
        ' numeric too.
        rearString = Mid(frontString, Len(frontString) - tmpPosition + 1)
        If IsNumeric(rearString) = False Then
            Return False
        End If

        ' A front part of exactly six characters means the receipt has no header.
        If Len(frontString) = tmpPosition Then
            receiptHeader = ""
        Else
            receiptHeader = Microsoft.VisualBasic.Mid(frontString, 1, Len(frontString) - tmpPosition)
        End If

        ' Of the six digits, the first two are the month and the last four are the year.
        receiptYear = Mid(rearString, 3)
        receiptMonth = Mid(rearString, 1, 2)

        Return True
    End Function

End Class
