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
  CalculateAllStepProcessTime TINYINT NOT NULL DEFAULT 0,
  OutOfStockType INT NOT NULL DEFAULT 0,
  AmountWhenAddOrderType INT NOT NULL DEFAULT 0,
  ServiceChargePercent DECIMAL(5,2) NOT NULL DEFAULT 0,
  TotalTransactionRoundType INT NOT NULL DEFAULT 0,
  NoDigitForRoundingDecimal INT NOT NULL DEFAULT 2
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
  JobOrderToDBFeature INT NOT NULL DEFAULT 0,
  CheckerPrinterID VARCHAR(100) NOT NULL DEFAULT '',
  IsMobileOriOrder TINYINT NOT NULL DEFAULT 0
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
  PrinterProperty VARCHAR(255) NOT NULL DEFAULT '',
  BackupPrinterDeviceName VARCHAR(100) NOT NULL DEFAULT ''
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
  DurationTime INT NOT NULL DEFAULT 0,
  ProductDesp VARCHAR(100) NULL,
  ProductDeptName VARCHAR(50) NOT NULL DEFAULT '',
  Calorie DECIMAL(8,2) NOT NULL DEFAULT 0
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
  TableName VARCHAR(50) NOT NULL DEFAULT '',
  ZoneID INT NOT NULL DEFAULT 0
);

-- Printers by table zone (program property 10): orders of PrinterID on a table of ZoneID print
-- on ZonePrinterID.
CREATE TABLE PrinterZone (
  PrinterID INT NOT NULL,
  ZoneID INT NOT NULL,
  ZonePrinterID INT NOT NULL,
  PRIMARY KEY (PrinterID, ZoneID)
);

CREATE TABLE Staffs (
  StaffID INT NOT NULL PRIMARY KEY,
  StaffCode VARCHAR(20) NOT NULL DEFAULT '',
  StaffFirstName VARCHAR(50) NOT NULL DEFAULT '',
  StaffLastName VARCHAR(50) NOT NULL DEFAULT '',
  Activated TINYINT NOT NULL DEFAULT 1,
  StaffRoleID INT NOT NULL DEFAULT 0,
  StaffPassword VARCHAR(64) NOT NULL DEFAULT ''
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
  MemberDiscountID INT NOT NULL DEFAULT 0,
  NoPrintBillDetail INT NOT NULL DEFAULT 0, -- bills printed: orders moved after that move with their prices
  ServiceCharge DECIMAL(12,2) NOT NULL DEFAULT 0,
  ServiceChargeVAT DECIMAL(12,2) NOT NULL DEFAULT 0,
  TransactionExcludeVAT DECIMAL(12,2) NOT NULL DEFAULT 0,
  NoOfSubmitOrder INT NOT NULL DEFAULT 0,
  BillReferenceNo INT NOT NULL DEFAULT 0,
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
  Discount DECIMAL(12,2) NOT NULL DEFAULT 0,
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
  OrderStaffID INT NOT NULL DEFAULT 0,
  OrderComputerID INT NOT NULL DEFAULT 0,
  OrderTableID INT NOT NULL DEFAULT 0,
  SubmitOrderDateTime DATETIME NULL,
  NoReprint INT NOT NULL DEFAULT 0, -- set by the reprints of front functions 14 and 15
  RoomID INT NULL, -- a timed (spa) order's room, and which of its places
  SubRoomNumber INT NOT NULL DEFAULT 0,
  PRIMARY KEY (OrderDetailID, TransactionID, ComputerID)
);
CREATE TABLE OrderGroupFront (
  TransactionID INT NOT NULL,
  ComputerID INT NOT NULL,
  OrderGroupID INT NOT NULL,
  GroupNoPrintName VARCHAR(50) NOT NULL DEFAULT '',
  PRIMARY KEY (TransactionID, ComputerID, OrderGroupID)
);

-- Rooms of timed (spa) orders: RoomCapacity guests at a time.
CREATE TABLE Room (
  RoomID INT NOT NULL PRIMARY KEY,
  RoomName VARCHAR(50) NOT NULL,
  RoomCapacity INT NOT NULL DEFAULT 1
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

-- A paid sale's tables, read by a reprint that is not from the front's tables.
CREATE TABLE OrderTransaction LIKE OrderTransactionFront;
CREATE TABLE OrderDetail LIKE OrderDetailFront;
CREATE TABLE OrderGroup LIKE OrderGroupFront;
CREATE TABLE OrderProcessDetail LIKE OrderProcessDetailFront;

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
  PRIMARY KEY (TransactionID, ComputerID, OrderDetailID, PrintNo)
);

