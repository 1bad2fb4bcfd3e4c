-- POSPrintJobOrder: the tables the library reads and writes, in MariaDB SQL.
-- Load into an empty database: mysql posjoborder < db/schema.sql

-- Program properties (clsUtilData.POSProgramPropertyList): a number or a text per property ID.
CREATE TABLE ProgramProperty (
  PropertyID INT NOT NULL PRIMARY KEY,
  PropertyValue INT NULL,
  PropertyTextValue VARCHAR(255) NULL
);

-- The program's main settings (clsUtilData.SetPOSMainProperty).
CREATE TABLE POSMainProperty (
  MainSystemCompany INT NOT NULL DEFAULT 0
);

-- Shop properties (clsUtilData.POSShopProperty), one row a shop.
CREATE TABLE ShopProperty (
  ShopID INT NOT NULL PRIMARY KEY,
  ShopName VARCHAR(100) NOT NULL DEFAULT '',
  ShopType INT NOT NULL DEFAULT 1,
  HasCheckerSystem INT NOT NULL DEFAULT 0,
  InsertStaffWhenSubmitOrder INT NOT NULL DEFAULT 0,
  PrinterForPrintToKitchenCopy INT NOT NULL DEFAULT -1,
  PrintProductComponentAmountToKitchen INT NOT NULL DEFAULT 0,
  NotPrintOrderWhenCreateOrderProcess INT NOT NULL DEFAULT 0,
  DisplayReceiptVATableType INT NOT NULL DEFAULT 0,
  FastFoodAddCustomerDetailForNewTransaction INT NOT NULL DEFAULT 0,
  ReleaseReserveTime INT NOT NULL DEFAULT 0,
  AssignSeatWhenOrder TINYINT NOT NULL DEFAULT 0,
  AssignGroupNoWhenOrder TINYINT NOT NULL DEFAULT 0,
  DisplayPriceAtProductSetParent TINYINT NOT NULL DEFAULT 0,
  AddProductInProductSetInOrder TINYINT NOT NULL DEFAULT 0,
  CalculateAllStepProcessTime TINYINT NOT NULL DEFAULT 0
);

-- Computers of the shops (clsUtilData.POSComputerProperty), one row a computer.
CREATE TABLE ComputerName (
  ComputerID INT NOT NULL PRIMARY KEY,
  ComputerName VARCHAR(100) NOT NULL DEFAULT '',
  ShopID INT NOT NULL DEFAULT 0,
  PrinterName VARCHAR(100) NULL,
  PrintToKitchen INT NOT NULL DEFAULT 1,
  RecordInOrderBook INT NOT NULL DEFAULT 0,
  IsTouchScreen INT NOT NULL DEFAULT 0,
  ReceiptPaperWidth INT NOT NULL DEFAULT 76,
  ReceiptMarginLeft INT NOT NULL DEFAULT 2,
  JobOrderToDBFeature INT NOT NULL DEFAULT 0
);

-- Sale days of a shop: the open one (IsEndDay 0) is the current sale date.
CREATE TABLE SaleDateOfShop (
  ShopID INT NOT NULL,
  SaleDate DATE NOT NULL,
  IsEndDay TINYINT NOT NULL DEFAULT 0,
  PRIMARY KEY (ShopID, SaleDate)
);

-- Errors the library records (POSUtilSQL.InsertErrorDetail).
CREATE TABLE ErrorDetail (
  ErrorID INT NOT NULL AUTO_INCREMENT PRIMARY KEY,
  ErrorText TEXT NOT NULL,
  ErrorDateTime DATETIME NOT NULL
);

-- Kitchen printers: PrinterDeviceName is the system's queue name, PrinterProperty the layout
-- settings string (paper width|top margin|lines after print|line space|header name|order space|left margin).
CREATE TABLE Printers (
  PrinterID INT NOT NULL PRIMARY KEY,
  PrinterName VARCHAR(100) NOT NULL DEFAULT '',
  PrinterDeviceName VARCHAR(100) NOT NULL DEFAULT '',
  PrinterStatus INT NOT NULL DEFAULT 1,
  PrinterProperty VARCHAR(255) NOT NULL DEFAULT ''
);

-- Sale modes (dine in 1, take away 2, ...): PrefixTextPrinting goes before the names on tickets.
CREATE TABLE SaleMode (
  SaleModeID INT NOT NULL PRIMARY KEY,
  SaleModeName VARCHAR(50) NOT NULL DEFAULT '',
  PrefixTextPrinting VARCHAR(20) NOT NULL DEFAULT ''
);

