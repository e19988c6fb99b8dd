Namespace pRoMiSeProgramProperty

    ''' <summary>
    ''' Status and type codes that the SQL writes into and compares with the tables.
    ''' </summary>
    Public Class pRoMiSeProgramProperty

        Public Enum ENum2FullTaxInvoiceStatus
            eActive = 1
        End Enum

        ''' <summary>
        ''' PayType.IsVoidFromEDC: 1 voids the payment through the EDC terminal.
        ''' </summary>
        Public Enum VoidEdcPayType
            eNotVoidFromEDC = 0
        End Enum

        Public Enum eAdjustAmountFromType
            eFromPayment = 1
        End Enum

        ''' <summary>
        ''' OrderDetail.OrderStatusID written by a void: 3 when the order was produced, 4 when not.
        ''' </summary>
        Public Enum ENumOrderStatus
            eVoid = 3
            eNotProduceVoid = 4
        End Enum

        ''' <summary>
        ''' PayByCreditMoney.CreditMoneyStatusID; 2 is a confirmed payment.
        ''' </summary>
        Public Enum ENumCreditMoneyStatus
            eVoidBeforeConfirm = 3
        End Enum

        ''' <summary>
        ''' Main property FrontSystemType: whether receipt numbers are kept by the back office
        ''' (document types of computer 0) or by each front computer.
        ''' </summary>
        Public Enum eFrontSystemType
            eFrontBackSystemType = 1
            eFrontStandAlone = 2
        End Enum

        Public Enum ENumTransactionStatus
            eTransactionOrdering = 1
            eMergeOrderFromOtherTransaction = 3
            eOpenOrderToTransfer = 4
        End Enum

        Public Enum ENumSaleMode
            eServingSetProduct = 1
        End Enum

        ''' <summary>
        ''' OrderProcessDetailFront.ProcessStatus of an order still waiting in the kitchen.
        ''' </summary>
        Public Enum ENumOrderFromKitchenStatus
            eOrderInKitchenSystem = 0
        End Enum

        Public Enum ENumDefaultPayType
            eCash = 1
        End Enum

        Public Enum ENumKDSTransactionDetailStatus
            eCancelOrder = 99
        End Enum

        ''' <summary>
        ''' Package rows are voided with -1, the status VoidProductPackage writes.
        ''' </summary>
        Public Enum ENumMemberPromoPackageStatus
            ePackageStatusVoid = -1
        End Enum

    End Class

End Namespace