-- Deposit sale mode (sale mode 4) of a shop: the printers its orders go to (a comma list of
-- printer IDs) and whether its tickets carry the deposit details (1: short date, 2: long date).
CREATE TABLE DepositSaleModeConfig (
  ShopID INT NOT NULL PRIMARY KEY,
  PrinterIDForJobOrder VARCHAR(100) NOT NULL DEFAULT '',
  PrintDepositDetailInJobOrder INT NOT NULL DEFAULT 0
);

-- Staff roles: the permissions a role has and the shops it may work in.
CREATE TABLE StaffRolePermission (
  StaffRoleID INT NOT NULL,
  PermissionName VARCHAR(50) NOT NULL,
  PRIMARY KEY (StaffRoleID, PermissionName)
);
CREATE TABLE StaffRoleShop (
  StaffRoleID INT NOT NULL,
  ShopID INT NOT NULL,
  PRIMARY KEY (StaffRoleID, ShopID)
);
-- Staff at work in a shop's sale day (those the front may pick as who ordered).
CREATE TABLE StaffWorkingSession (
  ShopID INT NOT NULL,
  SaleDate DATE NOT NULL,
  StaffID INT NOT NULL,
  PRIMARY KEY (ShopID, SaleDate, StaffID)
);

-- Lines of a shop's printed headers and footers by type (7: foot of the summary-price slips;
-- 25/26 on move slips, 27/19 on void slips).
CREATE TABLE ReceiptHeaderFooter (
  ShopID INT NOT NULL,
  HeaderFooterType INT NOT NULL,
  LineNo INT NOT NULL,
  TextInLine VARCHAR(200) NULL,
  PRIMARY KEY (ShopID, HeaderFooterType, LineNo)
);

-- A computer's own printer for a summary printer named in the program property (SummaryType
-- 0 checker, 1 customer).
CREATE TABLE PrinterForSummaryByComputer (
  ComputerID INT NOT NULL,
  SummaryType INT NOT NULL,
  PropertyPrinterDeviceName VARCHAR(100) NOT NULL,
  ComputerPrinterDeviceName VARCHAR(100) NOT NULL,
  PRIMARY KEY (ComputerID, SummaryType, PropertyPrinterDeviceName)
);

-- The products a product set (ProductSetType 1) is made of, for the stock.
CREATE TABLE ProductSetItem (
  SetProductID INT NOT NULL,
  ProductID INT NOT NULL,
  ProductAmount DECIMAL(12,3) NOT NULL DEFAULT 1,
  PRIMARY KEY (SetProductID, ProductID)
);
-- Stock of the products a shop counts (clsUtilData.POSOutOfStockType Check).
CREATE TABLE ProductStock (
  ShopID INT NOT NULL,
  ProductID INT NOT NULL,
  CurrentStock DECIMAL(12,3) NOT NULL DEFAULT 0,
  UpdateDateTime DATETIME NULL,
  UpdateStaffID INT NOT NULL DEFAULT 0,
  PRIMARY KEY (ShopID, ProductID)
);

-- When and by whom a deposit (advance) order is picked up.
CREATE TABLE DepositTransaction (
  TransactionID INT NOT NULL,
  ComputerID INT NOT NULL,
  PickupDate DATE NOT NULL,
  PickupTime DATETIME NULL,
  PRIMARY KEY (TransactionID, ComputerID)
);

-- Zones of the tables (the wards of a hospital, whose tables are its beds).
CREATE TABLE Zone (
  ZoneID INT NOT NULL PRIMARY KEY,
  ZoneName VARCHAR(50) NOT NULL DEFAULT ''
);

