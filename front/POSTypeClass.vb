Namespace POSTypeClass

    ''' <summary>
    ''' How a receipt was paid or is searched. Names that the screens use for the same receipt kind
    ''' share one value: normal receipts, other-payment receipts, and the all-receipt reprint.
    ''' </summary>
    Public Enum PaymentBy
        Cash = 1
        ByCash = 1
        Normal = 1
        TotalOneReceiptID = 1
        POS = 1
        Other = 2
        ByOtherPayment = 2
        OtherPayment = 2
        ItemID = 2
        Buffet = 2
        CreditMoney = 3
        TotalAllReceipt = 4
        Reprint = 4
        Voucher = 5
        BillSearch = 6
        ReceiveOrderEvoucher = 7
        AdvanceOrderEvoucher = 8
        ReturnGoodEvoucher = 9
        CreditSale = 10
    End Enum

    ''' <summary>
    ''' OrderTransaction.TransactionStatusID values of paid and voided receipts.
    ''' </summary>
    Public Enum ReceiptType
        ReceivedChange = 2
        ReceivedChangeVoid = 5
        PaidReceiptVoid = 8
        NormalGiveCash = 11
        VoidGiveCash = 12
        VoidTaxInvoiceBill = 13
    End Enum

    ''' <summary>
    ''' Shop property PrintReferenceBarCodeInReceipt: 0 prints no reference barcode.
    ''' </summary>
    Public Enum ReferenceBarCodeSetting
        enumHardwrite = 1
        enumPrintSaleDate = 2
    End Enum

    ''' <summary>
    ''' OrderTransaction.TransactionAdditionalType.
    ''' </summary>
    Public Enum ReceiptAdditionalType
        SpecialReceiptType_PaidMemberInvoice = 1
        SpecialReceiptType_PaidMemberPrivilege = 2
    End Enum

    Public Enum MainSystemForCompany
        CAsianCompany = 1
        SML = 2
        CustomCompany_CHAI_CAC2222012 = 3
    End Enum

    ''' <summary>
    ''' The front interface; the names for a table interface share one value.
    ''' </summary>
    Public Enum ShopType
        Table = 1
        ForRestaurant = 1
        OrderItemByTable = 1
        OrderRoundService = 2
        OrderItemByDepartment = 3
    End Enum

    ''' <summary>
    ''' Document types of the receipt lines: 8 is the sale receipt, 4 the staff receipt.
    ''' </summary>
    Public Enum PaymentDetailType
        User = 4
        Sale = 8
    End Enum

    ''' <summary>
    ''' OrderDetail.OrderStatusID.
    ''' </summary>
    Public Enum OrderStatus
        Pending = 1
        Void = 3
        Refund = 4
        Served = 5
    End Enum

    ''' <summary>
    ''' The rounding step in units of the last kept digit; None steps by one unit too.
    ''' </summary>
    Public Enum RoundTo
        None = 0
        One = 1
    End Enum

    Public Enum PayTypeIsOtherReceipt
        No = 0
    End Enum

    Public Enum PayTypeIsPrintOtherReceipt
        No = 0
        Yes = 1
    End Enum

    Public Enum CalculateVATWhenFreeBill
        ForPrintVATInFullTaxInvoice = 1
    End Enum

    Public Enum RewardPoint3rdParty
        Ponta = 1
    End Enum

    Public Enum CreateSaleStockType
        NoCreateSaleDocumentNotTransferToSaleStock = 0
        CreateSaleDocumentForOneTransaction = 1
        CreateSaleDocumentForOneTransactionForSaleDocument = 2
    End Enum

    Public Enum POSDocType
        VoidBill = 9
    End Enum

    Public Enum EVoucherDocumentType
        VoidBill = 1
    End Enum

    Public Enum ExportDataToOtherSystemType
        AOT = 1
        BuzzeBee = 2
    End Enum

    Public Enum MemberPromotionPackageType
        None = 0
        MPP = 1
    End Enum

    ''' <summary>
    ''' The staff who approved an action. AuthorizeStaffID -1 means nobody approved it.
    ''' </summary>
    Public Class Data_POSAuthorize
        Public AuthorizeStaffID As Integer
        Public AuthorizeStaffCode As String = ""
        Public AuthorizeStaffFirstName As String = ""
        Public AuthorizeStaffLastName As String = ""
        Public ReasonID() As Integer = New Integer() {}
        Public AllReasonText As String = ""
    End Class

    Public Class Data_DepositTransactionDetail
        Public iTransactionID As Integer
        Public iComputerID As Integer
        Public szReceiptNo As String = ""
        Public iDepositStatus As Integer
    End Class

    Public Class Data_PaidTransactionDetail
        Public TransactionID As Integer
        Public ComputerID As Integer
        Public TableID As Integer
        Public NoCustomer As Integer
        Public NoCustomerWhenOpen As Integer
        Public NoPrintBillDetail As Integer
        Public BillDetailReferenceNo As Integer
        Public TransactionStatus As Integer
        Public PaidStaffID As Integer
        Public SaleDate As Date
        Public OpenTime As Date
        Public PaidTime As Date
        Public BeginTime As Date
        Public EndTime As Date
        Public PrintWarningTime As Date
        Public TableName As String
        Public TransacionName As String
        Public QueueName As String
        Public ReceiptNo As String
        Public ReferenceNo As String
        Public PaidStaffCode As String
        Public PaidStaffFirstName As String
        Public PaidStaffLastName As String
        Public HasFullTaxInvoice As Boolean
        Public ReceiptProductRetailPrice As Decimal
        Public ReceiptOtherIncome As Decimal
        Public ReceiptOtherIncomeVAT As Decimal
        Public ReceiptServiceCharge As Decimal
        Public ReceiptServiuceChargeVAT As Decimal
        Public ReceiptSalePrice As Decimal
        Public ReceiptPayPrice As Decimal
        Public ReceiptDiscount As Decimal
        Public ReceiptTotalAmount As Decimal
    End Class

    ''' <summary>
    ''' One display line of a paid bill.
    ''' </summary>
    Public Class Data_PaidOrderDetail
        ''' <summary>
        ''' The module writes the first names and the screen reads the second ones, so each pair
        ''' shares a value.
        ''' </summary>
        Public Enum LineType
            GENERAL = 1
            OrderDetail = 1
            LINE = 2
            BlankLine = 2
            COMMENT = 3
            Description = 3
            OTHERINCOME = 4
            SaleByAmount = 4
            PAYMENT = 5
            Receive = 5
        End Enum

        Public TransactionID As Integer
        Public ComputerID As Integer
        Public OrderDetailID As Integer
        Public DisplayLineType As LineType
        Public ProductID As Integer
        Public ProductCode As String
        Public ProductName As String
        Public Amount As Decimal
        Public PricePerUnit As Decimal
        Public TotalPrice As Decimal
        Public OrderStatusID As Integer

        Public Shared Function NewPaidOrderDetail(ByVal transID As Integer, ByVal comID As Integer, ByVal orderDetailID As Integer, ByVal displayLineType As LineType, _
                                                  ByVal productID As Integer, ByVal productCode As String, ByVal productName As String, ByVal amount As Decimal, _
                                                  ByVal pricePerUnit As Decimal, ByVal totalPrice As Decimal, ByVal orderStatusID As Integer) As Data_PaidOrderDetail
            Dim detail As New Data_PaidOrderDetail
            detail.TransactionID = transID
            detail.ComputerID = comID
            detail.OrderDetailID = orderDetailID
            detail.DisplayLineType = displayLineType
            detail.ProductID = productID
            detail.ProductCode = productCode
            detail.ProductName = productName
            detail.Amount = amount
            detail.PricePerUnit = pricePerUnit
            detail.TotalPrice = totalPrice
            detail.OrderStatusID = orderStatusID
            Return detail
        End Function
    End Class

End Namespace
