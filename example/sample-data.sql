-- Sample shop for the example: load after db/schema.sql.
INSERT INTO ShopProperty (ShopID, ShopName, ShopType, HasCheckerSystem, PrinterForPrintToKitchenCopy) VALUES (1, 'Sample Restaurant', 1, 1, -1);
INSERT INTO ComputerName (ComputerID, ComputerName, ShopID, PrinterName) VALUES (1, 'FRONT-1', 1, 'KITCHEN1');
INSERT INTO SaleDateOfShop (ShopID, SaleDate) VALUES (1, CURDATE());
INSERT INTO Printers (PrinterID, PrinterName, PrinterDeviceName, PrinterStatus, PrinterProperty) VALUES
  (10, 'Kitchen', 'KITCHEN1', 1, '76|2|3|1|KITCHEN|2|2'), (20, 'Bar', 'BAR', 1, '76|2|3|1|BAR|2|2');
INSERT INTO SaleMode (SaleModeID, SaleModeName, PrefixTextPrinting) VALUES (1, 'Dine In', ''), (2, 'Take Away', 'TA ');
INSERT INTO TableNo (TableID, TableName) VALUES (12, 'A12');
INSERT INTO Staffs (StaffID, StaffCode, StaffFirstName, StaffLastName) VALUES (7, 'S07', 'Somchai', 'Jaidee');
INSERT INTO Products (ProductID, ProductName, ProductSetType) VALUES
  (1, 'Pad Thai', 0), (2, 'Tom Yum Goong', 0), (3, 'Thai Iced Tea', 0), (50, 'Less spicy', 14);
INSERT INTO ProductPrinter (ProductID, PrinterID) VALUES (1, 10), (2, 10), (3, 20);
INSERT INTO ProductComponent (ProductID, MaterialName, MaterialAmount, UnitSmallName) VALUES (1, 'Rice noodles', 150, 'g');
INSERT INTO OrderTransactionFront (TransactionID, ComputerID, ShopID, SaleDate, SaleMode, TableID, NoCustomer) VALUES (1, 1, 1, CURDATE(), 1, 12, 3);
INSERT INTO OrderDetailFront (OrderDetailID, TransactionID, ComputerID, ProductID, Amount, Price, SaleMode, OrderLinkID) VALUES
  (1, 1, 1, 1, 2, 80, 1, 0), (2, 1, 1, 2, 1, 150, 1, 0), (3, 1, 1, 50, 1, 0, 1, 2), (4, 1, 1, 3, 3, 45, 2, 0);