-- Members (a hospital's patients), whom a transaction names by MemberDiscountID.
CREATE TABLE Members (
  MemberID INT NOT NULL PRIMARY KEY,
  MemberCode VARCHAR(20) NOT NULL DEFAULT '',
  MemberFirstName VARCHAR(50) NULL,
  MemberLastName VARCHAR(50) NULL,
  MemberBirthDay DATE NULL,
  Religion VARCHAR(30) NULL
);

-- Delivery slips (program property 140 = 2): the printers they go to (a comma list of printer
-- IDs), the line-break character of names, whether prices print, and which sale modes print.
CREATE TABLE DeliveryConfig (
  PrinterIDForJobOrder VARCHAR(100) NULL,
  NewLineChar VARCHAR(5) NULL,
  PrintIncludePrice INT NOT NULL DEFAULT 0,
  PrintSaleMode1 INT NOT NULL DEFAULT 0,
  PrintSaleMode2 INT NOT NULL DEFAULT 0,
  PrintSaleMode3 INT NOT NULL DEFAULT 1,
  PrintSaleMode4 INT NOT NULL DEFAULT 0,
  PrintSaleMode5 INT NOT NULL DEFAULT 0
);

-- Job orders kept in the database (computer JobOrderToDBFeature): the lines of each saved ticket,
-- PrintNo numbering the tickets of a transaction. PrintStatus 1 waits for the print manager or the
-- web service; 3 had no valid printer, 99 failed to print.
CREATE TABLE PrintJobOrderLineDetail (
  TransactionID INT NOT NULL,
  ComputerID INT NOT NULL,
  PrintNo INT NOT NULL,
  LineNo INT NOT NULL,
  LeftText VARCHAR(255) NOT NULL DEFAULT '',
  CenterText VARCHAR(255) NOT NULL DEFAULT '',
  RightText VARCHAR(255) NOT NULL DEFAULT '',
  ExtraText VARCHAR(255) NOT NULL DEFAULT '',
  JobOrderLineType INT NOT NULL DEFAULT 0,
  UseFontType INT NOT NULL DEFAULT 0,
  IsRedColor TINYINT NOT NULL DEFAULT 0,
  IsPrintSummary INT NOT NULL DEFAULT 0,
  PrinterID INT NOT NULL DEFAULT 0,
  PrinterName VARCHAR(100) NOT NULL DEFAULT '',
  PrinterProperty VARCHAR(255) NOT NULL DEFAULT '',
  SaleDate DATE NOT NULL,
  PrintStatus INT NOT NULL DEFAULT 1,
  PRIMARY KEY (TransactionID, ComputerID, PrintNo, LineNo)
);

-- The orders each saved ticket (PrintNo) holds and the computer they were ordered from.
CREATE TABLE PrintJobOrderDetail (
  TransactionID INT NOT NULL,
  ComputerID INT NOT NULL,
  OrderDetailID INT NOT NULL,
  PrintNo INT NOT NULL,
  IsPrintSummary INT NOT NULL DEFAULT 0,
  InsertDateTime DATETIME NOT NULL,
  SaleDate DATE NOT NULL,
  OrderFromComputerID INT NOT NULL DEFAULT 0,
  PrintStatus INT NOT NULL DEFAULT 1
);

-- Saved tickets' orders once handled (the print manager's or web service's "real table"): status
-- 2 printed (3 removed), when printing started and ended and on which computer.
CREATE TABLE PrintJobOrderDetailReal (
  TransactionID INT NOT NULL,
  ComputerID INT NOT NULL,
  OrderDetailID INT NOT NULL,
  PrintNo INT NOT NULL,
  IsPrintSummary INT NOT NULL DEFAULT 0,
  InsertDateTime DATETIME NOT NULL,
  SaleDate DATE NOT NULL,
  OrderFromComputerID INT NOT NULL DEFAULT 0,
  PrintStatus INT NOT NULL,
  PrintDateTime DATETIME NULL,
  FinishDateTime DATETIME NOT NULL,
  PrintComputerID INT NOT NULL
);

-- Which saved tickets a print manager handled and when (program property 87 = "1").
CREATE TABLE PrintJobOrderRecordLog (
  TransactionID INT NOT NULL,
  ComputerID INT NOT NULL,
  PrintNo INT NOT NULL,
  PrintDateTime DATETIME NOT NULL,
  PrintComputerID INT NOT NULL,
  IsForKDS TINYINT NOT NULL DEFAULT 0
);

-- KDS (HasCheckerSystem 3) settings of each sale mode of a shop (clsUtilData.POSKDSSaleModeProperty).
-- InsertKDSWhenAddOrder 1 feeds the KDS while orders are added; IsPrintToPrinter 1 lets the KDS
-- print an order's ticket; IsPrintSummaryToPrinter prints a process's summary (1 from the KDS,
-- 2 at submit and on hold) on SummaryPrinterID (a comma list of printer IDs); KDSPrintForm 1 is
-- the compact ticket; IsPrintKDSOrderNo adds the KDS order number as a barcode;
-- DisplayProcessIDInHeader adds the process ID after the table on a summary.
CREATE TABLE KDSSaleModeProperty (
  ShopID INT NOT NULL,
  SaleMode INT NOT NULL,
  InsertKDSWhenAddOrder INT NOT NULL DEFAULT 0,
  IsPrintToPrinter INT NOT NULL DEFAULT 0,
  IsPrintSummaryToPrinter INT NOT NULL DEFAULT 0,
  SummaryPrinterID VARCHAR(100) NULL,
  KDSPrintForm INT NOT NULL DEFAULT 0,
  IsPrintKDSOrderNo INT NOT NULL DEFAULT 0,
  DisplayProcessIDInHeader INT NOT NULL DEFAULT 0,
  PRIMARY KEY (ShopID, SaleMode)
);

-- A KDS process: orders of one sale mode sent to the KDS together. ProcessID counts the
-- processes of the sale, KDSOrderNo those of the shop's sale day. AddDetailStatus: 0 orders
-- added later still join it and its summary is not printed yet, 1 they still join it and the
-- summary is printed, 2 closed. It is finished (ProcessFinishTime) once all its orders are.
CREATE TABLE KDS_OrderProcessFront (
  TransactionID INT NOT NULL,
  ComputerID INT NOT NULL,
  ProcessID INT NOT NULL,
  ShopID INT NOT NULL,
  SaleDate DATE NOT NULL,
  SaleModeID INT NOT NULL,
  TableID INT NOT NULL DEFAULT 0,
  KDSOrderNo INT NOT NULL,
  OrderFromComputerID INT NOT NULL DEFAULT 0,
  AddDetailStatus INT NOT NULL DEFAULT 2,
  ProcessStartTime DATETIME NOT NULL,
  ProcessFinishTime DATETIME NULL,
  ProcessFinishStaffID INT NOT NULL DEFAULT 0,
  PRIMARY KEY (TransactionID, ComputerID, ProcessID)
);

-- The orders of a KDS process, one row a step: step 1 on the KDS screen standing for the order's
-- kitchen printer (KDSID = that PrinterID), step 99 on the checker screen (KDSID 0), which shows
-- the whole process and is what a summary prints. PrinterID is where the order's KDS ticket
-- prints (a redirect changes it). KDSStatus 0 waits, 2 is finished; the KDS screens set the
-- others (88, 89, 98 and 99 are never printed).
CREATE TABLE KDS_OrderProcessDetailFront (
  TransactionID INT NOT NULL,
  ComputerID INT NOT NULL,
  OrderDetailID INT NOT NULL,
  KDSStep INT NOT NULL,
  ProcessID INT NOT NULL,
  KDSID INT NOT NULL,
  PrinterID INT NOT NULL,
  KDSStatus INT NOT NULL DEFAULT 0,
  SeatID INT NOT NULL DEFAULT 0,
  OrderDateTime DATETIME NOT NULL,
  SubmitOrderStaffID INT NOT NULL DEFAULT 0,
  KDSStartTime DATETIME NULL,
  KDSFinishTime DATETIME NULL,
  FinishStaffID INT NOT NULL DEFAULT 0,
  PRIMARY KEY (TransactionID, ComputerID, OrderDetailID, KDSStep)
);

-- Seats: an order's SeatNo names one (SeatName); KDS tickets print its SeatPrintName instead.
CREATE TABLE TableSeat (
  SeatID INT NOT NULL PRIMARY KEY,
  SeatName VARCHAR(10) NOT NULL,
  SeatPrintName VARCHAR(50) NULL
);

-- Requests to refresh the KDS screens of RefreshKDSIDList (RefreshType 0) or the queue display
-- (RefreshType 1), sent from a computer.
CREATE TABLE KDSRefreshData (
  KDSRefreshID INT NOT NULL AUTO_INCREMENT PRIMARY KEY,
  FromComputerID INT NOT NULL,
  RefreshKDSIDList VARCHAR(255) NOT NULL DEFAULT '',
  RefreshType INT NOT NULL,
  RefreshDateTime DATETIME NOT NULL
);

-- A printer standing in for others for a while: IsForKDS 1 for the KDS screens (their tickets
-- then print on ToPrinterID); ProductLevelID 0 and FromPrinterID 0 stand for all.
CREATE TABLE PrinterTemperaryReDirectTo (
  ShopID INT NOT NULL,
  IsForKDS INT NOT NULL,
  ProductLevelID INT NOT NULL DEFAULT 0,
  FromPrinterID INT NOT NULL DEFAULT 0,
  ToPrinterID INT NOT NULL,
  StaffID INT NOT NULL DEFAULT 0,
  UpdateDate DATETIME NOT NULL,
  PRIMARY KEY (ShopID, IsForKDS, ProductLevelID, FromPrinterID)
);

-- Each redirect set (IsSetRedirect 1) or cleared (0), by whom and when.
CREATE TABLE PrinterTemperaryReDirectToHistory (
  HistoryID INT NOT NULL AUTO_INCREMENT PRIMARY KEY,
  ShopID INT NOT NULL,
  IsForKDS INT NOT NULL,
  ProductLevelID INT NOT NULL DEFAULT 0,
  ToPrinterID INT NOT NULL,
  IsSetRedirect INT NOT NULL,
  StaffID INT NOT NULL DEFAULT 0,
  HistoryDateTime DATETIME NOT NULL
);

-- KDS tickets a front kept in the database for the print manager (POSJobOrderToDBFeature), one
-- row an order line of print job PrintNo; PrintKDSType 0 ticket, 1 summary, 2 and 3 their
-- reprints. PrintStatus 1 waits to be printed.
CREATE TABLE KDS_PrintJobOrderDetailFront (
  TransactionID INT NOT NULL,
  ComputerID INT NOT NULL,
  PrintNo INT NOT NULL,
  OrderDetailID INT NOT NULL,
  ProcessID INT NOT NULL,
  KDSStep INT NOT NULL,
  KDSID INT NOT NULL,
  PrintKDSType INT NOT NULL,
  SaleMode INT NOT NULL,
  SaleModeName VARCHAR(50) NOT NULL DEFAULT '',
  ProductHeader VARCHAR(200) NOT NULL DEFAULT '',
  ProductName VARCHAR(200) NOT NULL DEFAULT '',
  ProductComment VARCHAR(500) NOT NULL DEFAULT '',
  ProductSetType INT NOT NULL DEFAULT 0,
  OrderLinkID INT NOT NULL DEFAULT 0,
  Amount DECIMAL(12,3) NOT NULL DEFAULT 0,
  KDSDate DATE NOT NULL,
  KDSStartTime DATETIME NULL,
  KDSFinishTime DATETIME NULL,
  ProcessStartTime DATETIME NULL,
  ProcessFinishTime DATETIME NULL,
  ProcessMinute INT NOT NULL DEFAULT -1,
  DisplayTableName VARCHAR(50) NOT NULL DEFAULT '',
  SeatNo VARCHAR(50) NOT NULL DEFAULT '',
  KDSOrderNo INT NOT NULL DEFAULT -1,
  KDSStatus INT NOT NULL DEFAULT 0,
  PrintStaffName VARCHAR(50) NOT NULL DEFAULT '',
  InsertDateTime DATETIME NOT NULL,
  PrinterID INT NOT NULL,
  PrinterName VARCHAR(100) NOT NULL DEFAULT '',
  PrinterProperty VARCHAR(255) NOT NULL DEFAULT '',
  OrderFromComputerID INT NOT NULL DEFAULT 0,
  PrintStatus INT NOT NULL DEFAULT 1
);

-- The KDS print jobs the print manager has dealt with, moved from KDS_PrintJobOrderDetailFront
-- with their PrintStatus (2 printed), when printing began and ended, and the printing computer.
CREATE TABLE KDS_PrintJobOrderDetail LIKE KDS_PrintJobOrderDetailFront;
ALTER TABLE KDS_PrintJobOrderDetail ALTER PrintStatus DROP DEFAULT, ADD PrintDateTime DATETIME NOT NULL,
  ADD FinishPrintDateTime DATETIME NOT NULL, ADD PrintComputerID INT NOT NULL;


-- The heading a front function prints on its reprints, by shop (function 15: the Pocket PC's
-- reprint; 8, 10, 11 and 13: the move slips; 17: the void slip).
CREATE TABLE ReprintHeaderText (
  ShopID INT NOT NULL,
  FrontFunctionID INT NOT NULL,
  HeaderText VARCHAR(200) NOT NULL DEFAULT '',
  PRIMARY KEY (ShopID, FrontFunctionID)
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
