' Uses one shared global-variable object, built from a database utility and a MySQL connection, to
' open a completed-transaction dialog in void, reprint, clone or change-product mode, and to call
' module routines for deposits and paid-transaction lookups. Each dialog method creates a new form
' and shows it modally. The clone and change-product methods copy the selection back through ByRef
' parameters once the dialog closes. The query methods fetch a DataTable through the complete-sale
' SQL helpers and pass it to a module routine that builds a typed list from its rows.
Imports System.Data.OleDb
Imports System.Collections.Generic
Imports FrontUtil
Imports POSMySQL
Imports POSPrintReceiptModule
Imports POSDBSQLFront
Imports TransferTransAndGenSaleDoc
Imports POSPaymentFunction
Imports FrontInterfacePayment
Imports POSCashInOutModule
Imports POSTypeClass
Imports SynEDC_PaymentModule
Imports clsAdjustFormAndControl
Imports System.Drawing
Imports POSCAsianFeature
Imports POSRedeemPoint
Imports POSLinkToOtherSystem
Imports POSEVoucherModule
Imports POSExportDataToOtherSystem
Imports POSOrderProcessSQL
Imports POSLinkToComancheModule

Public Class POSReprintAndVoid
    ''' <summary>
    ''' Created once in the constructor and passed to every form and module call, so all operations
    ''' share the same database utility and connection.
    ''' </summary>
    Private clsVariable As ClassGlobalVariable
#Region "Constructor"
    Public Sub New(ByVal dbUtil As POSMySQL.POSControl.CDBUtil, ByVal conn As MySql.Data.MySqlClient.MySqlConnection)
        clsVariable = New ClassGlobalVariable(dbUtil, conn)
    End Sub
