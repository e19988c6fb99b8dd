' Stand-ins for the other systems and modules that the void reaches: reward, prepaid and loyalty
' points (POSRedeemPoint, POSCAsianFeature and the PTT, ValueDesign and iNet Loga links), e-vouchers,
' the hotel PMS links (FrontInterfacePayment, POSLinkToComanche), the AOT and BuzzeBee exports,
' stock-document generation (TransferTransAndGenSaleDoc), cash in/out and the spending screen of
' FrontMyKitchenVizLib. Their features are off unless a caller switches them on; when a caller
' does, each one accepts the void and changes nothing.

Imports POSTypeClass

Namespace FrontUtil

    Public Class POSLink2OtherSystem
        Public Shared HasValueDesignCashCardFeature As Boolean
        Public Shared HasiNetLogaFeature As Boolean

        Public Shared Function ValueDesign_GetTopupOrPaymentLogForVoid(ByVal transID As Integer, ByVal transComID As Integer) As DataTable
            Return New DataTable
        End Function

        Public Shared Function ValueDesign_VoidTopupOrUseCashCard(ByVal transID As Integer, ByVal transComID As Integer, ByVal dtCashCardLog As DataTable, ByRef errMsg As String) As Boolean
            errMsg = ""
            Return True
        End Function

        Public Shared Function ValueDesign_DisplayCashCardNoForPrintReceipt(ByVal cashCardNo As String) As String
            Return cashCardNo
        End Function
    End Class

    Public Class POSPTTProperty
        Public Shared HasLoyaltyFeature As Boolean

        Public Shared Function PTTLoyalty_CanVoidLoyaltyPointTransaction(ByVal transID As Integer, ByVal transComID As Integer, ByRef errMsg As String) As Boolean
            errMsg = ""
            Return True
        End Function

        Public Shared Function PTTLoyalty_VoidQRManual(ByVal mainWindow As IWin32Window, ByVal transID As Integer, ByVal transComID As Integer, ByVal truePointNo() As String) As Boolean
            Return True
        End Function

        Public Shared Function PTTLoyalty_VoidCreditCardUsingEDCCoBrand(ByVal mainWindow As IWin32Window, ByVal transID As Integer, ByVal transComID As Integer, ByVal isFromEDC As Integer) As Boolean
            Return True
        End Function

        Public Shared Function PTTLoyalty_VoidLoyaltyPointTransaction(ByVal transID As Integer, ByVal transComID As Integer, ByVal isReversal As Boolean, ByRef errMsg As String) As Boolean
            errMsg = ""
            Return True
        End Function

        Public Shared Function PTTLoyalty_ReversalVoidLoyaltyPointTransaction(ByVal transID As Integer, ByVal transComID As Integer, ByVal isReversal As Boolean, ByRef errMsg As String) As Boolean
            errMsg = ""
            Return True
        End Function
    End Class

    Public Class POSEVoucherSetting
        Public Shared HasEVoucherFeature As Boolean
    End Class

    Public Class POSExportToOtherSystem
        Public Shared ExportForSystemType As ExportDataToOtherSystemType

        Public Shared Function AOT_RequestRCCode(ByVal transID As Integer, ByVal transComID As Integer, ByVal isPayment As Boolean, ByVal paymentType As PaymentBy, _
                                                 ByVal isPrintTaxInvoice As Boolean, ByVal staffID As Integer, ByVal reason As String, ByRef rcCode As String, ByRef errMsg As String) As Boolean
            rcCode = ""
            errMsg = ""
            Return True
        End Function

        Public Shared Sub AOT_ConfirmRCCode(ByVal transID As Integer, ByVal transComID As Integer, ByVal paymentType As PaymentBy, ByRef errMsg As String)
            errMsg = ""
        End Sub

        Public Shared Sub BuzzeBee_ExportMemberSaleData_OneTransactionByThread(ByVal transID As Integer, ByVal transComID As Integer, ByVal isPayment As Boolean)
        End Sub
    End Class

End Namespace

