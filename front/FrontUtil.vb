Imports POSTypeClass

Namespace FrontUtil

    ''' <summary>
    ''' The front program's settings and session values. The front program fills them after it
    ''' logs in; until then the property sets are empty, the tables have no rows and every
    ''' feature is off.
    ''' </summary>
    Public Module clsUtilData
        ' Shop, computer, default-computer and program properties, by property name.
        Public POSShopProperty As New Hashtable(StringComparer.OrdinalIgnoreCase)
        Public POSComputerProperty As New Hashtable(StringComparer.OrdinalIgnoreCase)
        Public POSDefaultComputerProperty As New Hashtable(StringComparer.OrdinalIgnoreCase)
        Public POSMainProperty As New Hashtable(StringComparer.OrdinalIgnoreCase)

        Public POSShopID As Integer
        Public POSComputerID As Integer
        Public POSCurrentSessionID As Integer
        Public POSCurrentDate As Date = Today
        Public POSMainSystemCompany As MainSystemForCompany
        Public POSCurrentInterface As ShopType
        Public POSFrontProgramFor As Integer

        Public POSCancelReceiptWhenNewFullTax As Boolean
        Public POSResetReceiptType As Integer
        Public POSCreateReferenceNoForTransaction As Integer
        Public POSDisplayPriceAtProductSetParent As Boolean
        Public POSTotalTransactionRoundType As Integer
        Public POSNoDigitForRoundingDecimal As Integer = 2
        Public POSPrintFunction As Integer
        Public POSCalculateVATWhenFreeBill As CalculateVATWhenFreeBill
        Public POSPrintProductNameLangIDInReceipt As Integer = 1
        Public POSBuffet_AddOrderAfterPaidTransaction As Integer
        Public POS2ReceiptAccountType As Integer
        Public POSProfileXMLFile As String = ""
        Public POSSaveToLogFile As Boolean

        ' Member, reward and hotel features.
        Public POSThirdPartyRewardSystem As RewardPoint3rdParty
        Public POSHasRewardPoint As Boolean
        Public POSHasOfflineMemberForReward As Boolean
        Public POSHasPrepaidCardFeature As Boolean
        Public POSDiscountFromRedeemPoint As Boolean
        Public POSHasPMSHotelSystem As Boolean
        Public POSHasComanchePMSHotelSystem As Boolean
        Public POSMemberPromotionPackageFeature As MemberPromotionPackageType

        Public StringFormat_DateTime As String = "dd/MM/yyyy HH:mm"
        Public StringFormat_Amount As String = "#,##0.##"
        Public StringFormat_Price As String = "#,##0.00"
        Public StringFormat_Percent As String = "0.##"
        Public CurrentCultureString As String = "en-US"

        ' The columns of OrderTransaction (a table with no rows is enough).
        Public dtOrderTransactionField As New DataTable
        ' Pay types of this shop: PayTypeID, IsOtherReceipt, IsPrintOtherReceipt.
        Public dtPOSPayType As New DataTable
        Public POSProgramPropertyList As New DataTable
        ' SaleMode, InsertDataToKDSTransactionAfterPaid.
        Public POSKDSSaleModeProperty As New DataTable
        ' SaleMode, PrintToKitchen.
        Public POSShopSaleModeProperty As New DataTable

        Private currentLangIDForProductName As Integer = 1

        ''' <summary>
        ''' The language the product names are shown in; 1 is the shop's main language.
        ''' </summary>
        Public Function GetCurrentLangIDForProductName() As Integer
            Return currentLangIDForProductName
        End Function
    End Module

    ''' <summary>
    ''' Screen texts. The module ships no language table, so each text is the one given for its id.
    ''' </summary>
    Public Class POSLanguageFunction
        Public Shared Function GetLanguageText(ByVal textGroupID As Integer, ByVal textID As Integer, ByVal defaultText As String) As String
            Return defaultText
        End Function
    End Class

    ''' <summary>
    ''' The deposit-cash feature and the cash-sale total of the running session.
    ''' </summary>
    Public Class POSDepositCashSetting
        Public Shared HasDepositCashFeature As Boolean
        Public Shared CurrentCashSaleAmount As Decimal
    End Class

End Namespace
