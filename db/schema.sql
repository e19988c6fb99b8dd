-- The tables that the reprint and void module reads and writes, for MariaDB.
-- Load into an empty database: mysql posfront < db/schema.sql

CREATE TABLE OrderTransaction (
  TransactionID INT NOT NULL, ComputerID INT NOT NULL,
  TransactionStatusID INT NOT NULL DEFAULT 1, DocType INT NOT NULL DEFAULT 8,
  ReceiptYear INT NOT NULL DEFAULT 0, ReceiptMonth INT NOT NULL DEFAULT 0, ReceiptID INT NOT NULL DEFAULT 0,
  ShopID INT NOT NULL DEFAULT 0, SaleDate DATE, SessionID INT NOT NULL DEFAULT 0, CloseComputerID INT NOT NULL DEFAULT 0,
  PaidStaffID INT NOT NULL DEFAULT 0, TableID INT NOT NULL DEFAULT 0, ReferenceNo VARCHAR(50), SaleMode INT NOT NULL DEFAULT 1,
  OpenTime DATETIME, PaidTime DATETIME, BeginTime DATETIME, EndTime DATETIME, PrintWarningTime DATETIME,
  TransactionName VARCHAR(100), QueueName VARCHAR(50),
  NoCustomer INT NOT NULL DEFAULT 0, NoCustomerWhenOpen INT NOT NULL DEFAULT 0, NoPrintBillDetail INT NOT NULL DEFAULT 0,
  BillDetailReferenceNo INT NOT NULL DEFAULT 0,
  ReceiptProductRetailPrice DECIMAL(18,4) NOT NULL DEFAULT 0, OtherIncome DECIMAL(18,4) NOT NULL DEFAULT 0,
  OtherIncomeVAT DECIMAL(18,4) NOT NULL DEFAULT 0, ServiceCharge DECIMAL(18,4) NOT NULL DEFAULT 0,
  ServiceChargeVAT DECIMAL(18,4) NOT NULL DEFAULT 0, ServiceChargePercent DECIMAL(18,4) NOT NULL DEFAULT 0,
  VATPercent DECIMAL(18,4) NOT NULL DEFAULT 0, TransactionExcludeVAT DECIMAL(18,4) NOT NULL DEFAULT 0,
  TransactionExemptVAT DECIMAL(18,4) NOT NULL DEFAULT 0, OtherAmountDiscount DECIMAL(18,4) NOT NULL DEFAULT 0,
  ReceiptSalePrice DECIMAL(18,4) NOT NULL DEFAULT 0, ReceiptPayPrice DECIMAL(18,4) NOT NULL DEFAULT 0,
  ReceiptDiscount DECIMAL(18,4) NOT NULL DEFAULT 0, ReceiptTotalAmount DECIMAL(18,4) NOT NULL DEFAULT 0,
  IsNoRoundingPriceForPayment INT NOT NULL DEFAULT 0, TransactionAdditionalType INT NOT NULL DEFAULT 0,
  HasFullTaxInvoice INT NOT NULL DEFAULT 0, FromDepositTransactionID INT NOT NULL DEFAULT 0,
  FromDepositComputerID INT NOT NULL DEFAULT 0, MemberDiscountID INT NOT NULL DEFAULT 0, StockInvID INT NOT NULL DEFAULT 0,
  IsFromOtherTransaction INT NOT NULL DEFAULT 0, IsSplitTransaction INT NOT NULL DEFAULT 0,
  VoidStaffID INT NOT NULL DEFAULT 0, UpdateDate DATETIME, VoidTime DATETIME, VoidReason VARCHAR(255),
  AlreadyExportToHQ INT NOT NULL DEFAULT 0,
  PRIMARY KEY (TransactionID, ComputerID)
);
-- Transactions still open at the front.
CREATE TABLE OrderTransactionFront LIKE OrderTransaction;

CREATE TABLE OrderTransactionDeliveryDetail (TransactionID INT NOT NULL, ComputerID INT NOT NULL, DeliveryCustomerID INT NOT NULL,
  PRIMARY KEY (TransactionID, ComputerID));
CREATE TABLE OrderFullTaxInvoiceLink (TransactionID INT NOT NULL, ComputerID INT NOT NULL, FullTaxStatus INT NOT NULL DEFAULT 1,
  FullTaxInvoiceID INT NOT NULL, FullTaxInvoiceComputerID INT NOT NULL);