-- Products and the kitchen printers they print on (PrinterID -99: the front chooses one).
CREATE TABLE Products (
  ProductID INT NOT NULL PRIMARY KEY,
  ProductName VARCHAR(200) NOT NULL DEFAULT '',
  ProductSetType INT NOT NULL DEFAULT 0,
  PrintGroup INT NOT NULL DEFAULT 1,
  PrintOrdering INT NOT NULL DEFAULT 0,
  PrintFlexibleProductFromItsOwnPrinter INT NOT NULL DEFAULT 0,
  DurationTime INT NOT NULL DEFAULT 0
);
CREATE TABLE ProductPrinter (
  ProductID INT NOT NULL,
  PrinterID INT NOT NULL,
  PRIMARY KEY (ProductID, PrinterID)
);
-- What a product is made of, printed under it when the shop prints components.
CREATE TABLE ProductComponent (
  ProductID INT NOT NULL,
  MaterialName VARCHAR(100) NOT NULL,
  MaterialAmount DECIMAL(12,3) NOT NULL DEFAULT 1,
  UnitSmallName VARCHAR(20) NOT NULL DEFAULT ''
);

CREATE TABLE TableNo (
  TableID INT NOT NULL PRIMARY KEY,
  TableName VARCHAR(50) NOT NULL DEFAULT ''
);

CREATE TABLE Staffs (
  StaffID INT NOT NULL PRIMARY KEY,
  StaffCode VARCHAR(20) NOT NULL DEFAULT '',
  StaffFirstName VARCHAR(50) NOT NULL DEFAULT '',
  StaffLastName VARCHAR(50) NOT NULL DEFAULT '',
  Activated TINYINT NOT NULL DEFAULT 1
);

-- A sale (bill) of a computer, and the tables it stands on (more than one when merged).
CREATE TABLE OrderTransactionFront (
  TransactionID INT NOT NULL,
  ComputerID INT NOT NULL,
  ShopID INT NOT NULL,
  SaleDate DATE NOT NULL,
  SaleMode INT NOT NULL DEFAULT 1,
  TableID INT NOT NULL DEFAULT 0,
  IsSplitTransaction TINYINT NOT NULL DEFAULT 0,
  TransactionName VARCHAR(100) NULL,
  MemberCode VARCHAR(50) NULL,
  QueueName VARCHAR(50) NULL,
  NoCustomer INT NOT NULL DEFAULT 0,
  NoPrintBillDetail INT NOT NULL DEFAULT 0, -- bills printed: orders moved after that move with their prices
  ServiceCharge DECIMAL(12,2) NOT NULL DEFAULT 0,
  ServiceChargeVAT DECIMAL(12,2) NOT NULL DEFAULT 0,
  TransactionExcludeVAT DECIMAL(12,2) NOT NULL DEFAULT 0,
  PRIMARY KEY (TransactionID, ComputerID)
);
CREATE TABLE TransactionTable (
  TransactionID INT NOT NULL,
  ComputerID INT NOT NULL,
  TableID INT NOT NULL,
  PRIMARY KEY (TransactionID, ComputerID, TableID)
);

-- The orders of a sale. A comment is an order too (ProductSetType 14, or 15 with a price),
-- linked to its order by OrderLinkID. OrderPrintStatus 0 waits to be sent to the kitchen;
-- 1 (5 bonus, 6 spa) was sent at SubmitOrderDateTime.
CREATE TABLE OrderDetailFront (
  OrderDetailID INT NOT NULL,
  TransactionID INT NOT NULL,
  ComputerID INT NOT NULL,
  ProductID INT NOT NULL,
  Amount DECIMAL(12,3) NOT NULL DEFAULT 1,
  Price DECIMAL(12,2) NOT NULL DEFAULT 0,
  OrderStatusID INT NOT NULL DEFAULT 1,
  SaleMode INT NOT NULL DEFAULT 1,
  OrderLinkID INT NOT NULL DEFAULT 0,
  OrderGroupID INT NOT NULL DEFAULT 0,
  SeatNo VARCHAR(10) NOT NULL DEFAULT '',
  SplitNo INT NOT NULL DEFAULT -1,
  Comment VARCHAR(200) NOT NULL DEFAULT '',
  PrinterID INT NULL,
  PrintGroup INT NULL,
  OrderPrintStatus INT NOT NULL DEFAULT 0,
  NoReprint INT NOT NULL DEFAULT 0, -- set by the reprints of front functions 14 and 15
  OrderStaffID INT NOT NULL DEFAULT 0,
  OrderComputerID INT NOT NULL DEFAULT 0,
  OrderTableID INT NOT NULL DEFAULT 0,
  SubmitOrderDateTime DATETIME NULL,
  PRIMARY KEY (OrderDetailID, TransactionID, ComputerID)
);
CREATE TABLE OrderGroupFront (
  TransactionID INT NOT NULL,
  ComputerID INT NOT NULL,
  OrderGroupID INT NOT NULL,
  GroupNoPrintName VARCHAR(50) NOT NULL DEFAULT '',
  PRIMARY KEY (TransactionID, ComputerID, OrderGroupID)
);

