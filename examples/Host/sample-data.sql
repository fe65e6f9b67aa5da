-- The example's shop: shop 1 with one sale mode, computer 1, staff 1 and an empty table 1 in zone 1.
INSERT INTO ProductLevel(ProductLevelID, ProductLevelName) VALUES (1, 'Sample shop');
INSERT INTO SaleModeProperty(ShopID, SaleMode, SaleModeName) VALUES (1, 1, 'Eat in');
INSERT INTO MainProperty(AutoCloseTransactionAfterPaid) VALUES (0);
INSERT INTO ComputerName(ComputerID, ComputerName) VALUES (1, 'POS 1');
INSERT INTO Staffs(StaffID, StaffCode, StaffFirstName, StaffLastName) VALUES (1, 'S1', 'Somchai', 'Jaidee');
INSERT INTO TableZone(ZoneID, ShopID, ZoneName, ZoneProperty) VALUES (1, 1, 'Hall', 0);
INSERT INTO TableNo(TableID, TableName, ZoneID, Capacity) VALUES (1, 'T1', 1, 4);
-- One dish at 60 in sale mode 1, cash as pay type 1, and the receipt document (type 8).
INSERT INTO Products(ProductID, ProductCode, ProductName, ProductActivate, VATType, PrinterID) VALUES (1, 'P1', 'Fried rice', 1, 1, '');
INSERT INTO ProductPrice(ProductID, SaleMode, MainPrice, ProductPrice, FromDate, ToDate) VALUES (1, 1, 1, 60, CURDATE() - INTERVAL 1 DAY, CURDATE() + INTERVAL 1 DAY);
INSERT INTO PayType(PayTypeID, PayTypeName, IsStockOnly) VALUES (1, 'Cash', 0);
INSERT INTO DocumentType(DocumentTypeID, LangID, ShopID, ComputerID, DocumentTypeHeader) VALUES (8, 1, 0, 0, 'RC');
