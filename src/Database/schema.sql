-- Schema for the POSMainManageTransaction SQL in src/*.vb (MariaDB 10.11): every table and column it reads or writes.

CREATE TABLE IF NOT EXISTS `CashInOutDetail` (
  `CashInOutID` INT NOT NULL AUTO_INCREMENT,
  `CashType` INT NULL DEFAULT 0,
  `ShopID` INT NULL DEFAULT 0,
  `ComputerID` INT NULL DEFAULT 0,
  `SessionID` INT NULL DEFAULT 0,
  `SaleDate` DATE NULL,
  `CashAmount` DECIMAL(18,4) NULL DEFAULT 0,
  `Note` VARCHAR(255) NULL,
  `StaffID` INT NULL DEFAULT 0,
  `InsertDateTime` DATETIME NULL,
  `ProductID` INT NULL DEFAULT 0,
  `TransactionID` INT NULL DEFAULT 0,
  `TransactionComputerID` INT NULL DEFAULT 0,
  PRIMARY KEY (`CashInOutID`)
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4;

CREATE TABLE IF NOT EXISTS `ChangeTransactionLinkFront` (
  `TransactionID` INT NOT NULL DEFAULT 0,
  `ComputerID` INT NOT NULL DEFAULT 0,
  `FromTransactionID` INT NOT NULL DEFAULT 0,
  `FromComputerID` INT NOT NULL DEFAULT 0,
  `ChangeReason` TEXT NULL,
  `ShopID` INT NULL DEFAULT 0,
  `SaleDate` DATE NULL,
  `ChangeDateTime` DATETIME NULL,
  PRIMARY KEY (`TransactionID`, `ComputerID`)
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4;

CREATE TABLE IF NOT EXISTS `ComputerAccess` (
  `ProductLevelID` INT NULL DEFAULT 0,
  `StockToInvID` INT NULL DEFAULT 0
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4;

CREATE TABLE IF NOT EXISTS `ComputerName` (
  `ComputerID` INT NOT NULL DEFAULT 0,
  `ComputerName` VARCHAR(100) NULL,
  `POSFunction` INT NULL DEFAULT 0,
  `CashierComputerIDForiOrder` INT NULL DEFAULT 0,
  `PrintToKitchen` INT NULL DEFAULT 0,
  `PrintMoveOrderOption` INT NULL DEFAULT 0,
  `PrintBillDetail` INT NULL DEFAULT 0,
  `RePrintBillOption` INT NULL DEFAULT 0,
  `PrintReceiptHasCopy` INT NULL DEFAULT 0,
  `CloseYesterdaySession` INT NULL DEFAULT 0,
  `RePrintOrderOption` INT NULL DEFAULT 0,
  PRIMARY KEY (`ComputerID`)
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4;

CREATE TABLE IF NOT EXISTS `CustomerAddress` (
  `CustomerAddressID` INT NOT NULL DEFAULT 0,
  `CustomerID` INT NULL DEFAULT 0,
  `ContactName` VARCHAR(100) NULL,
  `AddressName` VARCHAR(100) NULL,
  `BuildingNo` VARCHAR(100) NULL,
  `Floor` VARCHAR(100) NULL,
  `RoomNumber` VARCHAR(100) NULL,
  `AddressArea` VARCHAR(100) NULL,
  `AddressNumber` VARCHAR(100) NULL,
  `Soi` VARCHAR(100) NULL,
  `Moo` VARCHAR(100) NULL,
  `Address1` VARCHAR(100) NULL,
  `Address2` VARCHAR(100) NULL,
  `District` VARCHAR(100) NULL,
  `City` VARCHAR(100) NULL,
  `ProvinceID` INT NULL DEFAULT 0,
  `CountryID` INT NULL DEFAULT 0,
  `ZipCode` VARCHAR(100) NULL,
  `GeneralDirection` TEXT NULL,
  `AreaLV1ID` INT NULL DEFAULT 0,
  `AreaLV2ID` INT NULL DEFAULT 0,
  `AreaLV3ID` INT NULL DEFAULT 0,
  `PhoneNumber` VARCHAR(100) NULL,
  PRIMARY KEY (`CustomerAddressID`)
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4;

CREATE TABLE IF NOT EXISTS `Delivery_DispatcherTaskLinkFront` (
  `TaskID` VARCHAR(50) NOT NULL DEFAULT '',
  `TransactionID` INT NOT NULL DEFAULT 0,
  `ComputerID` INT NOT NULL DEFAULT 0,
  `DeliveryDate` DATE NULL,
  `DispatchID` INT NULL DEFAULT 0,
  `InsertDateTime` DATETIME NULL,
  `ShopID` INT NULL DEFAULT 0,
  PRIMARY KEY (`TaskID`, `TransactionID`, `ComputerID`)
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4;

CREATE TABLE IF NOT EXISTS `Delivery_TransferInTransactionFront` (
  `TransactionID` INT NOT NULL DEFAULT 0,
  `ComputerID` INT NOT NULL DEFAULT 0,
  `ShopID` INT NULL DEFAULT 0,
  `FromShopID` INT NULL DEFAULT 0,
  `TransferOutName` VARCHAR(100) NULL,
  `TransferOutTelephone` VARCHAR(100) NULL,
  `TransferOutMobile` VARCHAR(100) NULL,
  `TransferOutNote` TEXT NULL,
  PRIMARY KEY (`TransactionID`, `ComputerID`)
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4;

CREATE TABLE IF NOT EXISTS `Delivery_TransferOutTransactionFront` (
  `TransactionID` INT NOT NULL DEFAULT 0,
  `ComputerID` INT NOT NULL DEFAULT 0,
  `SendTime` DATETIME NULL,
  `SendToStatus` INT NULL DEFAULT 0,
  `ShopID` INT NULL DEFAULT 0,
  `ToShopID` INT NULL DEFAULT 0,
  `TransferOutMobile` VARCHAR(100) NULL,
  `TransferOutName` VARCHAR(100) NULL,
  `TransferOutNote` TEXT NULL,
  `TransferOutTelephone` VARCHAR(100) NULL,
  PRIMARY KEY (`TransactionID`, `ComputerID`)
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4;

CREATE TABLE IF NOT EXISTS `Delivery_TransferOutTransaction` LIKE `Delivery_TransferOutTransactionFront`;

-- Per-terminal table, name built at run time as "DeliveryTransactionNumberTemp" & posComID: created here for computer IDs 1 and 2 (layout as in the code's own CREATE).
CREATE TABLE IF NOT EXISTS `DeliveryTransactionNumberTemp1` (
  `TransactionID` INT NOT NULL,
  `ComputerID` INT NOT NULL,
  `TransactionName` VARCHAR(100) NULL,
  `QueueName` VARCHAR(20) NULL,
  `MemberID` INT NOT NULL,
  `SaleDate` DATE NULL,
  `TotalAmount` DECIMAL(18,4),
  `SalePrice` DECIMAL(18,4),
  `ReceiptTotalAmount` DECIMAL(18,4),
  `ReceiptPayPrice` DECIMAL(18,4),
  `ServiceCharge` DECIMAL(18,4),
  `ServiceChargeVAT` DECIMAL(18,4),
  `OtherIncome` DECIMAL(18,4),
  `OtherIncomeVAT` DECIMAL(18,4),
  `TransactionExcludeVAT` DECIMAL(18,4),
  `TransactionStatusID` INT NOT NULL
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4;

CREATE TABLE IF NOT EXISTS `DeliveryTransactionNumberTemp2` (
  `TransactionID` INT NOT NULL,
  `ComputerID` INT NOT NULL,
  `TransactionName` VARCHAR(100) NULL,
  `QueueName` VARCHAR(20) NULL,
  `MemberID` INT NOT NULL,
  `SaleDate` DATE NULL,
  `TotalAmount` DECIMAL(18,4),
  `SalePrice` DECIMAL(18,4),
  `ReceiptTotalAmount` DECIMAL(18,4),
  `ReceiptPayPrice` DECIMAL(18,4),
  `ServiceCharge` DECIMAL(18,4),
  `ServiceChargeVAT` DECIMAL(18,4),
  `OtherIncome` DECIMAL(18,4),
  `OtherIncomeVAT` DECIMAL(18,4),
  `TransactionExcludeVAT` DECIMAL(18,4),
  `TransactionStatusID` INT NOT NULL
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4;

-- Per-terminal table, name built at run time as "DeliveryTransactionTemp" & posComID: created here for computer IDs 1 and 2 (layout as in the code's own CREATE).
CREATE TABLE IF NOT EXISTS `DeliveryTransactionTemp1` (
  `TransactionID` INT NOT NULL,
  `ComputerID` INT NOT NULL,
  `TransactionName` VARCHAR(100) NULL,
  `QueueName` VARCHAR(20) NULL,
  `MemberID` INT NOT NULL,
  `SaleDate` DATE NULL,
  `TotalAmount` DECIMAL(18,4),
  `SalePrice` DECIMAL(18,4),
  `ReceiptTotalAmount` DECIMAL(18,4),
  `ReceiptPayPrice` DECIMAL(18,4),
  `ServiceCharge` DECIMAL(18,4),
  `ServiceChargeVAT` DECIMAL(18,4),
  `OtherIncome` DECIMAL(18,4),
  `OtherIncomeVAT` DECIMAL(18,4),
  `TransactionExcludeVAT` DECIMAL(18,4),
  `TransactionStatusID` INT NOT NULL
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4;

CREATE TABLE IF NOT EXISTS `DeliveryTransactionTemp2` (
  `TransactionID` INT NOT NULL,
  `ComputerID` INT NOT NULL,
  `TransactionName` VARCHAR(100) NULL,
  `QueueName` VARCHAR(20) NULL,
  `MemberID` INT NOT NULL,
  `SaleDate` DATE NULL,
  `TotalAmount` DECIMAL(18,4),
  `SalePrice` DECIMAL(18,4),
  `ReceiptTotalAmount` DECIMAL(18,4),
  `ReceiptPayPrice` DECIMAL(18,4),
  `ServiceCharge` DECIMAL(18,4),
  `ServiceChargeVAT` DECIMAL(18,4),
  `OtherIncome` DECIMAL(18,4),
  `OtherIncomeVAT` DECIMAL(18,4),
  `TransactionExcludeVAT` DECIMAL(18,4),
  `TransactionStatusID` INT NOT NULL
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4;

CREATE TABLE IF NOT EXISTS `DepositOrderCommentDetailLink` (
  `TransactionID` INT NULL DEFAULT 0,
  `ComputerID` INT NULL DEFAULT 0,
  `Amount` DECIMAL(18,4) NULL DEFAULT 0,
  `CommentForOrderID` INT NULL DEFAULT 0,
  `OrderDetailID` INT NULL DEFAULT 0,
  `ProductCode` VARCHAR(100) NULL,
  `ProductID` INT NULL DEFAULT 0,
  `ProductSetType` INT NULL DEFAULT 0,
  `ShopID` INT NULL DEFAULT 0
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4;

CREATE TABLE IF NOT EXISTS `DepositOrderDetail` (
  `DepositOrderID` INT NOT NULL DEFAULT 0,
  `TransactionID` INT NOT NULL DEFAULT 0,
  `ComputerID` INT NOT NULL DEFAULT 0,
  `Amount` DECIMAL(18,4) NULL DEFAULT 0,
  `HasServiceCharge` TINYINT NULL DEFAULT 0,
  `OtherProductName` VARCHAR(100) NULL,
  `Price` DECIMAL(18,4) NULL DEFAULT 0,
  `ProductID` INT NULL DEFAULT 0,
  `ProductSetType` INT NULL DEFAULT 0,
  `PromotionNPriceID` INT NULL DEFAULT 0,
  `PromotionPriceID` INT NULL DEFAULT 0,
  `SalePrice` DECIMAL(18,4) NULL DEFAULT 0,
  `TotalPrice` DECIMAL(18,4) NULL DEFAULT 0,
  `TotalRetailPrice` DECIMAL(18,4) NULL DEFAULT 0,
  `VATType` INT NULL DEFAULT 0,
  `VoidStaffID` INT NULL DEFAULT 0,
  PRIMARY KEY (`DepositOrderID`, `TransactionID`, `ComputerID`)
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4;

CREATE TABLE IF NOT EXISTS `DepositOrderProductLinkDetail` (
  `TransactionID` INT NULL DEFAULT 0,
  `ComputerID` INT NULL DEFAULT 0,
  `AmountInFlexiblePerUnit` DECIMAL(18,4) NULL DEFAULT 0,
  `CommissionPrice` DECIMAL(18,4) NULL DEFAULT 0,
  `CommissionPriceVAT` DECIMAL(18,4) NULL DEFAULT 0,
  `OrderDetailID` INT NULL DEFAULT 0,
  `OrderLinkID` INT NULL DEFAULT 0,
  `PGroupID` INT NULL DEFAULT 0,
  `ProductID` INT NULL DEFAULT 0,
  `SetGroupNo` INT NULL DEFAULT 0
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4;

CREATE TABLE IF NOT EXISTS `DepositOrderPromotionDiscountDetail` (
  `TransactionID` INT NULL DEFAULT 0,
  `ComputerID` INT NULL DEFAULT 0,
  `DiscountNo` INT NULL DEFAULT 0,
  `DiscountPrice` DECIMAL(18,4) NULL DEFAULT 0,
  `TypeID` INT NULL DEFAULT 0
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4;

CREATE TABLE IF NOT EXISTS `DepositPayByvoucher` (
  `TransactionID` INT NULL DEFAULT 0,
  `ComputerID` INT NULL DEFAULT 0,
  `AuthorizeReason` TEXT NULL,
  `AuthorizeStaffID` INT NULL DEFAULT 0,
  `CouponVoucherNo` VARCHAR(50) NULL,
  `IsSale` TINYINT NULL DEFAULT 0,
  `OriginalAmount` DECIMAL(18,4) NULL DEFAULT 0,
  `PriceGroupID` INT NULL DEFAULT 0,
  `ReferenceNo` VARCHAR(50) NULL,
  `TypeID` INT NULL DEFAULT 0,
  `UsedAmount` DECIMAL(18,4) NULL DEFAULT 0,
  `VoucherID` INT NULL DEFAULT 0,
  `VoucherTypeID` INT NULL DEFAULT 0
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4;

CREATE TABLE IF NOT EXISTS `DepositSkipTransaction` (
  `ComputerID` INT NOT NULL DEFAULT 0,
  `SkipNumber` INT NULL DEFAULT 0,
  PRIMARY KEY (`ComputerID`)
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4;

-- DepositTransaction: no ReceiptYear/ReceiptMonth/ReceiptID/CloseComputerID/DocType/SaleMode: only the docType-61 barcode lookup reads them, and they would make SearchListOfDepositByDate's ORDER BY ReceiptYear ambiguous with ddt.*.
CREATE TABLE IF NOT EXISTS `DepositTransaction` (
  `TransactionID` INT NOT NULL DEFAULT 0,
  `ComputerID` INT NOT NULL DEFAULT 0,
  `CanDiscountWhenPickup` TINYINT NULL DEFAULT 0,
  `DepositDate` DATE NULL,
  `DepositPrice` DECIMAL(18,4) NULL DEFAULT 0,
  `DepositStatus` INT NULL DEFAULT 0,
  `DepositToComputerID` INT NULL DEFAULT 0,
  `DepositToTransactionID` INT NULL DEFAULT 0,
  `InsertDate` DATETIME NULL,
  `InsertStaffID` INT NULL DEFAULT 0,
  `MemberID` INT NULL DEFAULT 0,
  `OtherIncome` DECIMAL(18,4) NULL DEFAULT 0,
  `OtherIncomeVAT` DECIMAL(18,4) NULL DEFAULT 0,
  `PickupDate` DATE NULL,
  `PickupTime` DATETIME NULL,
  `ReferenceNo` VARCHAR(50) NULL,
  `SalePrice` DECIMAL(18,4) NULL DEFAULT 0,
  `ServiceCharge` DECIMAL(18,4) NULL DEFAULT 0,
  `ServiceChargePercent` DECIMAL(18,4) NULL DEFAULT 0,
  `ServiceChargeVAT` DECIMAL(18,4) NULL DEFAULT 0,
  `ShopID` INT NULL DEFAULT 0,
  `TransactionExcludeVAT` DECIMAL(18,4) NULL DEFAULT 0,
  `TransactionName` VARCHAR(100) NULL,
  `TransactionNote` TEXT NULL,
  `UpdateDate` DATETIME NULL,
  `UpdateStaffID` INT NULL DEFAULT 0,
  `VATPercent` DECIMAL(18,4) NULL DEFAULT 0,
  PRIMARY KEY (`TransactionID`, `ComputerID`)
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4;

-- DiscountFromRedeemPoint: a discount on a bill paid with a member's redeemed points.
CREATE TABLE IF NOT EXISTS `DiscountFromRedeemPoint` (
  `RedeemID` INT NOT NULL AUTO_INCREMENT,
  `TransactionID` INT NOT NULL DEFAULT 0,
  `ComputerID` INT NOT NULL DEFAULT 0,
  `MemberID` INT NOT NULL DEFAULT 0,
  `RedeemPoint` DECIMAL(18,4) NOT NULL DEFAULT 0,
  `DiscountAmount` DECIMAL(18,4) NOT NULL DEFAULT 0,
  PRIMARY KEY (`RedeemID`)
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4;

CREATE TABLE IF NOT EXISTS `Document` (
  `DocumentID` INT NOT NULL DEFAULT 0,
  `ShopID` INT NOT NULL DEFAULT 0,
  `DocumentDate` DATE NULL,
  `DocumentStatus` INT NULL DEFAULT 0,
  `DocumentTypeID` INT NULL DEFAULT 0,
  `ProductLevelID` INT NULL DEFAULT 0,
  PRIMARY KEY (`DocumentID`, `ShopID`)
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4;

CREATE TABLE IF NOT EXISTS `DocumentType` (
  `DocumentTypeID` INT NOT NULL DEFAULT 0,
  `LangID` INT NOT NULL DEFAULT 0,
  `ShopID` INT NOT NULL DEFAULT 0,
  `ComputerID` INT NOT NULL DEFAULT 0,
  `DocumentTypeHeader` VARCHAR(20) NULL,
  PRIMARY KEY (`DocumentTypeID`, `LangID`, `ShopID`, `ComputerID`)
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4;

-- ErrorDetail: the error log that POSUtilSQL.InsertErrorDetail writes.
CREATE TABLE IF NOT EXISTS `ErrorDetail` (
  `ErrorID` INT NOT NULL AUTO_INCREMENT,
  `ErrorDateTime` DATETIME NULL,
  `ComputerID` INT NULL DEFAULT 0,
  `ErrorText` TEXT NULL,
  PRIMARY KEY (`ErrorID`)
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4;

CREATE TABLE IF NOT EXISTS `EPrintReceiptTransactionDetail` (
  `TransactionID` INT NULL DEFAULT 0,
  `ComputerID` INT NULL DEFAULT 0,
  `ReceiptNumber` VARCHAR(50) NULL
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4;

CREATE TABLE IF NOT EXISTS `EVoucher_PurchaseVoucherDetailFront` (
  `TransactionID` INT NULL DEFAULT 0,
  `ComputerID` INT NULL DEFAULT 0,
  `OrderDetailID` INT NULL DEFAULT 0
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4;

CREATE TABLE IF NOT EXISTS `EVoucher_UseInfoFront` (
  `TransactionID` INT NULL DEFAULT 0,
  `ComputerID` INT NULL DEFAULT 0
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4;

-- EVoucher_UseInfo: the real table the day's EVoucher_UseInfoFront rows move to at end of day.
CREATE TABLE IF NOT EXISTS `EVoucher_UseInfo` LIKE `EVoucher_UseInfoFront`;

CREATE TABLE IF NOT EXISTS `FeatureOnComputerHistory` (
  `ShopID` INT NULL DEFAULT 0,
  `TableID` INT NULL DEFAULT 0,
  `StaffID` INT NULL DEFAULT 0,
  `ComputerID` INT NULL DEFAULT 0,
  `ActionDateTime` DATETIME NULL,
  `FrontFunctionID` INT NULL DEFAULT 0,
  `ReasonText` TEXT NULL
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4;

-- GARLARIA counter service: the POS product an invoice is sold as (the first row is used), each paid invoice
-- (the bill it was paid in) and its lines.
CREATE TABLE IF NOT EXISTS `GARLARIA_CounterService_MappingProduct` (
  `ProductID` INT NOT NULL DEFAULT 0,
  PRIMARY KEY (`ProductID`)
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4;

CREATE TABLE IF NOT EXISTS `GARLARIA_CounterService_InvoiceDetail` (
  `InvoiceID` INT NOT NULL DEFAULT 0,
  `InvoiceProductLevelID` INT NOT NULL DEFAULT 0,
  `TransactionID` INT NULL DEFAULT 0,
  `ComputerID` INT NULL DEFAULT 0,
  `SessionID` INT NULL DEFAULT 0,
  `SessionComputerID` INT NULL DEFAULT 0,
  `SaleDate` DATE NULL,
  `InvoiceNo` VARCHAR(50) NULL,
  `CustomerName` VARCHAR(200) NULL,
  `BusinessPlace` VARCHAR(200) NULL,
  `TaxID` VARCHAR(50) NULL,
  `ContactEMail` VARCHAR(100) NULL,
  `ContactTelephone` VARCHAR(50) NULL,
  `InvoiceDate` DATE NULL,
  `NetPrice` DECIMAL(18,4) NULL DEFAULT 0,
  `PaidStaffID` INT NULL DEFAULT 0,
  `InvoicePayDate` DATETIME NULL,
  PRIMARY KEY (`InvoiceID`, `InvoiceProductLevelID`)
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4;

CREATE TABLE IF NOT EXISTS `GARLARIA_CounterService_InvoiceOrderDetail` (
  `InvoiceID` INT NOT NULL DEFAULT 0,
  `InvoiceProductLevelID` INT NOT NULL DEFAULT 0,
  `OrderID` INT NOT NULL DEFAULT 0,
  `ServiceType` VARCHAR(100) NULL,
  `PaymentDetail` VARCHAR(255) NULL,
  `Amount` DECIMAL(18,4) NULL DEFAULT 0,
  `PricePerUnit` DECIMAL(18,4) NULL DEFAULT 0,
  `SubTotal` DECIMAL(18,4) NULL DEFAULT 0,
  `Discount` DECIMAL(18,4) NULL DEFAULT 0,
  `TotalPrice` DECIMAL(18,4) NULL DEFAULT 0,
  `IsPrintInReceipt` TINYINT NULL DEFAULT 0,
  PRIMARY KEY (`InvoiceID`, `InvoiceProductLevelID`, `OrderID`)
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4;

-- GARLARIA member privileges: each privilege used, as an order of the bill it was sold in.
CREATE TABLE IF NOT EXISTS `GARLARIA_MemberPrivilegeUseDetail` (
  `TransactionID` INT NOT NULL DEFAULT 0,
  `ComputerID` INT NOT NULL DEFAULT 0,
  `OrderID` INT NOT NULL DEFAULT 0,
  `PrivilegeID` VARCHAR(50) NOT NULL DEFAULT '',
  `SessionID` INT NULL DEFAULT 0,
  `SessionComputerID` INT NULL DEFAULT 0,
  `MemberID` INT NULL DEFAULT 0,
  `MemberCode` VARCHAR(50) NULL,
  `PrivilegeRequestID` VARCHAR(50) NULL,
  `PrivilegeName` VARCHAR(200) NULL,
  `SaleDate` DATE NULL,
  `ShopID` INT NULL DEFAULT 0,
  `ReferenceNo` VARCHAR(50) NULL,
  `UseAmount` INT NULL DEFAULT 0,
  `RemainAmount` INT NULL DEFAULT 0,
  `ExpireDate` DATE NULL,
  `StaffID` INT NULL DEFAULT 0,
  `InsertDateTime` DATETIME NULL,
  PRIMARY KEY (`TransactionID`, `ComputerID`, `OrderID`, `PrivilegeID`)
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4;

-- The member-privilege service's own rows (its replacement in stubs/POSCAsianFeature.vb): its members and the
-- privileges each member holds, with the amount left.
CREATE TABLE IF NOT EXISTS `GARLARIA_Member` (
  `MemberID` INT NOT NULL DEFAULT 0,
  `MemberCode` VARCHAR(50) NULL,
  `MemberName` VARCHAR(200) NULL,
  `Telephone` VARCHAR(50) NULL,
  `ExpireDate` DATE NULL,
  PRIMARY KEY (`MemberID`)
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4;

CREATE TABLE IF NOT EXISTS `GARLARIA_MemberPrivilege` (
  `PrivilegeRequestID` VARCHAR(50) NOT NULL DEFAULT '',
  `MemberID` INT NULL DEFAULT 0,
  `PrivilegeID` VARCHAR(50) NULL,
  `PrivilegeName` VARCHAR(200) NULL,
  `ExpireDate` DATE NULL,
  `PrivilegeCurrentAmount` INT NULL DEFAULT 0,
  PRIMARY KEY (`PrivilegeRequestID`)
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4;

CREATE TABLE IF NOT EXISTS `HistoryOfChangeDetailSubmitOrder` (
  `TransactionID` INT NULL DEFAULT 0,
  `ComputerID` INT NULL DEFAULT 0,
  `ChangeDateTime` DATETIME NULL
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4;

-- HistoryOfMoveOrderDetail: only locked in src; rows come from POSDBSQLFront InsertMoveOrderHistory, columns follow its arguments.
CREATE TABLE IF NOT EXISTS `HistoryOfCreateTransactionFromVoid` (
  `TransactionID` INT NULL DEFAULT 0,
  `ComputerID` INT NULL DEFAULT 0,
  `FromTransactionID` INT NULL DEFAULT 0,
  `FromComputerID` INT NULL DEFAULT 0,
  `CreateStaffID` INT NULL DEFAULT 0,
  `CreateComputerID` INT NULL DEFAULT 0,
  `CreateDateTime` DATETIME NULL,
  `FrontFunctionID` INT NULL DEFAULT 0,
  `TransactionStatusID` INT NULL DEFAULT 0,
  `Note` TEXT NULL
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4;

CREATE TABLE IF NOT EXISTS `HistoryOfMoveOrderDetail` (
  `FromTransactionID` INT NULL DEFAULT 0,
  `FromComputerID` INT NULL DEFAULT 0,
  `FromOrderDetailID` INT NULL DEFAULT 0,
  `FromTableID` INT NULL DEFAULT 0,
  `ProductID` INT NULL DEFAULT 0,
  `OtherFoodName` VARCHAR(100) NULL,
  `FromAmount` DECIMAL(18,4) NULL DEFAULT 0,
  `Price` DECIMAL(18,4) NULL DEFAULT 0,
  `ToTransactionID` INT NULL DEFAULT 0,
  `ToComputerID` INT NULL DEFAULT 0,
  `ToOrderDetailID` INT NULL DEFAULT 0,
  `ToTableID` INT NULL DEFAULT 0,
  `ToAmountBeforeMove` DECIMAL(18,4) NULL DEFAULT 0,
  `MoveAmount` DECIMAL(18,4) NULL DEFAULT 0,
  `MoveStaffID` INT NULL DEFAULT 0,
  `MoveComputerID` INT NULL DEFAULT 0,
  `SubmitOrderDateTime` DATETIME NULL,
  `MoveDateTime` DATETIME NULL,
  `FrontFunctionID` INT NULL DEFAULT 0,
  `MoveReason` TEXT NULL
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4;

-- HistoryOfMoveTable: rows from POSDBSQLFront InsertMoveTableHistory (moves, combines and splits of tables).
CREATE TABLE IF NOT EXISTS `HistoryOfMoveTable` (
  `FromTransactionID` INT NULL DEFAULT 0,
  `FromComputerID` INT NULL DEFAULT 0,
  `FromTableID` INT NULL DEFAULT 0,
  `ToTransactionID` INT NULL DEFAULT 0,
  `ToComputerID` INT NULL DEFAULT 0,
  `ToTableID` INT NULL DEFAULT 0,
  `TotalPrice` DECIMAL(18,4) NULL DEFAULT 0,
  `MoveStaffID` INT NULL DEFAULT 0,
  `MoveComputerID` INT NULL DEFAULT 0,
  `OpenTime` DATETIME NULL,
  `MoveDateTime` DATETIME NULL,
  `FrontFunctionID` INT NULL DEFAULT 0,
  `MoveReason` TEXT NULL
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4;

CREATE TABLE IF NOT EXISTS `HistoryOfPrintBillDetail` (
  `TransactionID` INT NULL DEFAULT 0,
  `ComputerID` INT NULL DEFAULT 0,
  `FrontFunctionID` INT NULL DEFAULT 0,
  `PrintStaffID` INT NULL DEFAULT 0,
  `PrintComputerID` INT NULL DEFAULT 0,
  `PrintDateTime` DATETIME NULL,
  `PrintReason` TEXT NULL
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4;

CREATE TABLE IF NOT EXISTS `HistoryTableNoForOrder` (
  `TransactionID` INT NULL DEFAULT 0,
  `ComputerID` INT NULL DEFAULT 0,
  `HistoryTrack` INT NULL DEFAULT 0,
  `TableNo` INT NULL DEFAULT 0
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4;

-- InventoryView: read with Select * (InventoryID, InventoryName); a plain table here.
CREATE TABLE IF NOT EXISTS `InventoryView` (
  `InventoryID` INT NOT NULL DEFAULT 0,
  `InventoryName` VARCHAR(100) NULL,
  PRIMARY KEY (`InventoryID`)
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4;

-- KDS_OrderProcessDetailFront: the kitchen display's rows of each order (POSOrderProcessSQL KDS_* members).
CREATE TABLE IF NOT EXISTS `KDS_OrderProcessDetailFront` (
  `TransactionID` INT NOT NULL DEFAULT 0,
  `ComputerID` INT NOT NULL DEFAULT 0,
  `OrderDetailID` INT NOT NULL DEFAULT 0,
  `TableID` INT NULL DEFAULT 0
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4;

-- KDS_OrderProcessHeaderFront: the kitchen display's header of each bill; its reference number and paid flag are set when it is paid.
CREATE TABLE IF NOT EXISTS `KDS_OrderProcessHeaderFront` (
  `TransactionID` INT NOT NULL DEFAULT 0,
  `ComputerID` INT NOT NULL DEFAULT 0,
  `TransactionReferenceNo` VARCHAR(50) NULL,
  `IsPaid` TINYINT NOT NULL DEFAULT 0,
  PRIMARY KEY (`TransactionID`, `ComputerID`)
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4;

-- KDS_OrderProcessDetail, KDS_OrderProcessHeader: the real tables the day's KDS_OrderProcessDetailFront and
-- KDS_OrderProcessHeaderFront rows move to at end of day.
CREATE TABLE IF NOT EXISTS `KDS_OrderProcessDetail` LIKE `KDS_OrderProcessDetailFront`;
CREATE TABLE IF NOT EXISTS `KDS_OrderProcessHeader` LIKE `KDS_OrderProcessHeaderFront`;

CREATE TABLE IF NOT EXISTS `KDS_PrintJobOrderDetail` (
  `KDSDate` DATE NULL
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4;

CREATE TABLE IF NOT EXISTS `KDS_PrintJobOrderDetailFront` (
  `KDSDate` DATE NULL
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4;

-- KDS_RedirectPrinterHistory: the kitchen display's jobs redirected to a printer (open while ClearDateTime is NULL).
CREATE TABLE IF NOT EXISTS `KDS_RedirectPrinterHistory` (
  `RedirectID` INT NOT NULL AUTO_INCREMENT,
  `ShopID` INT NULL DEFAULT 0,
  `ToPrinterID` INT NULL DEFAULT 0,
  `RedirectStaffID` INT NULL DEFAULT 0,
  `RedirectDateTime` DATETIME NULL,
  `ClearStaffID` INT NULL DEFAULT 0,
  `ClearDateTime` DATETIME NULL,
  PRIMARY KEY (`RedirectID`)
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4;

CREATE TABLE IF NOT EXISTS `KDSTransactionDetail` (
  `TransactionID` INT NOT NULL DEFAULT 0,
  `ComputerID` INT NOT NULL DEFAULT 0,
  `CancelDateTime` DATETIME NULL,
  `CancelStaffID` INT NULL DEFAULT 0,
  `FinishDateTime` DATETIME NULL,
  `FinishStaffID` INT NULL DEFAULT 0,
  `KDSStatus` INT NULL DEFAULT 0,
  `PickupDateTime` DATETIME NULL,
  `PickupStaffID` INT NULL DEFAULT 0,
  `SaleDate` DATE NULL,
  `ShopID` INT NULL DEFAULT 0,
  `StartDateTime` DATETIME NULL,
  `StartStaffID` INT NULL DEFAULT 0,
  PRIMARY KEY (`TransactionID`, `ComputerID`)
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4;

CREATE TABLE IF NOT EXISTS `KDSTransactionDetailFront` (
  `TransactionID` INT NOT NULL DEFAULT 0,
  `ComputerID` INT NOT NULL DEFAULT 0,
  `CancelDateTime` DATETIME NULL,
  `CancelStaffID` INT NULL DEFAULT 0,
  `FinishDateTime` DATETIME NULL,
  `FinishStaffID` INT NULL DEFAULT 0,
  `KDSStatus` INT NULL DEFAULT 0,
  `PickupDateTime` DATETIME NULL,
  `PickupStaffID` INT NULL DEFAULT 0,
  `SaleDate` DATE NULL,
  `ShopID` INT NULL DEFAULT 0,
  `StartDateTime` DATETIME NULL,
  `StartStaffID` INT NULL DEFAULT 0,
  `TransactionName` VARCHAR(100) NULL,
  PRIMARY KEY (`TransactionID`, `ComputerID`)
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4;

CREATE TABLE IF NOT EXISTS `Log_SyncTranFront` (
  `LogID` VARCHAR(50) NOT NULL DEFAULT '',
  `TransactionID` INT NULL DEFAULT 0,
  `ComputerID` INT NULL DEFAULT 0,
  `InsertDate` DATETIME NULL,
  `LogNote` TEXT NULL,
  `LogSyncType` INT NULL DEFAULT 0,
  `SyncStatus` INT NULL DEFAULT 0,
  `TranKey` VARCHAR(50) NULL,
  PRIMARY KEY (`LogID`)
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4;

CREATE TABLE IF NOT EXISTS `Materials` (
  `MaterialID` INT NOT NULL DEFAULT 0,
  `MaterialCode` VARCHAR(50) NULL,
  `MaterialName` VARCHAR(200) NULL,
  `UnitName` VARCHAR(50) NULL,
  `MinimumStock` DECIMAL(18,4) NOT NULL DEFAULT 0,
  `MinimumSaleStock` DECIMAL(18,4) NOT NULL DEFAULT 0,
  `Deleted` TINYINT NOT NULL DEFAULT 0,
  PRIMARY KEY (`MaterialID`)
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4;

-- MaxMemberCode: the last member code given for a member group at a shop.
CREATE TABLE IF NOT EXISTS `MaxMemberCode` (
  `MemberGroupID` INT NOT NULL DEFAULT 0,
  `ShopID` INT NOT NULL DEFAULT 0,
  `MaxMemberCode` VARCHAR(100) NULL,
  `SaleDate` DATE NULL,
  PRIMARY KEY (`MemberGroupID`, `ShopID`)
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4;

CREATE TABLE IF NOT EXISTS `MaxRecordOrderTransactionID` (
  `MaxRecordID` INT NULL DEFAULT 0
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4;

-- MaxTransactionNo: only locked (LOCK TABLE) in src; columns are a minimal placeholder.
CREATE TABLE IF NOT EXISTS `MaxTransactionNo` (
  `ComputerID` INT NOT NULL DEFAULT 0,
  `MaxTransactionID` INT NULL DEFAULT 0,
  PRIMARY KEY (`ComputerID`)
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4;

-- MemberActionLog: what the front end did to a member (CRM action log).
CREATE TABLE IF NOT EXISTS `MemberActionLog` (
  `ActionID` INT NOT NULL AUTO_INCREMENT,
  `ActionType` INT NULL DEFAULT 0,
  `MemberID` INT NULL DEFAULT 0,
  `ActionNote` TEXT NULL,
  `ActionDateTime` DATETIME NULL,
  `ShopID` INT NULL DEFAULT 0,
  `StaffID` INT NULL DEFAULT 0,
  PRIMARY KEY (`ActionID`)
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4;

-- MemberActivateRenewSetting: expiry and reward points when a member is activated (1), added (2), renewed (3); group -99 is the default.
CREATE TABLE IF NOT EXISTS `MemberActivateRenewSetting` (
  `SettingFor` INT NOT NULL DEFAULT 0,
  `MemberGroupID` INT NOT NULL DEFAULT 0,
  `MemberExpireDateType` INT NULL DEFAULT 0,
  `NumberOfExpireDate` INT NULL DEFAULT 0,
  `IsAtEndOfMonthYear` INT NULL DEFAULT 0,
  `RewardPoint` DECIMAL(18,4) NULL DEFAULT 0,
  PRIMARY KEY (`SettingFor`, `MemberGroupID`)
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4;

-- MemberCodeSetting: how member codes are made (one row).
CREATE TABLE IF NOT EXISTS `MemberCodeSetting` (
  `Prefix` VARCHAR(20) NULL,
  `CodeLength` INT NULL DEFAULT 0
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4;

-- MemberFrontAddData: the fields of the front end's add-member form.
CREATE TABLE IF NOT EXISTS `MemberFrontAddData` (
  `FieldOrder` INT NOT NULL DEFAULT 0,
  `FieldName` VARCHAR(100) NULL,
  `IsRequire` INT NULL DEFAULT 0,
  PRIMARY KEY (`FieldOrder`)
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4;

-- MemberGroup: member groups.
CREATE TABLE IF NOT EXISTS `MemberGroup` (
  `MemberGroupID` INT NOT NULL DEFAULT 0,
  `MemberGroupName` VARCHAR(100) NULL,
  PRIMARY KEY (`MemberGroupID`)
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4;

-- MemberGroupPromotion: the price group of a member group's promotion from FromDate to ToDate.
CREATE TABLE IF NOT EXISTS `MemberGroupPromotion` (
  `MemberGroupID` INT NOT NULL DEFAULT 0,
  `PriceGroupID` INT NOT NULL DEFAULT 0,
  `FromDate` DATE NOT NULL,
  `ToDate` DATE NOT NULL,
  PRIMARY KEY (`MemberGroupID`, `FromDate`)
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4;

-- MemberPrepaid: a member's prepaid balance.
CREATE TABLE IF NOT EXISTS `MemberPrepaid` (
  `MemberID` INT NOT NULL DEFAULT 0,
  `Balance` DECIMAL(18,4) NOT NULL DEFAULT 0,
  PRIMARY KEY (`MemberID`)
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4;

-- MemberRewardPoint: a member's reward points, one row per earn (positive) or redeem (negative).
CREATE TABLE IF NOT EXISTS `MemberRewardPoint` (
  `RewardPointID` INT NOT NULL AUTO_INCREMENT,
  `MemberID` INT NOT NULL DEFAULT 0,
  `RewardPoint` DECIMAL(18,4) NOT NULL DEFAULT 0,
  `ShopID` INT NULL DEFAULT 0,
  `ComputerID` INT NULL DEFAULT 0,
  `StaffID` INT NULL DEFAULT 0,
  `UpdateDate` DATETIME NULL,
  PRIMARY KEY (`RewardPointID`)
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4;

CREATE TABLE IF NOT EXISTS `Members` (
  `MemberID` INT NOT NULL DEFAULT 0,
  `MemberCode` VARCHAR(100) NULL,
  `MemberFirstName` VARCHAR(100) NULL,
  `MemberLastName` VARCHAR(100) NULL,
  `MemberGroupID` INT NULL DEFAULT 0,
  `MemberTelephone` VARCHAR(50) NULL,
  `MemberExpiration` DATE NULL,
  `Activated` TINYINT NOT NULL DEFAULT 1,
  PRIMARY KEY (`MemberID`)
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4;

-- MemberSyncData: member rows waiting to be sent to the CRM server (AlreadySyncData 0).
CREATE TABLE IF NOT EXISTS `MemberSyncData` (
  `SyncID` INT NOT NULL AUTO_INCREMENT,
  `ShopID` INT NULL DEFAULT 0,
  `SaleDate` DATETIME NULL,
  `MemberID` INT NULL DEFAULT 0,
  `SyncDataType` INT NULL DEFAULT 0,
  `Note` TEXT NULL,
  `InsertDateTime` DATETIME NULL,
  `AlreadySyncData` TINYINT NULL DEFAULT 0,
  PRIMARY KEY (`SyncID`)
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4;

-- MainProperty: the head-office property row the front state reads (FrontUtil.clsUtilData.POSMainProperty).
CREATE TABLE IF NOT EXISTS `MainProperty` (
  `AutoCloseTransactionAfterPaid` INT NULL DEFAULT 0,
  `FrontSystemType` INT NULL DEFAULT 0
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4;

-- Per-terminal table, name built at run time as "MoveOrderCommentLink" & posComID: created here for computer IDs 1 and 2 (layout as in the code's own CREATE).
CREATE TABLE IF NOT EXISTS `MoveOrderCommentLink1` (
  `TransactionID` INT NOT NULL,
  `ComputerID` INT NOT NULL,
  `OrderDetailID` INT NOT NULL,
  `CommentForOrderID` INT NOT NULL,
  `NewTransactionID` INT NOT NULL,
  `NewComputerID` INT NOT NULL,
  `NewOrderDetailID` INT NOT NULL,
  `NewCommentForOrderID` INT NOT NULL
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4;

CREATE TABLE IF NOT EXISTS `MoveOrderCommentLink2` (
  `TransactionID` INT NOT NULL,
  `ComputerID` INT NOT NULL,
  `OrderDetailID` INT NOT NULL,
  `CommentForOrderID` INT NOT NULL,
  `NewTransactionID` INT NOT NULL,
  `NewComputerID` INT NOT NULL,
  `NewOrderDetailID` INT NOT NULL,
  `NewCommentForOrderID` INT NOT NULL
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4;

-- Per-terminal table, name built at run time as "MoveOrderLink" & posComID: created here for computer IDs 1 and 2 (layout as in the code's own CREATE).
CREATE TABLE IF NOT EXISTS `MoveOrderLink1` (
  `TransactionID` INT NOT NULL,
  `ComputerID` INT NOT NULL,
  `OrderDetailID` INT NOT NULL,
  `OrderLinkID` INT NOT NULL,
  `NewTransactionID` INT NOT NULL,
  `NewComputerID` INT NOT NULL,
  `NewOrderDetailID` INT NOT NULL,
  `NewOrderLinkID` INT NOT NULL
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4;

CREATE TABLE IF NOT EXISTS `MoveOrderLink2` (
  `TransactionID` INT NOT NULL,
  `ComputerID` INT NOT NULL,
  `OrderDetailID` INT NOT NULL,
  `OrderLinkID` INT NOT NULL,
  `NewTransactionID` INT NOT NULL,
  `NewComputerID` INT NOT NULL,
  `NewOrderDetailID` INT NOT NULL,
  `NewOrderLinkID` INT NOT NULL
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4;

-- Per-terminal table, name built at run time as "MoveReturnProductLink" & posComID: created here for computer IDs 1 and 2 (layout as in the code's own CREATE).
CREATE TABLE IF NOT EXISTS `MoveReturnProductLink1` (
  `TransactionID` INT NOT NULL,
  `ComputerID` INT NOT NULL,
  `OrderDetailID` INT NOT NULL,
  `ReturnFromOrderDetailID` INT NOT NULL,
  `NewTransactionID` INT NOT NULL,
  `NewComputerID` INT NOT NULL,
  `NewOrderDetailID` INT NOT NULL,
  `NewReturnFromOrderDetailID` INT NOT NULL
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4;

CREATE TABLE IF NOT EXISTS `MoveReturnProductLink2` (
  `TransactionID` INT NOT NULL,
  `ComputerID` INT NOT NULL,
  `OrderDetailID` INT NOT NULL,
  `ReturnFromOrderDetailID` INT NOT NULL,
  `NewTransactionID` INT NOT NULL,
  `NewComputerID` INT NOT NULL,
  `NewOrderDetailID` INT NOT NULL,
  `NewReturnFromOrderDetailID` INT NOT NULL
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4;

-- Per-terminal table, name built at run time as "MoveTransactionOrderCommentLink" & posComID: created here for computer IDs 1 and 2 (layout as in the code's own CREATE).
CREATE TABLE IF NOT EXISTS `MoveTransactionOrderCommentLink1` (
  `TransactionID` INT NOT NULL,
  `ComputerID` INT NOT NULL,
  `OrderDetailID` INT NOT NULL,
  `CommentForOrderID` INT NOT NULL,
  `NewTransactionID` INT NOT NULL,
  `NewComputerID` INT NOT NULL,
  `NewOrderDetailID` INT NOT NULL,
  `NewCommentForOrderID` INT NOT NULL
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4;

CREATE TABLE IF NOT EXISTS `MoveTransactionOrderCommentLink2` (
  `TransactionID` INT NOT NULL,
  `ComputerID` INT NOT NULL,
  `OrderDetailID` INT NOT NULL,
  `CommentForOrderID` INT NOT NULL,
  `NewTransactionID` INT NOT NULL,
  `NewComputerID` INT NOT NULL,
  `NewOrderDetailID` INT NOT NULL,
  `NewCommentForOrderID` INT NOT NULL
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4;

-- Per-terminal table, name built at run time as "MoveTransactionOrderLink" & posComID: created here for computer IDs 1 and 2 (layout as in the code's own CREATE).
CREATE TABLE IF NOT EXISTS `MoveTransactionOrderLink1` (
  `TransactionID` INT NOT NULL,
  `ComputerID` INT NOT NULL,
  `OrderDetailID` INT NOT NULL,
  `OrderLinkID` INT NOT NULL,
  `NewTransactionID` INT NOT NULL,
  `NewComputerID` INT NOT NULL,
  `NewOrderDetailID` INT NOT NULL,
  `NewOrderLinkID` INT NOT NULL
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4;

CREATE TABLE IF NOT EXISTS `MoveTransactionOrderLink2` (
  `TransactionID` INT NOT NULL,
  `ComputerID` INT NOT NULL,
  `OrderDetailID` INT NOT NULL,
  `OrderLinkID` INT NOT NULL,
  `NewTransactionID` INT NOT NULL,
  `NewComputerID` INT NOT NULL,
  `NewOrderDetailID` INT NOT NULL,
  `NewOrderLinkID` INT NOT NULL
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4;

-- OfflineMemberForRewardPoint: the member code given to a bill for its reward points while the member is offline.
CREATE TABLE IF NOT EXISTS `OfflineMemberForRewardPoint` (
  `TransactionID` INT NOT NULL DEFAULT 0,
  `ComputerID` INT NOT NULL DEFAULT 0,
  `MemberCode` VARCHAR(100) NULL,
  `ShopID` INT NULL DEFAULT 0,
  `StaffID` INT NULL DEFAULT 0,
  `UpdateComputerID` INT NULL DEFAULT 0,
  `ReasonText` TEXT NULL,
  `UpdateDateTime` DATETIME NULL,
  PRIMARY KEY (`TransactionID`, `ComputerID`)
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4;

CREATE TABLE IF NOT EXISTS `OrderBookRecordFront` (
  `TransactionID` INT NULL DEFAULT 0,
  `ComputerID` INT NULL DEFAULT 0,
  `OrderBookNo` VARCHAR(50) NULL,
  `OrderDetailID` INT NULL DEFAULT 0,
  `OrderNumber` INT NULL DEFAULT 0
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4;

CREATE TABLE IF NOT EXISTS `OrderCommentLinkFront` (
  `OrderDetailID` INT NOT NULL DEFAULT 0,
  `TransactionID` INT NOT NULL DEFAULT 0,
  `ComputerID` INT NOT NULL DEFAULT 0,
  `CommentForOrderID` INT NOT NULL DEFAULT 0,
  `Amount` DECIMAL(18,4) NULL DEFAULT 0,
  `ProductCode` VARCHAR(100) NULL,
  `ProductID` INT NULL DEFAULT 0,
  `ProductSetType` INT NULL DEFAULT 0,
  `ShopID` INT NULL DEFAULT 0,
  PRIMARY KEY (`OrderDetailID`, `TransactionID`, `ComputerID`, `CommentForOrderID`)
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4;

-- OrderCommentLink: the real table the comment links of a closed transaction are transferred to.
CREATE TABLE IF NOT EXISTS `OrderCommentLink` LIKE `OrderCommentLinkFront`;

CREATE TABLE IF NOT EXISTS `OrderDetailFront` (
  `OrderDetailID` INT NOT NULL DEFAULT 0,
  `TransactionID` INT NOT NULL DEFAULT 0,
  `ComputerID` INT NOT NULL DEFAULT 0,
  `Amount` DECIMAL(18,4) NULL DEFAULT 0,
  `Comment` TEXT NULL,
  `DiscountAllow` TINYINT NULL DEFAULT 0,
  `DurationTime` INT NULL DEFAULT 0,
  `HasServiceCharge` TINYINT NULL DEFAULT 0,
  `LastComputerID` INT NULL DEFAULT 0,
  `LastTransactionID` INT NULL DEFAULT 0,
  `MinimumPrice` DECIMAL(18,4) NULL DEFAULT 0,
  `NoPrintBill` INT NULL DEFAULT 0,
  `OrderComputerID` INT NULL DEFAULT 0,
  `OrderGroupNo` INT NULL DEFAULT 0,
  `OrderStaffID` INT NULL DEFAULT 0,
  `OrderStatusID` INT NULL DEFAULT 0,
  `OrderTableID` INT NULL DEFAULT 0,
  `OtherFoodName` VARCHAR(100) NULL,
  `OtherProductGroupID` INT NULL DEFAULT 0,
  `Price` DECIMAL(18,4) NULL DEFAULT 0,
  `PrinterID` VARCHAR(100) NULL,
  `PrintGroup` INT NULL DEFAULT 0,
  `PrintStatus` INT NULL DEFAULT 0,
  `ProductID` INT NULL DEFAULT 0,
  `ProductSetType` INT NULL DEFAULT 0,
  `PromotionNPriceID` INT NULL DEFAULT 0,
  `PromotionPriceID` INT NULL DEFAULT 0,
  `RetailPrice` DECIMAL(18,4) NULL DEFAULT 0,
  `SaleMode` INT NULL DEFAULT 0,
  `SeatID` INT NULL DEFAULT 0,
  `SubmitOrderDateTime` DATETIME NULL,
  `SubRoomID` INT NULL DEFAULT 0,
  `VATType` INT NULL DEFAULT 0,
  `VoidStaffID` INT NULL DEFAULT 0,
  PRIMARY KEY (`OrderDetailID`, `TransactionID`, `ComputerID`)
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4;

-- OrderDetail: the real table the order rows of a closed transaction are transferred to; the columns of OrderDetailFront.
CREATE TABLE IF NOT EXISTS `OrderDetail` LIKE `OrderDetailFront`;

CREATE TABLE IF NOT EXISTS `OrderDetailOrderAPIFront` (
  `TransactionID` INT NULL DEFAULT 0,
  `ComputerID` INT NULL DEFAULT 0,
  `OrderDetailID` INT NULL DEFAULT 0
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4;

CREATE TABLE IF NOT EXISTS `OrderDetailPriceCalculateTemp` (
  `OrderID` INT NOT NULL DEFAULT 0,
  `TransactionID` INT NOT NULL DEFAULT 0,
  `ComputerID` INT NOT NULL DEFAULT 0,
  `CalculatePrice` DECIMAL(18,4) NULL DEFAULT 0,
  `CouponDiscount` DECIMAL(18,4) NULL DEFAULT 0,
  `EachProductOtherDiscount` DECIMAL(18,4) NULL DEFAULT 0,
  `FoodAmount` DECIMAL(18,4) NULL DEFAULT 0,
  `FoodRetailPrice` DECIMAL(18,4) NULL DEFAULT 0,
  `FoodTotalPrice` DECIMAL(18,4) NULL DEFAULT 0,
  `MemberDiscount` DECIMAL(18,4) NULL DEFAULT 0,
  `OtherPercentDiscount` DECIMAL(18,4) NULL DEFAULT 0,
  `PricePromotionDiscount` DECIMAL(18,4) NULL DEFAULT 0,
  `StaffDiscount` DECIMAL(18,4) NULL DEFAULT 0,
  `VoucherDiscount` DECIMAL(18,4) NULL DEFAULT 0,
  PRIMARY KEY (`OrderID`, `TransactionID`, `ComputerID`)
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4;

CREATE TABLE IF NOT EXISTS `OrderDetailPriceOtherDiscountTemp` (
  `TransactionID` INT NULL DEFAULT 0,
  `ComputerID` INT NULL DEFAULT 0
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4;

CREATE TABLE IF NOT EXISTS `OrderDiscountDetailFront` (
  `TransactionID` INT NULL DEFAULT 0,
  `ComputerID` INT NULL DEFAULT 0,
  `OrderDetailID` INT NULL DEFAULT 0
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4;

CREATE TABLE IF NOT EXISTS `OrderPrepaidTopupInfoFront` (
  `TransactionID` INT NULL DEFAULT 0,
  `ComputerID` INT NULL DEFAULT 0,
  `OrderDetailID` INT NULL DEFAULT 0
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4;

CREATE TABLE IF NOT EXISTS `OrderPrintNoRecordFront` (
  `TransactionID` INT NULL DEFAULT 0,
  `ComputerID` INT NULL DEFAULT 0,
  `OrderDetailID` INT NULL DEFAULT 0
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4;

-- OrderProcessDetailFront: the checker system's rows of each order (POSOrderProcessSQL SetTableIDToOrderProcessDetailFront).
CREATE TABLE IF NOT EXISTS `OrderProcessDetailFront` (
  `TransactionID` INT NOT NULL DEFAULT 0,
  `ComputerID` INT NOT NULL DEFAULT 0,
  `OrderDetailID` INT NOT NULL DEFAULT 0,
  `ShopID` INT NULL DEFAULT 0,
  `TableID` INT NULL DEFAULT 0,
  `FinishDateTime` DATETIME NULL,
  `ProcessStatus` INT NULL DEFAULT 0
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4;

-- OrderProcessDetail: the real table the day's OrderProcessDetailFront rows move to at end of day.
CREATE TABLE IF NOT EXISTS `OrderProcessDetail` LIKE `OrderProcessDetailFront`;

CREATE TABLE IF NOT EXISTS `OrderProductSetLinkDetailFront` (
  `OrderDetailID` INT NOT NULL DEFAULT 0,
  `TransactionID` INT NOT NULL DEFAULT 0,
  `ComputerID` INT NOT NULL DEFAULT 0,
  `OrderLinkID` INT NOT NULL DEFAULT 0,
  `AmountInFlexiblePerUnit` DECIMAL(18,4) NULL DEFAULT 0,
  `CommissionPrice` DECIMAL(18,4) NULL DEFAULT 0,
  `CommissionPriceVAT` DECIMAL(18,4) NULL DEFAULT 0,
  `PGroupID` INT NULL DEFAULT 0,
  `ProductID` INT NULL DEFAULT 0,
  `SetGroupNo` INT NULL DEFAULT 0,
  PRIMARY KEY (`OrderDetailID`, `TransactionID`, `ComputerID`, `OrderLinkID`)
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4;

-- OrderProductSetLinkDetail: the real table the set links of a closed transaction are transferred to.
CREATE TABLE IF NOT EXISTS `OrderProductSetLinkDetail` LIKE `OrderProductSetLinkDetailFront`;

CREATE TABLE IF NOT EXISTS `OrderPromotionDiscountDetailFront` (
  `TransactionID` INT NULL DEFAULT 0,
  `ComputerID` INT NULL DEFAULT 0,
  `OrderDetailID` INT NULL DEFAULT 0
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4;

CREATE TABLE IF NOT EXISTS `OrderReturnProductLinkTemp` (
  `OrderDetailID` INT NOT NULL DEFAULT 0,
  `TransactionID` INT NOT NULL DEFAULT 0,
  `ComputerID` INT NOT NULL DEFAULT 0,
  `ReturnFromOrderDetailID` INT NOT NULL DEFAULT 0,
  PRIMARY KEY (`OrderDetailID`, `TransactionID`, `ComputerID`, `ReturnFromOrderDetailID`)
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4;

CREATE TABLE IF NOT EXISTS `OrderStaffDetailFront` (
  `TransactionID` INT NULL DEFAULT 0,
  `ComputerID` INT NULL DEFAULT 0,
  `DurationTime` INT NULL DEFAULT 0,
  `OrderDetailID` INT NULL DEFAULT 0
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4;

-- OrderTransaction: same columns as OrderTransactionFront (read through the same Select * code).
CREATE TABLE IF NOT EXISTS `OrderTransaction` (
  `TransactionID` INT NOT NULL DEFAULT 0,
  `ComputerID` INT NOT NULL DEFAULT 0,
  `AlreadyExportToHQ` TINYINT NULL DEFAULT 0,
  `BeginTime` DATETIME NULL,
  `CalculateProductFromMainPrice` TINYINT NULL DEFAULT 0,
  `CallForCheckBill` INT NULL DEFAULT 0,
  `CloseComputerID` INT NULL DEFAULT 0,
  `CloseTime` DATETIME NULL,
  `CommStaffID` INT NULL DEFAULT 0,
  `CurrentAccessComputer` INT NULL DEFAULT 0,
  `Deleted` TINYINT NULL DEFAULT 0,
  `DocType` INT NULL DEFAULT 0,
  `EndTime` DATETIME NULL,
  `FromDepositComputerID` INT NULL DEFAULT 0,
  `FromDepositTransactionID` INT NULL DEFAULT 0,
  `HasOrder` TINYINT NULL DEFAULT 0,
  `IsFromOtherTransaction` TINYINT NULL DEFAULT 0,
  `IsSplitTransaction` TINYINT NULL DEFAULT 0,
  `MemberDiscountID` INT NULL DEFAULT 0,
  `MemberPriceGroupID` INT NULL DEFAULT 0,
  `NoCustomer` INT NULL DEFAULT 0,
  `NoCustomerWhenOpen` INT NULL DEFAULT 0,
  `NoPrintBillDetail` INT NULL DEFAULT 0,
  `OpenStaffID` INT NULL DEFAULT 0,
  `OpenTime` DATETIME NULL,
  `OtherAmountDiscount` DECIMAL(18,4) NULL DEFAULT 0,
  `OtherIncome` DECIMAL(18,4) NULL DEFAULT 0,
  `OtherIncomeVAT` DECIMAL(18,4) NULL DEFAULT 0,
  `OtherPercentDiscount` DECIMAL(18,4) NULL DEFAULT 0,
  `PaidTime` DATETIME NULL,
  `PrintBeginTime` INT NULL DEFAULT 0,
  `PrintWarningTime` DATETIME NULL,
  `QueueName` VARCHAR(20) NULL,
  `ReceiptID` INT NULL DEFAULT 0,
  `ReceiptMonth` INT NULL DEFAULT 0,
  `ReceiptPayPrice` DECIMAL(18,4) NULL DEFAULT 0,
  `ReceiptTotalAmount` DECIMAL(18,4) NULL DEFAULT 0,
  `ReceiptYear` INT NULL DEFAULT 0,
  `ReferenceNo` VARCHAR(50) NULL,
  `ReserveStaffID` INT NULL DEFAULT 0,
  `ReserveTime` DATETIME NULL,
  `SaleDate` DATE NULL,
  `SaleMode` INT NULL DEFAULT 0,
  `ServiceCharge` DECIMAL(18,4) NULL DEFAULT 0,
  `ServiceChargeVAT` DECIMAL(18,4) NULL DEFAULT 0,
  `ShopID` INT NULL DEFAULT 0,
  `StaffDiscountID` INT NULL DEFAULT 0,
  `StaffPriceGroupID` INT NULL DEFAULT 0,
  `TableID` INT NULL DEFAULT 0,
  `TransactionAdditionalType` INT NULL DEFAULT 0,
  `TransactionExcludeVAT` DECIMAL(18,4) NULL DEFAULT 0,
  `TransactionName` VARCHAR(100) NULL,
  `TransactionNote` TEXT NULL,
  `TransactionStatusID` INT NULL DEFAULT 0,
  `UpdateDate` DATETIME NULL,
  `VoidReason` TEXT NULL,
  `VoidStaffID` INT NULL DEFAULT 0,
  `VoidTime` DATETIME NULL,
  `PaidStaffID` INT NULL DEFAULT 0,
  `BillDetailReferenceNo` INT NULL DEFAULT 0,
  `PrintBillDetailDateTime` DATETIME NULL,
  `SessionID` INT NULL DEFAULT 0,
  PRIMARY KEY (`TransactionID`, `ComputerID`)
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4;

CREATE TABLE IF NOT EXISTS `OrderTransactionCreditCardDetailTemp` (
  `TransactionID` INT NULL DEFAULT 0,
  `ComputerID` INT NULL DEFAULT 0
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4;

-- OrderTransactionDeliveryDetail: same columns as OrderTransactionDeliveryDetailFront (UNION of od.*).
CREATE TABLE IF NOT EXISTS `OrderTransactionDeliveryDetail` (
  `TransactionID` INT NOT NULL DEFAULT 0,
  `ComputerID` INT NOT NULL DEFAULT 0,
  `CompleteTime` DATETIME NULL,
  `DeliveryProvince` INT NULL DEFAULT 0,
  `DispatchID` INT NULL DEFAULT 0,
  `DispatchTime` DATETIME NULL,
  `MemberID` INT NULL DEFAULT 0,
  `OrderDateTime` DATETIME NULL,
  `SourceID` INT NULL DEFAULT 0,
  `ToCustomerTime` DATETIME NULL,
  `TotalTaskForDispatcher` INT NULL DEFAULT 0,
  `DeliveryCustomerID` INT NULL DEFAULT 0,
  `DeliveryAddressName` VARCHAR(100) NULL,
  `DeliveryAddressArea` VARCHAR(100) NULL,
  `DeliveryDistrict` VARCHAR(100) NULL,
  `DeliveryStatus` INT NULL DEFAULT 0,
  `QuoteTime` INT NULL DEFAULT 0,
  `DeliveryAddress1` VARCHAR(100) NULL,
  `DeliveryAddress2` VARCHAR(100) NULL,
  `DeliveryCity` VARCHAR(100) NULL,
  `DeliveryMobile` VARCHAR(100) NULL,
  `DeliveryNote` TEXT NULL,
  `DeliveryTelephone` VARCHAR(100) NULL,
  `DeliveryZipCode` VARCHAR(100) NULL,
  `DeliveryBuildingNo` VARCHAR(100) NULL,
  `DeliveryFloor` VARCHAR(100) NULL,
  `DeliveryRoomNumber` VARCHAR(100) NULL,
  `DeliveryAddressNumber` VARCHAR(100) NULL,
  `DeliverySoi` VARCHAR(100) NULL,
  `DeliveryMoo` VARCHAR(100) NULL,
  `DeliveryCountry` INT NULL DEFAULT 0,
  `DeliveryGeneralDirection` TEXT NULL,
  `DeliveryAreaLV1ID` INT NULL DEFAULT 0,
  `DeliveryAreaLV2ID` INT NULL DEFAULT 0,
  `DeliveryAreaLV3ID` INT NULL DEFAULT 0,
  `DeliveryDateTime` DATETIME NULL,
  PRIMARY KEY (`TransactionID`, `ComputerID`)
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4;

CREATE TABLE IF NOT EXISTS `OrderTransactionDeliveryDetailFront` (
  `TransactionID` INT NOT NULL DEFAULT 0,
  `ComputerID` INT NOT NULL DEFAULT 0,
  `CompleteTime` DATETIME NULL,
  `DeliveryProvince` INT NULL DEFAULT 0,
  `DispatchID` INT NULL DEFAULT 0,
  `DispatchTime` DATETIME NULL,
  `MemberID` INT NULL DEFAULT 0,
  `OrderDateTime` DATETIME NULL,
  `SourceID` INT NULL DEFAULT 0,
  `ToCustomerTime` DATETIME NULL,
  `TotalTaskForDispatcher` INT NULL DEFAULT 0,
  `DeliveryCustomerID` INT NULL DEFAULT 0,
  `DeliveryAddressName` VARCHAR(100) NULL,
  `DeliveryAddressArea` VARCHAR(100) NULL,
  `DeliveryDistrict` VARCHAR(100) NULL,
  `DeliveryStatus` INT NULL DEFAULT 0,
  `QuoteTime` INT NULL DEFAULT 0,
  `DeliveryAddress1` VARCHAR(100) NULL,
  `DeliveryAddress2` VARCHAR(100) NULL,
  `DeliveryCity` VARCHAR(100) NULL,
  `DeliveryMobile` VARCHAR(100) NULL,
  `DeliveryNote` TEXT NULL,
  `DeliveryTelephone` VARCHAR(100) NULL,
  `DeliveryZipCode` VARCHAR(100) NULL,
  `DeliveryBuildingNo` VARCHAR(100) NULL,
  `DeliveryFloor` VARCHAR(100) NULL,
  `DeliveryRoomNumber` VARCHAR(100) NULL,
  `DeliveryAddressNumber` VARCHAR(100) NULL,
  `DeliverySoi` VARCHAR(100) NULL,
  `DeliveryMoo` VARCHAR(100) NULL,
  `DeliveryCountry` INT NULL DEFAULT 0,
  `DeliveryGeneralDirection` TEXT NULL,
  `DeliveryAreaLV1ID` INT NULL DEFAULT 0,
  `DeliveryAreaLV2ID` INT NULL DEFAULT 0,
  `DeliveryAreaLV3ID` INT NULL DEFAULT 0,
  `DeliveryDateTime` DATETIME NULL,
  PRIMARY KEY (`TransactionID`, `ComputerID`)
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4;

CREATE TABLE IF NOT EXISTS `OrderTransactionFront` (
  `TransactionID` INT NOT NULL DEFAULT 0,
  `ComputerID` INT NOT NULL DEFAULT 0,
  `AlreadyExportToHQ` TINYINT NULL DEFAULT 0,
  `BeginTime` DATETIME NULL,
  `CalculateProductFromMainPrice` TINYINT NULL DEFAULT 0,
  `CallForCheckBill` INT NULL DEFAULT 0,
  `CloseComputerID` INT NULL DEFAULT 0,
  `CloseTime` DATETIME NULL,
  `CommStaffID` INT NULL DEFAULT 0,
  `CurrentAccessComputer` INT NULL DEFAULT 0,
  `Deleted` TINYINT NULL DEFAULT 0,
  `DocType` INT NULL DEFAULT 0,
  `EndTime` DATETIME NULL,
  `FromDepositComputerID` INT NULL DEFAULT 0,
  `FromDepositTransactionID` INT NULL DEFAULT 0,
  `HasOrder` TINYINT NULL DEFAULT 0,
  `IsFromOtherTransaction` TINYINT NULL DEFAULT 0,
  `IsSplitTransaction` TINYINT NULL DEFAULT 0,
  `MemberDiscountID` INT NULL DEFAULT 0,
  `MemberPriceGroupID` INT NULL DEFAULT 0,
  `NoCustomer` INT NULL DEFAULT 0,
  `NoCustomerWhenOpen` INT NULL DEFAULT 0,
  `NoPrintBillDetail` INT NULL DEFAULT 0,
  `OpenStaffID` INT NULL DEFAULT 0,
  `OpenTime` DATETIME NULL,
  `OtherAmountDiscount` DECIMAL(18,4) NULL DEFAULT 0,
  `OtherIncome` DECIMAL(18,4) NULL DEFAULT 0,
  `OtherIncomeVAT` DECIMAL(18,4) NULL DEFAULT 0,
  `OtherPercentDiscount` DECIMAL(18,4) NULL DEFAULT 0,
  `PaidTime` DATETIME NULL,
  `PrintBeginTime` INT NULL DEFAULT 0,
  `PrintWarningTime` DATETIME NULL,
  `QueueName` VARCHAR(20) NULL,
  `ReceiptID` INT NULL DEFAULT 0,
  `ReceiptMonth` INT NULL DEFAULT 0,
  `ReceiptPayPrice` DECIMAL(18,4) NULL DEFAULT 0,
  `ReceiptTotalAmount` DECIMAL(18,4) NULL DEFAULT 0,
  `ReceiptYear` INT NULL DEFAULT 0,
  `ReferenceNo` VARCHAR(50) NULL,
  `ReserveStaffID` INT NULL DEFAULT 0,
  `ReserveTime` DATETIME NULL,
  `SaleDate` DATE NULL,
  `SaleMode` INT NULL DEFAULT 0,
  `ServiceCharge` DECIMAL(18,4) NULL DEFAULT 0,
  `ServiceChargeVAT` DECIMAL(18,4) NULL DEFAULT 0,
  `ShopID` INT NULL DEFAULT 0,
  `StaffDiscountID` INT NULL DEFAULT 0,
  `StaffPriceGroupID` INT NULL DEFAULT 0,
  `TableID` INT NULL DEFAULT 0,
  `TransactionAdditionalType` INT NULL DEFAULT 0,
  `TransactionExcludeVAT` DECIMAL(18,4) NULL DEFAULT 0,
  `TransactionName` VARCHAR(100) NULL,
  `TransactionNote` TEXT NULL,
  `TransactionStatusID` INT NULL DEFAULT 0,
  `UpdateDate` DATETIME NULL,
  `VoidReason` TEXT NULL,
  `VoidStaffID` INT NULL DEFAULT 0,
  `VoidTime` DATETIME NULL,
  `PaidStaffID` INT NULL DEFAULT 0,
  `BillDetailReferenceNo` INT NULL DEFAULT 0,
  `PrintBillDetailDateTime` DATETIME NULL,
  `SessionID` INT NULL DEFAULT 0,
  PRIMARY KEY (`TransactionID`, `ComputerID`)
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4;

-- OrderTransactionOrderAPI: same columns as OrderTransactionOrderAPIFront.
CREATE TABLE IF NOT EXISTS `OrderTransactionOrderAPI` (
  `TransactionID` INT NOT NULL DEFAULT 0,
  `ComputerID` INT NOT NULL DEFAULT 0,
  `AcknowledgeStaffID` INT NULL DEFAULT 0,
  `AcknowledgeTime` DATETIME NULL,
  `APISaleType` INT NULL DEFAULT 0,
  `FinishStaffID` INT NULL DEFAULT 0,
  `FinishTime` DATETIME NULL,
  `InsertDate` DATETIME NULL,
  `OrderAPIStatus` INT NULL DEFAULT 0,
  `PickupTime` DATETIME NULL,
  `UpdateBy` INT NULL DEFAULT 0,
  `UpdateDate` DATETIME NULL,
  `ShopID` INT NULL DEFAULT 0,
  `SaleMode` INT NULL DEFAULT 0,
  `CustomerName` VARCHAR(100) NULL,
  `CustomerTelephone` VARCHAR(100) NULL,
  `CustomerMobile` VARCHAR(100) NULL,
  `CustomerEMail` VARCHAR(100) NULL,
  `Remark` TEXT NULL,
  `CancelDateTime` DATETIME NULL,
  PRIMARY KEY (`TransactionID`, `ComputerID`)
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4;

CREATE TABLE IF NOT EXISTS `OrderTransactionOrderAPIFront` (
  `TransactionID` INT NOT NULL DEFAULT 0,
  `ComputerID` INT NOT NULL DEFAULT 0,
  `AcknowledgeStaffID` INT NULL DEFAULT 0,
  `AcknowledgeTime` DATETIME NULL,
  `APISaleType` INT NULL DEFAULT 0,
  `FinishStaffID` INT NULL DEFAULT 0,
  `FinishTime` DATETIME NULL,
  `InsertDate` DATETIME NULL,
  `OrderAPIStatus` INT NULL DEFAULT 0,
  `PickupTime` DATETIME NULL,
  `UpdateBy` INT NULL DEFAULT 0,
  `UpdateDate` DATETIME NULL,
  `ShopID` INT NULL DEFAULT 0,
  `SaleMode` INT NULL DEFAULT 0,
  `CustomerName` VARCHAR(100) NULL,
  `CustomerTelephone` VARCHAR(100) NULL,
  `CustomerMobile` VARCHAR(100) NULL,
  `CustomerEMail` VARCHAR(100) NULL,
  `Remark` TEXT NULL,
  `CancelDateTime` DATETIME NULL,
  PRIMARY KEY (`TransactionID`, `ComputerID`)
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4;

CREATE TABLE IF NOT EXISTS `OrderUnSelectComponent` (
  `TransactionID` INT NULL DEFAULT 0,
  `ComputerID` INT NULL DEFAULT 0,
  `OrderDetailID` INT NULL DEFAULT 0
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4;

CREATE TABLE IF NOT EXISTS `OrderingCodeForQROrdering` (
  `TableID` INT NOT NULL DEFAULT 0,
  `SaleDate` DATE NOT NULL,
  `ShopID` INT NOT NULL DEFAULT 0,
  `OrderingCode` VARCHAR(10) NULL,
  `InsertDate` DATETIME NULL,
  PRIMARY KEY (`TableID`, `SaleDate`, `ShopID`)
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4;

CREATE TABLE IF NOT EXISTS `OtherIncomeDetailFront` (
  `IncomeID` INT NOT NULL AUTO_INCREMENT,
  `TransactionID` INT NULL DEFAULT 0,
  `ComputerID` INT NULL DEFAULT 0,
  `IncomeName` VARCHAR(100) NULL,
  `IncomeAmount` DECIMAL(18,4) NULL DEFAULT 0,
  `StaffID` INT NULL DEFAULT 0,
  `UpdateDate` DATETIME NULL,
  PRIMARY KEY (`IncomeID`)
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4;

CREATE TABLE IF NOT EXISTS `PayByVoucherFront` (
  `TransactionID` INT NULL DEFAULT 0,
  `ComputerID` INT NULL DEFAULT 0,
  `AuthorizeReason` TEXT NULL,
  `AuthorizeStaffID` INT NULL DEFAULT 0,
  `CouponVoucherNo` VARCHAR(50) NULL,
  `IsSale` TINYINT NULL DEFAULT 0,
  `OriginalAmount` DECIMAL(18,4) NULL DEFAULT 0,
  `PriceGroupID` INT NULL DEFAULT 0,
  `ReferenceNo` VARCHAR(50) NULL,
  `TypeID` INT NULL DEFAULT 0,
  `UsedAmount` DECIMAL(18,4) NULL DEFAULT 0,
  `VoucherComputerID` INT NULL DEFAULT 0,
  `VoucherID` INT NULL DEFAULT 0,
  `VoucherTypeID` INT NULL DEFAULT 0
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4;

CREATE TABLE IF NOT EXISTS `PayDetailFromTabletLink` (
  `TransactionID` INT NOT NULL DEFAULT 0,
  `ComputerID` INT NOT NULL DEFAULT 0,
  `CashierComputerID` INT NULL DEFAULT 0,
  `TabletComputerID` INT NULL DEFAULT 0,
  PRIMARY KEY (`TransactionID`, `ComputerID`)
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4;

CREATE TABLE IF NOT EXISTS `PayDetailFront` (
  `TransactionID` INT NOT NULL DEFAULT 0,
  `ComputerID` INT NOT NULL DEFAULT 0,
  `PayDetailID` INT NOT NULL DEFAULT 0,
  `PayTypeID` INT NULL DEFAULT 0,
  `PayPrice` DECIMAL(18,4) NULL DEFAULT 0,
  `CashChange` DECIMAL(18,4) NULL DEFAULT 0,
  `PaidBy` VARCHAR(100) NULL,
  PRIMARY KEY (`TransactionID`, `ComputerID`, `PayDetailID`)
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4;

-- PayDetail: the paid bills' payment rows in the real tables (same columns as PayDetailFront).
CREATE TABLE IF NOT EXISTS `PayDetail` LIKE `PayDetailFront`;

-- PayType: the pay types the pay dialog offers (IsStockOnly 1: those of the stock-only payment; IsPrepaid 1: paid from MemberPrepaid; 1 is cash);
-- SaleDocumentTypeID / VoidDocumentTypeID set for the stock-document pay types of the production program;
-- the web payment takes card details for pay type 2, one converted to 2 or one with an EDCType.
CREATE TABLE IF NOT EXISTS `PayType` (
  `PayTypeID` INT NOT NULL DEFAULT 0,
  `ProductLevelID` INT NOT NULL DEFAULT 0,
  `PayTypeName` VARCHAR(100) NULL,
  `ConvertPayTypeTo` INT NOT NULL DEFAULT 0,
  `EDCType` INT NOT NULL DEFAULT 0,
  `IsStockOnly` TINYINT NULL DEFAULT 0,
  `IsPrepaid` TINYINT NULL DEFAULT 0,
  `SaleDocumentTypeID` INT NULL,
  `VoidDocumentTypeID` INT NULL,
  PRIMARY KEY (`PayTypeID`, `ProductLevelID`)
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4;

CREATE TABLE IF NOT EXISTS `PermissionItem` (
  `PermissionItemID` INT NOT NULL DEFAULT 0,
  `PermissionName` VARCHAR(100) NULL,
  PRIMARY KEY (`PermissionItemID`)
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4;

CREATE TABLE IF NOT EXISTS `PickTransactionDetail` (
  `AlreadySyncData` TINYINT NULL DEFAULT 0,
  `ProductLevelID` INT NULL DEFAULT 0,
  `SaleDate` DATE NULL
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4;

CREATE TABLE IF NOT EXISTS `PrintJobOrderDetail` (
  `SaleDate` DATE NULL
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4;

CREATE TABLE IF NOT EXISTS `PrintJobOrderDetailFront` (
  `SaleDate` DATE NULL
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4;

CREATE TABLE IF NOT EXISTS `PrintJobOrderLineDetail` (
  `SaleDate` DATE NULL
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4;

CREATE TABLE IF NOT EXISTS `PrintJobOrderLineDetailFront` (
  `SaleDate` DATE NULL
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4;

CREATE TABLE IF NOT EXISTS `PrintJobOrderPrintNo` (
  `SaleDate` DATE NULL
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4;

CREATE TABLE IF NOT EXISTS `Printers` (
  `PrinterID` INT NOT NULL DEFAULT 0,
  `PrinterName` VARCHAR(100) NULL,
  `PrinterDeviceName` VARCHAR(200) NULL,
  PRIMARY KEY (`PrinterID`)
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4;

-- ProductLevel: one row per shop, its properties as the front state reads them (clsUtilData.POSShopProperty).
CREATE TABLE IF NOT EXISTS `ProductLevel` (
  `ProductLevelID` INT NOT NULL DEFAULT 0,
  `ProductLevelName` VARCHAR(100) NULL,
  `OpenHour` TIME NOT NULL DEFAULT '00:00:00',
  `CloseHour` TIME NOT NULL DEFAULT '23:59:00',
  `VATPercent` DECIMAL(18,4) NOT NULL DEFAULT 0,
  `ServiceChargePercent` DECIMAL(18,4) NOT NULL DEFAULT 0,
  `HasBuffetFeature` INT NULL DEFAULT 0,
  `HasCheckerSystem` INT NULL DEFAULT 0,
  `HasReserveFeature` INT NULL DEFAULT 0,
  `HasSplitTransactionFeature` INT NULL DEFAULT 0,
  `HasBankAccountFeature` INT NULL DEFAULT 0,
  `LockEditOrderAfterPrintBillDetail` INT NULL DEFAULT 0,
  `AllowMoveOrderAfterPrintBillDetail` INT NULL DEFAULT 0,
  `AllowEditPrintedOrder` INT NULL DEFAULT 0,
  `RequiredNoteMoveTableAndOrder` INT NULL DEFAULT 0,
  `RequiredNoteForVoidTransaction` INT NULL DEFAULT 0,
  `RequiredNoteForReprintTransaction` INT NULL DEFAULT 0,
  `RequiredNoteForPrintBillDetail` INT NULL DEFAULT 0,
  `PrintBillDetailBeforeCheckBill` INT NULL DEFAULT 0,
  `FastFoodAddCustomerDetailForNewTransaction` INT NULL DEFAULT 0,
  `FastFoodType` INT NULL DEFAULT 0,
  `StartHourForCheckingCloseSession` DATETIME NULL,
  `EndHourForCheckingCloseSession` DATETIME NULL,
  `ReleaseReserveTime` INT NULL DEFAULT 0,
  `BuffetTime` INT NULL DEFAULT 0,
  PRIMARY KEY (`ProductLevelID`)
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4;

-- ProgramProperty: the program property list (clsUtilData.POSProgramPropertyList).
CREATE TABLE IF NOT EXISTS `ProgramProperty` (
  `PropertyID` INT NOT NULL,
  `PropertyValue` INT NULL DEFAULT 0,
  `PropertyTextValue` VARCHAR(255) NULL,
  PRIMARY KEY (`PropertyID`)
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4;

CREATE TABLE IF NOT EXISTS `ProductBuffetSetting` (
  `ProductBuffetID` INT NOT NULL DEFAULT 0,
  `BuffetTime` INT NULL DEFAULT 0,
  PRIMARY KEY (`ProductBuffetID`)
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4;

-- ProductCanNotOrderTogether: two products that may not be on one bill (either way round), when the shop checks it.
CREATE TABLE IF NOT EXISTS `ProductCanNotOrderTogether` (
  `ProductID` INT NOT NULL DEFAULT 0,
  `NotTogetherProductID` INT NOT NULL DEFAULT 0,
  PRIMARY KEY (`ProductID`, `NotTogetherProductID`)
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4;

CREATE TABLE IF NOT EXISTS `ProductDept` (
  `ProductDeptID` INT NOT NULL DEFAULT 0,
  `Deleted` TINYINT NULL DEFAULT 0,
  `ProductDeptCode` VARCHAR(100) NULL,
  `ProductDeptName` VARCHAR(100) NULL,
  `ProductGroupID` INT NULL DEFAULT 0,
  PRIMARY KEY (`ProductDeptID`)
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4;

CREATE TABLE IF NOT EXISTS `ProductEVoucherSetting` (
  `ProductID` INT NOT NULL DEFAULT 0,
  PRIMARY KEY (`ProductID`)
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4;

CREATE TABLE IF NOT EXISTS `ProductFixCommentData` (
  `ProductCode` VARCHAR(100) NOT NULL DEFAULT '',
  `CommentCode` VARCHAR(100) NOT NULL DEFAULT '',
  PRIMARY KEY (`ProductCode`, `CommentCode`)
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4;

CREATE TABLE IF NOT EXISTS `ProductPrice` (
  `FromDate` DATE NULL,
  `MainPrice` TINYINT NULL DEFAULT 0,
  `PriceRemark` VARCHAR(255) NULL,
  `ProductID` INT NULL DEFAULT 0,
  `ProductPrice` DECIMAL(18,4) NULL DEFAULT 0,
  `SaleMode` INT NULL DEFAULT 0,
  `ToDate` DATE NULL
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4;

CREATE TABLE IF NOT EXISTS `Products` (
  `ProductID` INT NOT NULL DEFAULT 0,
  `CommRate` DECIMAL(18,4) NULL DEFAULT 0,
  `Deleted` TINYINT NULL DEFAULT 0,
  `DurationTime` INT NULL DEFAULT 0,
  `FlexibleAddProductType` INT NULL DEFAULT 0,
  `HasServiceCharge` TINYINT NULL DEFAULT 0,
  `IsOutOfStock` TINYINT NULL DEFAULT 0,
  `PrinterID` VARCHAR(100) NULL,
  `ProductActivate` TINYINT NULL DEFAULT 0,
  `ProductBarCode` VARCHAR(50) NULL,
  `ProductCode` VARCHAR(100) NULL,
  `ProductDeptID` INT NULL DEFAULT 0,
  `ProductExpireDateTime` DATETIME NULL,
  `ProductName` VARCHAR(100) NULL,
  `ProductName1` VARCHAR(100) NULL,
  `ProductSet` INT NULL DEFAULT 0,
  `ProductOrdering` INT NULL DEFAULT 0,
  `RequireAddAmountForProduct` TINYINT NULL DEFAULT 0,
  `VATType` INT NULL DEFAULT 0,
  PRIMARY KEY (`ProductID`)
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4;

CREATE TABLE IF NOT EXISTS `Provinces` (
  `ProvinceID` INT NOT NULL DEFAULT 0,
  `LangID` INT NOT NULL DEFAULT 0,
  `ProvinceName` VARCHAR(100) NULL,
  PRIMARY KEY (`ProvinceID`, `LangID`)
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4;

CREATE TABLE IF NOT EXISTS `QuestionDefineDetail` (
  `TransactionID` INT NULL DEFAULT 0,
  `ComputerID` INT NULL DEFAULT 0,
  `OptionID` INT NULL DEFAULT 0,
  `QDDID` INT NULL DEFAULT 0,
  `QDVValue` DECIMAL(18,4) NULL DEFAULT 0
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4;

CREATE TABLE IF NOT EXISTS `QueueCustomer` (
  `QueueID` INT NOT NULL DEFAULT 0,
  `ShopID` INT NOT NULL DEFAULT 0,
  `TransactionID` INT NULL DEFAULT 0,
  `ComputerID` INT NULL DEFAULT 0,
  `CheckInDateTime` DATETIME NULL,
  `CustomerMobile` VARCHAR(100) NULL,
  `CustomerName` VARCHAR(100) NULL,
  `InsertDateTime` DATETIME NULL,
  `MemberID` INT NULL DEFAULT 0,
  `NoOfCustomer` INT NULL DEFAULT 0,
  `QueueDate` DATE NULL,
  `QueueFromComputerID` INT NULL DEFAULT 0,
  `QueueGroupID` INT NULL DEFAULT 0,
  `QueueIndex` INT NULL DEFAULT 0,
  `QueueNote` TEXT NULL,
  `QueueStatusID` INT NULL DEFAULT 0,
  `UpdateDateTime` DATETIME NULL,
  PRIMARY KEY (`QueueID`, `ShopID`)
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4;

CREATE TABLE IF NOT EXISTS `QueueCustomerFront` (
  `QueueID` INT NOT NULL DEFAULT 0,
  `ShopID` INT NOT NULL DEFAULT 0,
  `TransactionID` INT NULL DEFAULT 0,
  `ComputerID` INT NULL DEFAULT 0,
  `CheckInDateTime` DATETIME NULL,
  `CustomerMobile` VARCHAR(100) NULL,
  `CustomerName` VARCHAR(100) NULL,
  `InsertDateTime` DATETIME NULL,
  `MemberID` INT NULL DEFAULT 0,
  `NoOfCustomer` INT NULL DEFAULT 0,
  `QueueDate` DATE NULL,
  `QueueFromComputerID` INT NULL DEFAULT 0,
  `QueueGroupID` INT NULL DEFAULT 0,
  `QueueIndex` INT NULL DEFAULT 0,
  `QueueNote` TEXT NULL,
  `QueueStatusID` INT NULL DEFAULT 0,
  `UpdateDateTime` DATETIME NULL,
  PRIMARY KEY (`QueueID`, `ShopID`)
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4;

CREATE TABLE IF NOT EXISTS `QueueItemPPC` (
  `ProductLevelID` INT NOT NULL DEFAULT 0,
  `QueueDate` DATE NOT NULL,
  `SaleMode` INT NOT NULL DEFAULT 0,
  `QueueConfigID` INT NOT NULL DEFAULT 0,
  `QueueNumber` INT NULL DEFAULT 0,
  PRIMARY KEY (`ProductLevelID`, `QueueDate`, `SaleMode`, `QueueConfigID`)
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4;

CREATE TABLE IF NOT EXISTS `QueueTransactionConfigSaleMode` (
  `ConfigID` INT NOT NULL DEFAULT 0,
  `ProductLevelID` INT NOT NULL DEFAULT 0,
  `SaleMode` INT NOT NULL DEFAULT 0,
  PRIMARY KEY (`ConfigID`, `ProductLevelID`, `SaleMode`)
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4;

CREATE TABLE IF NOT EXISTS `QueueTransactionConfigSetting` (
  `ConfigID` INT NOT NULL DEFAULT 0,
  `ProductLevelID` INT NOT NULL DEFAULT 0,
  `Deleted` TINYINT NULL DEFAULT 0,
  `EndDate` DATE NULL,
  `StartDate` DATE NULL,
  `StartQueueNumber` INT NULL DEFAULT 0,
  `MaxQueueNumber` INT NULL DEFAULT 0,
  `ResetType` INT NULL DEFAULT 0,
  PRIMARY KEY (`ConfigID`, `ProductLevelID`)
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4;

CREATE TABLE IF NOT EXISTS `ReasonOrderDetail` (
  `TransactionID` INT NOT NULL DEFAULT 0,
  `ComputerID` INT NOT NULL DEFAULT 0,
  `ReasonID` INT NOT NULL DEFAULT 0,
  `StaffID` INT NULL DEFAULT 0,
  `FrontFunctionID` INT NULL DEFAULT 0,
  `ReasonDateTime` DATETIME NULL
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4;

CREATE TABLE IF NOT EXISTS `RecordOrderDetail` (
  `TransactionID` INT NULL DEFAULT 0,
  `ComputerID` INT NULL DEFAULT 0,
  `Amount` DECIMAL(18,4) NULL DEFAULT 0,
  `CouponDiscount` DECIMAL(18,4) NULL DEFAULT 0,
  `HasServiceCharge` TINYINT NULL DEFAULT 0,
  `MemberDiscount` DECIMAL(18,4) NULL DEFAULT 0,
  `NPriceDiscount` DECIMAL(18,4) NULL DEFAULT 0,
  `OrderDetailID` INT NULL DEFAULT 0,
  `OrderStatusID` INT NULL DEFAULT 0,
  `OtherDiscount` DECIMAL(18,4) NULL DEFAULT 0,
  `OtherProductName` VARCHAR(100) NULL,
  `PriceDiscount` DECIMAL(18,4) NULL DEFAULT 0,
  `PriceNPromoID` INT NULL DEFAULT 0,
  `PricePerUnit` DECIMAL(18,4) NULL DEFAULT 0,
  `PricePromoID` INT NULL DEFAULT 0,
  `ProductID` INT NULL DEFAULT 0,
  `ProductSetType` INT NULL DEFAULT 0,
  `RecordID` INT NULL DEFAULT 0,
  `SalePrice` DECIMAL(18,4) NULL DEFAULT 0,
  `StaffDiscount` DECIMAL(18,4) NULL DEFAULT 0,
  `TotalPrice` DECIMAL(18,4) NULL DEFAULT 0,
  `TotalRetailPrice` DECIMAL(18,4) NULL DEFAULT 0,
  `VATType` INT NULL DEFAULT 0,
  `VoucherDiscount` DECIMAL(18,4) NULL DEFAULT 0
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4;

CREATE TABLE IF NOT EXISTS `RecordOrderTransaction` (
  `RecordID` INT NOT NULL DEFAULT 0,
  `TransactionID` INT NOT NULL DEFAULT 0,
  `ComputerID` INT NOT NULL DEFAULT 0,
  `CurrentNoPrintBillDetail` INT NULL DEFAULT 0,
  `FrontFunctionID` INT NULL DEFAULT 0,
  `IsCalculateServiceCharge` TINYINT NULL DEFAULT 0,
  `OtherAmountDiscount` DECIMAL(18,4) NULL DEFAULT 0,
  `ReceiptNumber` VARCHAR(50) NULL,
  `RecordComputerID` INT NULL DEFAULT 0,
  `RecordDateTime` DATETIME NULL,
  `RecordStaffID` INT NULL DEFAULT 0,
  `SaleDate` DATE NULL,
  `ServiceCharge` DECIMAL(18,4) NULL DEFAULT 0,
  `ServiceChargePercent` DECIMAL(18,4) NULL DEFAULT 0,
  `ServiceChargeVAT` DECIMAL(18,4) NULL DEFAULT 0,
  `ShopID` INT NULL DEFAULT 0,
  `TableID` INT NULL DEFAULT 0,
  `TotalPayAmount` DECIMAL(18,4) NULL DEFAULT 0,
  `TotalProductAmount` DECIMAL(18,4) NULL DEFAULT 0,
  `TransactionExcludeVAT` DECIMAL(18,4) NULL DEFAULT 0,
  `VATPercent` DECIMAL(18,4) NULL DEFAULT 0,
  PRIMARY KEY (`RecordID`, `TransactionID`, `ComputerID`)
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4;

CREATE TABLE IF NOT EXISTS `RecordPromotionDetail` (
  `TransactionID` INT NULL DEFAULT 0,
  `ComputerID` INT NULL DEFAULT 0,
  `DiscountID` INT NULL DEFAULT 0,
  `DiscountTypeID` INT NULL DEFAULT 0,
  `LinkID` INT NULL DEFAULT 0,
  `OtherAmountDiscount` DECIMAL(18,4) NULL DEFAULT 0,
  `OtherPercentDiscount` DECIMAL(18,4) NULL DEFAULT 0,
  `PriceGroupID` INT NULL DEFAULT 0,
  `RecordID` INT NULL DEFAULT 0,
  `TotalDiscount` DECIMAL(18,4) NULL DEFAULT 0,
  `VoucherID` INT NULL DEFAULT 0
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4;

CREATE TABLE IF NOT EXISTS `RequestReferenceForQROrdering` (
  `RequestID` INT NOT NULL AUTO_INCREMENT,
  `TableID` INT NULL DEFAULT 0,
  `SaleDate` DATE NULL,
  `ShopID` INT NULL DEFAULT 0,
  `RequestTime` DATETIME NULL,
  PRIMARY KEY (`RequestID`)
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4;

CREATE TABLE IF NOT EXISTS `ReserveDetail` (
  `ReserveID` INT NOT NULL DEFAULT 0,
  `ProductLevelID` INT NOT NULL DEFAULT 0,
  `CancelDate` DATETIME NULL,
  `CancelNote` TEXT NULL,
  `CancelStaffID` INT NULL DEFAULT 0,
  `InsertDate` DATETIME NULL,
  `InsertStaffID` INT NULL DEFAULT 0,
  `NoOfCustomer` INT NULL DEFAULT 0,
  `ReferenceID` INT NULL DEFAULT 0,
  `ReferenceMonth` INT NULL DEFAULT 0,
  `ReferenceYear` INT NULL DEFAULT 0,
  `ReserveDate` DATE NULL,
  `ReserveFirstName` VARCHAR(100) NULL,
  `ReserveLastName` VARCHAR(100) NULL,
  `ReserveMemberID` INT NULL DEFAULT 0,
  `ReserveNote` TEXT NULL,
  `ReserveStatusID` INT NULL DEFAULT 0,
  `ReserveTelephone` VARCHAR(100) NULL,
  `ReserveTime` DATETIME NULL,
  `ReserveType` INT NULL DEFAULT 0,
  `TableID` INT NULL DEFAULT 0,
  `TimeTableID` INT NULL DEFAULT 0,
  `UpdateDate` DATETIME NULL,
  `UpdateStaffID` INT NULL DEFAULT 0,
  `PreOrderTotalPrice` DECIMAL(18,4) NULL DEFAULT 0,
  `PreOrderDeposit` DECIMAL(18,4) NULL DEFAULT 0,
  PRIMARY KEY (`ReserveID`, `ProductLevelID`)
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4;

-- ReserveDetailHistory: filled with the column list of ReserveDetail, so same columns.
CREATE TABLE IF NOT EXISTS `ReserveDetailHistory` (
  `ReserveID` INT NOT NULL DEFAULT 0,
  `ProductLevelID` INT NOT NULL DEFAULT 0,
  `CancelDate` DATETIME NULL,
  `CancelNote` TEXT NULL,
  `CancelStaffID` INT NULL DEFAULT 0,
  `InsertDate` DATETIME NULL,
  `InsertStaffID` INT NULL DEFAULT 0,
  `NoOfCustomer` INT NULL DEFAULT 0,
  `ReferenceID` INT NULL DEFAULT 0,
  `ReferenceMonth` INT NULL DEFAULT 0,
  `ReferenceYear` INT NULL DEFAULT 0,
  `ReserveDate` DATE NULL,
  `ReserveFirstName` VARCHAR(100) NULL,
  `ReserveLastName` VARCHAR(100) NULL,
  `ReserveMemberID` INT NULL DEFAULT 0,
  `ReserveNote` TEXT NULL,
  `ReserveStatusID` INT NULL DEFAULT 0,
  `ReserveTelephone` VARCHAR(100) NULL,
  `ReserveTime` DATETIME NULL,
  `ReserveType` INT NULL DEFAULT 0,
  `TableID` INT NULL DEFAULT 0,
  `TimeTableID` INT NULL DEFAULT 0,
  `UpdateDate` DATETIME NULL,
  `UpdateStaffID` INT NULL DEFAULT 0,
  `PreOrderTotalPrice` DECIMAL(18,4) NULL DEFAULT 0,
  `PreOrderDeposit` DECIMAL(18,4) NULL DEFAULT 0,
  PRIMARY KEY (`ReserveID`, `ProductLevelID`)
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4;

CREATE TABLE IF NOT EXISTS `ReserveLink` (
  `ReserveID` INT NOT NULL DEFAULT 0,
  `ProductLevelID` INT NOT NULL DEFAULT 0,
  `TransactionID` INT NULL DEFAULT 0,
  `ComputerID` INT NULL DEFAULT 0,
  PRIMARY KEY (`ReserveID`, `ProductLevelID`)
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4;

CREATE TABLE IF NOT EXISTS `ReserveLinkHistory` (
  `ReserveID` INT NOT NULL DEFAULT 0,
  `ProductLevelID` INT NOT NULL DEFAULT 0,
  `TransactionID` INT NULL DEFAULT 0,
  `ComputerID` INT NULL DEFAULT 0,
  PRIMARY KEY (`ReserveID`, `ProductLevelID`)
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4;

CREATE TABLE IF NOT EXISTS `ReserveRoundTimeTable` (
  `TimeTableID` INT NOT NULL DEFAULT 0,
  `ProductLevelID` INT NOT NULL DEFAULT 0,
  `Deleted` TINYINT NULL DEFAULT 0,
  `EndTime` DATETIME NULL,
  `StartTime` DATETIME NULL,
  `TimeTableName` VARCHAR(100) NULL,
  PRIMARY KEY (`TimeTableID`, `ProductLevelID`)
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4;

-- SaleModeProperty: the sale modes of each shop (clsUtilData.POSShopSaleModeProperty).
CREATE TABLE IF NOT EXISTS `SaleModeProperty` (
  `ShopID` INT NOT NULL DEFAULT 0,
  `SaleMode` INT NOT NULL DEFAULT 0,
  `SaleModeName` VARCHAR(100) NULL,
  `PrefixQueue` VARCHAR(20) NULL,
  `AutoCloseTransactionAfterPaid` INT NULL DEFAULT 0,
  `ServiceChargePercent` DECIMAL(18,4) NULL,
  `PrintReceiptCopyToPrinter` VARCHAR(255) NULL,
  PRIMARY KEY (`ShopID`, `SaleMode`)
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4;

CREATE TABLE IF NOT EXISTS `Session` (
  `SessionID` INT NOT NULL DEFAULT 0,
  `ComputerID` INT NOT NULL DEFAULT 0,
  `CloseSessionDateTime` DATETIME NULL,
  `CloseStaffID` INT NULL DEFAULT 0,
  `ProductLevelID` INT NULL DEFAULT 0,
  `SessionDate` DATE NULL,
  `SessionUpdateDate` DATETIME NULL,
  `OpenSessionDateTime` DATETIME NULL,
  `OpenStaffID` INT NULL DEFAULT 0,
  `OpenSessionAmount` DECIMAL(18,4) NULL DEFAULT 0,
  PRIMARY KEY (`SessionID`, `ComputerID`)
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4;

-- SessionBankAccount: the account of a closed session's takings, made when the shop has HasBankAccountFeature.
CREATE TABLE IF NOT EXISTS `SessionBankAccount` (
  `AccountID` INT NOT NULL AUTO_INCREMENT,
  `ShopID` INT NOT NULL DEFAULT 0,
  `SessionID` INT NULL DEFAULT 0,
  `ComputerID` INT NULL DEFAULT 0,
  `SessionDate` DATE NULL,
  `OpenSessionAmount` DECIMAL(18,4) NULL DEFAULT 0,
  `TotalSaleAmount` DECIMAL(18,4) NULL DEFAULT 0,
  `AccountStatus` VARCHAR(20) NULL DEFAULT '0',
  `CreateDateTime` DATETIME NULL,
  PRIMARY KEY (`AccountID`, `ShopID`)
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4;

CREATE TABLE IF NOT EXISTS `SessionEndDayDetail` (
  `SessionDate` DATE NOT NULL,
  `ProductLevelID` INT NOT NULL DEFAULT 0,
  `EndDayComputerID` INT NULL DEFAULT 0,
  `EndDayDateTime` DATETIME NULL,
  `EndDayStaffID` INT NULL DEFAULT 0,
  `IsEndDay` TINYINT NULL DEFAULT 0,
  `TotalReceipt` INT NULL DEFAULT 0,
  `TotalSalePrice` DECIMAL(18,4) NULL DEFAULT 0,
  PRIMARY KEY (`SessionDate`, `ProductLevelID`)
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4;

CREATE TABLE IF NOT EXISTS `SlotOrderDetailFront` (
  `TransactionID` INT NULL DEFAULT 0,
  `ComputerID` INT NULL DEFAULT 0,
  `TransactionStatus` INT NULL DEFAULT 0
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4;

-- SplitOrderTransaction: same columns as SplitOrderTransactionFront.
CREATE TABLE IF NOT EXISTS `SplitOrderTransaction` (
  `SplitTransactionID` INT NOT NULL DEFAULT 0,
  `SplitComputerID` INT NOT NULL DEFAULT 0,
  `OriginalComputerID` INT NULL DEFAULT 0,
  `OriginalTransactionID` INT NULL DEFAULT 0,
  `SplitFromComputerID` INT NULL DEFAULT 0,
  `SplitNo` INT NULL DEFAULT 0,
  `SplitStaffID` INT NULL DEFAULT 0,
  `SplitTime` DATETIME NULL,
  `SplitTransactionStatusID` INT NULL DEFAULT 0,
  PRIMARY KEY (`SplitTransactionID`, `SplitComputerID`)
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4;

CREATE TABLE IF NOT EXISTS `SplitOrderTransactionFront` (
  `SplitTransactionID` INT NOT NULL DEFAULT 0,
  `SplitComputerID` INT NOT NULL DEFAULT 0,
  `OriginalComputerID` INT NULL DEFAULT 0,
  `OriginalTransactionID` INT NULL DEFAULT 0,
  `SplitFromComputerID` INT NULL DEFAULT 0,
  `SplitNo` INT NULL DEFAULT 0,
  `SplitStaffID` INT NULL DEFAULT 0,
  `SplitTime` DATETIME NULL,
  `SplitTransactionStatusID` INT NULL DEFAULT 0,
  PRIMARY KEY (`SplitTransactionID`, `SplitComputerID`)
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4;

CREATE TABLE IF NOT EXISTS `StaffLogInOutTime` (
  `ComputerID` INT NULL DEFAULT 0,
  `LogInTime` DATETIME NULL,
  `LogOutTime` DATETIME NULL,
  `ProgramTypeID` INT NULL DEFAULT 0,
  `SaleDate` DATE NULL,
  `StaffID` INT NULL DEFAULT 0
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4;

CREATE TABLE IF NOT EXISTS `StaffPermission` (
  `StaffRoleID` INT NOT NULL DEFAULT 0,
  `PermissionItemID` INT NOT NULL DEFAULT 0,
  PRIMARY KEY (`StaffRoleID`, `PermissionItemID`)
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4;

CREATE TABLE IF NOT EXISTS `Staffs` (
  `StaffID` INT NOT NULL DEFAULT 0,
  `StaffCode` VARCHAR(100) NULL,
  `StaffFirstName` VARCHAR(100) NULL,
  `StaffLastName` VARCHAR(100) NULL,
  `StaffPassword` VARCHAR(100) NULL,
  `StaffRoleID` INT NULL DEFAULT 0,
  PRIMARY KEY (`StaffID`)
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4;

CREATE TABLE IF NOT EXISTS `StaffWorkingSession` (
  `EndTime` DATETIME NULL,
  `ProductLevelID` INT NULL DEFAULT 0,
  `SessionDate` DATE NULL
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4;

CREATE TABLE IF NOT EXISTS `StockCard` (
  `InventoryID` INT NOT NULL DEFAULT 0,
  `MaterialID` INT NOT NULL DEFAULT 0,
  `StockDate` DATE NULL,
  `Amount` DECIMAL(18,4) NOT NULL DEFAULT 0
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4;

CREATE TABLE IF NOT EXISTS `TableBarCodeForOrderMapping` (
  `TableBarCodeID` INT NOT NULL DEFAULT 0,
  `Deleted` TINYINT NULL DEFAULT 0,
  `MaximumNoOfOrderInProcess` INT NULL DEFAULT 0,
  `TableBarCode` VARCHAR(50) NULL,
  `TableID` INT NULL DEFAULT 0,
  PRIMARY KEY (`TableBarCodeID`)
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4;

CREATE TABLE IF NOT EXISTS `TableBarCodeForOrderProperty` (
  `ProductLevelID` INT NOT NULL DEFAULT 0,
  `MaximumNoOfOrderInProcess` INT NULL DEFAULT 0,
  `MaximumNoOfOrderType` INT NULL DEFAULT 0,
  PRIMARY KEY (`ProductLevelID`)
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4;

CREATE TABLE IF NOT EXISTS `TableNo` (
  `TableID` INT NOT NULL DEFAULT 0,
  `CurrentAccessComputer` INT NULL DEFAULT 0,
  `CurrentTransName` VARCHAR(100) NULL,
  `Deleted` TINYINT NULL DEFAULT 0,
  `IsDummy` TINYINT NULL DEFAULT 0,
  `ParentTableID` INT NULL DEFAULT 0,
  `Status` INT NULL DEFAULT 0,
  `TableName` VARCHAR(100) NULL,
  `TableNumber` INT NULL DEFAULT 0,
  `ZoneID` INT NULL DEFAULT 0,
  `Capacity` INT NULL DEFAULT 0,
  PRIMARY KEY (`TableID`)
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4;

CREATE TABLE IF NOT EXISTS `TableNoForOrder` (
  `InputID` INT NOT NULL AUTO_INCREMENT,
  `TransactionID` INT NULL DEFAULT 0,
  `ComputerID` INT NULL DEFAULT 0,
  `HistoryTrack` INT NULL DEFAULT 0,
  `TableNo` INT NULL DEFAULT 0,
  PRIMARY KEY (`InputID`)
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4;

CREATE TABLE IF NOT EXISTS `TableZone` (
  `ZoneID` INT NOT NULL DEFAULT 0,
  `Deleted` TINYINT NULL DEFAULT 0,
  `ShopID` INT NULL DEFAULT 0,
  `ZoneName` VARCHAR(100) NULL,
  `ZoneProperty` INT NULL DEFAULT 0,
  PRIMARY KEY (`ZoneID`)
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4;

CREATE TABLE IF NOT EXISTS `ValueDesign_LogInfo` (
  `TransactionID` INT NULL DEFAULT 0,
  `ComputerID` INT NULL DEFAULT 0,
  `OrderDetailID` INT NULL DEFAULT 0
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4;
