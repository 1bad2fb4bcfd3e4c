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
  ReleaseReserveTime INT NOT NULL DEFAULT 0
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
