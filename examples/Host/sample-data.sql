-- The example's shop: shop 1 with one sale mode, computer 1, staff 1 and an empty table 1 in zone 1.
INSERT INTO ProductLevel(ProductLevelID, ProductLevelName) VALUES (1, 'Sample shop');
INSERT INTO SaleModeProperty(ShopID, SaleMode, SaleModeName) VALUES (1, 1, 'Eat in');
INSERT INTO MainProperty(AutoCloseTransactionAfterPaid) VALUES (0);
INSERT INTO ComputerName(ComputerID, ComputerName) VALUES (1, 'POS 1');
INSERT INTO Staffs(StaffID, StaffCode, StaffFirstName, StaffLastName) VALUES (1, 'S1', 'Somchai', 'Jaidee');
INSERT INTO TableZone(ZoneID, ShopID, ZoneName, ZoneProperty) VALUES (1, 1, 'Hall', 0);
INSERT INTO TableNo(TableID, TableName, ZoneID, Capacity) VALUES (1, 'T1', 1, 4);