CREATE TABLE OrderTransactionFullTaxInvoice (FullTaxInvoiceID INT NOT NULL, FullTaxInvoiceComputerID INT NOT NULL, RefDocType INT NOT NULL,
  PRIMARY KEY (FullTaxInvoiceID, FullTaxInvoiceComputerID));

CREATE TABLE OrderDetail (
  TransactionID INT NOT NULL, ComputerID INT NOT NULL, OrderDetailID INT NOT NULL,
  ProductID INT NOT NULL DEFAULT 0, OtherFoodName VARCHAR(100), Amount DECIMAL(18,4) NOT NULL DEFAULT 0,
  Price DECIMAL(18,4) NOT NULL DEFAULT 0, RetailPrice DECIMAL(18,4) NOT NULL DEFAULT 0,
  OrderStatusID INT NOT NULL DEFAULT 1, ProductSetType INT NOT NULL DEFAULT 0, VATType INT NOT NULL DEFAULT 1,
  SaleMode INT NOT NULL DEFAULT 1, VoidStaffID INT NOT NULL DEFAULT 0,
  PRIMARY KEY (TransactionID, ComputerID, OrderDetailID)
);
CREATE TABLE OrderDiscountDetail (TransactionID INT NOT NULL, ComputerID INT NOT NULL, OrderDetailID INT NOT NULL,
  SalePrice DECIMAL(18,4) NOT NULL DEFAULT 0, TotalPrice DECIMAL(18,4) NOT NULL DEFAULT 0, TotalRetailPrice DECIMAL(18,4) NOT NULL DEFAULT 0,
  PRIMARY KEY (TransactionID, ComputerID, OrderDetailID));
CREATE TABLE OrderProductLinkDetail (TransactionID INT NOT NULL, ComputerID INT NOT NULL, OrderLinkID INT NOT NULL, OrderDetailID INT NOT NULL);
CREATE TABLE OrderProcessDetailFront (TransactionID INT NOT NULL, ComputerID INT NOT NULL, OrderDetailID INT NOT NULL,
  ProcessStatus INT NOT NULL DEFAULT 0, FinishStaffID INT NOT NULL DEFAULT 0, FinishDateTime DATETIME);
-- Other income of a bill (OrderOtherIncomeFront: of an open bill; DepositOtherIncome: of a deposit).
CREATE TABLE OrderOtherIncome (TransactionID INT NOT NULL, ComputerID INT NOT NULL, OtherIncomeID INT NOT NULL,
  DisplayName VARCHAR(100), Income DECIMAL(18,4) NOT NULL DEFAULT 0, IncomeVAT DECIMAL(18,4) NOT NULL DEFAULT 0,
  IncomeStatus INT NOT NULL DEFAULT 1, IsDefaultIncome INT NOT NULL DEFAULT 0, IncomeAmount DECIMAL(18,4) NOT NULL DEFAULT 0,
  PRIMARY KEY (TransactionID, ComputerID, OtherIncomeID));
CREATE TABLE OrderOtherIncomeFront LIKE OrderOtherIncome;
CREATE TABLE DepositOtherIncome LIKE OrderOtherIncome;

CREATE TABLE Products (ProductID INT NOT NULL PRIMARY KEY, ProductCode VARCHAR(50) NOT NULL,
  ProductName VARCHAR(100) NOT NULL, ProductName2 VARCHAR(100), ProductName3 VARCHAR(100));
CREATE TABLE SaleMode (SaleModeID INT NOT NULL PRIMARY KEY, PositionPrefix INT NOT NULL DEFAULT 0, PrefixTextPrinting VARCHAR(20));
CREATE TABLE DocumentType (DocumentTypeID INT NOT NULL, LangID INT NOT NULL DEFAULT 1, ShopID INT NOT NULL DEFAULT 0,
  ComputerID INT NOT NULL DEFAULT 0, DocumentTypeHeader VARCHAR(20),
  PRIMARY KEY (DocumentTypeID, LangID, ShopID, ComputerID));
CREATE TABLE TableNo (TableID INT NOT NULL PRIMARY KEY, TableName VARCHAR(50));
CREATE TABLE Members (MemberID INT NOT NULL PRIMARY KEY, MemberCode VARCHAR(50), MemberFirstName VARCHAR(100), MemberLastName VARCHAR(100));

