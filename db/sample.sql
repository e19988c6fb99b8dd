-- Setup and a few bills of today for trying the example: mysql posfront < db/sample.sql
-- Staff S01 (password 1234) may void; receipts are AB<month><year>/<number>.

INSERT INTO DocumentType (DocumentTypeID, LangID, ShopID, ComputerID, DocumentTypeHeader) VALUES (8, 1, 0, 0, 'AB'), (33, 1, 0, 0, 'CM');
INSERT INTO SaleMode VALUES (1, 0, NULL), (2, 0, '(T)'), (4, 0, NULL);
INSERT INTO PayType (TypeID, DisplayName) VALUES (1, 'Cash'), (2, 'Credit card'), (5, 'Credit');
INSERT INTO CreditCardType VALUES (1, 'VISA');
INSERT INTO Products (ProductID, ProductCode, ProductName) VALUES (101, 'P101', 'Coffee'), (102, 'P102', 'Cake');
INSERT INTO Members VALUES (1, 'M001', 'Anong', 'Sukjai');
INSERT INTO Staffs VALUES (1, 'S01', 'Somchai', 'Jaidee', SHA2('1234', 256));
INSERT INTO StaffPermission VALUES (1, 'Void_Order_Transaction');
INSERT INTO Reasons VALUES (1, 1, 'Wrong order'), (2, 1, 'Customer left');
INSERT INTO ProgramProperty VALUES ('FrontSystemType', 1);
INSERT INTO ComputerProperty VALUES (1, 'PrintVoidBillOption', 0);

-- 1: a paid cash bill delivered to customer 1; 2: a voided bill; 3: a bill paid partly on credit,
-- settled later by credit-money receipt CM/1; 4: an open deposit.
INSERT INTO OrderTransaction (TransactionID, ComputerID, TransactionStatusID, DocType, ReceiptYear, ReceiptMonth, ReceiptID, ShopID, SaleDate,
  SaleMode, OpenTime, PaidTime, QueueName, ReceiptSalePrice, ReceiptPayPrice) VALUES
  (1, 1, 2, 8, YEAR(CURDATE()), MONTH(CURDATE()), 1, 1, CURDATE(), 1, NOW(), NOW(), 'Q1', 150, 150),
  (2, 1, 5, 8, YEAR(CURDATE()), MONTH(CURDATE()), 2, 1, CURDATE(), 1, NOW(), NOW(), 'Q2', 50, 50),
  (3, 1, 2, 8, YEAR(CURDATE()), MONTH(CURDATE()), 3, 1, CURDATE(), 1, NOW(), NOW(), 'Q3', 100, 100),
  (4, 1, 2, 8, YEAR(CURDATE()), MONTH(CURDATE()), 4, 1, CURDATE(), 4, NOW(), NOW(), 'Q4', 300, 300);
INSERT INTO OrderDetail (TransactionID, ComputerID, OrderDetailID, ProductID, Amount, Price, RetailPrice) VALUES
  (1, 1, 1, 101, 2, 50, 50), (1, 1, 2, 102, 1, 50, 50), (2, 1, 1, 101, 1, 50, 50), (3, 1, 1, 102, 2, 50, 50);
INSERT INTO OrderDiscountDetail VALUES (1, 1, 1, 100, 100, 100), (1, 1, 2, 50, 50, 50), (2, 1, 1, 50, 50, 50), (3, 1, 1, 100, 100, 100);
INSERT INTO PayDetail (PayDetailID, TransactionID, ComputerID, PayTypeID, Amount, ChequeNumber, CreditCardType, CreditCardNo) VALUES
  (1, 1, 1, 1, 100, '50', 0, NULL), (2, 1, 1, 2, 50, NULL, 1, '4111'), (1, 3, 1, 5, 100, NULL, 0, NULL);
INSERT INTO OrderTransactionDeliveryDetail VALUES (1, 1, 1);
INSERT INTO PayByCreditMoney (CMTransactionID, CMComputerID, TransactionID, ComputerID, PayAmount, PreviousCreditMoney, ReceiptYear, ReceiptMonth,
  ReceiptID, PaidStaffID, InsertDate, PayDate, MemberID) VALUES (100, 1, 3, 1, 100, 100, YEAR(CURDATE()), MONTH(CURDATE()), 1, 1, NOW(), CURDATE(), 1);
INSERT INTO DepositTransaction (TransactionID, ComputerID, DepositStatus, SalePrice, DepositPrice) VALUES (4, 1, 1, 1000, 300);
INSERT INTO DepositOrderDetail (TransactionID, ComputerID, DepositOrderID, ProductID, Amount, Price, TotalRetailPrice, SalePrice, TotalPrice) VALUES
  (4, 1, 1, 102, 10, 100, 1000, 1000, 1000);
INSERT INTO PayDetail (PayDetailID, TransactionID, ComputerID, PayTypeID, Amount) VALUES (1, 4, 1, 1, 300);
