' Fills the bill-detail area of the completed-transaction form for the receipt at row
' selReceiptIndex of dtSearchTransaction. InsertOrderTransactionDetail writes the header boxes
' (display name from GetTransactionDisplayName, paid time, receipt number) and loads
' dtSelectedBillDetail according to selectSearchReceiptType. It then passes that table to
' RetrievePaidOrderDetailList, turns each returned line into a coloured list view row and shows
' the bill total. It relies on selReceiptIndex and selReceiptNo already pointing at the chosen
' receipt.
Imports FrontUtil
Imports POSReprintAndVoidModule.ReprintAndVoidModule
Partial Class frmDisplayCompleteTransactionDetail
    Inherits System.Windows.Forms.Form

#Region "Properties"


#End Region
#Region "ListView"
    ''' <summary>
    ''' The table name is used only when TableID is nonzero and the interface is the table type.
    ''' Otherwise TransactionName gets QueueName in brackets, e.g. "Walk-in" with queue "Q5" gives
    ''' "Walk-in(Q5)", or QueueName alone when TransactionName is empty.
    ''' </summary>
    Private Function GetTransactionDisplayName(ByVal selIndex As Integer) As String
        Dim tmpString As String
        ' VB's And does not short-circuit, so TableID is read and compared even when the interface
        ' is not the table type.
        If dtSearchTransaction.Rows(selIndex).Item("TableID") <> 0 And POSCurrentInterface = POSTypeClass.ShopType.Table Then
            tmpString = dtSearchTransaction.Rows(selIndex).Item("TableName")
        Else
            tmpString = dtSearchTransaction.Rows(selIndex).Item("TransactionName")
            If tmpString <> "" Then
                tmpString = tmpString & "(" & dtSearchTransaction.Rows(selIndex).Item("QueueName") & ")"
            Else
                tmpString = dtSearchTransaction.Rows(selIndex).Item("QueueName")
            End If
        End If
        Return tmpString
    End Function
    Private Sub InsertOrderTransactionDetail(ByVal transID As Integer, ByVal comID As Integer)
        Dim displayTransactionName As String = GetTransactionDisplayName(selReceiptIndex)
        txtCustomerName.Text = displayTransactionName
        ' A DBNull paid time leaves the box blank, since CDate cannot convert DBNull.
        If IsDBNull(dtSearchTransaction.Rows(selReceiptIndex).Item("PaidTime")) = False Then
            txtPaidTime.Text = pRoMiSeUtil.pRoMiSeUtil.FormatDateTimeForDisplay(CDate(dtSearchTransaction.Rows(selReceiptIndex).Item("PaidTime")), StringFormat_DateTime, CurrentCultureString)
        Else
            txtPaidTime.Text = ""
        End If

        txtReceiptNumber.Text = selReceiptNo

        Dim strAmount As String
        Dim strPricePerUnit As String

        Dim strTotalPrice As String

        Dim paymentDetailTypeIDList As String

        ' Only Normal and OtherPayment reload dtSelectedBillDetail; for the other receipt types it
        ' keeps its existing content, which is what gets passed on below.
        Select Case selectSearchReceiptType
            Case POSTypeClass.PaymentBy.Normal
                ' Normal receipts ask for Sale and User payment detail types, joined as a
                ' comma-separated ID list with the flag True; OtherPayment passes False with
                ' strOtherPaymentDocType instead.
                paymentDetailTypeIDList = POSTypeClass.PaymentDetailType.Sale & ", " & POSTypeClass.PaymentDetailType.User
                dtSelectedBillDetail = POSCompleteMySQL.GetOrderDetailOfPaidTransaction(clsVariable.POSDBUtil, clsVariable.POSConn, _
                                                                                         dtOrderTransactionField, transID, comID, POSMainProperty("FrontSystemType"), True, paymentDetailTypeIDList, GetCurrentLangIDForProductName)

            Case POSTypeClass.PaymentBy.OtherPayment
                dtSelectedBillDetail = POSCompleteMySQL.GetOrderDetailOfPaidTransaction(clsVariable.POSDBUtil, clsVariable.POSConn, _
                                                                                       dtOrderTransactionField, transID, comID, POSMainProperty("FrontSystemType"), False, strOtherPaymentDocType, GetCurrentLangIDForProductName)

            Case POSTypeClass.PaymentBy.BillSearch

            Case POSTypeClass.PaymentBy.ReceiveOrderEvoucher

            Case POSTypeClass.PaymentBy.AdvanceOrderEvoucher

            Case POSTypeClass.PaymentBy.ReturnGoodEvoucher

            Case POSTypeClass.PaymentBy.CreditSale

        End Select

        ' ttlPrice starts at 0, is handed to RetrievePaidOrderDetailList together with the detail
        ' table, and its value afterwards is what lblBillPrice shows.
        Dim ttlPrice As Decimal = 0
        'retrieve the detail again
        Dim data_DetailList As List(Of POSTypeClass.Data_PaidOrderDetail) = RetrievePaidOrderDetailList(clsVariable, transID, comID, selSaleMode, dtSelectedBillDetail, ttlPrice)

        ' Clearing first keeps rows of a previously shown receipt from staying in the list.
        lvwShowBillDetail.Items.Clear()

        For Each tmpDetail As POSTypeClass.Data_PaidOrderDetail In data_DetailList
            Select Case tmpDetail.DisplayLineType
                Case POSTypeClass.Data_PaidOrderDetail.LineType.OrderDetail
                    ' displayTransactionName is reused as the row text here; the header box was
                    ' already set, so overwriting it does not change txtCustomerName.
                    displayTransactionName = tmpDetail.ProductName
                    strAmount = Format(tmpDetail.Amount, StringFormat_Amount)
                    strPricePerUnit = Format(tmpDetail.PricePerUnit, StringFormat_Price)

                    strTotalPrice = Format(tmpDetail.TotalPrice, StringFormat_Price)
                    ' Void and Refund rows are red, Pending and Served black, and any other status
                    ' blue.
                    Select Case tmpDetail.OrderStatusID
                        Case POSTypeClass.OrderStatus.Void, POSTypeClass.OrderStatus.Refund
                            InsertOrderDetailIntoListview(displayTransactionName, strAmount, strPricePerUnit, strTotalPrice, tmpDetail.OrderDetailID, Color.Red)
                        Case POSTypeClass.OrderStatus.Pending, POSTypeClass.OrderStatus.Served
                            InsertOrderDetailIntoListview(displayTransactionName, strAmount, strPricePerUnit, strTotalPrice, tmpDetail.OrderDetailID, Color.Black)
                        Case Else
                            InsertOrderDetailIntoListview(displayTransactionName, strAmount, strPricePerUnit, strTotalPrice, tmpDetail.OrderDetailID, Color.Blue)
                    End Select

                Case POSTypeClass.Data_PaidOrderDetail.LineType.BlankLine
                    ' Every row that is not an order detail is given -1 as its ID, so only
                    ' OrderDetail rows carry a real OrderDetailID.
                    InsertOrderDetailIntoListview("", "", "", "", -1, Color.Black)

                Case POSTypeClass.Data_PaidOrderDetail.LineType.SaleByAmount
                    displayTransactionName = tmpDetail.ProductName
                    ' A zero amount shows an empty amount column, and the price-per-unit column is
                    ' always empty for sale-by-amount rows.
                    If tmpDetail.Amount = 0 Then
                        strAmount = ""
                    Else
                        strAmount = Format(tmpDetail.Amount, StringFormat_Amount)
                    End If

                    strTotalPrice = Format(tmpDetail.TotalPrice, StringFormat_Price)
                    InsertOrderDetailIntoListview(tmpDetail.ProductName, strAmount, "", strTotalPrice, -1, Color.Black)

                ' Description and Receive rows fill only the name and the formatted total.
                Case POSTypeClass.Data_PaidOrderDetail.LineType.Description
                    InsertOrderDetailIntoListview(tmpDetail.ProductName, "", "", Format(tmpDetail.TotalPrice, StringFormat_Price), -1, Color.Black)

                Case POSTypeClass.Data_PaidOrderDetail.LineType.Receive
                    InsertOrderDetailIntoListview(tmpDetail.ProductName, "", "", Format(tmpDetail.TotalPrice, StringFormat_Price), -1, Color.Black)
            End Select
        Next


        ' The total is formatted with the price format, like the per-row totals.
        lblBillPrice.Text = Format(ttlPrice, StringFormat_Price)
    End Sub
#End Region

End Class