-- Staff, their permissions (e.g. Void_Order_Transaction) and the reasons they can give.
-- StaffPassword holds SHA2(password, 256).
CREATE TABLE Staffs (StaffID INT NOT NULL PRIMARY KEY, StaffCode VARCHAR(50) NOT NULL, StaffFirstName VARCHAR(100) NOT NULL DEFAULT '',
  StaffLastName VARCHAR(100) NOT NULL DEFAULT '', StaffPassword CHAR(64) NOT NULL DEFAULT '');
CREATE TABLE StaffPermission (StaffID INT NOT NULL, PermissionName VARCHAR(100) NOT NULL, PRIMARY KEY (StaffID, PermissionName));
CREATE TABLE Reasons (ReasonID INT NOT NULL PRIMARY KEY, ReasonGroupID INT NOT NULL, ReasonText VARCHAR(255) NOT NULL);
-- ReasonType: 5 reprint, 22 void.
CREATE TABLE OrderReasonDetail (TransactionID INT NOT NULL, ComputerID INT NOT NULL, StaffID INT NOT NULL, ReasonID INT NOT NULL,
  ReasonType INT NOT NULL, InsertDate DATETIME NOT NULL);
-- PrintType: 4 first print, 5 reprint, 36 reprint of a voided bill, 37 of a closed credit money.
CREATE TABLE PrintReceiptHistory (TransactionID INT NOT NULL, ComputerID INT NOT NULL, StaffID INT NOT NULL, PrintComputerID INT NOT NULL,
  PrintDateTime DATETIME NOT NULL, PrintType INT NOT NULL, Reason VARCHAR(255));
CREATE TABLE ErrorLog (ErrorID INT NOT NULL AUTO_INCREMENT PRIMARY KEY, ErrorDateTime DATETIME NOT NULL, ErrorMessage TEXT);
CREATE TABLE Currency (CurrencyID INT NOT NULL PRIMARY KEY, CurrencyName VARCHAR(50), DecimalDigit INT NOT NULL DEFAULT 2);

CREATE TABLE PayDetail (
  PayDetailID INT NOT NULL, TransactionID INT NOT NULL, ComputerID INT NOT NULL, PayTypeID INT NOT NULL,
  Amount DECIMAL(18,4) NOT NULL DEFAULT 0, CreditCardType INT NOT NULL DEFAULT 0, Paid INT NOT NULL DEFAULT 1,
  ChequeNumber VARCHAR(50), CreditCardNo VARCHAR(50), PaidByName VARCHAR(100),
  SmartCardID INT NOT NULL DEFAULT 0, SmartCardType INT NOT NULL DEFAULT 0, IsFromEDC INT NOT NULL DEFAULT 0,
  FromCurrencyID INT NOT NULL DEFAULT 0, FromCurrencyPrice DECIMAL(18,4) NOT NULL DEFAULT 0,
  PRIMARY KEY (TransactionID, ComputerID, PayDetailID)
);
CREATE TABLE PayDetailFront LIKE PayDetail;
CREATE TABLE PayType (TypeID INT NOT NULL PRIMARY KEY, DisplayName VARCHAR(100), PayTypeFunction INT NOT NULL DEFAULT 0,
  IsVoidFromEDC INT NOT NULL DEFAULT 0, IsDisplayNameByOriginalPayType INT NOT NULL DEFAULT 0, IsOtherReceipt INT NOT NULL DEFAULT 0,
  IsPrintOtherReceipt INT NOT NULL DEFAULT 0, OtherReceiptHasCashInProductID INT NOT NULL DEFAULT 0, IsDisplayCashChange INT NOT NULL DEFAULT 0);
CREATE TABLE CreditCardType (CCTypeID INT NOT NULL PRIMARY KEY, CreditCardType VARCHAR(50));
CREATE TABLE PaymentTypeMaterialDocument (PayTypeID INT NOT NULL, SaleDocumentTypeID INT NOT NULL);