-- Checker numbers (HasCheckerSystem 1 and 2): a running number of the shop's sale day for each
-- order sent to the kitchen.
CREATE TABLE OrderProcessDetailFront (
  TransactionID INT NOT NULL,
  ComputerID INT NOT NULL,
  OrderDetailID INT NOT NULL,
  ShopID INT NOT NULL,
  SaleDate DATE NOT NULL,
  ProcessOrderNo INT NOT NULL,
  TableID INT NOT NULL DEFAULT 0,
  GroupNo INT NOT NULL DEFAULT 0,
  OrderFromComputerID INT NOT NULL DEFAULT 0,
  PRIMARY KEY (TransactionID, ComputerID, OrderDetailID)
);

-- Which order prints on which printer, while one computer submits or reprints.
CREATE TABLE PrinterDetailTemp (
  TransactionID INT NOT NULL,
  ComputerID INT NOT NULL,
  OrderDetailID INT NOT NULL,
  PrinterID INT NOT NULL,
  ForPrintKDSType INT NOT NULL DEFAULT 0,
  PrintFromComputerID INT NOT NULL,
  PRIMARY KEY (TransactionID, ComputerID, OrderDetailID, PrinterID, PrintFromComputerID)
);

-- Order book (computer RecordInOrderBook): the book and number each submitted order went with.
CREATE TABLE OrderBookRecord (
  TransactionID INT NOT NULL,
  ComputerID INT NOT NULL,
  OrderDetailID INT NOT NULL,
  OrderBookNo VARCHAR(20) NOT NULL DEFAULT '',
  OrderNumber INT NOT NULL DEFAULT 0,
  PRIMARY KEY (TransactionID, ComputerID, OrderDetailID)
);

-- Paper print numbers ("P# n" on a ticket) of submitted orders.
CREATE TABLE OrderPrintNoRecord (
  TransactionID INT NOT NULL,
  ComputerID INT NOT NULL,
  OrderDetailID INT NOT NULL,
  PrintNo INT NOT NULL,
  PRIMARY KEY (TransactionID, ComputerID, OrderDetailID)
);

-- Deposit sale mode (sale mode 4) of a shop: the printers its orders go to (a comma list of
-- printer IDs) and whether its tickets carry the deposit details (1: short date, 2: long date).
CREATE TABLE DepositSaleModeConfig (
  ShopID INT NOT NULL PRIMARY KEY,
  PrinterIDForJobOrder VARCHAR(100) NOT NULL DEFAULT '',
  PrintDepositDetailInJobOrder INT NOT NULL DEFAULT 0
);

-- The heading a front function prints on its reprints, by shop (function 15: the Pocket PC's
-- reprint; 8, 10, 11 and 13: the move slips; 17: the void slip).
CREATE TABLE ReprintHeaderText (
  ShopID INT NOT NULL,
  FrontFunctionID INT NOT NULL,
  HeaderText VARCHAR(200) NOT NULL DEFAULT '',
  PRIMARY KEY (ShopID, FrontFunctionID)
);

-- Receipt header and footer lines of a shop, by type (25/26 on move slips, 27/19 on void slips).
CREATE TABLE ReceiptHeaderFooter (
  ShopID INT NOT NULL,
  HeaderFooterType INT NOT NULL,
  LineNo INT NOT NULL,
  TextInLine VARCHAR(200) NULL,
  PRIMARY KEY (ShopID, HeaderFooterType, LineNo)
);

-- One row for each order row a reprint, move slip or edit slip printed.
CREATE TABLE ReprintOrderHistory (
  ReprintID INT NOT NULL AUTO_INCREMENT PRIMARY KEY,
  TransactionID INT NOT NULL,
  ComputerID INT NOT NULL,
  OrderDetailID INT NOT NULL,
  TableID INT NOT NULL DEFAULT 0,
  ProductID INT NOT NULL,
  ProductName VARCHAR(200) NOT NULL DEFAULT '',
  Amount DECIMAL(12,3) NOT NULL DEFAULT 0,
  ReprintComputerID INT NOT NULL,
  StaffID INT NOT NULL,
  ReprintDateTime DATETIME NOT NULL,
  FrontFunctionID INT NOT NULL
);

-- Orders the front moved from one sale to another: the sale each one came from.
CREATE TABLE MoveOrderDetailFront (
  TransactionID INT NOT NULL,
  ComputerID INT NOT NULL,
  OrderDetailID INT NOT NULL,
  FromTransactionID INT NOT NULL,
  FromComputerID INT NOT NULL,
  PRIMARY KEY (TransactionID, ComputerID, OrderDetailID)
);