Namespace POSRedeemPoint
    Public Class POSRewardAndRedeemPoint
        Public Shared Function CheckCanVoidTransaction(ByVal dbUtil As CDBUtil, ByVal conn As MySqlConnection, ByVal transID As Integer, ByVal transComID As Integer, ByRef errMsg As String) As Boolean
            errMsg = ""
            Return True
        End Function

        Public Shared Function Prepaid_CheckCanVoidTransaction(ByVal dbUtil As CDBUtil, ByVal conn As MySqlConnection, ByVal transID As Integer, ByVal transComID As Integer, _
                                                               ByRef errMsg As String, ByRef isTopup As Boolean) As Boolean
            errMsg = ""
            isTopup = False
            Return True
        End Function

        Public Shared Function Ponta_VoidPaymentByRedeem(ByVal dbUtil As CDBUtil, ByVal conn As MySqlConnection, ByVal transID As Integer, ByVal transComID As Integer, ByVal shopID As Integer) As Boolean
            Return True
        End Function

        Public Shared Function SendVoidRewardPointToLogaSystem(ByVal dbUtil As CDBUtil, ByVal conn As MySqlConnection, ByVal transID As Integer, ByVal transComID As Integer, ByRef errMsg As String) As Boolean
            errMsg = ""
            Return True
        End Function

        Public Shared Function SendVoidPaymentByRedeemAndDiscountFromRedeemToLogaSystem(ByVal dbUtil As CDBUtil, ByVal conn As MySqlConnection, ByVal transID As Integer, ByVal transComID As Integer, ByRef errMsg As String) As Boolean
            errMsg = ""
            Return True
        End Function

        Public Shared Sub VoidPaymentByRedeem(ByVal dbUtil As CDBUtil, ByVal conn As MySqlConnection, ByVal trans As MySqlTransaction, ByVal transID As Integer, ByVal transComID As Integer, _
                                              ByVal staffID As Integer, ByVal saleDate As Date, ByVal updateDate As String, ByVal computerID As Integer)
        End Sub

        Public Shared Sub VoidDiscountFromRedeem(ByVal dbUtil As CDBUtil, ByVal conn As MySqlConnection, ByVal trans As MySqlTransaction, ByVal transID As Integer, ByVal transComID As Integer, _
                                                 ByVal staffID As Integer, ByVal saleDate As Date, ByVal updateDate As String, ByVal computerID As Integer, ByRef foundDiscount As Boolean)
            foundDiscount = False
        End Sub

        Public Shared Sub InsertVoidTransactionRewardPoint(ByVal dbUtil As CDBUtil, ByVal conn As MySqlConnection, ByVal trans As MySqlTransaction, ByVal transID As Integer, ByVal transComID As Integer, _
                                                           ByVal staffID As Integer, ByVal saleDate As Date, ByVal updateDate As String, ByVal computerID As Integer, ByRef errMsg As String)
            errMsg = ""
        End Sub

        Public Shared Function Prepaid_VoidTransaction(ByVal dbUtil As CDBUtil, ByVal conn As MySqlConnection, ByVal trans As MySqlTransaction, ByVal transID As Integer, ByVal transComID As Integer, _
                                                       ByVal staffID As Integer, ByVal saleDate As Date, ByVal updateDate As String, ByVal computerID As Integer, ByRef errMsg As String) As Boolean
            errMsg = ""
            Return True
        End Function

        Public Shared Sub ProcessAfterVoidTrasaction(ByVal dbUtil As CDBUtil, ByVal conn As MySqlConnection)
        End Sub

        Public Shared Sub MemberPromotionPackage_SendPromotionPackageDataSetViaClsWebService(ByVal dbUtil As CDBUtil, ByVal conn As MySqlConnection, ByVal packageID() As String, ByRef errMsg As String)
            errMsg = ""
        End Sub
    End Class
End Namespace

