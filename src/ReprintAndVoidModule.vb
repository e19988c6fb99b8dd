' Reprints and voids paid bills, credit-money bills and deposits, and builds the display line
' lists for a paid transaction. The void methods keep one order: refuse or confirm through
' dialogs, get an authorizing staff member, run any payment-function or external reversals, make
' the database writes inside one Serializable MySQL transaction on clsVariable.POSConn, and only
' after the commit print or notify other systems. Every method reads shop, computer and feature
' settings from shared globals such as POSShopProperty, POSComputerProperty and
' POSMainSystemCompany, and gets its database utility and connection from clsVariable.
' RetrievePaidOrderDetailList turns order, income and payment tables into ordered
' Data_PaidOrderDetail lines and hands the payment rows to AddPaymentDetailDataTableIntoList last.
Imports pRoMiSeProgramProperty
Imports pRoMiSeUtil
Imports ExtendedDotNET.Controls
Imports FrontUtil
Imports POSTypeClass
Imports POSDBSQLFront
Imports POSMySQL
Imports System.Windows.Forms
Imports TransferTransAndGenSaleDoc
Imports MySql.Data.MySqlClient
Imports FrontInterfacePayment

''' <summary>
''' Members are Friend or Private, so other code in the assembly reaches the reprint, void and
''' display-list routines here, while the printing, cash, currency and product-set helpers are
''' called only from inside this module.
''' </summary>
Module ReprintAndVoidModule

    ''' <summary>
    ''' Records a reprint in the print-bill history, with reason details when reasons were picked,
    ''' and then prints the copy. transStatusID decides both the history type and whether the
    ''' void-receipt layout is used, and reprintReceiptType decides between one receipt and all
    ''' receipts. authorizeReprint must already carry the staff ID, reason IDs and reason text,
    ''' because this method asks for no authorization itself. It returns True whenever it runs to
    ''' the end.
    ''' </summary>
    Friend Function ReprintTransaction(ByVal clsVariable As ClassGlobalVariable, ByVal transID As Integer, ByVal transComID As Integer, ByVal receiptNo As String, ByVal transStatusID As Integer, ByVal saleMode As Integer, ByVal authorizeReprint As Data_POSAuthorize, ByVal reprintReceiptType As PaymentBy, ByVal printSmallReceipt As Boolean) As Boolean
        Dim reprintType As Integer

        ' Void statuses map to history type 36, status 16 maps to 37, and every other status, the
        ' listed 7, 11, 15, 14, 6 and 9 as well as any unlisted one, maps to 5. Example: a bill in
        ' status 11 is logged as 5, or as 4 if the SML rule below applies.
        Select Case transStatusID
        Case ReceiptType.ReceivedChangeVoid, ReceiptType.PaidReceiptVoid, ReceiptType.VoidGiveCash, ReceiptType.VoidTaxInvoiceBill   'Void
            reprintType = 36
        Case 16  'Close CM
            reprintType = 37
        Case 7, 11, 15, 14, 6, 9 'Normal
            reprintType = 5
        Case Else   'Normal
            reprintType = 5
        End Select

        ' For SML, a normal reprint of a bill that has no print-receipt history row is logged as
        ' type 4. It then prints every receipt of the transaction instead of one.
        If POSMainSystemCompany = MainSystemForCompany.SML And reprintType = 5 Then
            ' The empty Then branch means a bill that already has a print-receipt history row
            ' keeps type 5; only a missing row turns it into 4. Void-status bills never reach this
            ' lookup, since the test needs type 5.
            If POSDBSQLFront.POSManageTransactionHistory.IsTransactionPrintReceiptInHistoryTable(clsVariable.POSDBUtil, clsVariable.POSConn, transID, transComID) Then
            Else
                reprintType = 4
            End If
        End If

        ' The server clock, not the local one, stamps the history row and the reason detail, so
        ' both rows carry the same time.
        Dim reprintDate As DateTime = POSDBSQLFront.POSUtilSQL.GetServerCurrentDateTime(clsVariable.POSDBUtil, clsVariable.POSConn)

        ' The history row is written before anything is printed, so the reprint is recorded even
        ' if the print call later throws.
        POSDBSQLFront.POSManageTransactionHistory.InsertPrintBillHistory(clsVariable.POSDBUtil, clsVariable.POSConn, transID, transComID, authorizeReprint.AuthorizeStaffID, POSComputerID, reprintDate, reprintType, authorizeReprint.AllReasonText)
        ' Reason details are stored only when at least one reason ID was picked; this method
        ' passes 5 in the position where the void methods pass 22.
        If authorizeReprint.ReasonID.Length > 0 Then
            POSDBSQLFront.POSManageTransactionHistory.InsertReasonOrderDetail(clsVariable.POSDBUtil, clsVariable.POSConn, transID, transComID, authorizeReprint.AuthorizeStaffID, authorizeReprint.ReasonID, 5, reprintDate)
        End If

        ' Printing through POSReceipt happens only in the Else branch, that is when
        ' POSPrintFunction is 0 or less, or when a small receipt was asked for.
        If POSPrintFunction > 0 And Not printSmallReceipt Then
            Dim isCalculateVATWhenFreeBill As Boolean
            If POSCalculateVATWhenFreeBill = CalculateVATWhenFreeBill.ForPrintVATInFullTaxInvoice Then
                isCalculateVATWhenFreeBill = True
            Else
                isCalculateVATWhenFreeBill = False
            End If
        Else    'Not POSPrintFunction
            ' A new POSReceipt is built on the same utility and connection for this one print job.
            Dim tmpPOSPrintReceipt As New POSPrintReceiptModule.POSReceipt(clsVariable.POSDBUtil, clsVariable.POSConn)

            ' The layout follows the bill's status again rather than reprintType, so a void bill
            ' always prints the void layout whatever reprintReceiptType says.
            Select Case transStatusID
                Case ReceiptType.ReceivedChangeVoid, ReceiptType.PaidReceiptVoid, ReceiptType.VoidGiveCash, ReceiptType.VoidTaxInvoiceBill
                    tmpPOSPrintReceipt.PrintVoidTransactionReceipt(transID, transComID, receiptNo, _
                    saleMode, POSPrintProductNameLangIDInReceipt)
                Case Else
                    ' Type 4 can come only from the SML rule above, so only SML bills without a
                    ' history row print every receipt of the transaction.
                    If reprintType = 4 Then 'Reprint new, needs to print all transaction
                        tmpPOSPrintReceipt.RePrintReceiptForAllTransaction(transID, transComID, receiptNo, _
                        saleMode, 1, POSPrintProductNameLangIDInReceipt)
                    Else
                        ' PaymentBy values other than the three listed print nothing, although the
                        ' history row has already been written.
                        Select Case reprintReceiptType
                            Case PaymentBy.TotalOneReceiptID, PaymentBy.ItemID 'Reprint Normal bill
                                tmpPOSPrintReceipt.RePrintTransactionReceipt(transID, transComID, receiptNo, _
                                saleMode, 1, POSPrintProductNameLangIDInReceipt) 'Print Only 1 bill having last transaction in database
                            ' For all receipts the fixed value 4 goes in the sale-mode position
                            ' instead of the saleMode argument.
                            Case PaymentBy.TotalAllReceipt
                                tmpPOSPrintReceipt.RePrintTransactionReceipt(transID, transComID, receiptNo, _
                                4, 1, POSPrintProductNameLangIDInReceipt)
                        End Select
                    End If

            End Select
        End If


        ' No print result is checked, so the caller cannot learn from this value whether a copy
        ' came out.
        Return True
    End Function

    'Function VoidTransactionBill
    'Purpose : Use the function to void the transaction
    Friend Function VoidTransactionBill(ByVal clsVariable As ClassGlobalVariable, ByVal hMainWnd As IWin32Window, ByVal transID As Integer, ByVal transComID As Integer, ByVal transShopID As Integer, ByVal receiptNo As String, ByVal voidReceiptType As PaymentBy, ByVal isPrintVoidBill As Boolean) As Boolean
        ' This empty instance is replaced by the result of AuthorizeStaffPermission further down.
        Dim authorizeVoidBill As New Data_POSAuthorize
        ' This is the first check, so a bill that already has a full tax invoice is refused before
        ' any prompt, payment scan or reversal; the method returns False.
        If POSCompleteMySQL.IsTransactionHasFullTaxInvoice(clsVariable.POSDBUtil, clsVariable.POSConn, transID, transComID, 8) Then   'Full Tax Invoice 
            POSAuthorizeAndMessageModule.POSFrontAuthorizeAndMessage.MessageDialog(POSLanguageFunction.GetLanguageText(22, 2, "ไม่อนุญาตให้ทำการยกเลิกใบเสร็จนี้ได้ เนื่องจากมีการออกใบกำกับภาษีอย่างเต็ม (Full Tax Invoice) ไปเรียบร้อยแล้ว"), POSLanguageFunction.GetLanguageText(22, 1, "ไม่อนุญาตให้แก้ใขบิล"), MessageBoxIcon.Exclamation)
            Return False
        End If

        ' Only the void statuses stop here. Every other status, listed or not, falls through
        ' unchanged to the checks below.
        Select Case POSCompleteMySQL.GetCurrentTransactionStatus(clsVariable.POSDBUtil, clsVariable.POSConn, transID, transComID)
            Case ReceiptType.ReceivedChangeVoid, ReceiptType.PaidReceiptVoid, ReceiptType.VoidGiveCash, ReceiptType.VoidTaxInvoiceBill 'Already Void
                POSAuthorizeAndMessageModule.POSFrontAuthorizeAndMessage.MessageDialog(POSLanguageFunction.GetLanguageText(22, 3, "ใบเสร็จที่เลือกได้ทำการยกเลิกเรียบร้อยแล้ว"), POSLanguageFunction.GetLanguageText(22, 1, "ไม่อนุญาตให้แก้ใขบิล"), MessageBoxIcon.Exclamation)
                ' True is returned because the bill is already in a void status, so a caller
                ' treating True as done is right.
                Return True
            Case 6, 7, 9, 11
                'Nop
            Case Else
                'Nop
        End Select

        ' With buffet add-after-paid on and AutoCloseTransactionAfterPaid off, a bill for which
        ' GetTransactionDetail with True returns any row is refused with False until it is closed.
        If POSBuffet_AddOrderAfterPaidTransaction <> 0 And _
            POSMainProperty("AutoCloseTransactionAfterPaid") = 0 Then
            If POSDBSQLFront.POSManageTransaction.GetTransactionDetail(clsVariable.POSDBUtil, clsVariable.POSConn, transID, transComID, True).Rows.Count <> 0 Then
                POSAuthorizeAndMessageModule.POSFrontAuthorizeAndMessage.MessageDialog(POSLanguageFunction.GetLanguageText(22, 20, "กรุณาปิดโต๊ะหมายเลขนี้ก่อนจะทำการยกเลิกใบเสร็จนี้"), POSLanguageFunction.GetLanguageText(22, 1, "ไม่อนุญาตให้แก้ใขบิล"), MessageBoxIcon.Exclamation)
                Return False
            End If
        End If

        ' Row 0 of this table is read throughout the rest of the method, for SaleMode,
        ' MemberDiscountID, SessionID, ShopID, FromDepositTransactionID and more, so the
        ' transaction row must exist.
        Dim dtTransDetail As DataTable = POSDBSQLFront.POSManageTransaction.GetTransactionDetail(clsVariable.POSDBUtil, clsVariable.POSConn, transID, transComID, False)
        ' The order rows are scanned once, before any prompt, only to set the two product-set
        ' flags used inside the database transaction.
        Dim dtOrderDetail As DataTable = POSCompleteMySQL.GetOrderDetailForVoidTransaction(clsVariable.POSDBUtil, clsVariable.POSConn, transID, transComID)
        Dim cacRedeemPayType As Integer
        ' The redeem pay type ID is fetched only for CustomCompany_CHAI_CAC2222012; for every
        ' other company it stays 0, and the payment loop still compares each PayTypeID against it.
        If POSMainSystemCompany = MainSystemForCompany.CustomCompany_CHAI_CAC2222012 Then
            cacRedeemPayType = POSCAsianFeature.CACSQL.GetCACRedeemPayType(clsVariable.POSDBUtil, clsVariable.POSConn)
        Else
            cacRedeemPayType = 0
        End If
        Dim foundProductSet As Boolean = False
        Dim foundProductHasPrepaidCardMember As Boolean = False
        Dim voidOrderDetailIDList() As Integer = New Integer() {}
        ' foundProductSet and foundProductHasPrepaidCardMember decide, inside the transaction,
        ' whether package history is reset and whether VoidProductPackage runs.
        For rowCount As Integer = 0 To dtOrderDetail.Rows.Count - 1
            ReDim Preserve voidOrderDetailIDList(voidOrderDetailIDList.Length)
            voidOrderDetailIDList(voidOrderDetailIDList.Length - 1) = CInt(dtOrderDetail.Rows(rowCount).Item("OrderDetailID"))
            ' One matching row is enough to set a flag, and the loop never clears a flag, so the
            ' order of rows does not matter.
            Select Case dtOrderDetail.Rows(rowCount).Item("ProductSetType")
                Case -4, -17, -2, -15 'Parent
                    foundProductSet = True
                Case 18, 17, 4 '18 = Child Cooking, 17=MemberProduct, 4=Provider
                    foundProductHasPrepaidCardMember = True
            End Select
        Next

        'Check If this tranaction has deposit transaction then can not void
        If dtTransDetail.Rows(0).Item("SaleMode") = 4 Then
            ' A deposit bill that later transactions draw on cannot be voided; after the message
            ' this returns True, the same result as the already-void case, and nothing has been
            ' changed.
            If POSCompleteMySQL.HasTransactionFromThisDepositTransaction(clsVariable.POSDBUtil, clsVariable.POSConn, transID, transComID) Then
                POSAuthorizeAndMessageModule.POSFrontAuthorizeAndMessage.MessageDialog(POSLanguageFunction.GetLanguageText(22, 19, "มีการทำรายการที่อ้างอิงกับใบเสร็จมัดจำนี้อยู่ ไม่อนุญาตให้ยกเลิกใบเสร็จนี้"), POSLanguageFunction.GetLanguageText(22, 1, "ไม่อนุญาตให้แก้ใขบิล"), MessageBoxIcon.Exclamation)
                Return True
            End If
        End If

        ' This is asked early so the answer also decides whether
        ' VoidAllPayByCreditMoneyFromTransaction runs.
        Dim hasPayByCreditMoney As Boolean = POSCompleteMySQL.CheckTransactionHasPayByCreditMoney(clsVariable.POSDBUtil, clsVariable.POSConn, transID, transComID)
        If hasPayByCreditMoney Then
            ' Two language texts are joined with a line feed into one prompt; answering No ends
            ' the void with False before any other prompt.
            Dim confirmDialog As DialogResult = POSAuthorizeAndMessageModule.POSFrontAuthorizeAndMessage.ConfirmDialog(POSLanguageFunction.GetLanguageText(22, 4, "บิลใบนี้มีการจ่ายเงินจากเงินเชื่อที่ค้างอยู่แล้ว การแก้ไขบิลนี้จะไปยกเลิกการจ่ายเงินเชื่อดังกล่าวด้วย") & vbLf & POSLanguageFunction.GetLanguageText(22, 5, "คุณต้องการยกเลิกบิลใบนี้ใช่หรือไม่"), POSLanguageFunction.GetLanguageText(22, 6, "ยกเลิกบิล"))
            If confirmDialog = Windows.Forms.DialogResult.No Then
                Return False
            End If
        End If

        ' errMsg is filled by CheckCanVoidTransaction here and is passed again to
        ' InsertVoidTransactionRewardPoint inside the database transaction.
        Dim errMsg As String = ""
        ' Ponta bills skip this check. Their redeem payments go through Ponta_VoidPaymentByRedeem
        ' below.
        If POSThirdPartyRewardSystem <> RewardPoint3rdParty.Ponta AndAlso POSHasRewardPoint And _
            (dtTransDetail.Rows(0).Item("MemberDiscountID") <> 0 Or POSHasOfflineMemberForReward) Then
            ' A refusal returns False; errMsg is not shown at this point.
            If Not POSRedeemPoint.POSRewardAndRedeemPoint.CheckCanVoidTransaction(clsVariable.POSDBUtil, clsVariable.POSConn, transID, transComID, errMsg) Then
                Return False
            End If
        End If
        Dim prepaidErrMsg As String = ""
        Dim isTopup As Boolean
        ' prepaidErrMsg filled by this check is passed again to Prepaid_VoidTransaction and to the
        ' loyalty reversal on the prepaid failure path.
        If POSHasPrepaidCardFeature Then
            ' isTopup is returned by this check and decides whether Prepaid_VoidTransaction
            ' runs.
            If Not POSRedeemPoint.POSRewardAndRedeemPoint.Prepaid_CheckCanVoidTransaction(clsVariable.POSDBUtil, clsVariable.POSConn, transID, transComID, prepaidErrMsg, isTopup) Then
                Return False
            End If
        End If
        Dim dtValueDesignCashCard As DataTable
        ' An empty table when the feature is off makes the ValueDesign void below skip.
        If POSLink2OtherSystem.HasValueDesignCashCardFeature Then
            ' The log rows read now are passed unchanged to ValueDesign_VoidTopupOrUseCashCard
            ' later, still before the database transaction opens.
            dtValueDesignCashCard = POSLink2OtherSystem.ValueDesign_GetTopupOrPaymentLogForVoid(transID, transComID)
        Else
            dtValueDesignCashCard = New DataTable
        End If

        ' This is the main confirmation. Only a Yes gets past the next test, so from here on
        ' confirmDialogResult holds Yes until the stock question below may overwrite it.
        Dim confirmDialogResult As DialogResult = POSAuthorizeAndMessageModule.POSFrontAuthorizeAndMessage.ConfirmDialog(POSLanguageFunction.GetLanguageText(22, 7, "คุณกำลังจะยกเลิกรายการในบิลที่จ่ายเงินแล้ว ซึ่งอนุญาตให้แต่ผู้มีสิทธิ์ยกเลิกเท่านั้น"), POSLanguageFunction.GetLanguageText(22, 6, "ยกเลิกบิล"))
        If confirmDialogResult = Windows.Forms.DialogResult.No Then
            'User does not want to void the bill
            Return False
        End If

        'Ask authorize staff for the bill
        Dim isRequiredNote As Boolean
        ' A RequiredNoteForVoidTransaction value of 1 passes True as the note flag to the
        ' authorization; any other value passes False.
        If POSShopProperty("RequiredNoteForVoidTransaction") = 1 Then
            isRequiredNote = True
        Else
            isRequiredNote = False
        End If
        ' The permission checked is Void_Order_Transaction. The returned object supplies the staff
        ' ID, code, names, reason IDs and reason text that every later write, voucher record,
        ' cash-in void and export uses.
        authorizeVoidBill = POSAuthorizeAndMessageModule.POSFrontAuthorizeAndMessage.AuthorizeStaffPermission(clsVariable.POSDBUtil, clsVariable.POSConn, _
                                                                                                             -1, "Void_Order_Transaction", True, _
                                                                                                             isRequiredNote, 1)

        ' A staff ID of -1 means nobody authorized, so the void stops with False before any
        ' reversal or write.
        If authorizeVoidBill.AuthorizeStaffID = -1 Then
            POSAuthorizeAndMessageModule.POSFrontAuthorizeAndMessage.MessageDialog(POSLanguageFunction.GetLanguageText(22, 8, "ไม่สามารถให้แก้ไขบิลได้เพราะท่านไม่มีอำนาจในการแก้ไขบิล"), POSLanguageFunction.GetLanguageText(22, 1, "ไม่อนุญาตให้แก้ใขบิล"), MessageBoxIcon.Exclamation)
            Return False
        End If

        ' Set in every branch below to 4, 1 or -1 and read only by the deposit block inside the
        ' database transaction.
        Dim fromDepositNewStatus As Integer

        'Ask to set normal if Auto send to kitchen is automatic
        If POSShopProperty("IsStockAtRealTime") > 0 Then
            ' With real-time stock, option 0 asks the user, while options 1 and 2 act as No. Any
            ' other option keeps the answer from the first confirmation. Without real-time stock
            ' the answer is Yes. No leads to the not-produced path; Yes leads to the
            ' already-produced path.
            Select Case POSShopProperty("VoidBillProduceProductOption")
                Case 0
                    confirmDialogResult = POSAuthorizeAndMessageModule.POSFrontAuthorizeAndMessage.ConfirmDialog(POSLanguageFunction.GetLanguageText(22, 9, "รายการที่ต้องการยกเลิก ต้องการตัดสต๊อกด้วยหรือไม่"), POSLanguageFunction.GetLanguageText(22, 6, "ยกเลิกบิล"))
                Case 1, 2
                    confirmDialogResult = Windows.Forms.DialogResult.No
            End Select

        Else
            ' Without real-time stock the answer is forced to Yes, so the already-produced path
            ' runs and no stock document is prepared.
            confirmDialogResult = Windows.Forms.DialogResult.Yes
        End If

        'Set Deposit Type If the Void transaction is sale mode not equal to deposite and the bill is not belong to deposit trnasaction
        If dtTransDetail.Rows(0).Item("SaleMode") <> 4 And dtTransDetail.Rows(0).Item("FromDepositTransactionID") <> 0 Then
            ' Only a bill that is not sale mode 4 but was made from a deposit reaches this
            ' question. Yes voids that deposit (value 4), No resets its status (value 1), and -1
            ' below means no deposit link. The value is passed as the status to the deposit calls
            ' below.
            If POSAuthorizeAndMessageModule.POSFrontAuthorizeAndMessage.ConfirmDialog(POSLanguageFunction.GetLanguageText(22, 10, "รายการที่ต้องการยกเลิก เป็นรายการที่มาจากการมัดจำ ต้องการให้ยกเลิกการมัดจำนี้ด้วยเลยหรือไม่ ซึ่งถ้ายกเลิกการมัดจำด้วยจะไม่สามารถนำการมัดจำนี้มาทำรายการใหม่"), POSLanguageFunction.GetLanguageText(22, 6, "ยกเลิกบิล")) = Windows.Forms.DialogResult.Yes Then
                fromDepositNewStatus = 4
            Else
                fromDepositNewStatus = 1
            End If
        Else
            fromDepositNewStatus = -1
        End If

        ' These four are filled only by the bank-account check below and are used only by
        ' InsertAdjustAmountForAccountInSessionForVoidTransaction inside the transaction.
        Dim isBankAccount As Boolean
        Dim reversalAdjustAmount As Decimal
        Dim sessionID As Integer
        Dim toCloseComputerID As Integer

        ' Starts empty and is filled by MemberPromotionPackage_VoidUsePackage inside the
        ' transaction; its length after the commit decides whether the package data is sent.
        Dim resultPromotionPackageData() As String = New String() {}
        ' The payment rows drive every payment-related decision that follows: pay type functions,
        ' redeem, CAC redeem, EDC, tael and loyalty numbers.
        Dim dtPaymentDetail As DataTable = POSCompleteMySQL.ListPaymentFromTransaction(clsVariable.POSDBUtil, clsVariable.POSConn, transID, transComID)
        Dim hasPaymentByRedeemPay As Boolean = False
        Dim hasCACRedeemPayment As Boolean = False
        Dim hasEDCPayment As Boolean = False
        Dim hasPTTLoyaltyCardPayment As Boolean
        Dim transactionDate As Date 'Transaction Date
        Dim serverDateTime As Date 'Server Date

        ' Set to 4 on the not-produced path and 3 on the already-produced path, then passed to
        ' VoidOrderInGPTable.
        Dim newDepositStatus As Integer

        ' -1 means no payment row matched an EDC void type; while it stays -1 neither the SynEDC
        ' void nor the co-brand void runs.
        Dim edcPaymentRowIndex As Integer = -1
        ' These arrays grow one slot at a time with ReDim Preserve arr(arr.Length) and the new
        ' value goes into the last index; for example a two-item array becomes three items and
        ' index 2 receives the value.
        Dim taelPaymentEDCTypeList() As Integer = New Integer() {}
        'prepare data for void payment
        Dim paymentTypeFunctionIDList() As Integer = {}
        Dim typeFunctionFound As Boolean
        Dim voidFromEDCPayTypeID As Integer
        Dim thirdPartyTruePointNoList() As String = New String() {}

        For count As Integer = 0 To dtPaymentDetail.Rows.Count - 1
            ' Each distinct PayTypeFunction is collected once, so several payments sharing a
            ' function are voided by a single call.
            If dtPaymentDetail.Rows(count).Item("PayTypeFunction") <> 0 Then
                ' Every payment that has a function is logged here, whether or not its function is
                ' already in the list.
                WriteDataToLogFile("Prepare Data For Void Payment Type For PayTypeID = " & dtPaymentDetail.Rows(count).Item("PayTypeID") & ", PayTypeFunction = " & dtPaymentDetail.Rows(count).Item("PayTypeFunction"), "")
                For checkFNPaymentCount As Integer = 0 To paymentTypeFunctionIDList.Length - 1
                    typeFunctionFound = False
                    ' The comparison runs against the functions already collected from earlier
                    ' rows.
                    If paymentTypeFunctionIDList(checkFNPaymentCount) = dtPaymentDetail.Rows(count).Item("PayTypeFunction") Then
                        typeFunctionFound = True
                        Exit For
                    End If
                Next
                If Not typeFunctionFound Then
                    ReDim Preserve paymentTypeFunctionIDList(paymentTypeFunctionIDList.Length)
                    paymentTypeFunctionIDList(paymentTypeFunctionIDList.Length - 1) = CInt(dtPaymentDetail.Rows(count).Item("PayTypeFunction"))
                End If
            End If

            Select Case dtPaymentDetail.Rows(count).Item("PayTypeID")
                ' PayTypeID 6 sets hasPaymentByRedeemPay, which drives the Ponta and Loga sends
                ' before the transaction, VoidPaymentByRedeem inside it and
                ' ProcessAfterVoidTrasaction after the commit.
                Case 6 'Redeem Pay
                    hasPaymentByRedeemPay = True
                Case 1102, 1101 ' DOLLAR, BAHT TO POINT/TAEL
                    ' 1101 and 1102 count only when IsPaymentVoidFromEDC returns 1 for their own
                    ' PayTypeID; they then record the row and set hasEDCPayment, which selects the
                    ' co-brand void.
                    If POSCompleteMySQL.IsPaymentVoidFromEDC(clsVariable.POSDBUtil, clsVariable.POSConn, CInt(dtPaymentDetail.Rows(count).Item("PayTypeID"))) = 1 Then
                        edcPaymentRowIndex = count
                        hasEDCPayment = True
                    End If
                Case Else
                    'nop
            End Select

            ' A match sets the flag that runs VoidCACRedeemPayment; several matching rows still
            ' lead to one call.
            If dtPaymentDetail.Rows(count).Item("PayTypeID") = cacRedeemPayType Then
                hasCACRedeemPayment = True
            End If

            ' Only rows with a non-zero IsFromEDC are considered for the EDC void and for the tael
            ' list.
            If dtPaymentDetail.Rows(count).Item("IsFromEDC") <> 0 Then
                ' Example: a row with PayTypeID 2 and SmartCardType 0 is looked up as 2; a row
                ' with SmartCardType 31 is looked up as 31 whatever its PayTypeID.
                If dtPaymentDetail.Rows(count).Item("SmartCardType") = 0 Then
                    voidFromEDCPayTypeID = CInt(dtPaymentDetail.Rows(count).Item("PayTypeID"))
                Else
                    voidFromEDCPayTypeID = CInt(dtPaymentDetail.Rows(count).Item("SmartCardType"))
                End If

                ' This lookup decides only the EDC void; a row that fails it can still join the
                ' tael list below.
                If POSCompleteMySQL.IsPaymentVoidFromEDC(clsVariable.POSDBUtil, clsVariable.POSConn, voidFromEDCPayTypeID) = 1 Then
                    ' The last matching row wins, and only that one payment row is voided.
                    edcPaymentRowIndex = count
                    ' Only IsFromEDC 11, 13 and 14 (and PayTypeID 1101 or 1102 above) set
                    ' hasEDCPayment and route to the co-brand void. Other matches use the
                    ' SynEDC void.
                    Select Case dtPaymentDetail.Rows(count).Item("IsFromEDC")
                        Case 11, 13, 14
                            hasEDCPayment = True
                        Case Else

                    End Select
                End If

                ' Each of these IsFromEDC values is kept for the loop below, which makes one
                ' VoidPaymentFromOtherEDCType call per payment row.
                Select Case dtPaymentDetail.Rows(count).Item("IsFromEDC")
                    Case 110, 50, 15 'Taew Payment
                        ReDim Preserve taelPaymentEDCTypeList(taelPaymentEDCTypeList.Length)
                        taelPaymentEDCTypeList(taelPaymentEDCTypeList.Length - 1) = CInt(dtPaymentDetail.Rows(count).Item("IsFromEDC"))
                End Select

            End If

            If POSPTTProperty.HasLoyaltyFeature AndAlso dtPaymentDetail.Rows(count).Item("SmartCardID") = 13 And _
                dtPaymentDetail.Rows(count).Item("CreditCardType") = 2 Then 'Loyalty Card
                ' A null PaidByName is written back as "" so the Trim below can run. Only
                ' non-blank numbers are sent to PTTLoyalty_VoidQRManual.
                If IsDBNull(dtPaymentDetail.Rows(count).Item("PaidByName")) Then
                    ' Writing the blank changes the row inside dtPaymentDetail, so later reads of
                    ' this table see an empty string.
                    dtPaymentDetail.Rows(count).Item("PaidByName") = ""
                End If

                If Trim(dtPaymentDetail.Rows(count).Item("PaidByName")) <> "" Then
                    ReDim Preserve thirdPartyTruePointNoList(thirdPartyTruePointNoList.Length)
                    thirdPartyTruePointNoList(thirdPartyTruePointNoList.Length - 1) = dtPaymentDetail.Rows(count).Item("PaidByName")
                End If
            End If
        Next

        ' One POSPaymentFunction instance voids each collected function in list order, and the
        ' first False stops the void. Functions voided before that one stay voided, since no
        ' database transaction is open yet.
        If paymentTypeFunctionIDList.Length > 0 Then
            Dim tmpPaymentFn As New POSPaymentFunction.POSPaymentFunction
            For myFNCount As Integer = 0 To paymentTypeFunctionIDList.Length() - 1
                WriteDataToLogFile("Void Payment Type From PayTypeFunction = " & paymentTypeFunctionIDList(myFNCount), "")
                typeFunctionFound = tmpPaymentFn.VoidTransactionPayTypeFunction(clsVariable.POSDBUtil, clsVariable.POSConn, _
                                                                                transID, transComID, POSComputerID, _
                                                                                POSShopID, authorizeVoidBill.AuthorizeStaffID, paymentTypeFunctionIDList(myFNCount), receiptNo)
                ' The result is written to the log before it is tested, so a failing function
                ' always leaves a log line.
                Dim writeLogStr As String = "Void PayTypeFunction Payment Result = "
                If typeFunctionFound Then
                    writeLogStr &= " TRUE "
                Else
                    writeLogStr &= " FALSE "
                End If
                WriteDataToLogFile(writeLogStr, " ")
                If Not typeFunctionFound Then
                    Return False
                End If
            Next
        End If

        ' Only the check runs now; the loyalty-point void itself happens later, after the EDC
        ' void, so a refusal here leaves nothing to undo.
        If POSPTTProperty.HasLoyaltyFeature Then
            hasPTTLoyaltyCardPayment = POSDBSQLFront.POSManageTransaction.PTT_TransactionHasLoyaltyCard(clsVariable.POSDBUtil, clsVariable.POSConn, _
                                                                                                transID, transComID, False)
        Else
            hasPTTLoyaltyCardPayment = False
        End If
        If hasPTTLoyaltyCardPayment Then
            Dim tmpErrMsg As String = ""
            ' An empty error text makes the refusal silent; a non-empty text is shown before
            ' returning False.
            If Not POSPTTProperty.PTTLoyalty_CanVoidLoyaltyPointTransaction(transID, transComID, tmpErrMsg) Then
                If tmpErrMsg <> "" Then
                    POSAuthorizeAndMessageModule.POSFrontAuthorizeAndMessage.MessageDialog(tmpErrMsg, POSLanguageFunction.GetLanguageText(22, 1, "ไม่อนุญาตให้แก้ใขบิล"), MessageBoxIcon.Exclamation)
                End If
                Return False
            End If
        End If

        If POSShopProperty("HasBankAccountFeature") = 1 Then
            If dtTransDetail.Rows(0).Item("SessionID") <> POSCurrentSessionID Or _
                dtTransDetail.Rows(0).Item("CloseComputerID") <> POSComputerID Then
                'Have Bank Account Feature And the transaction not belong to this session so can not adjust book balance
                reversalAdjustAmount = POSCompleteMySQL.GetTotalCashForThisTransaction(clsVariable.POSDBUtil, clsVariable.POSConn, transID, transComID)
                ' Zero cash means nothing to reverse, so the adjustment write is skipped even with
                ' the feature on.
                If reversalAdjustAmount = 0 Then
                    isBankAccount = False   'Nothing To Reversal Adjust Amount
                Else
                    ' Example: 250.00 in cash on a bill closed in another session becomes an
                    ' adjustment of -250.00, posted later with that session ID and closing
                    ' computer ID.
                    reversalAdjustAmount *= -1
                    sessionID = CInt(dtTransDetail.Rows(0).Item("SessionID"))
                    toCloseComputerID = CInt(dtTransDetail.Rows(0).Item("CloseComputerID"))
                    isBankAccount = True
                End If
            Else
                isBankAccount = False
            End If
        Else
            isBankAccount = False   'Nothing To Reversal Adjust Amount
        End If

        ' transactionDate is POSCurrentDate and dates the stock documents. serverDateTime is server
        ' time and stamps every void write.
        transactionDate = POSCurrentDate
        serverDateTime = POSDBSQLFront.POSUtilSQL.GetServerCurrentDateTime(clsVariable.POSDBUtil, clsVariable.POSConn)
        ' The MySQL-formatted string is what most void calls receive; the raw Date is kept for
        ' InsertReasonOrderDetail, which takes a Date.
        Dim serverDateTimeFormat As String = FormatDateTimeForMySQL(serverDateTime)

        Dim moveDataTransactionToTempData As CreateSaleStockType
        Dim newTransactionStatus As Integer
        Dim isPrepareDataSuccess As Boolean
        ' Temporary sale-document data is prepared before the transaction, and only for
        ' TotalOneReceiptID. It is dropped after the commit.
        If confirmDialogResult = Windows.Forms.DialogResult.No Then
            Select Case POSShopProperty("IsStockAtRealTime")
                Case 1
                    moveDataTransactionToTempData = CreateSaleStockType.CreateSaleDocumentForOneTransaction
                    Select Case voidReceiptType
                        Case PaymentBy.TotalOneReceiptID
                            ' This prepare call also receives transactionDate and True, which the
                            ' mode-2 call below does not take.
                            TransferTransAndGenSaleDoc.POSTransferTransactionAndGenerateSaleDocument.PrepareDataForCreateSaleDocumentForOneTransactionForDocument(clsVariable.POSDBUtil, clsVariable.POSConn, POSProgramPropertyList, _
                                                                                                                                                                  transID, transComID, "OrderTransaction", "OrderDetail", POSComputerID, transactionDate, True, isPrepareDataSuccess)
                        Case PaymentBy.ItemID   'Void other receipt record
                            'Nop Yet Right Now
                    End Select

                Case 2
                    moveDataTransactionToTempData = CreateSaleStockType.CreateSaleDocumentForOneTransactionForSaleDocument
                    Select Case voidReceiptType
                        Case PaymentBy.TotalOneReceiptID
                            TransferTransAndGenSaleDoc.POSTransferTransactionAndGenerateSaleDocument.PrepareDataForCreateSaleDocumentForOneTransactionForSaleDocument(clsVariable.POSDBUtil, clsVariable.POSConn, POSProgramPropertyList, _
                                                                                                                                                                  transID, transComID, "OrderTransaction", "OrderDetail", POSComputerID, isPrepareDataSuccess)
                        Case PaymentBy.ItemID   'Void other receipt record
                            'Nop Yet Right Now
                    End Select
                Case Else
                    ' Only a positive IsStockAtRealTime can produce a No answer, so values above 2
                    ' reach this case and write no stock document.
                    moveDataTransactionToTempData = CreateSaleStockType.NoCreateSaleDocumentNotTransferToSaleStock
            End Select
        Else
            ' The Yes path never prepares temporary data, so the drop step after the commit does
            ' nothing for it.
            moveDataTransactionToTempData = CreateSaleStockType.NoCreateSaleDocumentNotTransferToSaleStock
        End If


        If POSMainSystemCompany = MainSystemForCompany.SML Then
            If dtTransDetail.Rows(0).Item("MemberDiscountID") <> 0 Then
                ' The form gets the member ID, bill IDs, ReceiptPayPrice, the bill's ShopID and
                ' this computer; it is shown modally and the void continues once it closes.
                Dim formVoidSpending As New FrontMyKitchenVizLib.FormVoidSpending(clsVariable.POSConn, clsVariable.POSDBUtil, CInt(dtTransDetail.Rows(0).Item("MemberDiscountID")), transID, transComID, CDec(dtTransDetail.Rows(0).Item("ReceiptPayPrice")), CInt(dtTransDetail.Rows(0).Item("ShopID")), POSComputerID)
                formVoidSpending.ShowDialog()
            End If

        End If


        ' Loyalty QR numbers collected above are voided here. A failure returns False before the
        ' database transaction.
        If thirdPartyTruePointNoList.Length > 0 Then
            Dim voidQRManualResult As Boolean = POSPTTProperty.PTTLoyalty_VoidQRManual(hMainWnd, transID, transComID, thirdPartyTruePointNoList)
            If voidQRManualResult = False Then
                Return False
            End If
        End If

        ' These card, EDC and loyalty reversals run before the transaction below opens, so a
        ' rollback there does not undo them. The Catch below reverses only the loyalty-point void.
        ' edcPaymentRowIndex is the last payment row that matched an EDC void type. hasEDCPayment
        ' picks the co-brand void over the SynEDC void.
        If edcPaymentRowIndex <> -1 Then
            If Not hasEDCPayment Then
                Dim tmpEDCPayment As New SynEDC_PaymentModule.SynEDC_Payment(hMainWnd, clsVariable.POSDBUtil, clsVariable.POSConn, _
                                                                             transID, transComID, transShopID, CInt(dtPaymentDetail.Rows(edcPaymentRowIndex).Item("SmartCardType")), CInt(dtPaymentDetail.Rows(edcPaymentRowIndex).Item("IsFromEDC")), POSProfileXMLFile)
                ' The SynEDC void is built from the matched row's SmartCardType and IsFromEDC;
                ' False stops the void before the database transaction.
                If tmpEDCPayment.SynEDC_VoidPaymentCommand_V2(transID, transComID, transShopID, receiptNo) = False Then
                    Return False
                End If
            Else
                ' The co-brand void receives the matched row's IsFromEDC value.
                If Not POSPTTProperty.PTTLoyalty_VoidCreditCardUsingEDCCoBrand(hMainWnd, transID, transComID, CInt(dtPaymentDetail.Rows(edcPaymentRowIndex).Item("IsFromEDC"))) Then
                    Return False
                End If
            End If
        End If

        'Check Loyalty Card
        If hasPTTLoyaltyCardPayment Then
            Dim tmpErrMsg As String = ""
            ' Once this succeeds, both the Catch of the database transaction and the prepaid
            ' failure path call PTTLoyalty_ReversalVoidLoyaltyPointTransaction to undo it.
            If Not POSPTTProperty.PTTLoyalty_VoidLoyaltyPointTransaction(transID, transComID, False, tmpErrMsg) Then
                If tmpErrMsg <> "" Then
                    POSAuthorizeAndMessageModule.POSFrontAuthorizeAndMessage.MessageDialog(tmpErrMsg, POSLanguageFunction.GetLanguageText(22, 1, "ไม่อนุญาตให้แก้ใขบิล"), MessageBoxIcon.Exclamation)
                End If
                Return False
            End If
        End If

        ' Rows exist only when the feature was on at the earlier read, so this step depends on
        ' that table alone.
        If dtValueDesignCashCard.Rows.Count <> 0 Then
            Dim tmpErrMsg As String = ""
            If POSLink2OtherSystem.ValueDesign_VoidTopupOrUseCashCard(transID, transComID, dtValueDesignCashCard, tmpErrMsg) Then
            Else
                If tmpErrMsg <> "" Then
                    POSAuthorizeAndMessageModule.POSFrontAuthorizeAndMessage.MessageDialog(tmpErrMsg, POSLanguageFunction.GetLanguageText(22, 1, "ไม่อนุญาตให้แก้ใขบิล"), MessageBoxIcon.Exclamation)
                End If
                Return False
            End If
        End If

        ' One POSPayment instance runs the tael void once per collected IsFromEDC value, so two
        ' tael rows with the same value make two calls; the first failure shows its text and
        ' returns False.
        If taelPaymentEDCTypeList.Length > 0 Then
            Dim tmpPaymentModule As New POSPaymentModule.POSPayment(clsVariable.POSDBUtil, clsVariable.POSConn, False)
            For voidTaelCount As Integer = 0 To taelPaymentEDCTypeList.Length() - 1

                Dim tmpErrMsg As String = ""
                If Not tmpPaymentModule.VoidPaymentFromOtherEDCType(transID, transComID, taelPaymentEDCTypeList(voidTaelCount), tmpErrMsg) Then
                    If tmpErrMsg <> "" Then
                        POSAuthorizeAndMessageModule.POSFrontAuthorizeAndMessage.MessageDialog(tmpErrMsg, POSLanguageFunction.GetLanguageText(22, 1, "ไม่อนุญาตให้แก้ใขบิล"), MessageBoxIcon.Exclamation)
                    End If
                    Return False
                End If

            Next
        End If

        ' An exception thrown in this Select is caught and ignored and the void goes on, but a
        ' False result from either call still shows its text, writes an error-detail row and
        ' returns False.
        Try
            Select Case dtTransDetail.Rows(0).Item("TransactionAdditionalType")
                Case ReceiptAdditionalType.SpecialReceiptType_PaidMemberInvoice
                    Dim tmpErrMsg As String = ""
                    If Not POSCAsianFeature.POSCACFeature.VoidCounterServiceInvoiceDetail(clsVariable.POSDBUtil, clsVariable.POSConn, transID, transComID, tmpErrMsg) Then
                        tmpErrMsg = "Void counter service invoice detail : " & vbLf & tmpErrMsg
                        POSAuthorizeAndMessageModule.POSFrontAuthorizeAndMessage.MessageDialog(tmpErrMsg, POSLanguageFunction.GetLanguageText(22, 1, "ไม่อนุญาตให้แก้ใขบิล"), MessageBoxIcon.Exclamation)
                        POSDBSQLFront.POSUtilSQL.InsertErrorDetail(clsVariable.POSDBUtil, clsVariable.POSConn, tmpErrMsg)
                        Return False
                    End If
                Case ReceiptAdditionalType.SpecialReceiptType_PaidMemberPrivilege
                    Dim tmpErrMsg As String = ""
                    If Not POSCAsianFeature.POSCACFeature.VoidMemberUsePrivilegeDetail(clsVariable.POSDBUtil, clsVariable.POSConn, transID, transComID, tmpErrMsg) Then
                        tmpErrMsg = "Void use privilege detail : " & vbLf & tmpErrMsg
                        POSAuthorizeAndMessageModule.POSFrontAuthorizeAndMessage.MessageDialog(tmpErrMsg, POSLanguageFunction.GetLanguageText(22, 1, "ไม่อนุญาตให้แก้ใขบิล"), MessageBoxIcon.Exclamation)
                        POSDBSQLFront.POSUtilSQL.InsertErrorDetail(clsVariable.POSDBUtil, clsVariable.POSConn, tmpErrMsg)
                        Return False
                    End If
            End Select
        Catch ex As Exception
            'nop
        End Try

        ' Each CAC step follows one pattern: on failure the text gets a prefix, is shown, is saved
        ' with InsertErrorDetail, and the method returns False.
        If hasCACRedeemPayment Then
            Dim tmpErrMsg As String = ""
            If Not POSCAsianFeature.POSCACFeature.VoidCACRedeemPayment(clsVariable.POSDBUtil, clsVariable.POSConn, transID, transComID, tmpErrMsg) Then
                tmpErrMsg = "Void payment by redeem point : " & vbLf & tmpErrMsg
                POSAuthorizeAndMessageModule.POSFrontAuthorizeAndMessage.MessageDialog(tmpErrMsg, POSLanguageFunction.GetLanguageText(22, 1, "ไม่อนุญาตให้แก้ใขบิล"), MessageBoxIcon.Exclamation)
                POSDBSQLFront.POSUtilSQL.InsertErrorDetail(clsVariable.POSDBUtil, clsVariable.POSConn, tmpErrMsg)
                Return False
            End If
        End If

        ' The CAC reward-point void runs only for CustomCompany_CHAI_CAC2222012 and only on member
        ' bills.
        If POSMainSystemCompany = MainSystemForCompany.CustomCompany_CHAI_CAC2222012 And dtTransDetail.Rows(0).Item("MemberDiscountID") <> 0 Then
            Dim tmpErrMsg As String = ""
            If Not POSCAsianFeature.POSCACFeature.VoidCACRewardPoint(clsVariable.POSDBUtil, clsVariable.POSConn, transID, transComID, tmpErrMsg) Then
                tmpErrMsg = "Void payment by reward point : " & vbLf & tmpErrMsg
                POSAuthorizeAndMessageModule.POSFrontAuthorizeAndMessage.MessageDialog(tmpErrMsg, POSLanguageFunction.GetLanguageText(22, 1, "ไม่อนุญาตให้แก้ใขบิล"), MessageBoxIcon.Exclamation)
                POSDBSQLFront.POSUtilSQL.InsertErrorDetail(clsVariable.POSDBUtil, clsVariable.POSConn, tmpErrMsg)
                Return False
            End If
        End If

        If POSThirdPartyRewardSystem = RewardPoint3rdParty.Ponta And hasPaymentByRedeemPay Then
            ' The ShopID passed here is the bill's own, taken from row 0, not the current shop.
            If Not POSRedeemPoint.POSRewardAndRedeemPoint.Ponta_VoidPaymentByRedeem(clsVariable.POSDBUtil, clsVariable.POSConn, transID, transComID, CInt(dtTransDetail.Rows(0).Item("ShopID"))) Then
                Return False
            End If
        End If

        If POSEVoucherSetting.HasEVoucherFeature Then
            Dim tmpErrMsg As String = ""
            ' The authorizer's first and last names are joined with two spaces for the voucher
            ' record, together with the receipt number and reason text.
            If Not POSEVoucherModule.POSEVoucherModule.VoidTransaction_SetEVoucherStatus(clsVariable.POSDBUtil, clsVariable.POSConn, _
                                                                                         transID, transComID, dtTransDetail, _
                                                                                         receiptNo, EVoucherDocumentType.VoidBill, _
                                                                                         authorizeVoidBill.AuthorizeStaffCode, _
                                                                                         authorizeVoidBill.AuthorizeStaffFirstName & "  " & _
                                                                                         authorizeVoidBill.AuthorizeStaffLastName, _
                                                                                         authorizeVoidBill.AllReasonText, tmpErrMsg) Then
                POSAuthorizeAndMessageModule.POSFrontAuthorizeAndMessage.MessageDialog(tmpErrMsg, POSLanguageFunction.GetLanguageText(22, 1, "ไม่อนุญาตให้แก้ใขบิล"), MessageBoxIcon.Exclamation)
                POSDBSQLFront.POSUtilSQL.InsertErrorDetail(clsVariable.POSDBUtil, clsVariable.POSConn, tmpErrMsg)
                Return False
            End If
        End If

        ' Only the ItemID path has a case; for TotalOneReceiptID nothing is voided in this step.
        Select Case voidReceiptType
            Case PaymentBy.ItemID   'Void other receipt record
                'Void Cash In Out
                If POSCompleteMySQL.IsOtherReceiptPaymentHasCashInTransaction(clsVariable.POSDBUtil, clsVariable.POSConn, _
                                                                                            transID, transComID) Then
                    ' The cash-in module receives the authorizer, the formatted server time and
                    ' the reason text.
                    Dim cashInModule As New POSCashInOutModule.POSCashInOutModule(clsVariable.POSDBUtil, clsVariable.POSConn)
                    Dim tmpErrMsg As String = ""
                    If Not cashInModule.VoidCashInCashOutDataFromTransaction(transID, transComID, authorizeVoidBill.AuthorizeStaffID, serverDateTimeFormat, _
                                                                       authorizeVoidBill.AllReasonText, tmpErrMsg) Then
                        POSAuthorizeAndMessageModule.POSFrontAuthorizeAndMessage.MessageDialog(tmpErrMsg, POSLanguageFunction.GetLanguageText(22, 1, "ไม่อนุญาตให้แก้ใขบิล"), MessageBoxIcon.Exclamation)
                        tmpErrMsg = "Error When Void Cash In Transaction : " & tmpErrMsg
                        POSDBSQLFront.POSUtilSQL.InsertErrorDetail(clsVariable.POSDBUtil, clsVariable.POSConn, tmpErrMsg)
                        Return False
                    End If
                End If
        End Select

        ' The AOT RC code is requested here and confirmed only after the commit. A void
        ' that fails between the two never confirms it.
        Select Case POSExportToOtherSystem.ExportForSystemType
            Case ExportDataToOtherSystemType.AOT
                'Void Reserve RC Code From AOT
                Dim isPrintTaxInvoice As Boolean
                ' The ItemID path asks with isPrintTaxInvoice True, the others with False;
                ' PaymentBy.Voucher is passed to both the request here and the confirm after the
                ' commit.
                If voidReceiptType = PaymentBy.ItemID Then
                    isPrintTaxInvoice = True
                Else
                    isPrintTaxInvoice = False
                End If
                Dim tmpRCCode As String = ""
                Dim tmpErrMsg As String = ""
                ' A refused request shows a prefixed message, stores an error-detail row and stops
                ' the void before the database transaction opens.
                If Not POSExportToOtherSystem.AOT_RequestRCCode(transID, transComID, False, PaymentBy.Voucher, isPrintTaxInvoice, authorizeVoidBill.AuthorizeStaffID, authorizeVoidBill.AllReasonText, tmpRCCode, tmpErrMsg) Then
                    tmpErrMsg = POSLanguageFunction.GetLanguageText(71, 4, "ไม่อนุญาตให้ทำการจ่ายเงินใบเสร็จได้เนื่องจากไม่สามารถขอค่า RCCode จากทาง AOT ได้") & " : " & tmpErrMsg
                    POSAuthorizeAndMessageModule.POSFrontAuthorizeAndMessage.MessageDialog(tmpErrMsg, POSLanguageFunction.GetLanguageText(22, 1, "ไม่อนุญาตให้แก้ใขบิล"), MessageBoxIcon.Exclamation)
                    tmpErrMsg = "Error When Get AOT RC Code : " & tmpErrMsg
                    POSDBSQLFront.POSUtilSQL.InsertErrorDetail(clsVariable.POSDBUtil, clsVariable.POSConn, tmpErrMsg)
                    Return False
                End If
            Case Else
        End Select

        'iNet Loga
        If POSLink2OtherSystem.HasiNetLogaFeature Then
            ' Member or offline-member reward bills send the point reversal first; a failure
            ' returns False without a message from this method.
            If POSHasRewardPoint And (dtTransDetail.Rows(0).Item("MemberDiscountID") <> 0 Or POSHasOfflineMemberForReward) Then
                Dim tmpErrMsg As String = ""
                If Not POSRedeemPoint.POSRewardAndRedeemPoint.SendVoidRewardPointToLogaSystem(clsVariable.POSDBUtil, clsVariable.POSConn, transID, transComID, tmpErrMsg) Then
                    Return False
                End If
            End If
            'Void Transaction By Some Payment Or Discount
            If hasPaymentByRedeemPay Or (POSDiscountFromRedeemPoint And dtTransDetail.Rows(0).Item("MemberDiscountID") <> 0) Then
                ' Only the redeem flag from the payment rows counts here; the steps that also set
                ' it run later, inside the transaction.
                Dim tmpErrMsg As String = ""
                If Not POSRedeemPoint.POSRewardAndRedeemPoint.SendVoidPaymentByRedeemAndDiscountFromRedeemToLogaSystem(clsVariable.POSDBUtil, clsVariable.POSConn, transID, transComID, tmpErrMsg) Then
                    Return False
                End If
            End If
        End If

        'Void ready to execute

        Dim createdTransactionNo As String = ""
        Dim objTrans As MySql.Data.MySqlClient.MySqlTransaction
        ' Every database write from here to Commit is in this one Serializable transaction, so any
        ' exception rolls all of them back together. The only early exit inside it is the prepaid
        ' failure, which rolls back before it returns.
        objTrans = clsVariable.POSConn.BeginTransaction(IsolationLevel.Serializable)
        Try
            ' The No path writes the void stock document, sets status 8 or 13 and uses deposit
            ' status 4. The Yes path sets status 5 or 12 and uses deposit status 3.
            ' newDepositStatus is read only by VoidOrderInGPTable.
            If confirmDialogResult = Windows.Forms.DialogResult.No Then
                Select Case moveDataTransactionToTempData
                    Case CreateSaleStockType.CreateSaleDocumentForOneTransaction
                        Select Case voidReceiptType
                            Case PaymentBy.TotalOneReceiptID
                                ' The stock document uses the VoidBill doc type, the authorizer,
                                ' this computer and the formatted server time, with HeadOrBranch
                                ' read from the main properties.
                                TransferTransAndGenSaleDoc.POSTransferTransactionAndGenerateSaleDocument.CreateSaleStockMaterialForDocument(clsVariable.POSDBUtil, clsVariable.POSConn, objTrans, CInt(POSMainProperty("HeadOrBranch")), _
                                                                                                                                          "OrderTransaction", POSDocType.VoidBill, authorizeVoidBill.AuthorizeStaffID, POSComputerID, True, serverDateTimeFormat)
                                newTransactionStatus = ReceiptType.PaidReceiptVoid
                            Case PaymentBy.ItemID   'Void other receipt record
                                ' The other-receipt document needs the bill's StockInvID and
                                ' DocType plus the print payment ID derived from its payments, all
                                ' read through the open transaction.
                                Dim dtOtherReceiptDetail As DataTable = POSTransferTransactionAndGenerateSaleDocument.GetOtherReceiptTransactionDetail(clsVariable.POSDBUtil, clsVariable.POSConn, objTrans, transID, transComID)
                                Dim printPaymentID As Integer = POSTransferTransactionAndGenerateSaleDocument.GetVoidDocumentTypeFromPaymentType(clsVariable.POSDBUtil, clsVariable.POSConn, objTrans, transID, transComID)
                                POSTransferTransactionAndGenerateSaleDocument.CreateAmountAndPriceMaterialDocDetailFromVoid(clsVariable.POSDBUtil, clsVariable.POSConn, objTrans, CInt(POSMainProperty("HeadOrBranch")), _
                                                                                                                            transID, transComID, transShopID, CInt(dtTransDetail.Rows(0).Item("StockInvID")), "OrderTransaction", "OrderDetail", CInt(dtTransDetail.Rows(0).Item("DocType")), printPaymentID, transactionDate, authorizeVoidBill.AuthorizeStaffID, POSComputerID, "", "", serverDateTimeFormat)
                                newTransactionStatus = ReceiptType.VoidTaxInvoiceBill
                        End Select
                    Case CreateSaleStockType.CreateSaleDocumentForOneTransactionForSaleDocument   'void product when pay sale document go to sale table but don't update stock amount Add Later
                        Select Case voidReceiptType
                            Case PaymentBy.TotalOneReceiptID
                                POSTransferTransactionAndGenerateSaleDocument.CreateVoidStockDocumentNormalReceiptForSaleDocument(clsVariable.POSDBUtil, clsVariable.POSConn, objTrans, _
                                                                                                                                  CInt(POSMainProperty("HeadOrBranch")), transID, transComID, _
                                                                                                                                  "OrderTransaction", authorizeVoidBill.AuthorizeStaffID, POSComputerID, serverDateTimeFormat)
                                newTransactionStatus = ReceiptType.PaidReceiptVoid
                            Case PaymentBy.ItemID   'Void other receipt record
                                POSTransferTransactionAndGenerateSaleDocument.CreateVoidAmountAndPriceForStockDocumentOtherReceiptForSaleDocument(clsVariable.POSDBUtil, clsVariable.POSConn, objTrans, _
                                                                                                                                                   CInt(POSMainProperty("HeadOrBranch")), transID, transComID, _
                                                                                                                                                   transactionDate, authorizeVoidBill.AuthorizeStaffID, POSComputerID, _
                                                                                                                                                   serverDateTimeFormat)
                                newTransactionStatus = ReceiptType.VoidTaxInvoiceBill
                        End Select
                    Case Else   'void product only and not send it to sale stock
                        Select Case voidReceiptType
                            Case PaymentBy.TotalOneReceiptID
                                newTransactionStatus = ReceiptType.PaidReceiptVoid
                            Case PaymentBy.ItemID   'Void other receipt record
                                newTransactionStatus = ReceiptType.VoidTaxInvoiceBill
                        End Select
                End Select
                POSCompleteMySQL.VoidWholeNotProduceTransaction(clsVariable.POSDBUtil, clsVariable.POSConn, _
                objTrans, transID, transComID, newTransactionStatus, authorizeVoidBill.AuthorizeStaffID, serverDateTimeFormat, authorizeVoidBill.AllReasonText)
                newDepositStatus = 4
            Else 'Finished Cooking Order Need Some Authorize To Void It
                Select Case voidReceiptType
                    Case PaymentBy.TotalOneReceiptID
                        newTransactionStatus = ReceiptType.ReceivedChangeVoid
                    Case PaymentBy.ItemID   'Void other receipt record
                        newTransactionStatus = ReceiptType.VoidGiveCash
                End Select
                ' Example: a TotalOneReceiptID bill gets ReceivedChangeVoid on this path and
                ' PaidReceiptVoid on the not-produced path; an ItemID bill gets VoidGiveCash here
                ' and VoidTaxInvoiceBill there.
                POSCompleteMySQL.VoidWholeAlreadyProduceTransaction(clsVariable.POSDBUtil, clsVariable.POSConn, _
                objTrans, transID, transComID, newTransactionStatus, authorizeVoidBill.AuthorizeStaffID, serverDateTimeFormat, authorizeVoidBill.AllReasonText)
                newDepositStatus = 3
            End If

            'Find Products In The Box(Package) And ReSet Status To Buy Product Product Set Membership And Packaging History
            If foundProductSet Then
                ' The question below is shown while the Serializable transaction is still open.
                ' Yes resets each listed order in the package history and then updates the package
                ' date using the PackageID and ProductLevelID of the first row only.
                Dim dtPTTPackageProductDetail As DataTable = POSCompleteMySQL.GetOrderInPackage(clsVariable.POSDBUtil, clsVariable.POSConn, objTrans, transID, transComID)
                If dtPTTPackageProductDetail.Rows.Count > 0 Then
                    'Ask Will You Reset
                    confirmDialogResult = POSAuthorizeAndMessageModule.POSFrontAuthorizeAndMessage.ConfirmDialog(POSLanguageFunction.GetLanguageText(22, 11, "รายการที่ต้องการยกเลิกมีสินค้าบริการจาก Package ต้องการคืนสิทธิ์ในการใช้บริการจาก Package หรือไม่"), POSLanguageFunction.GetLanguageText(22, 12, "คืนสิทธิ์การใช้สินค้าใน Pacakge"))
                    If confirmDialogResult = DialogResult.Yes Then
                        For myCount As Integer = 0 To dtPTTPackageProductDetail.Rows.Count - 1
                            POSCompleteMySQL.ReSetStatusOfProductInPackageHistory(clsVariable.POSDBUtil, clsVariable.POSConn, objTrans, transID, transComID, CInt(dtPTTPackageProductDetail.Rows(myCount).Item("OrderDetailID")))
                        Next
                        POSCompleteMySQL.SetPackageUpdateDate(clsVariable.POSDBUtil, clsVariable.POSConn, objTrans, CInt(dtPTTPackageProductDetail.Rows(0).Item("PackageID")), CInt(dtPTTPackageProductDetail.Rows(0).Item("ProductLevelID")), False, serverDateTimeFormat)
                    End If
                End If
            End If

            If foundProductHasPrepaidCardMember Then    'Not Product Set But This Transaction Has Cook From Membership
                POSCompleteMySQL.VoidProductPackage(clsVariable.POSDBUtil, clsVariable.POSConn, objTrans, transID, transComID, serverDateTimeFormat)

            End If

            'Move Voucher Or Coupon Back To System
            POSCompleteMySQL.VoidVoucherAndCouponUseByThisTransaction(clsVariable.POSDBUtil, clsVariable.POSConn, objTrans, transID, transComID, serverDateTimeFormat)
            'Set Credit Money To Delete For This Transaction

            If hasPayByCreditMoney Then
                ' Reached only when the user accepted the credit-money warning earlier, because a
                ' No there returned False.
                POSCompleteMySQL.VoidAllPayByCreditMoneyFromTransaction(clsVariable.POSDBUtil, clsVariable.POSConn, objTrans, transID, transComID, authorizeVoidBill.AuthorizeStaffID, serverDateTimeFormat, authorizeVoidBill.AllReasonText)
            End If

            If authorizeVoidBill.ReasonID.Length > 0 Then
                ' Reasons use code 22 and the raw server Date, and being inside the transaction
                ' they roll back with everything else.
                POSDBSQLFront.POSManageTransactionHistory.InsertReasonOrderDetail(clsVariable.POSDBUtil, clsVariable.POSConn, objTrans, transID, transComID, authorizeVoidBill.AuthorizeStaffID, authorizeVoidBill.ReasonID, 22, serverDateTime)
            End If

            If isBankAccount Then
                'Is the Bank Account and transaction's session not equal to current session and transaction's  not equal to current POS Computer
                POSCompleteMySQL.InsertAdjustAmountForAccountInSessionForVoidTransaction(clsVariable.POSDBUtil, clsVariable.POSConn, objTrans, transID, transComID, POSCurrentSessionID, POSComputerID, sessionID, toCloseComputerID, _
                reversalAdjustAmount, serverDateTimeFormat)
            End If
            ' Case 4 voids the source deposit and case 1 resets it; in both the value itself is
            ' passed as the new deposit status.
            If fromDepositNewStatus <> -1 Then 'Set Normal To Kitchen Not Auto Send Product
                Select Case fromDepositNewStatus
                    Case 4
                        POSCompleteMySQL.VoidDepositTransaction(clsVariable.POSDBUtil, clsVariable.POSConn, objTrans, _
                                                                CInt(dtTransDetail.Rows(0).Item("FromDepositTransactionID")), _
                                                                CInt(dtTransDetail.Rows(0).Item("FromDepositComputerID")), _
                                                                fromDepositNewStatus, authorizeVoidBill.AuthorizeStaffID, _
                                                                serverDateTimeFormat)
                    Case 1
                        POSCompleteMySQL.ResetDepositTransactionStatus(clsVariable.POSDBUtil, clsVariable.POSConn, objTrans, _
                                                                CInt(dtTransDetail.Rows(0).Item("FromDepositTransactionID")), _
                                                                CInt(dtTransDetail.Rows(0).Item("FromDepositComputerID")), _
                                                                fromDepositNewStatus, authorizeVoidBill.AuthorizeStaffID, _
                                                                serverDateTimeFormat)
                End Select
            End If

            'Must Set It Because This Transaction Is Deposit Transaction
            If dtTransDetail.Rows(0).Item("SaleMode") = 4 Then
                ' A sale mode 4 bill's own deposit row is set to 4. This is the value
                ' VoidDepositTransaction writes and treats as already voided.
                POSCompleteMySQL.VoidDepositTransaction(clsVariable.POSDBUtil, clsVariable.POSConn, objTrans, _
                                                        CInt(dtTransDetail.Rows(0).Item("TransactionID")), _
                                                        CInt(dtTransDetail.Rows(0).Item("ComputerID")), _
                                                        4, authorizeVoidBill.AuthorizeStaffID, _
                                                        serverDateTimeFormat)
            End If

            'Update Transaction Is From Other Saletransaction
            If dtTransDetail.Rows(0).Item("IsFromOtherTransaction") = 1 Then
                'Update the history to void the other normal transacton

                POSDBSQLFront.POSManageTransactionHistory.UpdateTransactionStatusFromVoidHistory( _
                                                        clsVariable.POSDBUtil, clsVariable.POSConn, objTrans, transID, transComID, ReceiptType.ReceivedChangeVoid)
            End If

            ' With checker system 2 or 3, option 2 marks process rows 98 and any other option
            ' marks them 99. The KDS call returns createdTransactionNo, which triggers the display
            ' refresh after the commit.
            Dim checkerNewStatus As Integer
            Select Case POSShopProperty("HasCheckerSystem")
                Case 2
                    If POSShopProperty("VoidBillProduceProductOption") = 2 Then
                        checkerNewStatus = 98
                    Else
                        checkerNewStatus = 99
                    End If
                    POSCompleteMySQL.UpdateProcessStatusInOrderProcessDetail(clsVariable.POSDBUtil, clsVariable.POSConn, objTrans, _
                                                                             transID, transComID, checkerNewStatus, authorizeVoidBill.AuthorizeStaffID, _
                                                                             serverDateTimeFormat)
                Case 3
                    If POSShopProperty("VoidBillProduceProductOption") = 2 Then
                        checkerNewStatus = 98
                    Else
                        checkerNewStatus = 99
                    End If
                    ' The KDS routine fills createdTransactionNo, which is read only after the
                    ' commit to decide whether a display refresh row is inserted.
                    POSOrderProcessSQL.POSOrderProcessSQL.KDS_VoidOrderProcessDetailForVoidTransaction(clsVariable.POSDBUtil, _
                                                                                                       clsVariable.POSConn, _
                                                                                                       objTrans, _
                                                                             transID, transComID, checkerNewStatus, authorizeVoidBill.AuthorizeStaffID, _
                                                                             serverDateTimeFormat, createdTransactionNo)
            End Select

            ' This runs for every redeem bill, including Ponta bills that already went through
            ' Ponta_VoidPaymentByRedeem before the transaction.
            If hasPaymentByRedeemPay Then
                POSRedeemPoint.POSRewardAndRedeemPoint.VoidPaymentByRedeem(clsVariable.POSDBUtil, clsVariable.POSConn, objTrans, _
                                                                      transID, transComID, _
                                                                      authorizeVoidBill.AuthorizeStaffID, POSCurrentDate, serverDateTimeFormat, POSComputerID)
            End If
            If POSDiscountFromRedeemPoint And dtTransDetail.Rows(0).Item("MemberDiscountID") <> 0 Then
                Dim foundDiscountFromRedeemPoint As Boolean = False
                ' foundDiscountFromRedeemPoint is an output; True marks the bill for
                ' ProcessAfterVoidTrasaction after the commit even when no redeem payment existed.
                POSRedeemPoint.POSRewardAndRedeemPoint.VoidDiscountFromRedeem(clsVariable.POSDBUtil, clsVariable.POSConn, objTrans, _
                                                                      transID, transComID, _
                                                                      authorizeVoidBill.AuthorizeStaffID, POSCurrentDate, serverDateTimeFormat, POSComputerID, foundDiscountFromRedeemPoint)
                If foundDiscountFromRedeemPoint Then
                    hasPaymentByRedeemPay = True
                End If
            End If
            If POSHasRewardPoint And (dtTransDetail.Rows(0).Item("MemberDiscountID") <> 0 Or POSHasOfflineMemberForReward) Then
                ' The reward-point reversal always sets hasPaymentByRedeemPay afterwards, so every
                ' member or offline-member reward bill gets the after-commit processing.
                POSRedeemPoint.POSRewardAndRedeemPoint.InsertVoidTransactionRewardPoint(clsVariable.POSDBUtil, clsVariable.POSConn, objTrans, _
                                                                       transID, transComID, authorizeVoidBill.AuthorizeStaffID, POSCurrentDate, serverDateTimeFormat, _
                                                                       POSComputerID, errMsg)
                hasPaymentByRedeemPay = True
            End If
            If POSHasPrepaidCardFeature And isTopup Then
                'Check Prepaid Card Mebmer Buy Something Because It Get Point And Rank
                'Reverse Point And Rank
                If Not POSRedeemPoint.POSRewardAndRedeemPoint.Prepaid_VoidTransaction(clsVariable.POSDBUtil, clsVariable.POSConn, objTrans, _
                                                                      transID, transComID, _
                                                                      authorizeVoidBill.AuthorizeStaffID, POSCurrentDate, serverDateTimeFormat, POSComputerID, prepaidErrMsg) Then
                    ' A prepaid failure rolls back every write above, reverses the loyalty-point
                    ' void as the Catch below does, and returns without showing prepaidErrMsg.
                    objTrans.Rollback()
                    If hasPTTLoyaltyCardPayment Then POSPTTProperty.PTTLoyalty_ReversalVoidLoyaltyPointTransaction(transID, transComID, True, prepaidErrMsg)
                    Return False   'Error For Improve Prepaid
                End If
            End If
            'Send Data To Member Promotion Package
            If dtTransDetail.Rows(0).Item("MemberDiscountID") <> 0 And POSMemberPromotionPackageFeature <> MemberPromotionPackageType.None Then
                ' POSShopID here is the current shop, while the Ponta and member-spending steps
                ' use the bill's own ShopID.
                POSCompleteMySQL.MemberPromotionPackage_VoidUsePackage(clsVariable.POSDBUtil, clsVariable.POSConn, objTrans, _
                                                                       transID, transComID, POSShopID, serverDateTimeFormat, resultPromotionPackageData)
            End If

            ' The first KDS sale-mode row equal to the bill's sale mode decides; Exit For ends the
            ' search whether or not that row asked for the cancel.
            Select Case POSShopProperty("HasCheckerSystem")
                Case 3
                    'Must Reset KDS Transaction To Void Status

                    For saleModeCount As Integer = 0 To POSKDSSaleModeProperty.Rows.Count - 1
                        If dtTransDetail.Rows(0).Item("SaleMode") = POSKDSSaleModeProperty.Rows(saleModeCount).Item("SaleMode") Then
                            If POSKDSSaleModeProperty.Rows(saleModeCount).Item("InsertDataToKDSTransactionAfterPaid") = 1 Then
                                POSCompleteMySQL.KDS_CancelKDSTransaction(clsVariable.POSDBUtil, clsVariable.POSConn, objTrans, _
                                                                                                       transID, transComID, _
                                                                                             authorizeVoidBill.AuthorizeStaffID, serverDateTimeFormat)
                            End If
                            Exit For
                        End If
                    Next

            End Select

            If hasPTTLoyaltyCardPayment Then
                ' Loyalty-card bills have their VSmart transaction status set to 5.
                POSCompleteMySQL.UpdateVSmartTransactionStatus(clsVariable.POSDBUtil, clsVariable.POSConn, objTrans, _
                transID, transComID, 5)
            End If

            If POS2ReceiptAccountType = 4 Then
                POSCompleteMySQL.ResetAlreadySyncInPickTransactionDetail(clsVariable.POSDBUtil, clsVariable.POSConn, objTrans, transID, transComID)
            End If
            If POSMainSystemCompany = MainSystemForCompany.SML Then
                POSCompleteMySQL.VoidOrderInGPTable(clsVariable.POSDBUtil, clsVariable.POSConn, _
                                                         objTrans, transID, transComID, _
                                                         newDepositStatus)
            End If


            If hasEDCPayment Then
                ' The EDC void info is tied to the current session and this computer, not to the
                ' bill's original session.
                POSCompleteMySQL.EDC_PTT_SetSessionIDForVoidEDCPaymentInfo(clsVariable.POSDBUtil, clsVariable.POSConn, objTrans, _
                                                                           transID, transComID, POSCurrentSessionID, POSComputerID, serverDateTimeFormat)
            End If

            objTrans.Commit()

        Catch ex As Exception
            ' The exception text is shown before the rollback, and the method returns False after
            ' the loyalty reversal below.
            POSAuthorizeAndMessageModule.POSFrontAuthorizeAndMessage.MessageDialog(ex.Message, "Error During Void Process", MessageBoxIcon.Error)
            objTrans.Rollback()
            ' Only the loyalty-point void done above is reversed here. The other voids made
            ' before the transaction are not reversed in this Catch.
            If hasPTTLoyaltyCardPayment Then
                Dim tmpErrMsg As String = ""
                If Not POSPTTProperty.PTTLoyalty_ReversalVoidLoyaltyPointTransaction(transID, transComID, True, tmpErrMsg) Then
                    If tmpErrMsg <> "" Then
                        POSAuthorizeAndMessageModule.POSFrontAuthorizeAndMessage.MessageDialog(tmpErrMsg, POSLanguageFunction.GetLanguageText(22, 1, "ไม่อนุญาตให้แก้ใขบิล"), MessageBoxIcon.Exclamation)
                    End If
                End If
            End If
            Return False
        End Try

        ' The temporary table exists only where the stock cases above prepared it.
        Select Case moveDataTransactionToTempData
            Case CreateSaleStockType.CreateSaleDocumentForOneTransaction, CreateSaleStockType.CreateSaleDocumentForOneTransactionForSaleDocument
                Select Case voidReceiptType
                    Case PaymentBy.TotalOneReceiptID
                        TransferTransAndGenSaleDoc.POSTransferTransactionAndGenerateSaleDocument.DropSaleDocumentTempTable(clsVariable.POSDBUtil, clsVariable.POSConn, POSComputerID)
                End Select
            Case Else
                'Do Nothing
        End Select

        Select Case POSExportToOtherSystem.ExportForSystemType
            Case ExportDataToOtherSystemType.AOT
                Dim tmpErrMsg As String = ""
                ' The void is already committed here, so the confirm result does not change what
                ' this method returns.
                POSExportToOtherSystem.AOT_ConfirmRCCode(transID, transComID, PaymentBy.Voucher, tmpErrMsg)
            Case Else
                'Do Nothing
        End Select

        ' The void receipt uses the bill's own SaleMode from row 0, unlike VoidDepositTransaction,
        ' which always passes 4.
        If isPrintVoidBill Then
            Dim tmpPOSPrintReceipt As New POSPrintReceiptModule.POSReceipt(clsVariable.POSDBUtil, clsVariable.POSConn)
            tmpPOSPrintReceipt.PrintVoidTransactionReceipt(transID, transComID, receiptNo, _
                                                           CInt(dtTransDetail.Rows(0).Item("SaleMode")), POSPrintProductNameLangIDInReceipt)
        End If


        Select Case POSShopProperty("HasCheckerSystem")
            Case 2
                ' Checker system 2 sends kitchen void slips after the commit; the bill's SaleDate,
                ' TableID, SaleMode and IsSplitTransaction, with the authorizer's details,
                ' describe the slip.
                PrintVoidBillOrderFromChecker(clsVariable, transID, transComID, CDate(dtTransDetail.Rows(0).Item("SaleDate")), _
                                              CInt(dtTransDetail.Rows(0).Item("TableID")), _
                                              CInt(dtTransDetail.Rows(0).Item("SaleMode")), _
                                              CInt(dtTransDetail.Rows(0).Item("IsSplitTransaction")), authorizeVoidBill.AuthorizeStaffID, _
                                              authorizeVoidBill.AuthorizeStaffCode, authorizeVoidBill.AuthorizeStaffFirstName, authorizeVoidBill.AuthorizeStaffLastName)
            Case 3
                ' An empty createdTransactionNo means the KDS call produced no number, so no
                ' refresh row is inserted.
                If createdTransactionNo <> "" Then
                    Dim tmpPOSPrintJobOrder As New POSPrintJobOrder.POSPrintJobOrder(clsVariable.POSDBUtil, clsVariable.POSConn)
                    ' The computer ID is passed as a string together with the formatted server
                    ' time.
                    tmpPOSPrintJobOrder.InsertRefreshKDSForDisplayData(CStr(POSComputerID), createdTransactionNo, serverDateTimeFormat)
                End If
        End Select

        If hasPaymentByRedeemPay Then
            ' This runs after the commit and only once, however many steps set the flag.
            POSRedeemPoint.POSRewardAndRedeemPoint.ProcessAfterVoidTrasaction(clsVariable.POSDBUtil, clsVariable.POSConn)
        End If

        ' resultPromotionPackageData is filled inside the transaction and sent only after
        ' the commit.
        If POSMemberPromotionPackageFeature = MemberPromotionPackageType.MPP And resultPromotionPackageData.Length <> 0 Then
            Dim tmpErrMsg As String = ""
            POSRedeemPoint.POSRewardAndRedeemPoint.MemberPromotionPackage_SendPromotionPackageDataSetViaClsWebService(clsVariable.POSDBUtil, clsVariable.POSConn, _
                                                                                                    resultPromotionPackageData, tmpErrMsg)

        End If

        'check minus deposit cash when void transaction

        If POSDepositCashSetting.HasDepositCashFeature Then
            ' The feature flag is tested both here and again inside the helper.
            UpdateDepositCashAmountWhenVoidTransaction(clsVariable, transID, transComID)
        End If

        If POSHasPMSHotelSystem Then
            Dim sendVoidTransactionToPMSSymphony As Boolean
            ' The send happens only when this shop is set to send voids and a PMS info row exists;
            ' the first row's OutletID and MealCode, the bill's NoCustomer and the reason text go
            ' with the receipt number and current POS date.
            sendVoidTransactionToPMSSymphony = POSCompleteMySQL.IsSendVoidTransactionToPMSSymphony(clsVariable.POSDBUtil, clsVariable.POSConn, POSShopID)
            If sendVoidTransactionToPMSSymphony Then
                Dim tmpErrMsg As String = ""
                Dim dtPMSInfo As DataTable = POSCompleteMySQL.GetPMSTransactionInfo(clsVariable.POSDBUtil, clsVariable.POSConn, _
                                                                                    transID, transComID)
                If dtPMSInfo.Rows.Count <> 0 Then
                    InterfacePaymentLib.InterfacePayment_SendVoidTransactionToSymphony(hMainWnd, receiptNo, POSCurrentDate, CStr(dtPMSInfo.Rows(0).Item("OutletID")), _
                                                                   CStr(dtPMSInfo.Rows(0).Item("MealCode")), CInt(dtTransDetail.Rows(0).Item("NoCustomer")), _
                                                                   authorizeVoidBill.AllReasonText)

                End If

            End If
        End If

        If POSHasComanchePMSHotelSystem Then
            'Sent Negative Amount To Comanche To Reduce Payment
            Dim isSendVoidTransactionToCMC As Boolean
            isSendVoidTransactionToCMC = POSCompleteMySQL.IsSendVoidTransactionToCMC(clsVariable.POSDBUtil, clsVariable.POSConn)
            ' Only a bill whose SaleDate equals the current POS date is sent; a bill from an
            ' earlier day is left out of this step.
            If isSendVoidTransactionToCMC And dtTransDetail.Rows(0).Item("SaleDate") = POSCurrentDate Then
                Dim tmpErrMsg As String = ""
                POSLinkToComanche.POSLinkToComanche.PMSComanche_SendTransactionToComancheDB(clsVariable.POSDBUtil, clsVariable.POSConn, transID, transComID, _
                                                                                       False, receiptNo, True, tmpErrMsg)

            End If

        End If

        Select Case POSExportToOtherSystem.ExportForSystemType
            Case ExportDataToOtherSystemType.BuzzeBee
                If dtTransDetail.Rows(0).Item("MemberDiscountID") <> 0 Then
                    If POSSaveToLogFile Then
                        WriteDataToLogFile("Export Member Sale Data To BuzzeBee For Void.", "")
                    End If
                    ' Member bills only; a log line is written first when POSSaveToLogFile is on.
                    POSExportToOtherSystem.BuzzeBee_ExportMemberSaleData_OneTransactionByThread(transID, transComID, False)
                End If
            Case Else

        End Select


        ' True means the commit succeeded; the post-commit sends return no status that could
        ' change it.
        Return True
    End Function


    ''' <summary>
    ''' Voids a credit-money bill: confirm, authorize, then in one Serializable transaction void the
    ''' bill, recalculate the earlier credit balance, mark the paid detail unpaid again and store
    ''' reasons. Only row 0 of the pay-by-credit detail feeds the recalculation and the unpaid
    ''' update. An empty detail returns True with nothing written, after the user has already
    ''' confirmed and been authorized.
    ''' </summary>
    Friend Function VoidCreditMoneyBill(ByVal clsVariable As ClassGlobalVariable, ByVal cmTransID As Integer, ByVal cmTransComID As Integer, ByVal transShopID As Integer, ByVal receiptNo As String, ByVal voidReceiptType As PaymentBy, ByVal isPrintVoidBill As Boolean) As Boolean
        Dim authorizeVoidBill As New Data_POSAuthorize

        ' A No returns False before the authorization prompt appears.
        Dim confirmDialogResult As DialogResult = POSAuthorizeAndMessageModule.POSFrontAuthorizeAndMessage.ConfirmDialog(POSLanguageFunction.GetLanguageText(22, 13, "คุณกำลังจะเปลี่ยนแปลงสถานะของรายการในบิลเงินเชื่อ ซึ่งอนุญาตให้แต่ผู้มีสิทธิ์ยกเลิกเท่านั้น"), POSLanguageFunction.GetLanguageText(22, 6, "ยกเลิกบิล"))
        If confirmDialogResult = Windows.Forms.DialogResult.No Then
            Return False
        End If

        'Ask authorize staff for the bill
        Dim isRequiredNote As Boolean
        If POSShopProperty("RequiredNoteForVoidTransaction") = 1 Then
            isRequiredNote = True
        Else
            isRequiredNote = False
        End If
        ' Same permission and note rule as the paid-bill void, so the same staff rights allow
        ' both.
        authorizeVoidBill = POSAuthorizeAndMessageModule.POSFrontAuthorizeAndMessage.AuthorizeStaffPermission(clsVariable.POSDBUtil, clsVariable.POSConn, _
                                                                                                             -1, "Void_Order_Transaction", True, _
                                                                                                             isRequiredNote, 1)

        If authorizeVoidBill.AuthorizeStaffID = -1 Then
            POSAuthorizeAndMessageModule.POSFrontAuthorizeAndMessage.MessageDialog(POSLanguageFunction.GetLanguageText(22, 8, "ไม่สามารถให้แก้ไขบิลได้เพราะท่านไม่มีอำนาจในการแก้ไขบิล"), POSLanguageFunction.GetLanguageText(22, 1, "ไม่อนุญาตให้แก้ใขบิล"), MessageBoxIcon.Exclamation)
            Return False
        End If

        Dim dtPayByCreditDetail As DataTable = POSCompleteMySQL.GetPayByCredtMoneyDetail(clsVariable.POSDBUtil, clsVariable.POSConn, cmTransID, cmTransComID)
        ' No pay-by-credit rows means there is nothing to undo; True lets the caller treat it as
        ' done.
        If dtPayByCreditDetail.Rows.Count = 0 Then
            'Nothing To Void
            Return True
        End If


        Dim serverDateTime As Date 'Server Date
        Dim serverDateTimeFormat As String

        serverDateTime = POSDBSQLFront.POSUtilSQL.GetServerCurrentDateTime(clsVariable.POSDBUtil, clsVariable.POSConn)
        serverDateTimeFormat = FormatDateTimeForMySQL(serverDateTime)

        Dim objTrans As MySql.Data.MySqlClient.MySqlTransaction
        objTrans = clsVariable.POSConn.BeginTransaction(IsolationLevel.Serializable)
        Try
            POSCompleteMySQL.VoidCreditMoneyTransaction(clsVariable.POSDBUtil, clsVariable.POSConn, objTrans, cmTransID, cmTransComID, _
                                                        authorizeVoidBill.AuthorizeStaffID, serverDateTimeFormat, authorizeVoidBill.AllReasonText)
            ' The previous balance read from row 0 goes back with that row's TransactionID,
            ' ComputerID and PayID, so the recalculation starts from the credit balance stored
            ' before this bill.
            POSCompleteMySQL.ReCalculatePreviousCreditMoneyAfterVoid(clsVariable.POSDBUtil, clsVariable.POSConn, objTrans, _
            CInt(dtPayByCreditDetail.Rows(0).Item("TransactionID")), CInt(dtPayByCreditDetail.Rows(0).Item("ComputerID")), _
            CInt(dtPayByCreditDetail.Rows(0).Item("PayID")), _
            CDec(dtPayByCreditDetail.Rows(0).Item("PreviousCreditMoney")), serverDateTimeFormat)

            POSCompleteMySQL.SetUnPaidInPayDetailForVoidCM(clsVariable.POSDBUtil, clsVariable.POSConn, objTrans, _
                                                           CInt(dtPayByCreditDetail.Rows(0).Item("TransactionID")), CInt(dtPayByCreditDetail.Rows(0).Item("ComputerID")))
            If authorizeVoidBill.ReasonID.Length > 0 Then
                ' Reasons are stored against the credit-money bill itself, with code 22 and the
                ' raw server Date.
                POSDBSQLFront.POSManageTransactionHistory.InsertReasonOrderDetail(clsVariable.POSDBUtil, clsVariable.POSConn, objTrans, cmTransID, cmTransComID, authorizeVoidBill.AuthorizeStaffID, authorizeVoidBill.ReasonID, 22, serverDateTime)
            End If
            objTrans.Commit()
        Catch ex As Exception
            POSAuthorizeAndMessageModule.POSFrontAuthorizeAndMessage.MessageDialog(ex.Message, "Error During Void Credit Money Process", MessageBoxIcon.Error)
            ' A failure in any of the writes above rolls all of them back, and the method returns
            ' False after showing the exception text.
            objTrans.Rollback()
            Return False
        End Try
        Return True
    End Function

    ''' <summary>
    ''' Voids a deposit that is still in status 1: confirm, authorize, void each payment function,
    ''' then set the deposit status to 4 in one Serializable transaction and optionally print a void
    ''' receipt. PrintVoidBillOption on this computer can force or suppress that print whatever
    ''' isPrintVoidBill says. Status 4 returns True as already void; any other status is refused
    ''' with False.
    ''' </summary>
    Friend Function VoidDepositTransaction(ByVal clsVariable As ClassGlobalVariable, ByVal depositTransID As Integer, ByVal depositTransComID As Integer, ByVal transShopID As Integer, ByVal receiptNo As String, ByVal isPrintVoidBill As Boolean) As Boolean
        Dim authorizeVoidBill As New Data_POSAuthorize
        Dim isRequiredNote As Boolean
        Dim confirmDialogResult As DialogResult
        Dim printVoidBillOption As Integer

        ' A missing or non-numeric PrintVoidBillOption counts as 0, which keeps the caller's
        ' isPrintVoidBill.
        Try
            printVoidBillOption = CInt(POSComputerProperty("PrintVoidBillOption"))
        Catch ex As Exception
            printVoidBillOption = 0
        End Try
        Select Case printVoidBillOption
            Case 0
                'Follow with checker printing system
            Case 1
                ' Option 1 prints even when the caller passed False; option 2 never prints.
                isPrintVoidBill = True
            Case 2
                isPrintVoidBill = False
        End Select

        Dim dtDepositTransaction As DataTable
        dtDepositTransaction = POSDBSQLFront.POSManageTransaction.GetDepositTransactionDetail(clsVariable.POSDBUtil, clsVariable.POSConn, _
                                                                                              depositTransID, depositTransComID)

        ' Row 0 must exist. Example: a deposit in status 2 gets the refusal message and False, one
        ' in status 4 gets the already-void message and True, and only status 1 goes on to the
        ' prompts.
        Select Case dtDepositTransaction.Rows(0).Item("DepositStatusID")
            Case 1
                'nop
            Case 4  'Already Void
                POSAuthorizeAndMessageModule.POSFrontAuthorizeAndMessage.MessageDialog(POSLanguageFunction.GetLanguageText(22, 14, "รายการมัดจำที่เลือกได้ทำการยกเลิกเรียบร้อยแล้ว"), POSLanguageFunction.GetLanguageText(22, 1, "ไม่อนุญาตให้แก้ใขบิล"), MessageBoxIcon.Exclamation)
                Return True
            Case Else
                POSAuthorizeAndMessageModule.POSFrontAuthorizeAndMessage.MessageDialog(POSLanguageFunction.GetLanguageText(22, 15, "ไม่อนุญาตให้ยกเลิกรายการมัดจำที่เลือกเนื่องจากรายการนี้กำลังรอลูกค้ามารับหรือรับสินค้าไปเรียบร้อยแล้ว"), POSLanguageFunction.GetLanguageText(22, 1, "ไม่อนุญาตให้แก้ใขบิล"), MessageBoxIcon.Exclamation)
                Return False
        End Select


        confirmDialogResult = POSAuthorizeAndMessageModule.POSFrontAuthorizeAndMessage.ConfirmDialog(POSLanguageFunction.GetLanguageText(22, 16, "คุณกำลังจะยกเลิกรายการมัดจำ ซึ่งอนุญาตให้แต่ผู้มีสิทธิ์ยกเลิกเท่านั้น"), POSLanguageFunction.GetLanguageText(22, 6, "ยกเลิกบิล"))
        If confirmDialogResult = Windows.Forms.DialogResult.No Then
            Return False
        End If

        'Ask authorize staff for the bill
        If POSShopProperty("RequiredNoteForVoidTransaction") = 1 Then
            isRequiredNote = True
        Else
            isRequiredNote = False
        End If
        ' Same permission and note rule as the other void methods.
        authorizeVoidBill = POSAuthorizeAndMessageModule.POSFrontAuthorizeAndMessage.AuthorizeStaffPermission(clsVariable.POSDBUtil, clsVariable.POSConn, _
                                                                                                             -1, "Void_Order_Transaction", True, _
                                                                                                             isRequiredNote, 1)

        If authorizeVoidBill.AuthorizeStaffID = -1 Then
            POSAuthorizeAndMessageModule.POSFrontAuthorizeAndMessage.MessageDialog(POSLanguageFunction.GetLanguageText(22, 8, "ไม่สามารถให้แก้ไขบิลได้เพราะท่านไม่มีอำนาจในการแก้ไขบิล"), POSLanguageFunction.GetLanguageText(22, 1, "ไม่อนุญาตให้แก้ใขบิล"), MessageBoxIcon.Exclamation)
            Return False
        End If

        Dim dtPaymentDetail As DataTable = POSCompleteMySQL.ListPaymentFromTransaction(clsVariable.POSDBUtil, clsVariable.POSConn, depositTransID, depositTransComID)
        Dim isVoidPaymentSuccess As Boolean

        ' Unlike VoidTransactionBill, functions are not collected first: each row with a function
        ' gets its own call, so two rows sharing a function make two calls. The first failure
        ' returns False before any database write, with the earlier calls already made.
        For count As Integer = 0 To dtPaymentDetail.Rows.Count - 1
            If dtPaymentDetail.Rows(count).Item("PayTypeFunction") <> 0 Then
                ' A new POSPaymentFunction is created for each row that has a function.
                Dim tmpPaymentFn As New POSPaymentFunction.POSPaymentFunction
                isVoidPaymentSuccess = tmpPaymentFn.VoidTransactionPayTypeFunction(clsVariable.POSDBUtil, clsVariable.POSConn, _
                                                                                        depositTransID, depositTransComID, POSComputerID,
                                                                                        POSShopID, authorizeVoidBill.AuthorizeStaffID, _
                                                                                        CInt(dtPaymentDetail.Rows(count).Item("PayTypeFunction")), receiptNo)

            Else
                ' Skipping here keeps a leftover isVoidPaymentSuccess from being tested for a
                ' row that has no function.
                Continue For
            End If
            If Not isVoidPaymentSuccess Then
                Return False
            End If
        Next

        Dim serverDateTime As Date 'Server Date
        Dim transactionDate As Date 'Transaction Date
        Dim serverDateTimeFormat As String
        transactionDate = POSCurrentDate
        serverDateTime = POSDBSQLFront.POSUtilSQL.GetServerCurrentDateTime(clsVariable.POSDBUtil, clsVariable.POSConn)
        serverDateTimeFormat = FormatDateTimeForMySQL(serverDateTime)

        Dim objTrans As MySql.Data.MySqlClient.MySqlTransaction
        objTrans = clsVariable.POSConn.BeginTransaction(IsolationLevel.Serializable)
        Try
            ' 4 is the same status VoidTransactionBill writes for a sale mode 4 bill's own deposit
            ' row.
            POSCompleteMySQL.VoidDepositTransaction(clsVariable.POSDBUtil, clsVariable.POSConn, objTrans, _
                                                    depositTransID, depositTransComID, _
                                                    4, authorizeVoidBill.AuthorizeStaffID, _
                                                    serverDateTimeFormat)
            objTrans.Commit()
        Catch ex As Exception
            POSAuthorizeAndMessageModule.POSFrontAuthorizeAndMessage.MessageDialog(ex.Message, "Error During Void Process", MessageBoxIcon.Error)
            objTrans.Rollback()
            Return False
        End Try

        If isPrintVoidBill Then
            Dim tmpPOSPrintReceipt As New POSPrintReceiptModule.POSReceipt(clsVariable.POSDBUtil, clsVariable.POSConn)
            ' The void receipt always uses sale mode 4 here.
            tmpPOSPrintReceipt.PrintVoidTransactionReceipt(depositTransID, depositTransComID, receiptNo, 4, POSPrintProductNameLangIDInReceipt)
        End If

        Return True
    End Function

    'Void Print a bill from checker
    Private Function PrintVoidBillOrderFromChecker(ByVal clsVariable As ClassGlobalVariable, ByVal transID As Integer, ByVal transComID As Integer, ByVal saleDate As Date, ByVal tableID As Integer, ByVal saleMode As Integer, ByVal isSplitTrans As Integer, ByVal voidStaffID As Integer, ByVal voidStaffCode As String, ByVal voidStaffFirstName As String, ByVal voidStaffLastName As String) As Boolean
        ' Sends kitchen cancel slips for a voided bill when kitchen printing is on for its sale
        ' mode and PrintVoidOrderOption is 1. Only orders with ProcessStatus 0, 98 or 99 are
        ' listed, and with none it prints nothing. Table or transaction name and customer count
        ' depend on the current interface. It returns True on every path, including each early
        ' exit.
        Dim printToKitchen As Integer = 0
        ' Sale mode 1 takes PrintToKitchen from the default computer properties; other modes take
        ' it from the first matching shop sale-mode row, and a mode with no row keeps 0, which
        ' ends the method.
        If saleMode = 1 Then
            printToKitchen = CInt(POSDefaultComputerProperty("PrintToKitchen"))
        Else
            For saleModeCount As Integer = 0 To POSShopSaleModeProperty.Rows.Count - 1
                If POSShopSaleModeProperty.Rows(saleModeCount).Item("SaleMode") = saleMode Then
                    printToKitchen = CInt(POSShopSaleModeProperty.Rows(saleModeCount).Item("PrintToKitchen"))
                    Exit For
                End If
            Next
        End If
        If printToKitchen = 0 Then
            Return True
        End If

        ' Any PrintVoidOrderOption other than 1 ends here with True.
        Select Case POSComputerProperty("PrintVoidOrderOption")
            Case 1  'Print void order
            Case Else
                Return True
        End Select

        Dim dtOrderDetail As DataTable
        dtOrderDetail = POSCompleteMySQL.GetOrderFromProcessDetailFront(clsVariable.POSDBUtil, clsVariable.POSConn, _
                                                                        transID, transComID)

        'Order List Can Not Be Print Cancel If Already Produce
        Dim printVoidOrderList() As Integer = New Integer() {}

        For countOrder As Integer = 0 To dtOrderDetail.Rows.Count - 1

            Select Case dtOrderDetail.Rows(countOrder).Item("ProcessStatus")
                ' 98 and 99 are also the checkerNewStatus values VoidTransactionBill passes for
                ' checker system 2 before it calls this method.
                Case 0, 98, 99
                    'Not cooking
                    ReDim Preserve printVoidOrderList(printVoidOrderList.Length)
                    printVoidOrderList(printVoidOrderList.Length - 1) = CInt(dtOrderDetail.Rows(countOrder).Item("OrderDetailID"))
            End Select
        Next

        If printVoidOrderList.Length = 0 Then
            Return True
        End If

        Dim orderList As String = ""

        For myCount As Integer = 0 To printVoidOrderList.Length - 1
            ' Example: IDs 12 and 15 build "12, 15, " here.
            orderList &= printVoidOrderList(myCount) & ", "
        Next

        ' Always True, so the reprint below goes out as a cancel.
        Dim isCancelOrder As Boolean = True

        ' The list is never empty here, so Len is at least 3 and Mid drops the trailing comma and
        ' space: "12, 15, " becomes "12, 15".
        orderList = Mid(orderList, 1, Len(orderList) - 2)


        Dim tableName As String
        Dim transactionName As String
        Dim noCustomer As Integer

        ' The Else case leaves noCustomer at its default 0 along with empty names.
        Select Case POSCurrentInterface
            Case ShopType.OrderItemByTable
                ' By-table shops show the table name and the customer count from the first
                ' customer row, or 0 when there is none.
                tableName = POSDBSQLFront.POSManageTransaction.GetTableName(clsVariable.POSDBUtil, clsVariable.POSConn, tableID)
                transactionName = ""
                Dim dtCustomerInfo As DataTable
                dtCustomerInfo = POSDBSQLFront.POSManageTransaction.GetNameAndNumberOfCustomer(clsVariable.POSDBUtil, _
                                                                                               clsVariable.POSConn, _
                                                                                               transID, transComID, _
                                                                                               False)
                If dtCustomerInfo.Rows.Count <> 0 Then
                    noCustomer = CInt(dtCustomerInfo.Rows(0).Item("NoCustomer"))
                Else
                    noCustomer = 0
                End If

            Case ShopType.OrderRoundService, ShopType.OrderItemByDepartment
                transactionName = POSDBSQLFront.POSManageTransaction.GetTransactionName(clsVariable.POSDBUtil, clsVariable.POSConn, _
                                                                                        transID, transComID, False)
                tableName = ""
                noCustomer = 0
            Case Else
                tableName = ""
                transactionName = ""
        End Select

        Dim isSplitTransaction As Boolean
        ' isSplitTrans arrives as the bill's IsSplitTransaction integer; only 1 counts as split.
        If isSplitTrans = 1 Then
            isSplitTransaction = True
        Else
            isSplitTransaction = False
        End If



        Dim errMsg As String = ""
        Dim tmpPOSPrintJobOrder As New POSPrintJobOrder.POSPrintJobOrder(clsVariable.POSDBUtil, _
                                                                     clsVariable.POSConn)
        ' The staff fields passed here come from the authorizer of the void, and the slip is dated
        ' with the bill's SaleDate.
        tmpPOSPrintJobOrder.RePrintJobOrderFromFront(transID, transComID, orderList, tableID, tableName, _
                                                     noCustomer, transactionName, isCancelOrder, voidStaffID, _
                                                     voidStaffCode, voidStaffFirstName, voidStaffLastName, saleDate, POSComputerID, 17, "", _
                                                     isSplitTransaction, False, errMsg)

        Return True
    End Function

    ''' <summary>
    ''' Lowers the in-memory CurrentCashSaleAmount by the bill's cash; nothing is written to the
    ''' database here. Example: a current amount of 1,200 and 150 in cash on the bill leave 1,050.
    ''' </summary>
    Private Sub UpdateDepositCashAmountWhenVoidTransaction(ByVal clsVariable As ClassGlobalVariable, ByVal transID As Integer, ByVal transComID As Integer)
        If Not POSDepositCashSetting.HasDepositCashFeature Then
            Exit Sub
        End If

        POSDepositCashSetting.CurrentCashSaleAmount -= POSCompleteMySQL.GetCashAmountForThisTransaction(clsVariable.POSDBUtil, _
                                                                                                        clsVariable.POSConn, transID, transComID)
    End Sub

    ''' <summary>
    ''' Turns each row of dtTransDetail into a Data_PaidTransactionDetail, in row order.
    ''' isForCMTransaction switches to the CM ID columns, gives no table and sets every time except
    ''' PaidTime to midnight. Null text columns are written back into dtTransDetail as empty strings
    ''' and null times as midnight, so the caller's table is changed.
    ''' </summary>
    Friend Function RetrievePaidTransactionDetailList(ByVal clsVariable As ClassGlobalVariable, ByVal dtTransDetail As DataTable, ByVal isForCMTransaction As Boolean) As List(Of Data_PaidTransactionDetail)
        Dim paidTransLst As New List(Of Data_PaidTransactionDetail)
        Dim paidTransDetail As Data_PaidTransactionDetail
        Dim receiptHeader As String

        For rowCount As Integer = 0 To dtTransDetail.Rows.Count - 1
            paidTransDetail = New Data_PaidTransactionDetail
            If isForCMTransaction Then
                paidTransDetail.TransactionID = CInt(dtTransDetail.Rows(rowCount).Item("CMTransactionID"))
                paidTransDetail.ComputerID = CInt(dtTransDetail.Rows(rowCount).Item("CMComputerID"))
            Else
                paidTransDetail.TransactionID = CInt(dtTransDetail.Rows(rowCount).Item("TransactionID"))
                paidTransDetail.ComputerID = CInt(dtTransDetail.Rows(rowCount).Item("ComputerID"))
            End If
            paidTransDetail.SaleDate = CDate(dtTransDetail.Rows(rowCount).Item("SaleDate"))
            If isForCMTransaction Then
                paidTransDetail.TableID = 0
                paidTransDetail.TableName = ""
            Else
                paidTransDetail.TableID = CInt(dtTransDetail.Rows(rowCount).Item("TableID"))
                ' TableName is read only for a non-zero TableID; table 0 always gets an empty
                ' name.
                If dtTransDetail.Rows(rowCount).Item("TableID") <> 0 Then
                    If IsDBNull(dtTransDetail.Rows(rowCount).Item("TableName")) Then
                        dtTransDetail.Rows(rowCount).Item("TableName") = ""
                    End If
                    paidTransDetail.TableName = CStr(dtTransDetail.Rows(rowCount).Item("TableName"))
                Else
                    paidTransDetail.TableName = ""
                End If
            End If
            If IsDBNull(dtTransDetail.Rows(rowCount).Item("TransactionName")) Then
                dtTransDetail.Rows(rowCount).Item("TransactionName") = ""
            End If
            paidTransDetail.TransacionName = CStr(dtTransDetail.Rows(rowCount).Item("TransactionName"))
            If IsDBNull(dtTransDetail.Rows(rowCount).Item("QueueName")) Then
                dtTransDetail.Rows(rowCount).Item("QueueName") = ""
            End If
            paidTransDetail.QueueName = CStr(dtTransDetail.Rows(rowCount).Item("QueueName"))

            If isForCMTransaction Then
                ' #12:00:00 AM# is a time-only Date literal, so these fields become midnight on
                ' the default date.
                paidTransDetail.OpenTime = #12:00:00 AM#
                If IsDBNull(dtTransDetail.Rows(rowCount).Item("PaidTime")) Then
                    dtTransDetail.Rows(rowCount).Item("PaidTime") = #12:00:00 AM#
                End If
                paidTransDetail.PaidTime = CDate(dtTransDetail.Rows(rowCount).Item("PaidTime"))
                paidTransDetail.BeginTime = #12:00:00 AM#
                paidTransDetail.EndTime = #12:00:00 AM#
                paidTransDetail.PrintWarningTime = #12:00:00 AM#
            Else
                If IsDBNull(dtTransDetail.Rows(rowCount).Item("OpenTime")) Then
                    dtTransDetail.Rows(rowCount).Item("OpenTime") = #12:00:00 AM#
                End If
                paidTransDetail.OpenTime = CDate(dtTransDetail.Rows(rowCount).Item("OpenTime"))
                If IsDBNull(dtTransDetail.Rows(rowCount).Item("PaidTime")) Then
                    dtTransDetail.Rows(rowCount).Item("PaidTime") = #12:00:00 AM#
                End If
                paidTransDetail.PaidTime = CDate(dtTransDetail.Rows(rowCount).Item("PaidTime"))
                If IsDBNull(dtTransDetail.Rows(rowCount).Item("BeginTime")) Then
                    dtTransDetail.Rows(rowCount).Item("BeginTime") = #12:00:00 AM#
                End If
                paidTransDetail.BeginTime = CDate(dtTransDetail.Rows(rowCount).Item("BeginTime"))
                If IsDBNull(dtTransDetail.Rows(rowCount).Item("EndTime")) Then
                    dtTransDetail.Rows(rowCount).Item("EndTime") = #12:00:00 AM#
                End If
                paidTransDetail.EndTime = CDate(dtTransDetail.Rows(rowCount).Item("EndTime"))
                If IsDBNull(dtTransDetail.Rows(rowCount).Item("PrintWarningTime")) Then
                    dtTransDetail.Rows(rowCount).Item("PrintWarningTime") = #12:00:00 AM#
                End If
                paidTransDetail.PrintWarningTime = CDate(dtTransDetail.Rows(rowCount).Item("PrintWarningTime"))
            End If
            ' These counts and amounts are converted with CInt or CDec without a null check, so
            ' the columns must hold values.
            paidTransDetail.NoCustomer = CInt(dtTransDetail.Rows(rowCount).Item("NoCustomer"))
            paidTransDetail.NoCustomerWhenOpen = CInt(dtTransDetail.Rows(rowCount).Item("NoCustomerWhenOpen"))
            paidTransDetail.NoPrintBillDetail = CInt(dtTransDetail.Rows(rowCount).Item("NoPrintBillDetail"))
            paidTransDetail.BillDetailReferenceNo = CInt(dtTransDetail.Rows(rowCount).Item("BillDetailReferenceNo"))
            paidTransDetail.SaleDate = CDate(dtTransDetail.Rows(rowCount).Item("SaleDate"))
            paidTransDetail.TransactionStatus = CInt(dtTransDetail.Rows(rowCount).Item("TransactionStatusID"))
            If IsDBNull(dtTransDetail.Rows(rowCount).Item("DocumentTypeHeader")) Then
                receiptHeader = ""
            Else
                receiptHeader = CStr(dtTransDetail.Rows(rowCount).Item("DocumentTypeHeader"))
            End If
            ' The receipt number is built from the header text, the POSResetReceiptType setting
            ' and the row's ReceiptYear, ReceiptMonth and ReceiptID; a null header counts as
            ' empty.
            paidTransDetail.ReceiptNo = GetReceiptHeader(receiptHeader, POSResetReceiptType, _
                                                         CInt(dtTransDetail.Rows(rowCount).Item("ReceiptYear")), _
                                                         CInt(dtTransDetail.Rows(rowCount).Item("ReceiptMonth")), _
                                                         CStr(dtTransDetail.Rows(rowCount).Item("ReceiptID")))

            If IsDBNull(dtTransDetail.Rows(rowCount).Item("ReferenceNo")) Then
                dtTransDetail.Rows(rowCount).Item("ReferenceNo") = ""
            End If
            paidTransDetail.ReferenceNo = CStr(dtTransDetail.Rows(rowCount).Item("ReferenceNo"))
            ' Tables without a HasFullTaxInvoice column report False; with the column, any
            ' non-zero value is True.
            If dtTransDetail.Columns.Contains("HasFullTaxInvoice") Then
                If dtTransDetail.Rows(rowCount).Item("HasFullTaxInvoice") = 0 Then
                    paidTransDetail.HasFullTaxInvoice = False
                Else
                    paidTransDetail.HasFullTaxInvoice = True
                End If
            Else
                paidTransDetail.HasFullTaxInvoice = False
            End If
            paidTransDetail.ReceiptProductRetailPrice = CDec(dtTransDetail.Rows(rowCount).Item("ReceiptProductRetailPrice"))
            paidTransDetail.ReceiptOtherIncome = CDec(dtTransDetail.Rows(rowCount).Item("OtherIncome"))
            paidTransDetail.ReceiptOtherIncomeVAT = CDec(dtTransDetail.Rows(rowCount).Item("OtherIncomeVAT"))
            paidTransDetail.ReceiptServiceCharge = CDec(dtTransDetail.Rows(rowCount).Item("ServiceCharge"))
            paidTransDetail.ReceiptServiuceChargeVAT = CDec(dtTransDetail.Rows(rowCount).Item("ServiceChargeVAT"))
            paidTransDetail.ReceiptSalePrice = CDec(dtTransDetail.Rows(rowCount).Item("ReceiptSalePrice"))
            paidTransDetail.ReceiptPayPrice = CDec(dtTransDetail.Rows(rowCount).Item("ReceiptPayPrice"))
            paidTransDetail.ReceiptDiscount = CDec(dtTransDetail.Rows(rowCount).Item("ReceiptDiscount"))
            paidTransDetail.ReceiptTotalAmount = CDec(dtTransDetail.Rows(rowCount).Item("ReceiptTotalAmount"))
            paidTransDetail.PaidStaffID = CInt(dtTransDetail.Rows(rowCount).Item("PaidStaffID"))
            If IsDBNull(dtTransDetail.Rows(rowCount).Item("StaffCode")) Then
                dtTransDetail.Rows(rowCount).Item("StaffCode") = ""
            End If
            paidTransDetail.PaidStaffCode = CStr(dtTransDetail.Rows(rowCount).Item("StaffCode"))
            If IsDBNull(dtTransDetail.Rows(rowCount).Item("StaffFirstName")) Then
                dtTransDetail.Rows(rowCount).Item("StaffFirstName") = ""
            End If
            paidTransDetail.PaidStaffFirstName = CStr(dtTransDetail.Rows(rowCount).Item("StaffFirstName"))
            If IsDBNull(dtTransDetail.Rows(rowCount).Item("StaffLastName")) Then
                dtTransDetail.Rows(rowCount).Item("StaffLastName") = ""
            End If
            paidTransDetail.PaidStaffLastName = CStr(dtTransDetail.Rows(rowCount).Item("StaffLastName"))
            paidTransLst.Add(paidTransDetail)
        Next
        Return paidTransLst
    End Function

    ''' <summary>
    ''' Builds the display lines for one paid bill: products, a separator, discount, service charge,
    ''' other incomes, VAT, exempt VAT and rounding, then two separators, the deposit totals for
    ''' sale mode 4, and the payments. receiptBillPrice returns the rounded total. Sale mode 4 reads
    ''' orders and incomes from the deposit tables; other modes use dtBillDetail, whose rows the
    ''' price and name helpers may change.
    ''' </summary>
    Friend Function RetrievePaidOrderDetailList(ByVal clsVariable As ClassGlobalVariable, ByVal transID As Integer, ByVal comID As Integer, ByVal saleMode As Integer, ByVal dtBillDetail As DataTable, ByRef receiptBillPrice As Decimal) As List(Of Data_PaidOrderDetail)
        Dim paidOrderLst As New List(Of Data_PaidOrderDetail)
        Dim exemptVATAmount As Decimal
        Dim otherIncome As Decimal
        Dim vatOtherIncome As Decimal
        Dim lineTotalPrice As Decimal
        Dim priceNon_VAT As Decimal
        Dim priceVAT As Decimal
        Dim priceForDisplay As Decimal
        Dim dtDepositDetail As DataTable
        Dim dtOrderDetail As DataTable
        Dim dtDisplayOrderDetail As DataTable
        Dim dtTotalDetail As DataTable
        Dim dtOtherIncome As DataTable
        Dim dtPaymentDetail As DataTable
        Dim vatDisplay As String

        Dim lineOtherIncome As Decimal
        Dim lineVAT As Decimal
        Dim purePrice As Decimal

        Dim rowCount As Integer

        Dim headerString As String

        Dim totalPrice As Decimal

        Dim isNoRoundingPriceForPayment As Integer


        ' Sale mode 4 loads the deposit header and deposit orders; other modes get empty tables,
        ' so the later row-count tests find nothing.
        If saleMode = 4 Then
            dtDepositDetail = POSDBSQLFront.POSManageTransaction.GetDepositTransactionDetail(clsVariable.POSDBUtil, clsVariable.POSConn, transID, comID)
            dtOrderDetail = POSCompleteMySQL.GetOrderDetailFromDepositTransaction(clsVariable.POSDBUtil, _
                                                                                  clsVariable.POSConn, transID, _
                                                                                  comID, GetCurrentLangIDForProductName())
        Else
            dtDepositDetail = New DataTable
            dtOrderDetail = New DataTable
        End If

        ' With display-at-parent on, set parents' prices move onto their child lines before any
        ' line or total is read.
        If POSDisplayPriceAtProductSetParent = True Then
            SetProductDisplayPriceForProductSetParent(clsVariable, transID, comID, False, dtBillDetail)
        End If

        If saleMode = 4 And POSDisplayPriceAtProductSetParent Then
            SetProductDisplayPriceForProductSetParent(clsVariable, transID, comID, True, dtOrderDetail)
        End If

        ' Names are rewritten with the sale-mode prefix before they become line headers.
        SetProductNameBySaleMode(dtBillDetail, "ProductName", "PrefixTextPrinting")
        If saleMode = 4 Then
            SetProductNameBySaleMode(dtOrderDetail, "ProductName", "PrefixTextPrinting")
        End If

        'Get Payment Information
        dtPaymentDetail = POSCompleteMySQL.TransactionPayment(clsVariable.POSDBUtil, clsVariable.POSConn, _
                                                                transID, comID, False)

        ' Sale mode 4 lists deposit other incomes; other modes list the bill's own.
        If saleMode = 4 Then
            dtOtherIncome = POSDBSQLFront.POSManageTransaction.ListDepositOtherIncomeDetail(clsVariable.POSDBUtil, clsVariable.POSConn, transID, comID)
        Else
            dtOtherIncome = POSDBSQLFront.POSManageTransaction.ListOtherIncomeDetail(clsVariable.POSDBUtil, clsVariable.POSConn, transID, comID, False)
        End If

        If saleMode = 4 Then
            dtDisplayOrderDetail = dtOrderDetail
        Else
            dtDisplayOrderDetail = dtBillDetail
        End If
        ' Each order gets a GENERAL line whose header carries a VAT marker: type 0 adds "(n)",
        ' type 2 adds "(ex)", others add nothing. Example: a product named Tea with VATType 2
        ' shows as Tea(ex).
        For rowCount = 0 To dtDisplayOrderDetail.Rows.Count - 1
            Select Case dtDisplayOrderDetail.Rows(rowCount).Item("VATType")
                Case 0
                    vatDisplay = "(n)"
                Case 1
                    vatDisplay = ""
                Case 2
                    vatDisplay = "(ex)"
                Case Else
                    vatDisplay = ""
            End Select

            headerString = dtDisplayOrderDetail.Rows(rowCount).Item("ProductName") & vatDisplay
            paidOrderLst.Add(Data_PaidOrderDetail.NewPaidOrderDetail(transID, comID, CInt(dtDisplayOrderDetail.Rows(rowCount).Item("OrderDetailID")), _
                                                                     Data_PaidOrderDetail.LineType.GENERAL, CInt(dtDisplayOrderDetail.Rows(rowCount).Item("ProductID")), _
                                                                     CStr(dtDisplayOrderDetail.Rows(rowCount).Item("ProductCode")), headerString, _
                                                                     CDec(dtDisplayOrderDetail.Rows(rowCount).Item("Amount")), CDec(dtDisplayOrderDetail.Rows(rowCount).Item("PricePerUnit")), _
                                                                     CDec(dtDisplayOrderDetail.Rows(rowCount).Item("TotalPrice")), CInt(dtDisplayOrderDetail.Rows(rowCount).Item("OrderStatusID"))))

            ' Void or refund lines count toward the totals only when their TransactionStatusID is
            ' a void status; pending and served lines always count; lines in any other status are
            ' listed but not totalled.
            Select Case dtDisplayOrderDetail.Rows(rowCount).Item("OrderStatusID")
                Case OrderStatus.Void, OrderStatus.Refund
                    Select Case dtDisplayOrderDetail.Rows(rowCount).Item("TransactionStatusID")
                        Case ReceiptType.ReceivedChangeVoid, ReceiptType.PaidReceiptVoid, ReceiptType.VoidGiveCash, ReceiptType.VoidTaxInvoiceBill
                            priceNon_VAT = priceNon_VAT + dtDisplayOrderDetail.Rows(rowCount).Item("TotalPrice")
                            priceVAT = priceVAT + dtDisplayOrderDetail.Rows(rowCount).Item("SalePrice")
                    End Select
                Case OrderStatus.Pending, OrderStatus.Served
                    priceNon_VAT = priceNon_VAT + dtDisplayOrderDetail.Rows(rowCount).Item("TotalPrice")
                    priceVAT = priceVAT + dtDisplayOrderDetail.Rows(rowCount).Item("SalePrice")
            End Select
        Next
        ' A LINE entry with order ID -1 and no text acts as a separator between products and
        ' totals.
        paidOrderLst.Add(Data_PaidOrderDetail.NewPaidOrderDetail(transID, comID, -1, Data_PaidOrderDetail.LineType.LINE, 0, "", "", 0, 0, 0, 0))
        ' priceNon_VAT becomes the discount: the TotalPrice sum minus the SalePrice sum, plus
        ' OtherAmountDiscount for non-deposit bills, which is also taken off priceVAT. Example:
        ' TotalPrice 500, SalePrice 450 and OtherAmountDiscount 20 give a discount line of 70 and
        ' leave priceVAT at 430.
        If saleMode = 4 Then
            priceNon_VAT = priceNon_VAT - priceVAT
        Else
            If dtBillDetail.Rows.Count <> 0 Then
                priceNon_VAT = priceNon_VAT - priceVAT + dtBillDetail.Rows(0).Item("OtherAmountDiscount")
                priceVAT = priceVAT - dtBillDetail.Rows(0).Item("OtherAmountDiscount")
            End If
        End If
        ' A zero or negative difference adds no discount line.
        If priceNon_VAT > 0 Then
            headerString = POSLanguageFunction.GetLanguageText(23, 38, "Promotion & Discount :")
            paidOrderLst.Add(Data_PaidOrderDetail.NewPaidOrderDetail(transID, comID, -1, Data_PaidOrderDetail.LineType.COMMENT, 0, "", headerString, 0, 0, priceNon_VAT, 0))
        End If

        ' Sale mode 4 falls back to dtBillDetail when no deposit row exists.
        If saleMode = 4 Then
            If dtDepositDetail.Rows.Count <> 0 Then
                dtTotalDetail = dtDepositDetail
            Else
                dtTotalDetail = dtBillDetail
            End If
        Else
            dtTotalDetail = dtBillDetail
        End If

        If dtTotalDetail.Rows.Count > 0 Then
            If dtTotalDetail.Rows(0).Item("ServiceCharge") > 0 Then
                headerString = POSLanguageFunction.GetLanguageText(23, 39, "Service charge") & " " & Format(dtTotalDetail.Rows(0).Item("ServiceChargePercent"), StringFormat_Percent) & "%"
                ' With PrintVATInReceipt 1 and DisplayReceiptVATableType 2, the service charge is
                ' shown without its VAT, which goes into the VAT line below. Otherwise
                ' the VAT is included in the service charge line.
                If POSShopProperty("PrintVATInReceipt") = 1 Then
                    If POSShopProperty("DisplayReceiptVATableType") = 2 Then
                        lineOtherIncome = dtTotalDetail.Rows(0).Item("ServiceCharge")
                    Else
                        lineOtherIncome = dtTotalDetail.Rows(0).Item("ServiceCharge") + dtTotalDetail.Rows(0).Item("ServiceChargeVAT")
                    End If
                Else
                    lineOtherIncome = dtTotalDetail.Rows(0).Item("ServiceCharge") + dtTotalDetail.Rows(0).Item("ServiceChargeVAT")
                End If
                paidOrderLst.Add(Data_PaidOrderDetail.NewPaidOrderDetail(transID, comID, -1, Data_PaidOrderDetail.LineType.COMMENT, 0, "", headerString, 0, 0, lineOtherIncome, 0))
            End If
        End If

        otherIncome = 0
        vatOtherIncome = 0
        For rowCount = 0 To dtOtherIncome.Rows.Count - 1
            ' IncomeStatus 3 and 4 rows are left out of both the lines and the totals.
            Select Case dtOtherIncome.Rows(rowCount).Item("IncomeStatus")
                Case 3, 4
                    Continue For
            End Select
            headerString = CStr(dtOtherIncome.Rows(rowCount).Item("DisplayName"))
            If POSShopProperty("PrintVATInReceipt") = 1 Then
                If POSShopProperty("DisplayReceiptVATableType") = 2 Then
                    lineOtherIncome = dtOtherIncome.Rows(rowCount).Item("Income")
                Else
                    lineOtherIncome = dtOtherIncome.Rows(rowCount).Item("Income") + dtOtherIncome.Rows(rowCount).Item("IncomeVAT")
                End If
            Else
                lineOtherIncome = dtOtherIncome.Rows(rowCount).Item("Income") + dtOtherIncome.Rows(rowCount).Item("IncomeVAT")
            End If
            ' The default income shows no base amount; other incomes show IncomeAmount, or 0 when
            ' it cannot be converted.
            If dtOtherIncome.Rows(rowCount).Item("IsDefaultIncome") = 1 Then
                purePrice = 0
            Else
                Try
                    purePrice = CDec(dtOtherIncome.Rows(rowCount).Item("IncomeAmount"))
                Catch ex As Exception
                    purePrice = 0
                End Try
            End If
            ' The totals always add Income and IncomeVAT separately, whatever form the displayed
            ' line used.
            otherIncome = otherIncome + dtOtherIncome.Rows(rowCount).Item("Income")
            vatOtherIncome = vatOtherIncome + dtOtherIncome.Rows(rowCount).Item("IncomeVAT")
            paidOrderLst.Add(Data_PaidOrderDetail.NewPaidOrderDetail(transID, comID, -1, Data_PaidOrderDetail.LineType.OTHERINCOME, 0, "", headerString, purePrice, 0, lineOtherIncome, 0))
        Next
        If dtTotalDetail.Rows.Count > 0 Then
            ' Exclude VAT above zero always adds a line: with PrintVATInReceipt 1 and
            ' DisplayReceiptVATableType 2 it is labeled VAT and sums service-charge VAT, exclude
            ' VAT and other-income VAT; otherwise it shows exclude VAT alone. Without exclude VAT,
            ' only that same setting pair adds a VAT line, and only if its sum is positive.
            If dtTotalDetail.Rows(0).Item("TransactionExcludeVAT") > 0 Then
                If POSShopProperty("PrintVATInReceipt") = 1 Then
                    If POSShopProperty("DisplayReceiptVATableType") = 2 Then
                        headerString = POSLanguageFunction.GetLanguageText(23, 40, "VAT")
                        lineVAT = dtTotalDetail.Rows(0).Item("ServiceChargeVAT") + dtTotalDetail.Rows(0).Item("TransactionExcludeVAT") + vatOtherIncome
                    Else
                        headerString = POSLanguageFunction.GetLanguageText(23, 41, "Exclude VAT")
                        lineVAT = dtTotalDetail.Rows(0).Item("TransactionExcludeVAT")
                    End If
                Else
                    headerString = POSLanguageFunction.GetLanguageText(23, 41, "Exclude VAT")
                    lineVAT = dtTotalDetail.Rows(0).Item("TransactionExcludeVAT")
                End If
                paidOrderLst.Add(Data_PaidOrderDetail.NewPaidOrderDetail(transID, comID, -1, Data_PaidOrderDetail.LineType.COMMENT, 0, "", headerString, 0, 0, lineVAT, 0))
            Else
                If POSShopProperty("PrintVATInReceipt") = 1 Then
                    If POSShopProperty("DisplayReceiptVATableType") = 2 Then
                        headerString = POSLanguageFunction.GetLanguageText(23, 40, "VAT")
                        lineVAT = dtTotalDetail.Rows(0).Item("ServiceChargeVAT") + vatOtherIncome
                        If lineVAT > 0 Then
                            paidOrderLst.Add(Data_PaidOrderDetail.NewPaidOrderDetail(transID, comID, -1, Data_PaidOrderDetail.LineType.COMMENT, 0, "", headerString, 0, 0, lineVAT, 0))
                        End If
                    End If
                End If
            End If
            ' The total adds priceVAT, service charge and its VAT, exclude VAT, and other income
            ' with its VAT; with no total row it stays 0. Example: priceVAT 430, service charge 43
            ' and service VAT 3.01 give 476.01.
            lineTotalPrice = priceVAT + dtTotalDetail.Rows(0).Item("ServiceCharge") + dtTotalDetail.Rows(0).Item("ServiceChargeVAT") + _
            dtTotalDetail.Rows(0).Item("TransactionExcludeVAT") + otherIncome + vatOtherIncome
        End If

        ' Exempt VAT is listed and subtracted from the total, but only when the column and a row exist.
        If dtTotalDetail.Columns.Contains("TransactionExemptVAT") And dtTotalDetail.Rows.Count > 0 Then
            ' Exempt VAT is read only from row 0 of the same table the totals came from.
            exemptVATAmount = CDec(dtTotalDetail.Rows(0).Item("TransactionExemptVAT"))
        Else
            exemptVATAmount = 0
        End If
        If exemptVATAmount <> 0 Then
            headerString = POSLanguageFunction.GetLanguageText(23, 75, "Exempt VAT")
            paidOrderLst.Add(Data_PaidOrderDetail.NewPaidOrderDetail(transID, comID, -1, Data_PaidOrderDetail.LineType.COMMENT, 0, "", headerString, 0, 0, exemptVATAmount, 0))
            lineTotalPrice = lineTotalPrice - exemptVATAmount

        End If

        ' A missing column or an empty bill table counts as 0, which means rounding is applied.
        Try
            isNoRoundingPriceForPayment = CInt(dtBillDetail.Rows(0).Item("IsNoRoundingPriceForPayment"))
        Catch ex As Exception
            isNoRoundingPriceForPayment = 0
        End Try

        If isNoRoundingPriceForPayment = 0 Then
            ' Rounding follows POSTotalTransactionRoundType, RoundTo.One and
            ' POSNoDigitForRoundingDecimal.
            totalPrice = RoundingPrice(lineTotalPrice, POSTotalTransactionRoundType, _
                                           RoundTo.One, POSNoDigitForRoundingDecimal)

        Else
            totalPrice = lineTotalPrice
        End If

        ' The Rounding line shows the rounded total minus the raw total, each formatted as a price
        ' first. Example: if 476.01 rounds to 476.00 the line shows -0.01 and receiptBillPrice
        ' becomes 476.00; with no difference no line is added.
        If lineTotalPrice <> totalPrice Then
            headerString = POSLanguageFunction.GetLanguageText(23, 61, "Rounding")
            lineTotalPrice = CDec(CDbl(Format(totalPrice, StringFormat_Price)) - CDbl(Format(lineTotalPrice, StringFormat_Price)))
            paidOrderLst.Add(Data_PaidOrderDetail.NewPaidOrderDetail(transID, comID, -1, Data_PaidOrderDetail.LineType.COMMENT, 0, "", headerString, 0, 0, lineTotalPrice, 0))
        End If
        receiptBillPrice = totalPrice

        paidOrderLst.Add(Data_PaidOrderDetail.NewPaidOrderDetail(transID, comID, -1, Data_PaidOrderDetail.LineType.LINE, 0, "", "", 0, 0, 0, 0))
        paidOrderLst.Add(Data_PaidOrderDetail.NewPaidOrderDetail(transID, comID, -1, Data_PaidOrderDetail.LineType.LINE, 0, "", "", 0, 0, 0, 0))

        ' Example: SalePrice 1000 and DepositPrice 300 give PAYMENT lines of 1000, 300 and an
        ' outstanding 700, followed by a separator.
        If saleMode = 4 And dtDepositDetail.Rows.Count > 0 Then
            headerString = POSLanguageFunction.GetLanguageText(23, 30, "ราคารวมทั้งหมด")
            priceForDisplay = CDec(dtDepositDetail.Rows(0).Item("SalePrice"))
            paidOrderLst.Add(Data_PaidOrderDetail.NewPaidOrderDetail(transID, comID, -1, Data_PaidOrderDetail.LineType.PAYMENT, 0, "", headerString, 0, 0, priceForDisplay, 0))

            headerString = POSLanguageFunction.GetLanguageText(24, 64, "มัดจำล่วงหน้า")
            priceForDisplay = CDec(dtDepositDetail.Rows(0).Item("DepositPrice"))
            paidOrderLst.Add(Data_PaidOrderDetail.NewPaidOrderDetail(transID, comID, -1, Data_PaidOrderDetail.LineType.PAYMENT, 0, "", headerString, 0, 0, priceForDisplay, 0))

            headerString = POSLanguageFunction.GetLanguageText(24, 65, "ค้างชำระ")
            priceForDisplay = CDec(dtDepositDetail.Rows(0).Item("SalePrice") - dtDepositDetail.Rows(0).Item("DepositPrice"))
            paidOrderLst.Add(Data_PaidOrderDetail.NewPaidOrderDetail(transID, comID, -1, Data_PaidOrderDetail.LineType.PAYMENT, 0, "", headerString, 0, 0, priceForDisplay, 0))

            paidOrderLst.Add(Data_PaidOrderDetail.NewPaidOrderDetail(transID, comID, -1, Data_PaidOrderDetail.LineType.LINE, 0, "", "", 0, 0, 0, 0))
        End If



        'Now Add Payment Detail
        AddPaymentDetailDataTableIntoList(clsVariable, transID, comID, dtPaymentDetail, paidOrderLst)

        Return paidOrderLst
    End Function

    ''' <summary>
    ''' Appends one PAYMENT line per payment row and, when any change was found, a final Change
    ''' line. For cash, and for other types with IsDisplayCashChange set except 1100 and 1102, the
    ''' ChequeNumber column holds the change, added both to that payment's line and to the change
    ''' total. Example: cash Amount 80 with ChequeNumber 20 shows a cash line of 100 and a Change
    ''' line of 20.
    ''' </summary>
    Friend Sub AddPaymentDetailDataTableIntoList(ByVal clsVariable As ClassGlobalVariable, ByVal transID As Integer, ByVal transComID As Integer, ByVal dtPayDetail As DataTable, ByRef paidOrderList As List(Of Data_PaidOrderDetail))
        Dim totalChangePrice As Decimal = 0
        Dim payByString As String
        Dim priceForDisplay As Decimal
        For countPay As Integer = 0 To dtPayDetail.Rows.Count - 1
            If IsDBNull(dtPayDetail.Rows(countPay).Item("DisplayName")) Then
                dtPayDetail.Rows(countPay).Item("DisplayName") = ""
            End If
            If IsDBNull(dtPayDetail.Rows(countPay).Item("PaidByName")) Then
                dtPayDetail.Rows(countPay).Item("PaidByName") = ""
            End If
            ' Each line starts at the row's Amount; change may be added to it below.
            priceForDisplay = CDec(dtPayDetail.Rows(countPay).Item("Amount"))

            Select Case dtPayDetail.Rows(countPay).Item("PayTypeID")
                Case 1 'Cash

                    payByString = POSLanguageFunction.GetLanguageText(23, 42, "Cash")
                    ' A foreign-currency cash payment gets its original amount and currency name
                    ' appended; any error there is caught and the plain label is kept.
                    Try
                        If dtPayDetail.Rows(countPay).Item("FromCurrencyID") <> 0 Then
                            payByString &= GetDisplayPriceForCurrency(clsVariable, CDec(dtPayDetail.Rows(countPay).Item("FromCurrencyPrice")), CInt(dtPayDetail.Rows(countPay).Item("FromCurrencyID")))
                        End If
                    Catch ex As Exception
                        'nop
                    End Try
                    If IsDBNull(dtPayDetail.Rows(countPay).Item("ChequeNumber")) Then
                        dtPayDetail.Rows(countPay).Item("ChequeNumber") = 0
                    End If
                    If IsNumeric(dtPayDetail.Rows(countPay).Item("ChequeNumber")) = False Then
                        dtPayDetail.Rows(countPay).Item("ChequeNumber") = 0
                    End If
                    ' A null or non-numeric ChequeNumber has been written back as 0, so a cash row
                    ' with no change adds nothing.
                    totalChangePrice += dtPayDetail.Rows(countPay).Item("ChequeNumber")
                    priceForDisplay += dtPayDetail.Rows(countPay).Item("ChequeNumber")

                Case 5 'Credit
                    payByString = POSLanguageFunction.GetLanguageText(23, 43, "Credit : ") & dtPayDetail.Rows(countPay).Item("PaidByName")
                Case 6 'Point
                    payByString = POSLanguageFunction.GetLanguageText(23, 67, "จากแต้มสะสม : ") & dtPayDetail.Rows(countPay).Item("PaidByName")
                Case 7 'Money coupon
                    payByString = POSLanguageFunction.GetLanguageText(23, 45, "Money Coupon : ") & dtPayDetail.Rows(countPay).Item("PaidByName")
                Case 3 'Smartcard
                    ' Smartcard lines show the SmartCardID rather than PaidByName.
                    payByString = POSLanguageFunction.GetLanguageText(23, 46, "Smartcard ID :") & dtPayDetail.Rows(countPay).Item("SmartCardID")
                Case 9 'Prepaid
                    payByString = POSLanguageFunction.GetLanguageText(23, 47, "Prepaid : ") & dtPayDetail.Rows(countPay).Item("PaidByName")
                Case 4 'Cheque
                    payByString = POSLanguageFunction.GetLanguageText(23, 48, "Cheque : ") & dtPayDetail.Rows(countPay).Item("ChequeNumber")
                Case 2 'Credit card
                    ' The card type name is used when present; the card number is appended either
                    ' way.
                    If IsDBNull(dtPayDetail.Rows(countPay).Item("CreditCardTypeName")) = False Then
                        payByString = CStr(dtPayDetail.Rows(countPay).Item("CreditCardTypeName"))
                    Else
                        payByString = POSLanguageFunction.GetLanguageText(23, 49, "Credit card : ")
                    End If
                    payByString = payByString & " " & dtPayDetail.Rows(countPay).Item("CreditcardNo")
                Case Else
                    payByString = dtPayDetail.Rows(countPay).Item("DisplayName")
                    ' The change handling for other types runs only when the table has an
                    ' IsDisplayCashChange column.
                    If dtPayDetail.Columns.Contains("IsDisplayCashChange") Then
                        If IsDBNull(dtPayDetail.Rows(countPay).Item("ChequeNumber")) Then
                            dtPayDetail.Rows(countPay).Item("ChequeNumber") = 0
                        End If
                        If IsNumeric(dtPayDetail.Rows(countPay).Item("ChequeNumber")) = False Then
                            dtPayDetail.Rows(countPay).Item("ChequeNumber") = 0
                        End If
                        Select Case dtPayDetail.Rows(countPay).Item("PayTypeID")
                            Case 1100, 1102
                                'nop
                            Case Else
                                If dtPayDetail.Rows(countPay).Item("IsDisplayCashChange") <> 0 Then
                                    totalChangePrice += dtPayDetail.Rows(countPay).Item("ChequeNumber")
                                    priceForDisplay += dtPayDetail.Rows(countPay).Item("ChequeNumber")
                                End If
                        End Select

                    End If
                    ' IsFromEDC 50 and 15 append the card number as stored; 16 and 17 append it as
                    ' ValueDesign_DisplayCashCardNoForPrintReceipt formats it.
                    Select Case dtPayDetail.Rows(countPay).Item("IsFromEDC")
                        Case 50, 15
                            payByString &= " : " & dtPayDetail.Rows(countPay).Item("CreditCardNo")
                        Case 16, 17
                            payByString &= " : " & POSLink2OtherSystem.ValueDesign_DisplayCashCardNoForPrintReceipt(CStr(dtPayDetail.Rows(countPay).Item("CreditCardNo")))

                        Case Else
                            'nop
                    End Select

            End Select
            ' For any pay type but 3, a non-zero SmartCardType whose setting asks for it replaces
            ' the whole label with that type's display name. AndAlso keeps the lookup from running
            ' when either of the first two tests fails.
            If dtPayDetail.Rows(countPay).Item("PayTypeID") <> 3 And dtPayDetail.Rows(countPay).Item("SmartCardType") <> 0 AndAlso _
            POSCompleteMySQL.IsDisplayNameFromOriginalPayment(clsVariable.POSDBUtil, clsVariable.POSConn, CInt(dtPayDetail.Rows(countPay).Item("SmartCardType"))) Then
                payByString = POSCompleteMySQL.GetPaymentDisplayName(clsVariable.POSDBUtil, clsVariable.POSConn, CInt(dtPayDetail.Rows(countPay).Item("SmartCardType")))
            End If
            paidOrderList.Add(Data_PaidOrderDetail.NewPaidOrderDetail(transID, transComID, -1, _
                                                                      Data_PaidOrderDetail.LineType.PAYMENT, 0, "", payByString, _
                                                                      0, 0, priceForDisplay, 0))
        Next
        If totalChangePrice <> 0 Then
            payByString = POSLanguageFunction.GetLanguageText(24, 50, "Change :")
            paidOrderList.Add(Data_PaidOrderDetail.NewPaidOrderDetail(transID, transComID, -1, _
                                                                      Data_PaidOrderDetail.LineType.PAYMENT, 0, "", payByString, _
                                                                      0, 0, totalChangePrice, 0))
        End If
    End Sub

    ''' <summary>
    ''' Builds the "(amount name) " suffix, with its trailing space, for a foreign-currency cash
    ''' line; a null currency name is written back as empty.
    ''' </summary>
    Private Function GetDisplayPriceForCurrency(ByVal clsVariable As ClassGlobalVariable, ByVal currencyPrice As Decimal, ByVal currencyID As Integer) As String
        Dim currencyName As String
        Dim dtCurrency As DataTable = POSDBSQLFront.POSUtilSQL.GetCurrencyDetail(clsVariable.POSDBUtil, clsVariable.POSConn, currencyID)
        If dtCurrency.Rows.Count = 0 Then
            currencyName = ""
        Else
            If IsDBNull(dtCurrency.Rows(0).Item("CurrencyName")) Then
                dtCurrency.Rows(0).Item("CurrencyName") = ""
            End If
            currencyName = CStr(dtCurrency.Rows(0).Item("CurrencyName"))
        End If

        Return "(" & Currency_DisplayCurrencyPriceString(currencyPrice, dtCurrency, dtCurrency.Rows(0)) & " " & currencyName & ") "
    End Function

    ''' <summary>
    ''' Moves a set parent's prices onto its linked child, so the child line shows the set price and
    ''' the parent shows zero. It runs only when a row has ProductSetType 1, 6 or 7, and reads links
    ''' from the deposit or normal link table. Example: a parent with Amount 2, PricePerUnit 50 and
    ''' TotalPrice 100 linked to a child with Amount 4 gives multiplyTimes 0.5, so the child gains
    ''' 25 per unit and 100 in total.
    ''' </summary>
    Private Sub SetProductDisplayPriceForProductSetParent(ByVal clsVariable As ClassGlobalVariable, ByVal transID As Integer, ByVal transComID As Integer, ByVal isForDepositOrder As Boolean, ByRef dtOrderDetail As DataTable)
        'Process Set Child Price Is Zero
        Dim isFoundProductSet As Boolean = False
        For myCount As Integer = 0 To dtOrderDetail.Rows.Count - 1

            Select Case dtOrderDetail.Rows(myCount).Item("ProductSetType")
                Case 1, 6, 7
                    'Found Parent Product
                    isFoundProductSet = True
                    Exit For
            End Select
        Next
        If isFoundProductSet Then
            Dim dtProductLink As DataTable
            If isForDepositOrder Then
                dtProductLink = POSCompleteMySQL.GetDepositOrderProductLinkDetail(clsVariable.POSDBUtil, clsVariable.POSConn, _
                                                                                  transID, transComID)
            Else
                dtProductLink = POSCompleteMySQL.GetOrderProductLinkDetail(clsVariable.POSDBUtil, clsVariable.POSConn, _
                                                                           transID, transComID)
            End If
            Dim drChild() As DataRow
            Dim drParent() As DataRow
            Dim multiplyTimes As Decimal

            For rowCount As Integer = 0 To dtProductLink.Rows.Count - 1
                drChild = dtOrderDetail.Select("OrderDetailID = " & dtProductLink.Rows(rowCount).Item("OrderLinkID"))
                ' The PricePerUnit <> 0 filter means a parent is moved only once: after it is
                ' zeroed, a second link to the same parent finds no row and that child is left
                ' unchanged.
                drParent = dtOrderDetail.Select("OrderDetailID = " & dtProductLink.Rows(rowCount).Item("OrderDetailID") & " AND PricePerUnit <> 0")

                If drChild.Length <> 0 AndAlso drParent.Length <> 0 Then
                    ' The ratio of parent to child amounts converts the parent's unit prices to
                    ' the child's unit scale, while the total-type columns are added as they are.
                    multiplyTimes = CDec(drParent(0).Item("Amount") / drChild(0).Item("Amount"))
                    drChild(0).Item("RetailPrice") += (drParent(0).Item("RetailPrice") * multiplyTimes)
                    drChild(0).Item("PricePerUnit") += (drParent(0).Item("PricePerUnit") * multiplyTimes)
                    drChild(0).Item("TotalPrice") += drParent(0).Item("TotalPrice")
                    drChild(0).Item("TotalRetailPrice") += drParent(0).Item("TotalRetailPrice")
                    drChild(0).Item("SalePrice") += drParent(0).Item("SalePrice")
                    drParent(0).Item("RetailPrice") = 0
                    drParent(0).Item("PricePerUnit") = 0
                    drParent(0).Item("SalePrice") = 0
                    drParent(0).Item("TotalPrice") = 0
                    drParent(0).Item("TotalRetailPrice") = 0
                End If
            Next

        End If

    End Sub

End Module