#End Region

    ''' <summary>
    ''' The caller gets nothing back; any work on the chosen transaction is left to the dialog
    ''' opened in void mode.
    ''' </summary>
    Public Sub VoidTransaction(ByVal authorizeStaff As Data_POSAuthorize)
        Dim frm As New frmDisplayCompleteTransactionDetail(clsVariable, frmDisplayCompleteTransactionDetail.DisplayCompleteTransactionFor.ForVoid, authorizeStaff)
        frm.ShowDialog()
    End Sub

    Public Sub ReprintTransaction(ByVal authorizeStaff As Data_POSAuthorize)
        Dim frm As New frmDisplayCompleteTransactionDetail(clsVariable, frmDisplayCompleteTransactionDetail.DisplayCompleteTransactionFor.ForReprint, authorizeStaff)
        frm.ShowDialog()
    End Sub

    ''' <summary>
    ''' This overload delegates to the full overload with sale mode 0.
    ''' </summary>
    Public Sub CloneTransaction(ByVal authorizeStaff As Data_POSAuthorize, ByRef cloneFromTransactionID As Integer, ByRef cloneFromComputerID As Integer, ByRef cloneFromReceiptNo As String, ByRef alreadySubmitCloneOrder As Boolean)
        CloneTransaction(0, authorizeStaff, cloneFromTransactionID, cloneFromComputerID, cloneFromReceiptNo, alreadySubmitCloneOrder)
    End Sub

    Public Sub CloneTransaction(ByVal cloneToSaleMode As Integer, ByVal authorizeStaff As Data_POSAuthorize, ByRef cloneFromTransactionID As Integer, ByRef cloneFromComputerID As Integer, ByRef cloneFromReceiptNo As String, ByRef alreadySubmitCloneOrder As Boolean)
        Dim frm As New frmDisplayCompleteTransactionDetail(clsVariable, frmDisplayCompleteTransactionDetail.DisplayCompleteTransactionFor.ForCloneTransaction, authorizeStaff)
        frm.CloneToSaleMode = cloneToSaleMode
        frm.ShowDialog()

        ' The selection is read only after ShowDialog returns. If nothing was chosen, every ByRef
        ' output is reset to 0, an empty string or False, so callers can check for a transaction
        ' ID of 0 to see that the pick was cancelled.
        If frm.HasSelectTransaction = True Then
            cloneFromTransactionID = frm.SelectTransactionID
            cloneFromComputerID = frm.SelectComputerID
            cloneFromReceiptNo = frm.SelectReceiptNo
            alreadySubmitCloneOrder = frm.AlreadySubmitCloneOrder
        Else
            cloneFromTransactionID = 0
            cloneFromComputerID = 0
            cloneFromReceiptNo = ""
            alreadySubmitCloneOrder = False
        End If
    End Sub

    Public Sub ChangeProductFromCloseTransaction(ByVal authorizeStaff As Data_POSAuthorize, ByRef changeFromTransactionID As Integer, ByRef changeFromComputerID As Integer, ByRef changeFromReceiptNo As String)
        Dim frm As New frmDisplayCompleteTransactionDetail(clsVariable, frmDisplayCompleteTransactionDetail.DisplayCompleteTransactionFor.ForChangeProduct, authorizeStaff)
        frm.ShowDialog()

        ' Follows the same pattern as cloning, without the submit flag: a cancelled dialog resets
        ' all three outputs.
        If frm.HasSelectTransaction = True Then
            changeFromTransactionID = frm.SelectTransactionID
            changeFromComputerID = frm.SelectComputerID
            changeFromReceiptNo = frm.SelectReceiptNo
        Else
            changeFromTransactionID = 0
            changeFromComputerID = 0
            changeFromReceiptNo = ""
        End If
    End Sub

    Public Sub VoidDepositTransaction(ByVal voidDeposit As Data_DepositTransactionDetail)
        ' The shop ID comes from clsUtilData rather than from the deposit record, and the last
        ' argument is always False.
        ReprintAndVoidModule.VoidDepositTransaction(clsVariable, voidDeposit.iTransactionID, voidDeposit.iComputerID, clsUtilData.POSShopID, _
                                                    voidDeposit.szReceiptNo, False)
    End Sub

    Public Sub ReprintDepositTransaction(ByVal reprintDeposit As Data_DepositTransactionDetail)
        ' No authorization is supplied by the caller, so an empty Data_POSAuthorize is created and
        ' passed with the deposit status, the fixed value 4 and PaymentBy.Reprint.
        Dim tmpAuthorizeStaff As New Data_POSAuthorize
        ReprintAndVoidModule.ReprintTransaction(clsVariable, reprintDeposit.iTransactionID, reprintDeposit.iComputerID, reprintDeposit.szReceiptNo, reprintDeposit.iDepositStatus, 4, tmpAuthorizeStaff, PaymentBy.Reprint, True)
    End Sub

    Public Function SearchTransactionListFromCustomerID(ByVal customerID As Integer, ByVal noOfRowForDisplay As Integer) As List(Of Data_PaidTransactionDetail)
        ' Joins the two receipt types into one comma-separated string that the search uses as its
        ' completed-sale status filter.
        Dim tmpCompleteSaleStatus As String = CStr(ReceiptType.ReceivedChange) & ", " & CStr(ReceiptType.NormalGiveCash)
        ' An empty exclusion string means no transaction IDs are filtered out.
        Dim tmpExcludeTransID As String = ""
        ' CInt raises an error if the stored FrontSystemType value is not numeric.
        Dim tmpDt As DataTable = POSCompleteMySQL.SearchListOfDeliveryBillByCustomerID(clsVariable.POSDBUtil, clsVariable.POSConn, clsUtilData.POSShopID, CInt(clsUtilData.POSMainProperty("FrontSystemType")), tmpCompleteSaleStatus, tmpExcludeTransID, customerID, noOfRowForDisplay)
        Return ReprintAndVoidModule.RetrievePaidTransactionDetailList(clsVariable, tmpDt, False)
    End Function

    Public Function DisplayPaidOrderDetailList(ByVal transID As Integer, ByVal transComID As Integer) As List(Of Data_PaidOrderDetail)
        ' This is passed to RetrievePaidOrderDetailList along with the rows, but this method
        ' returns only the list.
        Dim tmpSaleTotalAmount As Decimal
        ' The sale mode is looked up before the rows, so the module can build the list for that
        ' mode.
        Dim tmpSaleMode As Integer = POSManageTransaction.GetTransactionSaleMode(clsVariable.POSDBUtil, clsVariable.POSConn, transID, transComID, False)
        ' Comma-separated document types, here "8, 4", passed as one string.
        Dim tmpPaymentDetailType As String = CStr(PaymentDetailType.Sale) & ", " & CStr(PaymentDetailType.User)
        ' Product names are requested in the current language chosen by clsUtilData.
        Dim tmpDT As DataTable = POSCompleteMySQL.GetOrderDetailOfPaidTransaction(clsVariable.POSDBUtil, clsVariable.POSConn, clsUtilData.dtOrderTransactionField, transID, transComID, CInt(clsUtilData.POSMainProperty("FrontSystemType")), True, tmpPaymentDetailType, clsUtilData.GetCurrentLangIDForProductName())
        Return ReprintAndVoidModule.RetrievePaidOrderDetailList(clsVariable, transID, transComID, tmpSaleMode, tmpDT, tmpSaleTotalAmount)
    End Function

    Public Function RetrievePaymentDetailToPaidOrderDetailList(ByVal transID As Integer, ByVal transComID As Integer, ByVal isFrontTable As Boolean) As List(Of Data_PaidOrderDetail)
        Dim returnPaymentDetailInPaidOrderList As New List(Of Data_PaidOrderDetail)
        ' isFrontTable is forwarded to the payment query unchanged.
        Dim dt As DataTable = POSCompleteMySQL.TransactionPayment(clsVariable.POSDBUtil, clsVariable.POSConn, transID, transComID, isFrontTable)

        ' The module call fills the list created above, and that list is returned as it stands.
        Call ReprintAndVoidModule.AddPaymentDetailDataTableIntoList(clsVariable, transID, transComID, dt, returnPaymentDetailInPaidOrderList)

        Return returnPaymentDetailInPaidOrderList
    End Function
End Class