-- Credit money: a later payment (CMTransactionID) of the amount a bill left unpaid.
CREATE TABLE PayByCreditMoney (
  CMTransactionID INT NOT NULL, CMComputerID INT NOT NULL, TransactionID INT NOT NULL, ComputerID INT NOT NULL,
  PayID INT NOT NULL DEFAULT 1, PayAmount DECIMAL(18,4) NOT NULL DEFAULT 0, PreviousCreditMoney DECIMAL(18,4) NOT NULL DEFAULT 0,
  CreditMoneyStatusID INT NOT NULL DEFAULT 2, ReceiptYear INT NOT NULL DEFAULT 0, ReceiptMonth INT NOT NULL DEFAULT 0,
  ReceiptID INT NOT NULL DEFAULT 0, DocType INT NOT NULL DEFAULT 33, PaidStaffID INT NOT NULL DEFAULT 0,
  InsertDate DATETIME, PayDate DATE, SessionID INT NOT NULL DEFAULT 0, CloseComputerID INT NOT NULL DEFAULT 0,
  MemberID INT NOT NULL DEFAULT 0, MemberOrStaff INT NOT NULL DEFAULT 0,
  VoidStaffID INT NOT NULL DEFAULT 0, UpdateDate DATETIME, VoidTime DATETIME, VoidReason VARCHAR(255),
  PRIMARY KEY (CMTransactionID, CMComputerID)
);
CREATE TABLE PayByVoucher (TransactionID INT NOT NULL, ComputerID INT NOT NULL, VoucherID INT NOT NULL, VoucherTypeID INT NOT NULL,
  VoucherComputerID INT NOT NULL);
CREATE TABLE Vouchers (VoucherID INT NOT NULL, VoucherTypeID INT NOT NULL, ComputerID INT NOT NULL, Used INT NOT NULL DEFAULT 0,
  UpdateDate DATETIME, PRIMARY KEY (VoucherID, VoucherTypeID, ComputerID));
CREATE TABLE SessionAdjustAmountInAccount (SessionID INT NOT NULL, SessionComputerID INT NOT NULL, TransactionID INT NOT NULL,
  ComputerID INT NOT NULL, AdjustAmount DECIMAL(18,4) NOT NULL, FromSessionID INT NOT NULL, FromSessionComputerID INT NOT NULL,
  AdjustFromType INT NOT NULL, AdjustDateTime DATETIME);

CREATE TABLE PackageHistory (PackageHistoryID INT NOT NULL PRIMARY KEY, PackageID INT NOT NULL, ProductLevelID INT NOT NULL,
  TransactionID INT NOT NULL DEFAULT 0, ComputerID INT NOT NULL DEFAULT 0, OrderDetailID INT NOT NULL DEFAULT 0, PackageStatus INT NOT NULL DEFAULT 0);
CREATE TABLE PackageHistoryTemp (TransactionID INT NOT NULL DEFAULT 0, ComputerID INT NOT NULL DEFAULT 0, OrderDetailID INT NOT NULL DEFAULT 0,
  PackageStatus INT NOT NULL DEFAULT 0);
CREATE TABLE PackageDetail (PackageID INT NOT NULL, ProductLevelID INT NOT NULL, TransactionID INT NOT NULL DEFAULT 0,
  ComputerID INT NOT NULL DEFAULT 0, UpdateDate DATETIME);
CREATE TABLE PackageDetailTemp (PackageID INT NOT NULL, ProductLevelID INT NOT NULL, UpdateDate DATETIME);

-- DepositStatus: 1 open, 2 waiting for pickup, 3 used, 4 voided.
CREATE TABLE DepositTransaction (TransactionID INT NOT NULL, ComputerID INT NOT NULL, DepositStatus INT NOT NULL DEFAULT 1,
  SalePrice DECIMAL(18,4) NOT NULL DEFAULT 0, DepositPrice DECIMAL(18,4) NOT NULL DEFAULT 0,
  ServiceCharge DECIMAL(18,4) NOT NULL DEFAULT 0, ServiceChargeVAT DECIMAL(18,4) NOT NULL DEFAULT 0,
  ServiceChargePercent DECIMAL(18,4) NOT NULL DEFAULT 0, TransactionExcludeVAT DECIMAL(18,4) NOT NULL DEFAULT 0,
  UpdateDate DATETIME, UpdateStaffID INT NOT NULL DEFAULT 0, AlreadyExportToHQ INT NOT NULL DEFAULT 0,
  DepositToTransactionID INT NOT NULL DEFAULT 0, DepositToComputerID INT NOT NULL DEFAULT 0,
  PRIMARY KEY (TransactionID, ComputerID));
CREATE TABLE DepositOrderDetail (TransactionID INT NOT NULL, ComputerID INT NOT NULL, DepositOrderID INT NOT NULL,
  ProductID INT NOT NULL DEFAULT 0, OtherProductName VARCHAR(100), Amount DECIMAL(18,4) NOT NULL DEFAULT 0,
  Price DECIMAL(18,4) NOT NULL DEFAULT 0, TotalRetailPrice DECIMAL(18,4) NOT NULL DEFAULT 0, SalePrice DECIMAL(18,4) NOT NULL DEFAULT 0,
  TotalPrice DECIMAL(18,4) NOT NULL DEFAULT 0, OrderStatusID INT NOT NULL DEFAULT 1, ProductSetType INT NOT NULL DEFAULT 0,
  VATType INT NOT NULL DEFAULT 1, PRIMARY KEY (TransactionID, ComputerID, DepositOrderID));