Namespace POSCAsianFeature
    Public Class CACSQL
        ''' <summary>
        ''' 0: no pay type is a CAC redeem payment.
        ''' </summary>
        Public Shared Function GetCACRedeemPayType(ByVal dbUtil As CDBUtil, ByVal conn As MySqlConnection) As Integer
            Return 0
        End Function
    End Class

    Public Class POSCACFeature
        Public Shared Function VoidCounterServiceInvoiceDetail(ByVal dbUtil As CDBUtil, ByVal conn As MySqlConnection, ByVal transID As Integer, ByVal transComID As Integer, ByRef errMsg As String) As Boolean
            errMsg = ""
            Return True
        End Function

        Public Shared Function VoidMemberUsePrivilegeDetail(ByVal dbUtil As CDBUtil, ByVal conn As MySqlConnection, ByVal transID As Integer, ByVal transComID As Integer, ByRef errMsg As String) As Boolean
            errMsg = ""
            Return True
        End Function

        Public Shared Function VoidCACRedeemPayment(ByVal dbUtil As CDBUtil, ByVal conn As MySqlConnection, ByVal transID As Integer, ByVal transComID As Integer, ByRef errMsg As String) As Boolean
            errMsg = ""
            Return True
        End Function

        Public Shared Function VoidCACRewardPoint(ByVal dbUtil As CDBUtil, ByVal conn As MySqlConnection, ByVal transID As Integer, ByVal transComID As Integer, ByRef errMsg As String) As Boolean
            errMsg = ""
            Return True
        End Function
    End Class
End Namespace

Namespace FrontInterfacePayment
    Public Class InterfacePaymentLib
        Public Shared Sub InterfacePayment_SendVoidTransactionToSymphony(ByVal mainWindow As IWin32Window, ByVal receiptNo As String, ByVal saleDate As Date, ByVal outletID As String, _
                                                                         ByVal mealCode As String, ByVal noCustomer As Integer, ByVal reason As String)
        End Sub
    End Class
End Namespace

Namespace POSLinkToComanche
    Public Class POSLinkToComanche
        Public Shared Sub PMSComanche_SendTransactionToComancheDB(ByVal dbUtil As CDBUtil, ByVal conn As MySqlConnection, ByVal transID As Integer, ByVal transComID As Integer, _
                                                                  ByVal isPayment As Boolean, ByVal receiptNo As String, ByVal isVoid As Boolean, ByRef errMsg As String)
            errMsg = ""
        End Sub
    End Class
End Namespace

Namespace POSEVoucherModule
    Public Class POSEVoucherModule
        Public Shared Function VoidTransaction_SetEVoucherStatus(ByVal dbUtil As CDBUtil, ByVal conn As MySqlConnection, ByVal transID As Integer, ByVal transComID As Integer, _
                                                                 ByVal dtTransaction As DataTable, ByVal receiptNo As String, ByVal documentType As EVoucherDocumentType, _
                                                                 ByVal staffCode As String, ByVal staffName As String, ByVal reason As String, ByRef errMsg As String) As Boolean
            errMsg = ""
            Return True
        End Function
    End Class
End Namespace

Namespace POSCashInOutModule
    Public Class POSCashInOutModule
        Public Sub New(ByVal dbUtil As CDBUtil, ByVal conn As MySqlConnection)
        End Sub

        Public Function VoidCashInCashOutDataFromTransaction(ByVal transID As Integer, ByVal transComID As Integer, ByVal staffID As Integer, ByVal updateDateTime As String, _
                                                             ByVal reason As String, ByRef errMsg As String) As Boolean
            errMsg = ""
            Return True
        End Function
    End Class
End Namespace

Namespace TransferTransAndGenSaleDoc
    Public Class POSTransferTransactionAndGenerateSaleDocument
        Public Shared Sub PrepareDataForCreateSaleDocumentForOneTransactionForDocument(ByVal dbUtil As CDBUtil, ByVal conn As MySqlConnection, ByVal programProperty As DataTable, _
                                                                                       ByVal transID As Integer, ByVal transComID As Integer, ByVal transactionTable As String, _
                                                                                       ByVal orderTable As String, ByVal computerID As Integer, ByVal documentDate As Date, _
                                                                                       ByVal isVoid As Boolean, ByRef isPrepareDataSuccess As Boolean)
            isPrepareDataSuccess = True
        End Sub

        Public Shared Sub PrepareDataForCreateSaleDocumentForOneTransactionForSaleDocument(ByVal dbUtil As CDBUtil, ByVal conn As MySqlConnection, ByVal programProperty As DataTable, _
                                                                                           ByVal transID As Integer, ByVal transComID As Integer, ByVal transactionTable As String, _
                                                                                           ByVal orderTable As String, ByVal computerID As Integer, ByRef isPrepareDataSuccess As Boolean)
            isPrepareDataSuccess = True
        End Sub

        Public Shared Sub CreateSaleStockMaterialForDocument(ByVal dbUtil As CDBUtil, ByVal conn As MySqlConnection, ByVal trans As MySqlTransaction, ByVal headOrBranch As Integer, _
                                                             ByVal transactionTable As String, ByVal documentType As POSDocType, ByVal staffID As Integer, ByVal computerID As Integer, _
                                                             ByVal isVoid As Boolean, ByVal updateDateTime As String)
        End Sub

        Public Shared Function GetOtherReceiptTransactionDetail(ByVal dbUtil As CDBUtil, ByVal conn As MySqlConnection, ByVal trans As MySqlTransaction, ByVal transID As Integer, ByVal transComID As Integer) As DataTable
            Return New DataTable
        End Function

        ''' <summary>
        ''' 0: no void document type.
        ''' </summary>
        Public Shared Function GetVoidDocumentTypeFromPaymentType(ByVal dbUtil As CDBUtil, ByVal conn As MySqlConnection, ByVal trans As MySqlTransaction, ByVal transID As Integer, ByVal transComID As Integer) As Integer
            Return 0
        End Function

        Public Shared Sub CreateAmountAndPriceMaterialDocDetailFromVoid(ByVal dbUtil As CDBUtil, ByVal conn As MySqlConnection, ByVal trans As MySqlTransaction, ByVal headOrBranch As Integer, _
                                                                        ByVal transID As Integer, ByVal transComID As Integer, ByVal shopID As Integer, ByVal stockInvID As Integer, _
                                                                        ByVal transactionTable As String, ByVal orderTable As String, ByVal docType As Integer, ByVal printPaymentID As Integer, _
                                                                        ByVal documentDate As Date, ByVal staffID As Integer, ByVal computerID As Integer, ByVal documentNote As String, _
                                                                        ByVal documentRemark As String, ByVal updateDateTime As String)
        End Sub

        Public Shared Sub CreateVoidStockDocumentNormalReceiptForSaleDocument(ByVal dbUtil As CDBUtil, ByVal conn As MySqlConnection, ByVal trans As MySqlTransaction, ByVal headOrBranch As Integer, _
                                                                              ByVal transID As Integer, ByVal transComID As Integer, ByVal transactionTable As String, _
                                                                              ByVal staffID As Integer, ByVal computerID As Integer, ByVal updateDateTime As String)
        End Sub

        Public Shared Sub CreateVoidAmountAndPriceForStockDocumentOtherReceiptForSaleDocument(ByVal dbUtil As CDBUtil, ByVal conn As MySqlConnection, ByVal trans As MySqlTransaction, _
                                                                                              ByVal headOrBranch As Integer, ByVal transID As Integer, ByVal transComID As Integer, _
                                                                                              ByVal documentDate As Date, ByVal staffID As Integer, ByVal computerID As Integer, _
                                                                                              ByVal updateDateTime As String)
        End Sub

        Public Shared Sub DropSaleDocumentTempTable(ByVal dbUtil As CDBUtil, ByVal conn As MySqlConnection, ByVal computerID As Integer)
        End Sub
    End Class
End Namespace

Namespace FrontMyKitchenVizLib
    ''' <summary>
    ''' The spending screen shown when an SML member's bill is voided; it only offers to close.
    ''' </summary>
    Public Class FormVoidSpending
        Inherits Form

        Public Sub New(ByVal conn As MySqlConnection, ByVal dbUtil As CDBUtil, ByVal memberID As Integer, ByVal transID As Integer, ByVal transComID As Integer, _
                       ByVal payPrice As Decimal, ByVal shopID As Integer, ByVal computerID As Integer)
            Text = "Void spending"
            Dim cmdClose As New Button With {.Text = "Close", .DialogResult = DialogResult.OK, .Dock = DockStyle.Bottom}
            Controls.Add(cmdClose)
            AcceptButton = cmdClose
        End Sub
    End Class
End Namespace
