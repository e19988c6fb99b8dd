' Fills this form's bill-detail list view for one paid transaction. It lists the order lines
' first, then summary rows for promotion and discount, service charge, other income, VAT and
' rounding, and last the payments. InsertOrderTransactionDetailOldVersion relies on form state
' already being set: selReceiptIndex, dtSearchTransaction, selReceiptNo and
' selectSearchReceiptType. It loads the lines into the shared dtSelectedBillDetail, can fold
' product-set child prices into their parents, and adds every row through
' InsertOrderDetailIntoListview. Transaction-level amounts such as OtherAmountDiscount,
' ServiceCharge and the VAT figures are read from the first detail row, and the rounded net total
' goes to lblBillPrice.
Imports System.Data.SqlClient
Imports POSCompleteMySQL
Imports System.Data
Imports System.Drawing
Imports FrontUtil
Imports POSDBSQLFront.POSManageTransaction
Partial Friend Class frmDisplayCompleteTransactionDetail
	Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' selReceiptIndex must point at a row of dtSearchTransaction. If selectSearchReceiptType is
    ''' neither POS nor Buffet, dtSelectedBillDetail is not reloaded and keeps whatever the form
    ''' last put there.
    ''' </summary>
    Private Sub InsertOrderTransactionDetailOldVersion(ByVal transID As Integer, ByVal comID As Integer)

        Dim totalIncome As Decimal
        Dim otherIncome As Decimal
        Dim totalIncomeVAT As Decimal
        ' First sums TotalPrice over the counted lines, and later becomes that sum minus the net
        ' sale plus the other discount.
        Dim discount_promotion As Decimal
        ' Reused as scratch for each amount shown below, and finally holds the unrounded grand
        ' total.
        Dim serviceCharge As Decimal
        Dim AmountStr As String
        Dim pricePerUnitStr As String
        Dim totalPriceStr As String
        Dim i As Integer
        Dim dtOtherPayment As DataTable
        Dim dtOtherIncome As DataTable
        Dim isNoRoundingPrice As Integer
        Dim rowText As String
        ' rowText is reused below as the text of each list row.
        rowText = GetTransactionDisplayName(selReceiptIndex)

        txtCustomerName.Text = rowText

        ' A null PaidTime leaves the paid-time box empty instead of failing the CDate conversion.
        If Not IsDBNull(dtSearchTransaction.Rows(selReceiptIndex).Item("PaidTime")) Then
            txtPaidTime.Text = pRoMiSeUtil.pRoMiSeUtil.FormatDateTimeForDisplay(CDate(dtSearchTransaction.Rows(selReceiptIndex).Item("PaidTime")), clsUtilData.StringFormat_DateTime, clsUtilData.CurrentCultureString)
        Else
            txtPaidTime.Text = ""
        End If
        txtReceiptNumber.Text = selReceiptNo
        Dim selectedBill As String

        'Default will get from OrderDetail Every Time
        Select Case selectSearchReceiptType
            Case POSTypeClass.PaymentBy.POS
                ' POS receipts ask for the Sale and User detail types as one comma-separated list,
                ' with the flag set to True. Buffet receipts pass False and the form's
                ' strOtherPaymentDocType instead.
                selectedBill = POSTypeClass.PaymentDetailType.Sale & ", " & POSTypeClass.PaymentDetailType.User
                dtSelectedBillDetail = GetOrderDetailOfPaidTransaction(clsVariable.POSDBUtil, clsVariable.POSConn, clsUtilData.dtOrderTransactionField, transID, comID, clsUtilData.POSMainProperty("FrontSystemType"), True, selectedBill, clsUtilData.GetCurrentLangIDForProductName)
            Case POSTypeClass.PaymentBy.Buffet
                dtSelectedBillDetail = GetOrderDetailOfPaidTransaction(clsVariable.POSDBUtil, clsVariable.POSConn, clsUtilData.dtOrderTransactionField, transID, comID, clsUtilData.POSMainProperty("FrontSystemType"), False, strOtherPaymentDocType, clsUtilData.GetCurrentLangIDForProductName)
        End Select

        Dim i_Prod As Integer
        Dim i_check As Integer
        Dim dt_check_price_in_set As DataTable
        Dim arrParentRow() As DataRow
        Dim arrChildRow() As DataRow
        Dim point_qty As Decimal
        Dim hasProductSetRow As Boolean
        ' Only when the shop setting is on are product-set children's prices moved onto their
        ' parent line.
        If clsUtilData.POSDisplayPriceAtProductSetParent Then


            ' Stops at the first row whose ProductSetType is 1, 6 or 7, leaving hasProductSetRow
            ' True. Otherwise the flag stays False and the link table is never fetched.
            For i_Prod = 0 To dtSelectedBillDetail.Rows.Count - 1
                hasProductSetRow = False
                Select Case dtSelectedBillDetail.Rows(i_Prod)("ProductSetType")
                    Case 1, 6, 7
                        hasProductSetRow = True
                        Exit For
                    Case Else
                End Select
            Next
            If hasProductSetRow = True Then
                ' Each link row pairs a parent line (OrderLinkID) with a child line
                ' (OrderDetailID). Pairs where either line is absent from the detail table are
                ' skipped.
                dt_check_price_in_set = GetOrderProductLinkDetail(clsVariable.POSDBUtil, clsVariable.POSConn, transID, comID)
                For i_check = 0 To dt_check_price_in_set.Rows.Count - 1
                    arrParentRow = dtSelectedBillDetail.Select("OrderDetailID = " & dt_check_price_in_set.Rows(i_check)("OrderLinkID"))
                    arrChildRow = dtSelectedBillDetail.Select("OrderDetailID = " & dt_check_price_in_set.Rows(i_check)("OrderDetailID"))
                    If arrParentRow.Length <> 0 AndAlso arrChildRow.Length <> 0 Then
                        ' Unit prices are scaled by the child-to-parent quantity ratio, while
                        ' totals are added as they are. For example, a parent with Amount 2 and a
                        ' child with Amount 4 give point_qty 2, so a child PricePerUnit of 10 adds
                        ' 20 to the parent's.
                        point_qty = arrChildRow(0)("Amount") / arrParentRow(0)("Amount")
                        ' The additions change the parent row inside dtSelectedBillDetail itself.
                        arrParentRow(0)("RetailPrice") += arrChildRow(0)("RetailPrice") * point_qty
                        arrParentRow(0)("PricePerUnit") += arrChildRow(0)("PricePerUnit") * point_qty
                        arrParentRow(0)("TotalPrice") += arrChildRow(0)("TotalPrice")
                        arrParentRow(0)("TotalRetailPrice") += arrChildRow(0)("TotalRetailPrice")
                        arrParentRow(0)("SalePrice") += arrChildRow(0)("SalePrice")

                        ' The child keeps its row but loses its prices, so the summing loop below
                        ' does not count the same money twice.
                        arrChildRow(0)("RetailPrice") = 0
                        arrChildRow(0)("PricePerUnit") = 0
                        arrChildRow(0)("SalePrice") = 0
                        arrChildRow(0)("TotalPrice") = 0
                        arrChildRow(0)("TotalRetailPrice") = 0
                    End If



                Next
            End If


        End If

        ' Names are adjusted for sale mode before rowText is built from ProductName.
        pRoMiSeUtil.pRoMiSeUtil.SetProductNameBySaleMode(dtSelectedBillDetail, "ProductName", "PrefixTextPrinting")

        'Get Other Payment
        dtOtherPayment = TransactionPayment(clsVariable.POSDBUtil, clsVariable.POSConn, transID, comID, False)
        dtOtherIncome = ListOtherIncomeDetail(clsVariable.POSDBUtil, clsVariable.POSConn, transID, comID, False)
        lvwShowBillDetail.Items.Clear()

        ' With no detail rows the label is cleared and nothing is listed, not even payments.
        If dtSelectedBillDetail.Rows.Count = 0 Then
            lblBillPrice.Text = ""
            Exit Sub
        Else
            For i = 0 To dtSelectedBillDetail.Rows.Count - 1

                ' selectedBill is reused here as a VAT suffix on the product name: "(n)" for type
                ' 0, "(ex)" for type 2, and nothing otherwise.
                Select Case dtSelectedBillDetail.Rows(i)("VATType")
                    Case 0
                        selectedBill = "(n)"
                    Case 1
                        selectedBill = ""
                    Case 2
                        selectedBill = "(ex)"
                    Case Else
                        selectedBill = ""
                End Select
                rowText = dtSelectedBillDetail.Rows(i)("ProductName") & selectedBill

                AmountStr = Format(dtSelectedBillDetail.Rows(i)("Amount"), clsUtilData.StringFormat_Amount)
                pricePerUnitStr = Format(dtSelectedBillDetail.Rows(i)("PricePerUnit"), clsUtilData.StringFormat_Price)
                totalPriceStr = Format(dtSelectedBillDetail.Rows(i)("TotalPrice"), clsUtilData.StringFormat_Price)

                ' Void and Refund lines are shown in red and left out of every total. Pending and
                ' Served lines are counted, and any other status is shown in blue without being
                ' counted.
                Select Case dtSelectedBillDetail.Rows(i)("OrderStatusID")
                    Case POSTypeClass.OrderStatus.Void, POSTypeClass.OrderStatus.Refund
                        InsertOrderDetailIntoListview(rowText, AmountStr, pricePerUnitStr, totalPriceStr, dtSelectedBillDetail.Rows(i)("OrderDetailID"), Color.Red)
                    Case POSTypeClass.OrderStatus.Pending, POSTypeClass.OrderStatus.Served
                        'Black Color
                        InsertOrderDetailIntoListview(rowText, AmountStr, pricePerUnitStr, totalPriceStr, dtSelectedBillDetail.Rows(i)("OrderDetailID"), Color.Black)
                        ' The gross line totals and the sale prices are summed separately, so
                        ' their difference gives the promotion amount below.
                        discount_promotion += dtSelectedBillDetail.Rows(i)("TotalPrice")
                        totalIncome += dtSelectedBillDetail.Rows(i)("SalePrice")
                    Case Else
                        ' Free or special case;it has no sale price so not calculate
                        'Blue Color
                        InsertOrderDetailIntoListview(rowText, AmountStr, pricePerUnitStr, totalPriceStr, dtSelectedBillDetail.Rows(i)("OrderDetailID"), Color.Blue)
                End Select
            Next
            ' A blank row, with ID -1, separates the order lines from the summary rows.
            InsertOrderDetailIntoListview("", "", "", "", -1, Color.Black)

            'ตอนนี้ Total income คือ Sale price รวม Other Discount
            'ต้องเอา Other discount หักออกก่อน

            discount_promotion = discount_promotion - totalIncome + dtSelectedBillDetail.Rows(0).Item("OtherAmountDiscount")
            totalIncome -= dtSelectedBillDetail.Rows(0).Item("OtherAmountDiscount")
            ' A zero or negative difference adds no promotion row.
            If discount_promotion > 0 Then
                rowText = POSLanguageFunction.GetLanguageText(23, 38, "Promotion & Discount :")
                totalPriceStr = Format(discount_promotion, clsUtilData.StringFormat_Price)
                InsertOrderDetailIntoListview(rowText, "", "", totalPriceStr, -1, Color.Black)

            End If

            ' When PrintVATInReceipt is 1 and DisplayReceiptVATableType is 2, the service charge
            ' is shown without its VAT, because that VAT joins the separate VAT row below. Every
            ' other setting shows it with VAT included.
            If dtSelectedBillDetail.Rows(0).Item("ServiceCharge") > 0 Then

                rowText = POSLanguageFunction.GetLanguageText(23, 39, "Service charge") & " " & Format(dtSelectedBillDetail.Rows(0).Item("ServiceChargePercent"), clsUtilData.StringFormat_Percent) & "%"
                If clsUtilData.POSShopProperty("PrintVATInReceipt") = 1 Then
                    If clsUtilData.POSShopProperty("DisplayReceiptVATableType") = 2 Then
                        serviceCharge = dtSelectedBillDetail.Rows(0).Item("ServiceCharge")
                    Else
                        serviceCharge = (dtSelectedBillDetail.Rows(0).Item("ServiceCharge") + dtSelectedBillDetail.Rows(0).Item("ServiceChargeVAT"))
                    End If
                Else
                    serviceCharge = (dtSelectedBillDetail.Rows(0).Item("ServiceCharge") + dtSelectedBillDetail.Rows(0).Item("ServiceChargeVAT"))
                End If

                InsertOrderDetailIntoListview(rowText, "", "", Format(serviceCharge, clsUtilData.StringFormat_Price), -1, Color.Black)
            End If

            otherIncome = 0
            totalIncomeVAT = 0
            ' Only the non-skipped rows are shown, and only they add to otherIncome and
            ' totalIncomeVAT.
            For i = 0 To dtOtherIncome.Rows.Count - 1
                'ถ้าเป็นรายการใบสต็อคไม่ต้องแสดง
                Select Case dtOtherIncome.Rows(i)("IncomeStatus")
                    Case 3, 4
                        Continue For
                End Select

                rowText = dtOtherIncome.Rows(i)("DisplayName")
                ' Same display rule as the service charge: VAT is left out of the shown amount
                ' only in display type 2.
                If clsUtilData.POSShopProperty("PrintVATInReceipt") = 1 Then

                    If clsUtilData.POSShopProperty("DisplayReceiptVATableType") = 2 Then
                        serviceCharge = dtOtherIncome.Rows(i)("Income")
                    Else
                        serviceCharge = (dtOtherIncome.Rows(i)("Income") + dtOtherIncome.Rows(i)("IncomeVAT"))

                    End If
                Else
                    serviceCharge = (dtOtherIncome.Rows(i)("Income") + dtOtherIncome.Rows(i)("IncomeVAT"))
                End If
                ' Both sums grow whatever the display mode, because they feed the VAT row and the
                ' grand total.
                otherIncome += dtOtherIncome.Rows(i)("Income")
                totalIncomeVAT += dtOtherIncome.Rows(i)("IncomeVAT")
                InsertOrderDetailIntoListview(rowText, "", "", Format(serviceCharge, clsUtilData.StringFormat_Price), -1, Color.Black)
            Next

            ' In display type 2, one "VAT" row combines service-charge VAT, exclude-VAT and
            ' other-income VAT. Otherwise only the exclude-VAT amount is shown.
            If dtSelectedBillDetail.Rows(0).Item("TransactionExcludeVAT") > 0 Then
                If clsUtilData.POSShopProperty("PrintVATInReceipt") = 1 Then

                    If clsUtilData.POSShopProperty("DisplayReceiptVATableType") = 2 Then
                        rowText = POSLanguageFunction.GetLanguageText(23, 40, "VAT")
                        serviceCharge = (dtSelectedBillDetail.Rows(0).Item("ServiceChargeVAT") + dtSelectedBillDetail.Rows(0).Item("TransactionExcludeVAT") + totalIncomeVAT)
                    Else
                        rowText = POSLanguageFunction.GetLanguageText(23, 41, "Exclude VAT")
                        serviceCharge = dtSelectedBillDetail.Rows(0).Item("TransactionExcludeVAT")
                    End If
                Else
                    rowText = POSLanguageFunction.GetLanguageText(23, 41, "Exclude VAT")
                    serviceCharge = dtSelectedBillDetail.Rows(0).Item("TransactionExcludeVAT")
                End If
                InsertOrderDetailIntoListview(rowText, "", "", Format(serviceCharge, clsUtilData.StringFormat_Price), -1, Color.Black)
            ElseIf clsUtilData.POSShopProperty("PrintVATInReceipt") = 1 Then
                If clsUtilData.POSShopProperty("DisplayReceiptVATableType") = 2 Then
                    rowText = POSLanguageFunction.GetLanguageText(23, 40, "VAT")
                    serviceCharge = (dtSelectedBillDetail.Rows(0).Item("ServiceChargeVAT") + totalIncomeVAT)
                    If serviceCharge > 0 Then
                        InsertOrderDetailIntoListview(rowText, "", "", Format(serviceCharge, clsUtilData.StringFormat_Price), -1, Color.Black)
                    End If
                End If
            End If

            ' The grand total before rounding. Continuing the example, 430 + service charge 30 +
            ' its VAT 2.10 gives 462.10 when there is no exclude VAT and no other income.
            serviceCharge = totalIncome + dtSelectedBillDetail.Rows(0).Item("ServiceCharge") + dtSelectedBillDetail.Rows(0).Item("ServiceChargeVAT") + dtSelectedBillDetail.Rows(0).Item("TransactionExcludeVAT") + otherIncome + totalIncomeVAT
            ' A missing or unconvertible IsNoRoundingPriceForPayment value falls back to 0, which
            ' means rounding is applied.
            Try
                isNoRoundingPrice = dtSelectedBillDetail.Rows(0).Item("IsNoRoundingPriceForPayment")
            Catch ex As Exception
                isNoRoundingPrice = 0
            End Try
            If isNoRoundingPrice = 0 Then
                ' Rounds with the shop's configured total rounding type and digit count, and
                ' RoundTo.None.
                totalIncome = pRoMiSeUtil.pRoMiSeUtil.RoundingPrice(serviceCharge, clsUtilData.POSTotalTransactionRoundType, POSTypeClass.RoundTo.None, clsUtilData.POSNoDigitForRoundingDecimal)
            Else
                totalIncome = serviceCharge
            End If
            ' Show the rounding amount only if there is a difference between total and rounded total
            If serviceCharge <> totalIncome Then
                rowText = POSLanguageFunction.GetLanguageText(23, 61, "Rounding")
                ' The rounding row shows the rounded total minus the raw one. For example, if
                ' 462.10 rounds to 462.00, the row reads -0.10.
                serviceCharge = totalIncome - serviceCharge
                InsertOrderDetailIntoListview(rowText, "", "", Format(serviceCharge, clsUtilData.StringFormat_Price), -1, Color.Black)
            End If

            ' The label always shows the rounded total, or the raw one when rounding is switched
            ' off.
            lblBillPrice.Text = Format(totalIncome, clsUtilData.StringFormat_Price)
            ' Two blank rows separate the totals from the payment rows.
            InsertOrderDetailIntoListview("", "", "", "", -1, Color.Black)
            InsertOrderDetailIntoListview("", "", "", "", -1, Color.Black)
            For i = 0 To dtOtherPayment.Rows.Count - 1
                ' Null names are replaced with empty strings in dtOtherPayment itself, so the text
                ' joins and the DisplayName fallback below have a value.
                If IsDBNull(dtOtherPayment.Rows(i)("DisplayName")) Then
                    dtOtherPayment.Rows(i)("DisplayName") = ""
                End If
                If IsDBNull(dtOtherPayment.Rows(i)("PaidByName")) Then
                    dtOtherPayment.Rows(i)("PaidByName") = ""
                End If
                ' Each payment type builds its own label. Unknown types use the payment's
                ' DisplayName.
                Select Case dtOtherPayment.Rows(i)("PayTypeID")
                    Case 1
                        'เงินสด
                        rowText = POSLanguageFunction.GetLanguageText(23, 42, "Cash")

                    Case 5
                        rowText = POSLanguageFunction.GetLanguageText(23, 43, "Credit : ") & dtOtherPayment.Rows(i)("PaidByName")
                    Case 6
                        ' Loyalty Card(Reward Point)
                        rowText = POSLanguageFunction.GetLanguageText(23, 67, "จากแต้มสะสม : ") & dtOtherPayment.Rows(i)("PaidByName")


                    Case 7
                        ' Money Coupon
                        rowText = POSLanguageFunction.GetLanguageText(23, 45, "Money Coupon : ") & dtOtherPayment.Rows(i)("PaidByName")
                    Case 3
                        'Smartcard
                        rowText = POSLanguageFunction.GetLanguageText(23, 46, "Smartcard ID :") & dtOtherPayment.Rows(i)("SmartCardID")
                    Case 9
                        'Prepaid
                        rowText = POSLanguageFunction.GetLanguageText(23, 47, "Prepaid : ") & dtOtherPayment.Rows(i)("PaidByName")
                    Case 4
                        rowText = POSLanguageFunction.GetLanguageText(23, 48, "Cheque : ") & dtOtherPayment.Rows(i)("ChequeNumber")
                    Case 2
                        ' A named card type replaces the generic "Credit card" label, and the card
                        ' number is appended in either case.
                        If Not IsDBNull(dtOtherPayment.Rows(i)("CreditCardTypeName")) Then
                            rowText = dtOtherPayment.Rows(i)("CreditCardTypeName")
                        Else
                            rowText = POSLanguageFunction.GetLanguageText(23, 49, "Credit card : ")
                        End If
                        rowText = rowText & (" " & dtOtherPayment.Rows(i)("CreditcardNo"))
                    Case Else
                        rowText = dtOtherPayment.Rows(i)("DisplayName")
                End Select
                ' For a non-smartcard payment with a nonzero SmartCardType, the label from the
                ' type-based branch above can be replaced by the display name that
                ' GetPaymentDisplayName returns for that SmartCardType. This happens only when
                ' IsDisplayNameFromOriginalPayment says so.
                If (dtOtherPayment.Rows(i)("PayTypeID") <> 3 And dtOtherPayment.Rows(i)("SmartCardType") <> 0) _
                AndAlso IsDisplayNameFromOriginalPayment(clsVariable.POSDBUtil, clsVariable.POSConn, CInt(dtOtherPayment.Rows(i)("SmartCardType"))) Then
                    rowText = GetPaymentDisplayName(clsVariable.POSDBUtil, clsVariable.POSConn, CInt(dtOtherPayment.Rows(i)("SmartCardType")))
                End If
                ' Each payment row shows only its amount in the total column.
                InsertOrderDetailIntoListview(rowText, "", "", Format(dtOtherPayment.Rows(i)("Amount"), clsUtilData.StringFormat_Price), -1, Color.Black)
            Next

        End If
    End Sub

    ''' <summary>
    ''' The new item's own text stays empty, so the values fill subitem columns 1 to 5, with the ID
    ''' last. Rows that are not order lines pass -1 as their ID, and the colour applies to the whole
    ''' row.
    ''' </summary>
    Private Sub InsertOrderDetailIntoListview(ByVal productName As String, ByVal amount As String, ByVal pricePerUnit As String, ByVal totalPrice As String, ByVal orderID As Integer, ByVal foreColor As Color)
        Dim lvwItem As New ListViewItem
        lvwItem.SubItems.Add(productName)
        lvwItem.SubItems.Add(amount)
        lvwItem.SubItems.Add(pricePerUnit)
        lvwItem.SubItems.Add(totalPrice)
        lvwItem.SubItems.Add(CStr(orderID))
        lvwItem.ForeColor = foreColor
        lvwShowBillDetail.Items.Add(lvwItem)
    End Sub


End Class