CREATE TABLE DepositOrderProductLinkDetail (TransactionID INT NOT NULL, ComputerID INT NOT NULL, OrderLinkID INT NOT NULL, OrderDetailID INT NOT NULL);

-- Bills cloned from a voided bill.
CREATE TABLE HistoryOfCreateTransactionFromVoidTransaction (FromVoidTransactionID INT NOT NULL, FromVoidComputerID INT NOT NULL,
  TransactionID INT NOT NULL, ComputerID INT NOT NULL, TransactionStatusID INT NOT NULL);

CREATE TABLE KDSTransactionDetailFront (TransactionID INT NOT NULL, ComputerID INT NOT NULL, CancelStaffID INT NOT NULL DEFAULT 0,
  CancelDateTime DATETIME, KDSStatus INT NOT NULL DEFAULT 0);
CREATE TABLE VSmart_OrderMaster (POS_TransactionID INT NOT NULL, POS_ComputerID INT NOT NULL, TransactionStatusID INT NOT NULL DEFAULT 0);
CREATE TABLE VSmart_RedeemMaster (POS_TransactionID INT NOT NULL, POS_ComputerID INT NOT NULL, TransactionStatusID INT NOT NULL DEFAULT 0);
CREATE TABLE PickTransactionDetail (TransactionID INT NOT NULL, ComputerID INT NOT NULL, AlreadySyncData INT NOT NULL DEFAULT 0);
CREATE TABLE GP_OrderDetail (TransactionID INT NOT NULL, ComputerID INT NOT NULL, OrderStatusID INT NOT NULL DEFAULT 0);
CREATE TABLE EDC_PaymentInfo (TransactionID INT NOT NULL, ComputerID INT NOT NULL, PayDetailID INT NOT NULL, VoidSessionID INT NOT NULL DEFAULT 0,
  VoidSessionComputerID INT NOT NULL DEFAULT 0, UpdateDateTime DATETIME);
CREATE TABLE PMSCMC_ConfigSetting (SendVoidTransactionToCMC INT NOT NULL DEFAULT 0);
CREATE TABLE PMS_OutletSetting (ProductLevelID INT NOT NULL PRIMARY KEY, SendVoidTransactionToPMS INT NOT NULL DEFAULT 0);
CREATE TABLE PMS_TransactionInfo (TransactionID INT NOT NULL, ComputerID INT NOT NULL, OutletID VARCHAR(50), MealCode VARCHAR(50));
CREATE TABLE MemberPromotionPackage (PackageID VARCHAR(50) NOT NULL PRIMARY KEY, AlreadyUseAll INT NOT NULL DEFAULT 0, UpdateDate DATETIME,
  UpdateShopID INT NOT NULL DEFAULT 0, AlreadyExportToHQ INT NOT NULL DEFAULT 0);
CREATE TABLE MemberPromotionPackageComponent (PackageID VARCHAR(50) NOT NULL, VoucherTypeID INT NOT NULL, NoOfUseVoucher INT NOT NULL DEFAULT 0);
CREATE TABLE MemberPromotionPackageDetail (TransactionID INT NOT NULL, ComputerID INT NOT NULL, PackageID VARCHAR(50) NOT NULL,
  VoucherTypeID INT NOT NULL, PackageStatus INT NOT NULL DEFAULT 0, UpdateDate DATETIME, AlreadyExportToHQ INT NOT NULL DEFAULT 0);

-- Settings the front program loads into clsUtilData. ComputerID 0 holds the default computer's.
CREATE TABLE ShopProperty (ShopID INT NOT NULL, PropertyName VARCHAR(100) NOT NULL, PropertyValue INT NOT NULL, PRIMARY KEY (ShopID, PropertyName));
CREATE TABLE ComputerProperty (ComputerID INT NOT NULL, PropertyName VARCHAR(100) NOT NULL, PropertyValue INT NOT NULL, PRIMARY KEY (ComputerID, PropertyName));
CREATE TABLE ProgramProperty (PropertyName VARCHAR(100) NOT NULL PRIMARY KEY, PropertyValue INT NOT NULL);
