-- Products, stores, opening stock, work in progress, stock transfers, inner receipts and issues,
-- production sheets, and the stock quantities and average prices that GlobalBus reads.
-- Vouchers: Status 1 is an active voucher; only active vouchers move stock.

DROP VIEW IF EXISTS StockTransferView;
DROP VIEW IF EXISTS InnerImExportView;
DROP VIEW IF EXISTS StockMove;
DROP TABLE IF EXISTS Product;
DROP TABLE IF EXISTS Store;
DROP TABLE IF EXISTS SummaryStore;
DROP TABLE IF EXISTS SummaryStore_Store;
DROP TABLE IF EXISTS Inventories;
DROP TABLE IF EXISTS Wip;
DROP TABLE IF EXISTS StockTransfer;
DROP TABLE IF EXISTS StockTransferDetail;
DROP TABLE IF EXISTS InnerImExportType;
DROP TABLE IF EXISTS InnerImExport;
DROP TABLE IF EXISTS InnerImExportDetail;
DROP TABLE IF EXISTS ProductSheet;
DROP TABLE IF EXISTS ProductSheetDetail;
DROP PROCEDURE IF EXISTS Product_GetList;
DROP PROCEDURE IF EXISTS Product_GetByKey;
DROP PROCEDURE IF EXISTS Product_Insert;
DROP PROCEDURE IF EXISTS Product_Update;
DROP PROCEDURE IF EXISTS Product_Save;
DROP PROCEDURE IF EXISTS Product_Delete;
DROP PROCEDURE IF EXISTS Product_IsOutsideTrackProduct;
DROP PROCEDURE IF EXISTS Product_ListByCategoryID;
DROP PROCEDURE IF EXISTS Product_ListByOutsideTrack;
DROP PROCEDURE IF EXISTS Product_ListByTypeOutsideTrack;
DROP PROCEDURE IF EXISTS Product_ListByExcludeTypeOutsideTrack;
DROP PROCEDURE IF EXISTS Product_SearchByID;
DROP PROCEDURE IF EXISTS Product_SearchByName;
DROP PROCEDURE IF EXISTS Product_SearchByIDOutsideTrack;
DROP PROCEDURE IF EXISTS Product_SearchByNameOutsideTrack;
DROP PROCEDURE IF EXISTS Product_SearchByIDTypeOutsideTrack;
DROP PROCEDURE IF EXISTS Product_SearchByNameTypeOutsideTrack;
DROP PROCEDURE IF EXISTS Store_ArrayListALL;
DROP PROCEDURE IF EXISTS Store_GetItemByKey;
DROP PROCEDURE IF EXISTS Store_AddStore;
DROP PROCEDURE IF EXISTS Store_UpdateStore;
DROP PROCEDURE IF EXISTS Store_SaveStore;
DROP PROCEDURE IF EXISTS Store_DeleteStore;
DROP PROCEDURE IF EXISTS Store_SearchByID;
DROP PROCEDURE IF EXISTS Store_SearchByName;
DROP PROCEDURE IF EXISTS SummaryStore_ArrayListALL;
DROP PROCEDURE IF EXISTS SummaryStore_GetItemByKey;
DROP PROCEDURE IF EXISTS SummaryStore_AddSummaryStore;
DROP PROCEDURE IF EXISTS SummaryStore_UpdateSummaryStore;
DROP PROCEDURE IF EXISTS SummaryStore_SaveSummaryStore;
DROP PROCEDURE IF EXISTS SummaryStore_DeleteSummaryStore;
DROP PROCEDURE IF EXISTS SummaryStore_SearchByID;
DROP PROCEDURE IF EXISTS SummaryStore_SearchByName;
DROP PROCEDURE IF EXISTS SummaryStore_Store_ArrayListALL;
DROP PROCEDURE IF EXISTS SummaryStore_Store_GetItemByKey;
DROP PROCEDURE IF EXISTS AddSummaryStore_Store;
DROP PROCEDURE IF EXISTS UpdateSummaryStore_Store;
DROP PROCEDURE IF EXISTS SaveSummaryStore_Store;
DROP PROCEDURE IF EXISTS DeleteSummaryStore_Store;
DROP PROCEDURE IF EXISTS SummaryStore_Store_ListBySummaryStoreID;
DROP PROCEDURE IF EXISTS SummaryStore_Store_ListByStoreID;
DROP PROCEDURE IF EXISTS Inventories_getList;
DROP PROCEDURE IF EXISTS Inventories_getbyPrimarykey;
DROP PROCEDURE IF EXISTS Inventories_AddNew;
DROP PROCEDURE IF EXISTS Inventories_Update;
DROP PROCEDURE IF EXISTS Inventories_Save;
DROP PROCEDURE IF EXISTS Inventories_Delete;
DROP PROCEDURE IF EXISTS Inventories_ListByStoreID;
DROP PROCEDURE IF EXISTS Inventories_SearchByProductID;
DROP PROCEDURE IF EXISTS Inventories_SearchByProductName;
DROP PROCEDURE IF EXISTS Wip_SelectAll;
DROP PROCEDURE IF EXISTS Wip_SelectByKey;
DROP PROCEDURE IF EXISTS Wip_InsertNew;
DROP PROCEDURE IF EXISTS Wip_UpdateByKey;
DROP PROCEDURE IF EXISTS Wip_SaveInsertUpdate;
DROP PROCEDURE IF EXISTS Wip_DeleteByKey;
DROP PROCEDURE IF EXISTS Wip_SelectByMonthYear;
DROP PROCEDURE IF EXISTS stockTransfer_GetAction;
DROP PROCEDURE IF EXISTS stockTransfer_GetByActive;
DROP PROCEDURE IF EXISTS stockTransfer_ListInTimePeriod;
DROP PROCEDURE IF EXISTS stockTransfer_ListByMonth_Year;
DROP PROCEDURE IF EXISTS stockTransfer_GetByID;
DROP PROCEDURE IF EXISTS stockTransfer_IsExistNumber;
DROP PROCEDURE IF EXISTS stockTransfer_AddNew;
DROP PROCEDURE IF EXISTS stockTransfer_Update;
DROP PROCEDURE IF EXISTS stockTransfer_Save;
DROP PROCEDURE IF EXISTS stockTransfer_Delete;
DROP PROCEDURE IF EXISTS stockTransfer_UpdateStatus;
DROP PROCEDURE IF EXISTS StockTransfer_GetMaxNumber;
DROP PROCEDURE IF EXISTS StockTransfer_SearchByNumber;
DROP PROCEDURE IF EXISTS StockTransfer_SearchByDate;
DROP PROCEDURE IF EXISTS StockTransfer_SearchByObjectName;
DROP PROCEDURE IF EXISTS StockTransfer_SearchByTotalAmount;
DROP PROCEDURE IF EXISTS StockTransfer_SearchByDetailAmount;
DROP PROCEDURE IF EXISTS StockTransfer_SearchByDescription;
DROP PROCEDURE IF EXISTS StockTransfer_SearchByDetailDescription;
DROP PROCEDURE IF EXISTS StockTransfer_SearchAll;
DROP PROCEDURE IF EXISTS StockTransferDetail_ArrayListALL;
DROP PROCEDURE IF EXISTS StockTransferDetail_ListAllInTimePeriod;
DROP PROCEDURE IF EXISTS StockTransferDetail_ListByStockTransferID;
DROP PROCEDURE IF EXISTS StockTransferDetail_GetItemByKey;
DROP PROCEDURE IF EXISTS StockTransferDetail_GetSumDebitAmount;
DROP PROCEDURE IF EXISTS StockTransferDetail_GetSumCreditAmount;
DROP PROCEDURE IF EXISTS StockTransferDetail_AddStockTransferDetail;
DROP PROCEDURE IF EXISTS StockTransferDetail_UpdateStockTransferDetail;
DROP PROCEDURE IF EXISTS StockTransferDetail_SaveStockTransferDetail;
DROP PROCEDURE IF EXISTS StockTransferDetail_DeleteStockTransferDetail;
DROP PROCEDURE IF EXISTS InnerImExportSelectAll;
DROP PROCEDURE IF EXISTS InnerImExport_SelectByStatus;
DROP PROCEDURE IF EXISTS report_InnerImExport_ListInTimePeriod;
DROP PROCEDURE IF EXISTS report_InnerImExport_ListByYear;
DROP PROCEDURE IF EXISTS InnerImExportSelectByInnerImExTypeID_Month_Year;
DROP PROCEDURE IF EXISTS InnerImExportListForAppotion;
DROP PROCEDURE IF EXISTS InnerImExportSelectByKey;
DROP PROCEDURE IF EXISTS InnerImExportSelectByKeyAmount;
DROP PROCEDURE IF EXISTS InnerImExportSelectByNumber;
DROP PROCEDURE IF EXISTS InnerImExportSelectAdjustInventory;
DROP PROCEDURE IF EXISTS InnerImExportSelectNewNumber;
DROP PROCEDURE IF EXISTS InnerImExportInsert;
DROP PROCEDURE IF EXISTS InnerImExportUpdate;
DROP PROCEDURE IF EXISTS InnerImExportSave;
DROP PROCEDURE IF EXISTS InnerImExportDelete;
DROP PROCEDURE IF EXISTS InnerImExport_UpdateStatus;
DROP PROCEDURE IF EXISTS InnerImExportSearchByNumber;
DROP PROCEDURE IF EXISTS InnerImExportSearchByDate;
DROP PROCEDURE IF EXISTS InnerImExportSearchByObjectName;
DROP PROCEDURE IF EXISTS InnerImExport_report_SearchByObjectID;
DROP PROCEDURE IF EXISTS InnerImExportSearchByTotalAmount;
DROP PROCEDURE IF EXISTS InnerImExportSearchByDetailAmount;
DROP PROCEDURE IF EXISTS InnerImExportSearchByDescription;
DROP PROCEDURE IF EXISTS InnerImExportSearchByDetailDescription;
DROP PROCEDURE IF EXISTS InnerImExportSearchAll;
DROP PROCEDURE IF EXISTS InnerImExportSearchAllForInvoice;
DROP PROCEDURE IF EXISTS InnerImExportListByInvoiceID;
DROP PROCEDURE IF EXISTS InnerImExportDetail_getList;
DROP PROCEDURE IF EXISTS InnerImExportDetail_ListInTimePeriod;
DROP PROCEDURE IF EXISTS InnerImExportDetail_ListByInnerImExportID;
DROP PROCEDURE IF EXISTS InnerImExportDetail_ListForAdjustInventoriesByInnerImExportID;
DROP PROCEDURE IF EXISTS InnerImExportDetail_getbyPrimarykey;
DROP PROCEDURE IF EXISTS InnerImExportDetail_GetSumDebitAmount;
DROP PROCEDURE IF EXISTS InnerImExportDetail_GetSumCreditAmount;
DROP PROCEDURE IF EXISTS InnerImExportDetail_AddNew;
DROP PROCEDURE IF EXISTS InnerImExportDetail_Update;
DROP PROCEDURE IF EXISTS InnerImExportDetail_Save;
DROP PROCEDURE IF EXISTS InnerImExportDetail_Delete;
DROP PROCEDURE IF EXISTS InnerImExportType_getList;
DROP PROCEDURE IF EXISTS InnerImExportType_getbyPrimarykey;
DROP PROCEDURE IF EXISTS InnerImExportType_AddNew;
DROP PROCEDURE IF EXISTS InnerImExportType_Update;
DROP PROCEDURE IF EXISTS InnerImExportType_Save;
DROP PROCEDURE IF EXISTS InnerImExportType_Delete;
DROP PROCEDURE IF EXISTS ProductSheet_GetAll;
DROP PROCEDURE IF EXISTS ProductSheet_ListByMonthYear;
DROP PROCEDURE IF EXISTS ListByMonth_Year;
DROP PROCEDURE IF EXISTS ProductSheet_ListByYear;
DROP PROCEDURE IF EXISTS ProductSheet_GetItemByKey;
DROP PROCEDURE IF EXISTS ProductSheet_IsExistNumber;
DROP PROCEDURE IF EXISTS ProductSheet_IsExistDate;
DROP PROCEDURE IF EXISTS ProductSheet_GetNewNumberProductSheet;
DROP PROCEDURE IF EXISTS ProductSheet_AddNew;
DROP PROCEDURE IF EXISTS ProductSheet_Update;
DROP PROCEDURE IF EXISTS ProductSheet_Save;
DROP PROCEDURE IF EXISTS ProductSheet_Delete;
DROP PROCEDURE IF EXISTS ProductSheet_UpdateStatus;
DROP PROCEDURE IF EXISTS ProductSheet_SearchByNumber;
DROP PROCEDURE IF EXISTS ProductSheet_SearchByDate;
DROP PROCEDURE IF EXISTS ProductSheet_SearchAll;
DROP PROCEDURE IF EXISTS ProductSheetDetail_GetAll;
DROP PROCEDURE IF EXISTS ProductSheetDetail_ListByMonthYear;
DROP PROCEDURE IF EXISTS ProductSheetDetail_ListByProductSheetID;
DROP PROCEDURE IF EXISTS ListByProductSheetID_GroupBy;
DROP PROCEDURE IF EXISTS ListByProductSheetID_EmployeeID;
DROP PROCEDURE IF EXISTS ProductSheetDetail_ListForNewProductSheet;
DROP PROCEDURE IF EXISTS ProductSheetDetail_GetItemByKey;
DROP PROCEDURE IF EXISTS ProductSheetDetail_AddNew;
DROP PROCEDURE IF EXISTS ProductSheetDetail_Update;
DROP PROCEDURE IF EXISTS ProductSheetDetail_Save;
DROP PROCEDURE IF EXISTS ProductSheetDetail_Delete;
DROP PROCEDURE IF EXISTS maGetInventoryByCondition;
DROP PROCEDURE IF EXISTS maGetQuantityByStockTransferID;
DROP PROCEDURE IF EXISTS maGetQuantityByInnerImExportID;
DROP PROCEDURE IF EXISTS maGetOutQuantityFromExportID;
DROP PROCEDURE IF EXISTS maGetInQuantityFromImportID;
DROP PROCEDURE IF EXISTS maGetQuantityBySaleReturnID;
DROP PROCEDURE IF EXISTS maGetSumQuantitySaleReturn;
DROP PROCEDURE IF EXISTS maGetSumQuantityExportReturn;
DROP PROCEDURE IF EXISTS maGetSumquantityConsignment;
DROP PROCEDURE IF EXISTS maspGetAvgPriceByTime;
DROP PROCEDURE IF EXISTS maGetAvgPriceByMonth;
DROP PROCEDURE IF EXISTS BookStockOfMonth;
DROP PROCEDURE IF EXISTS AvgPriceOfMonth;
DROP PROCEDURE IF EXISTS maspGetListStoreHasDataByTime;
DROP PROCEDURE IF EXISTS maspGetListProductHasDataByStoreID_Time;
DROP PROCEDURE IF EXISTS maspGetProductListToAdjustInventory;

CREATE TABLE Product (
  ID VARCHAR(50) NOT NULL PRIMARY KEY,
  Name VARCHAR(255) NULL,
  CategoryID VARCHAR(50) NULL,
  Type INT NOT NULL DEFAULT 0,
  OutsideTrack BOOLEAN NOT NULL DEFAULT FALSE
);
CREATE TABLE Store (
  ID VARCHAR(50) NOT NULL PRIMARY KEY,
  Name VARCHAR(255) NULL
);
-- Store groups and the stores in them.
CREATE TABLE SummaryStore (
  ID VARCHAR(50) NOT NULL PRIMARY KEY,
  Name VARCHAR(255) NULL
);
CREATE TABLE SummaryStore_Store (
  SummaryStoreID VARCHAR(50) NOT NULL,
  StoreID VARCHAR(50) NOT NULL,
  PRIMARY KEY (SummaryStoreID, StoreID)
);
-- Opening stock of a product in a store at the start of a year.
CREATE TABLE Inventories (
  StoreID VARCHAR(50) NOT NULL,
  ProductID VARCHAR(50) NOT NULL,
  Year INT NOT NULL,
  Quantity DOUBLE NOT NULL DEFAULT 0,
  Amount DOUBLE NOT NULL DEFAULT 0,
  PRIMARY KEY (StoreID, ProductID, Year)
);
-- Work in progress of a product in a store, kept per year for the month it was taken.
CREATE TABLE Wip (
  StoreID VARCHAR(50) NOT NULL,
  ProductID VARCHAR(50) NOT NULL,
  Year INT NOT NULL,
  Month INT NULL,
  Quantity DOUBLE NOT NULL DEFAULT 0,
  Amount DOUBLE NOT NULL DEFAULT 0,
  PRIMARY KEY (StoreID, ProductID, Year)
);
-- Stock transfers: goods leave FromStoreID and enter ToStoreID.
CREATE TABLE StockTransfer (
  ID VARCHAR(50) NOT NULL PRIMARY KEY,
  Number VARCHAR(50) NULL,
  Date DATETIME NULL,
  FromStoreID VARCHAR(50) NULL,
  ToStoreID VARCHAR(50) NULL,
  ObjectName VARCHAR(255) NULL,
  Description VARCHAR(500) NULL,
  Status INT NULL
);
CREATE TABLE StockTransferDetail (
  ID VARCHAR(50) NOT NULL PRIMARY KEY,
  StockTransferID VARCHAR(50) NOT NULL,
  ProductID VARCHAR(50) NULL,
  Quantity DOUBLE NOT NULL DEFAULT 0,
  Price DOUBLE NOT NULL DEFAULT 0,
  CurrencyID VARCHAR(10) NULL,
  Amount DOUBLE NOT NULL DEFAULT 0,
  ConvertedAmount DOUBLE NOT NULL DEFAULT 0,
  DebitAccount VARCHAR(20) NULL,
  DebitDetail1 VARCHAR(50) NULL,
  DebitDetail2 VARCHAR(50) NULL,
  CreditAccount VARCHAR(20) NULL,
  CreditDetail1 VARCHAR(50) NULL,
  CreditDetail2 VARCHAR(50) NULL,
  Description VARCHAR(500) NULL
);
-- Kinds of inner voucher: a receipt into the store (IsImport) or an issue out of it.
CREATE TABLE InnerImExportType (
  ID INT NOT NULL PRIMARY KEY,
  Name VARCHAR(255) NULL,
  IsImport BOOLEAN NOT NULL DEFAULT FALSE
);
CREATE TABLE InnerImExport (
  ID VARCHAR(50) NOT NULL PRIMARY KEY,
  InnerImExTypeID INT NULL,
  Number VARCHAR(50) NULL,
  Date DATETIME NULL,
  StoreID VARCHAR(50) NULL,
  ObjectID VARCHAR(50) NULL,
  ObjectName VARCHAR(255) NULL,
  Description VARCHAR(500) NULL,
  InvoiceID VARCHAR(50) NULL,
  IsAdjustInventory BOOLEAN NOT NULL DEFAULT FALSE,
  Status INT NULL
);
CREATE TABLE InnerImExportDetail (
  ID VARCHAR(50) NOT NULL PRIMARY KEY,
  InnerImExportID VARCHAR(50) NOT NULL,
  ProductID VARCHAR(50) NULL,
  Quantity DOUBLE NOT NULL DEFAULT 0,
  Price DOUBLE NOT NULL DEFAULT 0,
  CurrencyID VARCHAR(10) NULL,
  Amount DOUBLE NOT NULL DEFAULT 0,
  ConvertedAmount DOUBLE NOT NULL DEFAULT 0,
  DebitAccount VARCHAR(20) NULL,
  DebitDetail1 VARCHAR(50) NULL,
  DebitDetail2 VARCHAR(50) NULL,
  CreditAccount VARCHAR(20) NULL,
  CreditDetail1 VARCHAR(50) NULL,
  CreditDetail2 VARCHAR(50) NULL,
  Description VARCHAR(500) NULL
);
-- Production sheets: what each employee made, per sheet kind (Sign).
CREATE TABLE ProductSheet (
  ID VARCHAR(50) NOT NULL PRIMARY KEY,
  Number VARCHAR(50) NULL,
  Date DATETIME NULL,
  Sign VARCHAR(20) NULL,
  Description VARCHAR(500) NULL,
  UserID VARCHAR(50) NULL,
  Status INT NULL
);
CREATE TABLE ProductSheetDetail (
  ID VARCHAR(50) NOT NULL PRIMARY KEY,
  ProductSheetID VARCHAR(50) NOT NULL,
  EmployeeID VARCHAR(50) NULL,
  ProductID VARCHAR(50) NULL,
  Quantity DOUBLE NOT NULL DEFAULT 0,
  Price DOUBLE NOT NULL DEFAULT 0,
  Amount DOUBLE NOT NULL DEFAULT 0
);

-- The vouchers with the total of their lines, as their lists and searches show them.
CREATE VIEW StockTransferView AS
  SELECT h.*, (SELECT COALESCE(SUM(d.Amount), 0) FROM StockTransferDetail d WHERE d.StockTransferID = h.ID) AS TotalAmount
  FROM StockTransfer h;
CREATE VIEW InnerImExportView AS
  SELECT h.*, (SELECT COALESCE(SUM(d.Amount), 0) FROM InnerImExportDetail d WHERE d.InnerImExportID = h.ID) AS TotalAmount
  FROM InnerImExport h;

-- StockMove, every stock movement of an active voucher, is defined in db/50_trade.sql.

DELIMITER //
-- Products. OutsideTrack marks the products whose stock is not tracked.
CREATE PROCEDURE Product_GetList()
  SELECT * FROM Product ORDER BY ID //
CREATE PROCEDURE Product_GetByKey(p_ID VARCHAR(50))
  SELECT * FROM Product WHERE ID = p_ID //
CREATE PROCEDURE Product_Insert(p_ID VARCHAR(50), p_Name VARCHAR(255), p_CategoryID VARCHAR(50), p_Type INT, p_OutsideTrack BOOLEAN)
  INSERT INTO Product (ID, Name, CategoryID, Type, OutsideTrack) VALUES (p_ID, p_Name, p_CategoryID, p_Type, p_OutsideTrack) //
CREATE PROCEDURE Product_Update(p_ID VARCHAR(50), p_Name VARCHAR(255), p_CategoryID VARCHAR(50), p_Type INT, p_OutsideTrack BOOLEAN)
  UPDATE Product SET Name = p_Name, CategoryID = p_CategoryID, Type = p_Type, OutsideTrack = p_OutsideTrack WHERE ID = p_ID //
CREATE PROCEDURE Product_Save(p_ID VARCHAR(50), p_Name VARCHAR(255), p_CategoryID VARCHAR(50), p_Type INT, p_OutsideTrack BOOLEAN)
  INSERT INTO Product (ID, Name, CategoryID, Type, OutsideTrack) VALUES (p_ID, p_Name, p_CategoryID, p_Type, p_OutsideTrack)
  ON DUPLICATE KEY UPDATE Name = p_Name, CategoryID = p_CategoryID, Type = p_Type, OutsideTrack = p_OutsideTrack //
CREATE PROCEDURE Product_Delete(p_ID VARCHAR(50))
  DELETE FROM Product WHERE ID = p_ID //
CREATE PROCEDURE Product_IsOutsideTrackProduct(p_ID VARCHAR(50))
  SELECT ID FROM Product WHERE ID = p_ID AND OutsideTrack //
CREATE PROCEDURE Product_ListByCategoryID(p_CategoryID VARCHAR(50))
  SELECT * FROM Product WHERE CategoryID = p_CategoryID ORDER BY ID //
CREATE PROCEDURE Product_ListByOutsideTrack(p_OutsideTrack BOOLEAN)
  SELECT * FROM Product WHERE OutsideTrack = p_OutsideTrack ORDER BY ID //
CREATE PROCEDURE Product_ListByTypeOutsideTrack(p_Type INT, p_OutsideTrack BOOLEAN)
  SELECT * FROM Product WHERE Type = p_Type AND OutsideTrack = p_OutsideTrack ORDER BY ID //
CREATE PROCEDURE Product_ListByExcludeTypeOutsideTrack(p_Type INT, p_OutsideTrack BOOLEAN)
  SELECT * FROM Product WHERE Type <> p_Type AND OutsideTrack = p_OutsideTrack ORDER BY ID //
CREATE PROCEDURE Product_SearchByID(p_ID VARCHAR(50))
  SELECT * FROM Product WHERE ID LIKE CONCAT('%', p_ID, '%') ORDER BY ID //
CREATE PROCEDURE Product_SearchByName(p_Name VARCHAR(255))
  SELECT * FROM Product WHERE Name LIKE CONCAT('%', p_Name, '%') ORDER BY ID //
CREATE PROCEDURE Product_SearchByIDOutsideTrack(p_ID VARCHAR(50), p_OutsideTrack BOOLEAN)
  SELECT * FROM Product WHERE ID LIKE CONCAT('%', p_ID, '%') AND OutsideTrack = p_OutsideTrack ORDER BY ID //
CREATE PROCEDURE Product_SearchByNameOutsideTrack(p_Name VARCHAR(255), p_OutsideTrack BOOLEAN)
  SELECT * FROM Product WHERE Name LIKE CONCAT('%', p_Name, '%') AND OutsideTrack = p_OutsideTrack ORDER BY ID //
CREATE PROCEDURE Product_SearchByIDTypeOutsideTrack(p_ID VARCHAR(50), p_Type INT, p_OutsideTrack BOOLEAN)
  SELECT * FROM Product WHERE ID LIKE CONCAT('%', p_ID, '%') AND Type = p_Type AND OutsideTrack = p_OutsideTrack ORDER BY ID //
CREATE PROCEDURE Product_SearchByNameTypeOutsideTrack(p_Name VARCHAR(255), p_Type INT, p_OutsideTrack BOOLEAN)
  SELECT * FROM Product WHERE Name LIKE CONCAT('%', p_Name, '%') AND Type = p_Type AND OutsideTrack = p_OutsideTrack ORDER BY ID //

-- Stores and store groups.
CREATE PROCEDURE Store_ArrayListALL()
  SELECT * FROM Store ORDER BY ID //
CREATE PROCEDURE Store_GetItemByKey(p_ID VARCHAR(50))
  SELECT * FROM Store WHERE ID = p_ID //
CREATE PROCEDURE Store_AddStore(p_ID VARCHAR(50), p_Name VARCHAR(255))
  INSERT INTO Store (ID, Name) VALUES (p_ID, p_Name) //
CREATE PROCEDURE Store_UpdateStore(p_ID VARCHAR(50), p_Name VARCHAR(255))
  UPDATE Store SET Name = p_Name WHERE ID = p_ID //
CREATE PROCEDURE Store_SaveStore(p_ID VARCHAR(50), p_Name VARCHAR(255))
  INSERT INTO Store (ID, Name) VALUES (p_ID, p_Name) ON DUPLICATE KEY UPDATE Name = p_Name //
CREATE PROCEDURE Store_DeleteStore(p_ID VARCHAR(50))
  DELETE FROM Store WHERE ID = p_ID //
CREATE PROCEDURE Store_SearchByID(p_ID VARCHAR(50))
  SELECT * FROM Store WHERE ID LIKE CONCAT('%', p_ID, '%') ORDER BY ID //
CREATE PROCEDURE Store_SearchByName(p_Name VARCHAR(255))
  SELECT * FROM Store WHERE Name LIKE CONCAT('%', p_Name, '%') ORDER BY ID //
CREATE PROCEDURE SummaryStore_ArrayListALL()
  SELECT * FROM SummaryStore ORDER BY ID //
CREATE PROCEDURE SummaryStore_GetItemByKey(p_ID VARCHAR(50))
  SELECT * FROM SummaryStore WHERE ID = p_ID //
CREATE PROCEDURE SummaryStore_AddSummaryStore(p_ID VARCHAR(50), p_Name VARCHAR(255))
  INSERT INTO SummaryStore (ID, Name) VALUES (p_ID, p_Name) //
CREATE PROCEDURE SummaryStore_UpdateSummaryStore(p_ID VARCHAR(50), p_Name VARCHAR(255))
  UPDATE SummaryStore SET Name = p_Name WHERE ID = p_ID //
CREATE PROCEDURE SummaryStore_SaveSummaryStore(p_ID VARCHAR(50), p_Name VARCHAR(255))
  INSERT INTO SummaryStore (ID, Name) VALUES (p_ID, p_Name) ON DUPLICATE KEY UPDATE Name = p_Name //
-- A group goes with its members.
CREATE PROCEDURE SummaryStore_DeleteSummaryStore(p_ID VARCHAR(50))
BEGIN
  DELETE FROM SummaryStore_Store WHERE SummaryStoreID = p_ID;
  DELETE FROM SummaryStore WHERE ID = p_ID;
END //
CREATE PROCEDURE SummaryStore_SearchByID(p_ID VARCHAR(50))
  SELECT * FROM SummaryStore WHERE ID LIKE CONCAT('%', p_ID, '%') ORDER BY ID //
CREATE PROCEDURE SummaryStore_SearchByName(p_Name VARCHAR(255))
  SELECT * FROM SummaryStore WHERE Name LIKE CONCAT('%', p_Name, '%') ORDER BY ID //
CREATE PROCEDURE SummaryStore_Store_ArrayListALL()
  SELECT * FROM SummaryStore_Store ORDER BY SummaryStoreID, StoreID //
CREATE PROCEDURE SummaryStore_Store_GetItemByKey(p_SummaryStoreID VARCHAR(50), p_StoreID VARCHAR(50))
  SELECT * FROM SummaryStore_Store WHERE SummaryStoreID = p_SummaryStoreID AND StoreID = p_StoreID //
CREATE PROCEDURE AddSummaryStore_Store(p_SummaryStoreID VARCHAR(50), p_StoreID VARCHAR(50))
  INSERT INTO SummaryStore_Store (SummaryStoreID, StoreID) VALUES (p_SummaryStoreID, p_StoreID) //
-- A link is all key: there is nothing else to change.
CREATE PROCEDURE UpdateSummaryStore_Store(p_SummaryStoreID VARCHAR(50), p_StoreID VARCHAR(50))
  UPDATE SummaryStore_Store SET StoreID = p_StoreID WHERE SummaryStoreID = p_SummaryStoreID AND StoreID = p_StoreID //
CREATE PROCEDURE SaveSummaryStore_Store(p_SummaryStoreID VARCHAR(50), p_StoreID VARCHAR(50))
  INSERT IGNORE INTO SummaryStore_Store (SummaryStoreID, StoreID) VALUES (p_SummaryStoreID, p_StoreID) //
CREATE PROCEDURE DeleteSummaryStore_Store(p_SummaryStoreID VARCHAR(50), p_StoreID VARCHAR(50))
  DELETE FROM SummaryStore_Store WHERE SummaryStoreID = p_SummaryStoreID AND StoreID = p_StoreID //
CREATE PROCEDURE SummaryStore_Store_ListBySummaryStoreID(p_SummaryStoreID VARCHAR(50))
  SELECT * FROM SummaryStore_Store WHERE SummaryStoreID = p_SummaryStoreID ORDER BY StoreID //
CREATE PROCEDURE SummaryStore_Store_ListByStoreID(p_StoreID VARCHAR(50))
  SELECT * FROM SummaryStore_Store WHERE StoreID = p_StoreID ORDER BY SummaryStoreID //

-- Opening stock.
CREATE PROCEDURE Inventories_getList()
  SELECT * FROM Inventories ORDER BY StoreID, ProductID, Year //
CREATE PROCEDURE Inventories_getbyPrimarykey(p_StoreID VARCHAR(50), p_ProductID VARCHAR(50), p_Year INT)
  SELECT * FROM Inventories WHERE StoreID = p_StoreID AND ProductID = p_ProductID AND Year = p_Year //
CREATE PROCEDURE Inventories_AddNew(p_StoreID VARCHAR(50), p_ProductID VARCHAR(50), p_Year INT, p_Quantity DOUBLE, p_Amount DOUBLE)
  INSERT INTO Inventories (StoreID, ProductID, Year, Quantity, Amount) VALUES (p_StoreID, p_ProductID, p_Year, p_Quantity, p_Amount) //
CREATE PROCEDURE Inventories_Update(p_StoreID VARCHAR(50), p_ProductID VARCHAR(50), p_Year INT, p_Quantity DOUBLE, p_Amount DOUBLE)
  UPDATE Inventories SET Quantity = p_Quantity, Amount = p_Amount
  WHERE StoreID = p_StoreID AND ProductID = p_ProductID AND Year = p_Year //
CREATE PROCEDURE Inventories_Save(p_StoreID VARCHAR(50), p_ProductID VARCHAR(50), p_Year INT, p_Quantity DOUBLE, p_Amount DOUBLE)
  INSERT INTO Inventories (StoreID, ProductID, Year, Quantity, Amount) VALUES (p_StoreID, p_ProductID, p_Year, p_Quantity, p_Amount)
  ON DUPLICATE KEY UPDATE Quantity = p_Quantity, Amount = p_Amount //
CREATE PROCEDURE Inventories_Delete(p_StoreID VARCHAR(50), p_ProductID VARCHAR(50), p_Year INT)
  DELETE FROM Inventories WHERE StoreID = p_StoreID AND ProductID = p_ProductID AND Year = p_Year //
CREATE PROCEDURE Inventories_ListByStoreID(p_StoreID VARCHAR(50), p_Year INT)
  SELECT i.*, p.Name AS ProductName FROM Inventories i LEFT JOIN Product p ON p.ID = i.ProductID
  WHERE i.StoreID = p_StoreID AND i.Year = p_Year ORDER BY i.ProductID //
CREATE PROCEDURE Inventories_SearchByProductID(p_StoreID VARCHAR(50), p_Year INT, p_search VARCHAR(255))
  SELECT i.*, p.Name AS ProductName FROM Inventories i LEFT JOIN Product p ON p.ID = i.ProductID
  WHERE i.StoreID = p_StoreID AND i.Year = p_Year AND i.ProductID LIKE CONCAT('%', p_search, '%') ORDER BY i.ProductID //
CREATE PROCEDURE Inventories_SearchByProductName(p_StoreID VARCHAR(50), p_Year INT, p_search VARCHAR(255))
  SELECT i.*, p.Name AS ProductName FROM Inventories i LEFT JOIN Product p ON p.ID = i.ProductID
  WHERE i.StoreID = p_StoreID AND i.Year = p_Year AND p.Name LIKE CONCAT('%', p_search, '%') ORDER BY i.ProductID //

-- Work in progress.
CREATE PROCEDURE Wip_SelectAll()
  SELECT * FROM Wip ORDER BY StoreID, ProductID, Year //
CREATE PROCEDURE Wip_SelectByKey(p_StoreID VARCHAR(50), p_ProductID VARCHAR(50), p_Year INT)
  SELECT * FROM Wip WHERE StoreID = p_StoreID AND ProductID = p_ProductID AND Year = p_Year //
CREATE PROCEDURE Wip_InsertNew(p_StoreID VARCHAR(50), p_ProductID VARCHAR(50), p_Year INT, p_Month INT, p_Quantity DOUBLE, p_Amount DOUBLE)
  INSERT INTO Wip (StoreID, ProductID, Year, Month, Quantity, Amount) VALUES (p_StoreID, p_ProductID, p_Year, p_Month, p_Quantity, p_Amount) //
CREATE PROCEDURE Wip_UpdateByKey(p_StoreID VARCHAR(50), p_ProductID VARCHAR(50), p_Year INT, p_Month INT, p_Quantity DOUBLE, p_Amount DOUBLE)
  UPDATE Wip SET Month = p_Month, Quantity = p_Quantity, Amount = p_Amount
  WHERE StoreID = p_StoreID AND ProductID = p_ProductID AND Year = p_Year //
CREATE PROCEDURE Wip_SaveInsertUpdate(p_StoreID VARCHAR(50), p_ProductID VARCHAR(50), p_Year INT, p_Month INT, p_Quantity DOUBLE, p_Amount DOUBLE)
  INSERT INTO Wip (StoreID, ProductID, Year, Month, Quantity, Amount) VALUES (p_StoreID, p_ProductID, p_Year, p_Month, p_Quantity, p_Amount)
  ON DUPLICATE KEY UPDATE Month = p_Month, Quantity = p_Quantity, Amount = p_Amount //
CREATE PROCEDURE Wip_DeleteByKey(p_StoreID VARCHAR(50), p_ProductID VARCHAR(50), p_Year INT)
  DELETE FROM Wip WHERE StoreID = p_StoreID AND ProductID = p_ProductID AND Year = p_Year //
CREATE PROCEDURE Wip_SelectByMonthYear(p_Month INT, p_Year INT)
  SELECT * FROM Wip WHERE Month = p_Month AND Year = p_Year ORDER BY StoreID, ProductID //

-- Stock transfers.
CREATE PROCEDURE stockTransfer_GetAction()
  SELECT * FROM StockTransferView ORDER BY Date, Number //
CREATE PROCEDURE stockTransfer_GetByActive()
  SELECT * FROM StockTransferView WHERE Status = 1 ORDER BY Date, Number //
CREATE PROCEDURE stockTransfer_ListInTimePeriod(p_FromDate DATETIME, p_ToDate DATETIME)
  SELECT * FROM StockTransferView WHERE Date >= DATE(p_FromDate) AND Date < DATE(p_ToDate) + INTERVAL 1 DAY ORDER BY Date, Number //
CREATE PROCEDURE stockTransfer_ListByMonth_Year(p_Month INT, p_Year INT)
  SELECT * FROM StockTransferView WHERE MONTH(Date) = p_Month AND YEAR(Date) = p_Year ORDER BY Date, Number //
CREATE PROCEDURE stockTransfer_GetByID(p_ID VARCHAR(50))
  SELECT * FROM StockTransferView WHERE ID = p_ID //
CREATE PROCEDURE stockTransfer_IsExistNumber(p_Number VARCHAR(50))
  SELECT ID FROM StockTransfer WHERE Number = p_Number //
-- A new voucher is active unless the caller says otherwise; its status changes by UpdateStatus.
CREATE PROCEDURE stockTransfer_AddNew(p_ID VARCHAR(50), p_Number VARCHAR(50), p_Date DATETIME, p_FromStoreID VARCHAR(50),
    p_ToStoreID VARCHAR(50), p_ObjectName VARCHAR(255), p_Description VARCHAR(500), p_Status INT)
  INSERT INTO StockTransfer (ID, Number, Date, FromStoreID, ToStoreID, ObjectName, Description, Status)
  VALUES (p_ID, p_Number, p_Date, p_FromStoreID, p_ToStoreID, p_ObjectName, p_Description, COALESCE(p_Status, 1)) //
CREATE PROCEDURE stockTransfer_Update(p_ID VARCHAR(50), p_Number VARCHAR(50), p_Date DATETIME, p_FromStoreID VARCHAR(50),
    p_ToStoreID VARCHAR(50), p_ObjectName VARCHAR(255), p_Description VARCHAR(500))
  UPDATE StockTransfer SET Number = p_Number, Date = p_Date, FromStoreID = p_FromStoreID, ToStoreID = p_ToStoreID,
    ObjectName = p_ObjectName, Description = p_Description WHERE ID = p_ID //
CREATE PROCEDURE stockTransfer_Save(p_ID VARCHAR(50), p_Number VARCHAR(50), p_Date DATETIME, p_FromStoreID VARCHAR(50),
    p_ToStoreID VARCHAR(50), p_ObjectName VARCHAR(255), p_Description VARCHAR(500), p_Status INT)
  INSERT INTO StockTransfer (ID, Number, Date, FromStoreID, ToStoreID, ObjectName, Description, Status)
  VALUES (p_ID, p_Number, p_Date, p_FromStoreID, p_ToStoreID, p_ObjectName, p_Description, COALESCE(p_Status, 1))
  ON DUPLICATE KEY UPDATE Number = p_Number, Date = p_Date, FromStoreID = p_FromStoreID, ToStoreID = p_ToStoreID,
    ObjectName = p_ObjectName, Description = p_Description //
-- A voucher goes with its lines.
CREATE PROCEDURE stockTransfer_Delete(p_ID VARCHAR(50))
BEGIN
  DELETE FROM StockTransferDetail WHERE StockTransferID = p_ID;
  DELETE FROM StockTransfer WHERE ID = p_ID;
END //
CREATE PROCEDURE stockTransfer_UpdateStatus(p_ID VARCHAR(50), p_Status INT)
  UPDATE StockTransfer SET Status = p_Status WHERE ID = p_ID //
CREATE PROCEDURE StockTransfer_GetMaxNumber(p_Month INT, p_Year INT)
  SELECT MAX(Number) AS MaxNumber FROM StockTransfer WHERE MONTH(Date) = p_Month AND YEAR(Date) = p_Year //
-- The searches look in one month; amounts match as text containing the search.
CREATE PROCEDURE StockTransfer_SearchByNumber(p_Month INT, p_Year INT, p_Param VARCHAR(255))
  SELECT * FROM StockTransferView WHERE MONTH(Date) = p_Month AND YEAR(Date) = p_Year
  AND Number LIKE CONCAT('%', p_Param, '%') ORDER BY Date, Number //
CREATE PROCEDURE StockTransfer_SearchByDate(p_Month INT, p_Year INT, p_Param DATETIME)
  SELECT * FROM StockTransferView WHERE MONTH(Date) = p_Month AND YEAR(Date) = p_Year
  AND DATE(Date) = DATE(p_Param) ORDER BY Date, Number //
CREATE PROCEDURE StockTransfer_SearchByObjectName(p_Month INT, p_Year INT, p_Param VARCHAR(255))
  SELECT * FROM StockTransferView WHERE MONTH(Date) = p_Month AND YEAR(Date) = p_Year
  AND ObjectName LIKE CONCAT('%', p_Param, '%') ORDER BY Date, Number //
CREATE PROCEDURE StockTransfer_SearchByTotalAmount(p_Month INT, p_Year INT, p_Param VARCHAR(255))
  SELECT * FROM StockTransferView WHERE MONTH(Date) = p_Month AND YEAR(Date) = p_Year
  AND CAST(TotalAmount AS CHAR) LIKE CONCAT('%', p_Param, '%') ORDER BY Date, Number //
CREATE PROCEDURE StockTransfer_SearchByDetailAmount(p_Month INT, p_Year INT, p_Param VARCHAR(255))
  SELECT * FROM StockTransferView h WHERE MONTH(Date) = p_Month AND YEAR(Date) = p_Year
  AND EXISTS (SELECT 1 FROM StockTransferDetail d WHERE d.StockTransferID = h.ID AND CAST(d.Amount AS CHAR) LIKE CONCAT('%', p_Param, '%'))
  ORDER BY Date, Number //
CREATE PROCEDURE StockTransfer_SearchByDescription(p_Month INT, p_Year INT, p_Param VARCHAR(255))
  SELECT * FROM StockTransferView WHERE MONTH(Date) = p_Month AND YEAR(Date) = p_Year
  AND Description LIKE CONCAT('%', p_Param, '%') ORDER BY Date, Number //
CREATE PROCEDURE StockTransfer_SearchByDetailDescription(p_Month INT, p_Year INT, p_Param VARCHAR(255))
  SELECT * FROM StockTransferView h WHERE MONTH(Date) = p_Month AND YEAR(Date) = p_Year
  AND EXISTS (SELECT 1 FROM StockTransferDetail d WHERE d.StockTransferID = h.ID AND d.Description LIKE CONCAT('%', p_Param, '%'))
  ORDER BY Date, Number //
CREATE PROCEDURE StockTransfer_SearchAll(p_Month INT, p_Year INT, p_Param VARCHAR(255))
  SELECT * FROM StockTransferView h WHERE MONTH(Date) = p_Month AND YEAR(Date) = p_Year
  AND (Number LIKE CONCAT('%', p_Param, '%') OR ObjectName LIKE CONCAT('%', p_Param, '%')
    OR Description LIKE CONCAT('%', p_Param, '%') OR CAST(TotalAmount AS CHAR) LIKE CONCAT('%', p_Param, '%')
    OR EXISTS (SELECT 1 FROM StockTransferDetail d WHERE d.StockTransferID = h.ID
      AND (d.Description LIKE CONCAT('%', p_Param, '%') OR CAST(d.Amount AS CHAR) LIKE CONCAT('%', p_Param, '%'))))
  ORDER BY Date, Number //

CREATE PROCEDURE StockTransferDetail_ArrayListALL()
  SELECT * FROM StockTransferDetail ORDER BY StockTransferID, ID //
CREATE PROCEDURE StockTransferDetail_ListAllInTimePeriod(p_fromDate DATETIME, p_toDate DATETIME)
  SELECT d.*, h.Number, h.Date, h.FromStoreID, h.ToStoreID FROM StockTransferDetail d JOIN StockTransfer h ON h.ID = d.StockTransferID
  WHERE h.Date >= DATE(p_fromDate) AND h.Date < DATE(p_toDate) + INTERVAL 1 DAY ORDER BY h.Date, h.Number, d.ID //
CREATE PROCEDURE StockTransferDetail_ListByStockTransferID(p_StockTransferID VARCHAR(50))
  SELECT d.*, p.Name AS ProductName FROM StockTransferDetail d LEFT JOIN Product p ON p.ID = d.ProductID
  WHERE d.StockTransferID = p_StockTransferID ORDER BY d.ID //
CREATE PROCEDURE StockTransferDetail_GetItemByKey(p_ID VARCHAR(50))
  SELECT * FROM StockTransferDetail WHERE ID = p_ID //
-- The sums of the voucher's lines that post to one account and its objects.
CREATE PROCEDURE StockTransferDetail_GetSumDebitAmount(p_stockTransferID VARCHAR(50), p_debitAccount VARCHAR(20),
    p_debitDetail1 VARCHAR(50), p_debitDetail2 VARCHAR(50))
  SELECT COALESCE(SUM(Amount), 0) FROM StockTransferDetail WHERE StockTransferID = p_stockTransferID
  AND DebitAccount = p_debitAccount AND DebitDetail1 <=> p_debitDetail1 AND DebitDetail2 <=> p_debitDetail2 //
CREATE PROCEDURE StockTransferDetail_GetSumCreditAmount(p_stockTransferID VARCHAR(50), p_creditAccount VARCHAR(20),
    p_CreditDetail1 VARCHAR(50), p_CreditDetail2 VARCHAR(50))
  SELECT COALESCE(SUM(Amount), 0) FROM StockTransferDetail WHERE StockTransferID = p_stockTransferID
  AND CreditAccount = p_creditAccount AND CreditDetail1 <=> p_CreditDetail1 AND CreditDetail2 <=> p_CreditDetail2 //
CREATE PROCEDURE StockTransferDetail_AddStockTransferDetail(p_ID VARCHAR(50), p_StockTransferID VARCHAR(50), p_ProductID VARCHAR(50),
    p_Quantity DOUBLE, p_Price DOUBLE, p_CurrencyID VARCHAR(10), p_Amount DOUBLE, p_ConvertedAmount DOUBLE,
    p_DebitAccount VARCHAR(20), p_DebitDetail1 VARCHAR(50), p_DebitDetail2 VARCHAR(50),
    p_CreditAccount VARCHAR(20), p_CreditDetail1 VARCHAR(50), p_CreditDetail2 VARCHAR(50), p_Description VARCHAR(500))
  INSERT INTO StockTransferDetail (ID, StockTransferID, ProductID, Quantity, Price, CurrencyID, Amount, ConvertedAmount,
    DebitAccount, DebitDetail1, DebitDetail2, CreditAccount, CreditDetail1, CreditDetail2, Description)
  VALUES (p_ID, p_StockTransferID, p_ProductID, p_Quantity, p_Price, p_CurrencyID, p_Amount, p_ConvertedAmount,
    p_DebitAccount, p_DebitDetail1, p_DebitDetail2, p_CreditAccount, p_CreditDetail1, p_CreditDetail2, p_Description) //
CREATE PROCEDURE StockTransferDetail_UpdateStockTransferDetail(p_ID VARCHAR(50), p_StockTransferID VARCHAR(50), p_ProductID VARCHAR(50),
    p_Quantity DOUBLE, p_Price DOUBLE, p_CurrencyID VARCHAR(10), p_Amount DOUBLE, p_ConvertedAmount DOUBLE,
    p_DebitAccount VARCHAR(20), p_DebitDetail1 VARCHAR(50), p_DebitDetail2 VARCHAR(50),
    p_CreditAccount VARCHAR(20), p_CreditDetail1 VARCHAR(50), p_CreditDetail2 VARCHAR(50), p_Description VARCHAR(500))
  UPDATE StockTransferDetail SET StockTransferID = p_StockTransferID, ProductID = p_ProductID, Quantity = p_Quantity,
    Price = p_Price, CurrencyID = p_CurrencyID, Amount = p_Amount, ConvertedAmount = p_ConvertedAmount,
    DebitAccount = p_DebitAccount, DebitDetail1 = p_DebitDetail1, DebitDetail2 = p_DebitDetail2,
    CreditAccount = p_CreditAccount, CreditDetail1 = p_CreditDetail1, CreditDetail2 = p_CreditDetail2,
    Description = p_Description WHERE ID = p_ID //
CREATE PROCEDURE StockTransferDetail_SaveStockTransferDetail(p_ID VARCHAR(50), p_StockTransferID VARCHAR(50), p_ProductID VARCHAR(50),
    p_Quantity DOUBLE, p_Price DOUBLE, p_CurrencyID VARCHAR(10), p_Amount DOUBLE, p_ConvertedAmount DOUBLE,
    p_DebitAccount VARCHAR(20), p_DebitDetail1 VARCHAR(50), p_DebitDetail2 VARCHAR(50),
    p_CreditAccount VARCHAR(20), p_CreditDetail1 VARCHAR(50), p_CreditDetail2 VARCHAR(50), p_Description VARCHAR(500))
  REPLACE INTO StockTransferDetail (ID, StockTransferID, ProductID, Quantity, Price, CurrencyID, Amount, ConvertedAmount,
    DebitAccount, DebitDetail1, DebitDetail2, CreditAccount, CreditDetail1, CreditDetail2, Description)
  VALUES (p_ID, p_StockTransferID, p_ProductID, p_Quantity, p_Price, p_CurrencyID, p_Amount, p_ConvertedAmount,
    p_DebitAccount, p_DebitDetail1, p_DebitDetail2, p_CreditAccount, p_CreditDetail1, p_CreditDetail2, p_Description) //
CREATE PROCEDURE StockTransferDetail_DeleteStockTransferDetail(p_ID VARCHAR(50))
  DELETE FROM StockTransferDetail WHERE ID = p_ID //

-- Inner receipts and issues. The Bus names whole procedures.
CREATE PROCEDURE InnerImExportSelectAll()
  SELECT * FROM InnerImExportView ORDER BY Date, Number //
CREATE PROCEDURE InnerImExport_SelectByStatus()
  SELECT * FROM InnerImExportView WHERE Status = 1 ORDER BY Date, Number //
CREATE PROCEDURE report_InnerImExport_ListInTimePeriod(p_fromDate DATETIME, p_toDate DATETIME)
  SELECT * FROM InnerImExportView WHERE Date >= DATE(p_fromDate) AND Date < DATE(p_toDate) + INTERVAL 1 DAY ORDER BY Date, Number //
CREATE PROCEDURE report_InnerImExport_ListByYear(p_year INT)
  SELECT * FROM InnerImExportView WHERE YEAR(Date) = p_year ORDER BY Date, Number //
CREATE PROCEDURE InnerImExportSelectByInnerImExTypeID_Month_Year(p_InnerImExTypeID INT, p_month INT, p_year INT)
  SELECT * FROM InnerImExportView WHERE InnerImExTypeID = p_InnerImExTypeID AND MONTH(Date) = p_month AND YEAR(Date) = p_year
  ORDER BY Date, Number //
CREATE PROCEDURE InnerImExportListForAppotion(p_InnerImExTypeID INT, p_year INT)
  SELECT * FROM InnerImExportView WHERE InnerImExTypeID = p_InnerImExTypeID AND YEAR(Date) = p_year ORDER BY Date, Number //
CREATE PROCEDURE InnerImExportSelectByKey(p_ID VARCHAR(50))
  SELECT * FROM InnerImExportView WHERE ID = p_ID //
CREATE PROCEDURE InnerImExportSelectByKeyAmount(p_ID VARCHAR(50))
  SELECT TotalAmount FROM InnerImExportView WHERE ID = p_ID //
CREATE PROCEDURE InnerImExportSelectByNumber(p_InnerImExTypeID INT, p_Number VARCHAR(50))
  SELECT ID FROM InnerImExport WHERE InnerImExTypeID = p_InnerImExTypeID AND Number = p_Number //
-- The stock count adjustment voucher of a kind and month.
CREATE PROCEDURE InnerImExportSelectAdjustInventory(p_InnerImExTypeID INT, p_month INT, p_year INT)
  SELECT * FROM InnerImExport WHERE InnerImExTypeID = p_InnerImExTypeID AND MONTH(Date) = p_month AND YEAR(Date) = p_year
  AND IsAdjustInventory //
CREATE PROCEDURE InnerImExportSelectNewNumber(p_InnerImExTypeID INT, p_month INT, p_year INT)
  SELECT MAX(Number) AS MaxNumber FROM InnerImExport
  WHERE InnerImExTypeID = p_InnerImExTypeID AND MONTH(Date) = p_month AND YEAR(Date) = p_year //
CREATE PROCEDURE InnerImExportInsert(p_ID VARCHAR(50), p_InnerImExTypeID INT, p_Number VARCHAR(50), p_Date DATETIME,
    p_StoreID VARCHAR(50), p_ObjectID VARCHAR(50), p_ObjectName VARCHAR(255), p_Description VARCHAR(500),
    p_InvoiceID VARCHAR(50), p_IsAdjustInventory BOOLEAN, p_Status INT)
  INSERT INTO InnerImExport (ID, InnerImExTypeID, Number, Date, StoreID, ObjectID, ObjectName, Description, InvoiceID, IsAdjustInventory, Status)
  VALUES (p_ID, p_InnerImExTypeID, p_Number, p_Date, p_StoreID, p_ObjectID, p_ObjectName, p_Description, p_InvoiceID,
    p_IsAdjustInventory, COALESCE(p_Status, 1)) //
CREATE PROCEDURE InnerImExportUpdate(p_ID VARCHAR(50), p_InnerImExTypeID INT, p_Number VARCHAR(50), p_Date DATETIME,
    p_StoreID VARCHAR(50), p_ObjectID VARCHAR(50), p_ObjectName VARCHAR(255), p_Description VARCHAR(500),
    p_InvoiceID VARCHAR(50), p_IsAdjustInventory BOOLEAN)
  UPDATE InnerImExport SET InnerImExTypeID = p_InnerImExTypeID, Number = p_Number, Date = p_Date, StoreID = p_StoreID,
    ObjectID = p_ObjectID, ObjectName = p_ObjectName, Description = p_Description, InvoiceID = p_InvoiceID,
    IsAdjustInventory = p_IsAdjustInventory WHERE ID = p_ID //
CREATE PROCEDURE InnerImExportSave(p_ID VARCHAR(50), p_InnerImExTypeID INT, p_Number VARCHAR(50), p_Date DATETIME,
    p_StoreID VARCHAR(50), p_ObjectID VARCHAR(50), p_ObjectName VARCHAR(255), p_Description VARCHAR(500),
    p_InvoiceID VARCHAR(50), p_IsAdjustInventory BOOLEAN, p_Status INT)
  INSERT INTO InnerImExport (ID, InnerImExTypeID, Number, Date, StoreID, ObjectID, ObjectName, Description, InvoiceID, IsAdjustInventory, Status)
  VALUES (p_ID, p_InnerImExTypeID, p_Number, p_Date, p_StoreID, p_ObjectID, p_ObjectName, p_Description, p_InvoiceID,
    p_IsAdjustInventory, COALESCE(p_Status, 1))
  ON DUPLICATE KEY UPDATE InnerImExTypeID = p_InnerImExTypeID, Number = p_Number, Date = p_Date, StoreID = p_StoreID,
    ObjectID = p_ObjectID, ObjectName = p_ObjectName, Description = p_Description, InvoiceID = p_InvoiceID,
    IsAdjustInventory = p_IsAdjustInventory //
CREATE PROCEDURE InnerImExportDelete(p_ID VARCHAR(50))
BEGIN
  DELETE FROM InnerImExportDetail WHERE InnerImExportID = p_ID;
  DELETE FROM InnerImExport WHERE ID = p_ID;
END //
CREATE PROCEDURE InnerImExport_UpdateStatus(p_ID VARCHAR(50), p_Status INT)
  UPDATE InnerImExport SET Status = p_Status WHERE ID = p_ID //
-- The searches look in one kind and month; amounts match as text containing the search.
CREATE PROCEDURE InnerImExportSearchByNumber(p_InnerImExTypeID INT, p_month INT, p_year INT, p_strSearch VARCHAR(255))
  SELECT * FROM InnerImExportView WHERE InnerImExTypeID = p_InnerImExTypeID AND MONTH(Date) = p_month AND YEAR(Date) = p_year
  AND Number LIKE CONCAT('%', p_strSearch, '%') ORDER BY Date, Number //
CREATE PROCEDURE InnerImExportSearchByDate(p_InnerImExTypeID INT, p_month INT, p_year INT, p_strSearch DATETIME)
  SELECT * FROM InnerImExportView WHERE InnerImExTypeID = p_InnerImExTypeID AND MONTH(Date) = p_month AND YEAR(Date) = p_year
  AND DATE(Date) = DATE(p_strSearch) ORDER BY Date, Number //
CREATE PROCEDURE InnerImExportSearchByObjectName(p_InnerImExTypeID INT, p_month INT, p_year INT, p_strSearch VARCHAR(255))
  SELECT * FROM InnerImExportView WHERE InnerImExTypeID = p_InnerImExTypeID AND MONTH(Date) = p_month AND YEAR(Date) = p_year
  AND ObjectName LIKE CONCAT('%', p_strSearch, '%') ORDER BY Date, Number //
CREATE PROCEDURE InnerImExport_report_SearchByObjectID(p_InnerImExTypeID INT, p_month INT, p_year INT, p_strSearch VARCHAR(255))
  SELECT * FROM InnerImExportView WHERE InnerImExTypeID = p_InnerImExTypeID AND MONTH(Date) = p_month AND YEAR(Date) = p_year
  AND ObjectID LIKE CONCAT('%', p_strSearch, '%') ORDER BY Date, Number //
CREATE PROCEDURE InnerImExportSearchByTotalAmount(p_InnerImExTypeID INT, p_month INT, p_year INT, p_strSearch VARCHAR(255))
  SELECT * FROM InnerImExportView WHERE InnerImExTypeID = p_InnerImExTypeID AND MONTH(Date) = p_month AND YEAR(Date) = p_year
  AND CAST(TotalAmount AS CHAR) LIKE CONCAT('%', p_strSearch, '%') ORDER BY Date, Number //
CREATE PROCEDURE InnerImExportSearchByDetailAmount(p_InnerImExTypeID INT, p_month INT, p_year INT, p_strSearch VARCHAR(255))
  SELECT * FROM InnerImExportView h WHERE InnerImExTypeID = p_InnerImExTypeID AND MONTH(Date) = p_month AND YEAR(Date) = p_year
  AND EXISTS (SELECT 1 FROM InnerImExportDetail d WHERE d.InnerImExportID = h.ID AND CAST(d.Amount AS CHAR) LIKE CONCAT('%', p_strSearch, '%'))
  ORDER BY Date, Number //
CREATE PROCEDURE InnerImExportSearchByDescription(p_InnerImExTypeID INT, p_month INT, p_year INT, p_strSearch VARCHAR(255))
  SELECT * FROM InnerImExportView WHERE InnerImExTypeID = p_InnerImExTypeID AND MONTH(Date) = p_month AND YEAR(Date) = p_year
  AND Description LIKE CONCAT('%', p_strSearch, '%') ORDER BY Date, Number //
CREATE PROCEDURE InnerImExportSearchByDetailDescription(p_InnerImExTypeID INT, p_month INT, p_year INT, p_strSearch VARCHAR(255))
  SELECT * FROM InnerImExportView h WHERE InnerImExTypeID = p_InnerImExTypeID AND MONTH(Date) = p_month AND YEAR(Date) = p_year
  AND EXISTS (SELECT 1 FROM InnerImExportDetail d WHERE d.InnerImExportID = h.ID AND d.Description LIKE CONCAT('%', p_strSearch, '%'))
  ORDER BY Date, Number //
CREATE PROCEDURE InnerImExportSearchAll(p_InnerImExTypeID INT, p_month INT, p_year INT, p_strSearch VARCHAR(255))
  SELECT * FROM InnerImExportView h WHERE InnerImExTypeID = p_InnerImExTypeID AND MONTH(Date) = p_month AND YEAR(Date) = p_year
  AND (Number LIKE CONCAT('%', p_strSearch, '%') OR ObjectName LIKE CONCAT('%', p_strSearch, '%')
    OR Description LIKE CONCAT('%', p_strSearch, '%') OR CAST(TotalAmount AS CHAR) LIKE CONCAT('%', p_strSearch, '%')
    OR EXISTS (SELECT 1 FROM InnerImExportDetail d WHERE d.InnerImExportID = h.ID
      AND (d.Description LIKE CONCAT('%', p_strSearch, '%') OR CAST(d.Amount AS CHAR) LIKE CONCAT('%', p_strSearch, '%'))))
  ORDER BY Date, Number //
-- SearchAll among the vouchers that no invoice holds yet.
CREATE PROCEDURE InnerImExportSearchAllForInvoice(p_InnerImExTypeID INT, p_month INT, p_year INT, p_strSearch VARCHAR(255))
  SELECT * FROM InnerImExportView h WHERE InnerImExTypeID = p_InnerImExTypeID AND MONTH(Date) = p_month AND YEAR(Date) = p_year
  AND InvoiceID IS NULL
  AND (Number LIKE CONCAT('%', p_strSearch, '%') OR ObjectName LIKE CONCAT('%', p_strSearch, '%')
    OR Description LIKE CONCAT('%', p_strSearch, '%') OR CAST(TotalAmount AS CHAR) LIKE CONCAT('%', p_strSearch, '%')
    OR EXISTS (SELECT 1 FROM InnerImExportDetail d WHERE d.InnerImExportID = h.ID
      AND (d.Description LIKE CONCAT('%', p_strSearch, '%') OR CAST(d.Amount AS CHAR) LIKE CONCAT('%', p_strSearch, '%'))))
  ORDER BY Date, Number //
CREATE PROCEDURE InnerImExportListByInvoiceID(p_InnerImExTypeID INT, p_month INT, p_year INT, p_InvoiceID VARCHAR(50))
  SELECT * FROM InnerImExportView WHERE InnerImExTypeID = p_InnerImExTypeID AND MONTH(Date) = p_month AND YEAR(Date) = p_year
  AND InvoiceID = p_InvoiceID ORDER BY Date, Number //

CREATE PROCEDURE InnerImExportDetail_getList()
  SELECT * FROM InnerImExportDetail ORDER BY InnerImExportID, ID //
CREATE PROCEDURE InnerImExportDetail_ListInTimePeriod(p_fromDate DATETIME, p_toDate DATETIME)
  SELECT d.*, h.Number, h.Date, h.StoreID, h.InnerImExTypeID FROM InnerImExportDetail d JOIN InnerImExport h ON h.ID = d.InnerImExportID
  WHERE h.Date >= DATE(p_fromDate) AND h.Date < DATE(p_toDate) + INTERVAL 1 DAY ORDER BY h.Date, h.Number, d.ID //
CREATE PROCEDURE InnerImExportDetail_ListByInnerImExportID(p_InnerImExportID VARCHAR(50))
  SELECT d.*, p.Name AS ProductName FROM InnerImExportDetail d LEFT JOIN Product p ON p.ID = d.ProductID
  WHERE d.InnerImExportID = p_InnerImExportID ORDER BY d.ID //
-- The quantity and amount the voucher adjusts per product, in its store.
CREATE PROCEDURE InnerImExportDetail_ListForAdjustInventoriesByInnerImExportID(p_InnerImExportID VARCHAR(50))
  SELECT h.StoreID, d.ProductID, p.Name AS ProductName, SUM(d.Quantity) AS Quantity, SUM(d.Amount) AS Amount
  FROM InnerImExportDetail d JOIN InnerImExport h ON h.ID = d.InnerImExportID LEFT JOIN Product p ON p.ID = d.ProductID
  WHERE d.InnerImExportID = p_InnerImExportID GROUP BY h.StoreID, d.ProductID, p.Name ORDER BY d.ProductID //
CREATE PROCEDURE InnerImExportDetail_getbyPrimarykey(p_ID VARCHAR(50))
  SELECT * FROM InnerImExportDetail WHERE ID = p_ID //
CREATE PROCEDURE InnerImExportDetail_GetSumDebitAmount(p_InnerImExportID VARCHAR(50), p_DebitAccount VARCHAR(20),
    p_DebitDetail1 VARCHAR(50), p_DebitDetail2 VARCHAR(50))
  SELECT COALESCE(SUM(Amount), 0) FROM InnerImExportDetail WHERE InnerImExportID = p_InnerImExportID
  AND DebitAccount = p_DebitAccount AND DebitDetail1 <=> p_DebitDetail1 AND DebitDetail2 <=> p_DebitDetail2 //
CREATE PROCEDURE InnerImExportDetail_GetSumCreditAmount(p_InnerImExportID VARCHAR(50), p_CreditAccount VARCHAR(20),
    p_CreditDetail1 VARCHAR(50), p_CreditDetail2 VARCHAR(50))
  SELECT COALESCE(SUM(Amount), 0) FROM InnerImExportDetail WHERE InnerImExportID = p_InnerImExportID
  AND CreditAccount = p_CreditAccount AND CreditDetail1 <=> p_CreditDetail1 AND CreditDetail2 <=> p_CreditDetail2 //
CREATE PROCEDURE InnerImExportDetail_AddNew(p_ID VARCHAR(50), p_InnerImExportID VARCHAR(50), p_ProductID VARCHAR(50),
    p_Quantity DOUBLE, p_Price DOUBLE, p_CurrencyID VARCHAR(10), p_Amount DOUBLE, p_ConvertedAmount DOUBLE,
    p_DebitAccount VARCHAR(20), p_DebitDetail1 VARCHAR(50), p_DebitDetail2 VARCHAR(50),
    p_CreditAccount VARCHAR(20), p_CreditDetail1 VARCHAR(50), p_CreditDetail2 VARCHAR(50), p_Description VARCHAR(500))
  INSERT INTO InnerImExportDetail (ID, InnerImExportID, ProductID, Quantity, Price, CurrencyID, Amount, ConvertedAmount,
    DebitAccount, DebitDetail1, DebitDetail2, CreditAccount, CreditDetail1, CreditDetail2, Description)
  VALUES (p_ID, p_InnerImExportID, p_ProductID, p_Quantity, p_Price, p_CurrencyID, p_Amount, p_ConvertedAmount,
    p_DebitAccount, p_DebitDetail1, p_DebitDetail2, p_CreditAccount, p_CreditDetail1, p_CreditDetail2, p_Description) //
CREATE PROCEDURE InnerImExportDetail_Update(p_ID VARCHAR(50), p_InnerImExportID VARCHAR(50), p_ProductID VARCHAR(50),
    p_Quantity DOUBLE, p_Price DOUBLE, p_CurrencyID VARCHAR(10), p_Amount DOUBLE, p_ConvertedAmount DOUBLE,
    p_DebitAccount VARCHAR(20), p_DebitDetail1 VARCHAR(50), p_DebitDetail2 VARCHAR(50),
    p_CreditAccount VARCHAR(20), p_CreditDetail1 VARCHAR(50), p_CreditDetail2 VARCHAR(50), p_Description VARCHAR(500))
  UPDATE InnerImExportDetail SET InnerImExportID = p_InnerImExportID, ProductID = p_ProductID, Quantity = p_Quantity,
    Price = p_Price, CurrencyID = p_CurrencyID, Amount = p_Amount, ConvertedAmount = p_ConvertedAmount,
    DebitAccount = p_DebitAccount, DebitDetail1 = p_DebitDetail1, DebitDetail2 = p_DebitDetail2,
    CreditAccount = p_CreditAccount, CreditDetail1 = p_CreditDetail1, CreditDetail2 = p_CreditDetail2,
    Description = p_Description WHERE ID = p_ID //
CREATE PROCEDURE InnerImExportDetail_Save(p_ID VARCHAR(50), p_InnerImExportID VARCHAR(50), p_ProductID VARCHAR(50),
    p_Quantity DOUBLE, p_Price DOUBLE, p_CurrencyID VARCHAR(10), p_Amount DOUBLE, p_ConvertedAmount DOUBLE,
    p_DebitAccount VARCHAR(20), p_DebitDetail1 VARCHAR(50), p_DebitDetail2 VARCHAR(50),
    p_CreditAccount VARCHAR(20), p_CreditDetail1 VARCHAR(50), p_CreditDetail2 VARCHAR(50), p_Description VARCHAR(500))
  REPLACE INTO InnerImExportDetail (ID, InnerImExportID, ProductID, Quantity, Price, CurrencyID, Amount, ConvertedAmount,
    DebitAccount, DebitDetail1, DebitDetail2, CreditAccount, CreditDetail1, CreditDetail2, Description)
  VALUES (p_ID, p_InnerImExportID, p_ProductID, p_Quantity, p_Price, p_CurrencyID, p_Amount, p_ConvertedAmount,
    p_DebitAccount, p_DebitDetail1, p_DebitDetail2, p_CreditAccount, p_CreditDetail1, p_CreditDetail2, p_Description) //
CREATE PROCEDURE InnerImExportDetail_Delete(p_ID VARCHAR(50))
  DELETE FROM InnerImExportDetail WHERE ID = p_ID //

CREATE PROCEDURE InnerImExportType_getList()
  SELECT * FROM InnerImExportType ORDER BY ID //
CREATE PROCEDURE InnerImExportType_getbyPrimarykey(p_ID INT)
  SELECT * FROM InnerImExportType WHERE ID = p_ID //
CREATE PROCEDURE InnerImExportType_AddNew(p_ID INT, p_Name VARCHAR(255), p_IsImport BOOLEAN)
  INSERT INTO InnerImExportType (ID, Name, IsImport) VALUES (p_ID, p_Name, p_IsImport) //
CREATE PROCEDURE InnerImExportType_Update(p_ID INT, p_Name VARCHAR(255), p_IsImport BOOLEAN)
  UPDATE InnerImExportType SET Name = p_Name, IsImport = p_IsImport WHERE ID = p_ID //
CREATE PROCEDURE InnerImExportType_Save(p_ID INT, p_Name VARCHAR(255), p_IsImport BOOLEAN)
  INSERT INTO InnerImExportType (ID, Name, IsImport) VALUES (p_ID, p_Name, p_IsImport)
  ON DUPLICATE KEY UPDATE Name = p_Name, IsImport = p_IsImport //
CREATE PROCEDURE InnerImExportType_Delete(p_ID INT)
  DELETE FROM InnerImExportType WHERE ID = p_ID //

-- Production sheets.
CREATE PROCEDURE ProductSheet_GetAll()
  SELECT * FROM ProductSheet ORDER BY Date, Number //
CREATE PROCEDURE ProductSheet_ListByMonthYear(p_fromDate DATETIME, p_toDate DATETIME)
  SELECT * FROM ProductSheet WHERE Date >= DATE(p_fromDate) AND Date < DATE(p_toDate) + INTERVAL 1 DAY ORDER BY Date, Number //
-- The sheets of a month that the user made.
CREATE PROCEDURE ListByMonth_Year(p_month INT, p_year INT, p_userID VARCHAR(50))
  SELECT * FROM ProductSheet WHERE MONTH(Date) = p_month AND YEAR(Date) = p_year AND UserID = p_userID ORDER BY Date, Number //
CREATE PROCEDURE ProductSheet_ListByYear(p_year INT)
  SELECT * FROM ProductSheet WHERE YEAR(Date) = p_year ORDER BY Date, Number //
CREATE PROCEDURE ProductSheet_GetItemByKey(p_ID VARCHAR(50))
  SELECT * FROM ProductSheet WHERE ID = p_ID //
CREATE PROCEDURE ProductSheet_IsExistNumber(p_Number VARCHAR(50))
  SELECT ID FROM ProductSheet WHERE Number = p_Number //
-- How many other sheets of the sign stand on the date.
CREATE PROCEDURE ProductSheet_IsExistDate(p_ID VARCHAR(50), p_Date DATETIME, p_Sign VARCHAR(20))
  SELECT COUNT(*) FROM ProductSheet WHERE DATE(Date) = DATE(p_Date) AND Sign = p_Sign AND NOT (ID <=> p_ID) //
CREATE PROCEDURE ProductSheet_GetNewNumberProductSheet(p_month INT, p_year INT, p_Sign VARCHAR(20))
  SELECT MAX(Number) AS MaxNumber FROM ProductSheet WHERE MONTH(Date) = p_month AND YEAR(Date) = p_year AND Sign = p_Sign //
CREATE PROCEDURE ProductSheet_AddNew(p_ID VARCHAR(50), p_Number VARCHAR(50), p_Date DATETIME, p_Sign VARCHAR(20),
    p_Description VARCHAR(500), p_UserID VARCHAR(50), p_Status INT)
  INSERT INTO ProductSheet (ID, Number, Date, Sign, Description, UserID, Status)
  VALUES (p_ID, p_Number, p_Date, p_Sign, p_Description, p_UserID, COALESCE(p_Status, 1)) //
CREATE PROCEDURE ProductSheet_Update(p_ID VARCHAR(50), p_Number VARCHAR(50), p_Date DATETIME, p_Sign VARCHAR(20),
    p_Description VARCHAR(500), p_UserID VARCHAR(50))
  UPDATE ProductSheet SET Number = p_Number, Date = p_Date, Sign = p_Sign, Description = p_Description, UserID = p_UserID
  WHERE ID = p_ID //
CREATE PROCEDURE ProductSheet_Save(p_ID VARCHAR(50), p_Number VARCHAR(50), p_Date DATETIME, p_Sign VARCHAR(20),
    p_Description VARCHAR(500), p_UserID VARCHAR(50), p_Status INT)
  INSERT INTO ProductSheet (ID, Number, Date, Sign, Description, UserID, Status)
  VALUES (p_ID, p_Number, p_Date, p_Sign, p_Description, p_UserID, COALESCE(p_Status, 1))
  ON DUPLICATE KEY UPDATE Number = p_Number, Date = p_Date, Sign = p_Sign, Description = p_Description, UserID = p_UserID //
CREATE PROCEDURE ProductSheet_Delete(p_ID VARCHAR(50))
BEGIN
  DELETE FROM ProductSheetDetail WHERE ProductSheetID = p_ID;
  DELETE FROM ProductSheet WHERE ID = p_ID;
END //
CREATE PROCEDURE ProductSheet_UpdateStatus(p_ID VARCHAR(50), p_Status INT)
  UPDATE ProductSheet SET Status = p_Status WHERE ID = p_ID //
CREATE PROCEDURE ProductSheet_SearchByNumber(p_month INT, p_year INT, p_strSearch VARCHAR(255))
  SELECT * FROM ProductSheet WHERE MONTH(Date) = p_month AND YEAR(Date) = p_year
  AND Number LIKE CONCAT('%', p_strSearch, '%') ORDER BY Date, Number //
CREATE PROCEDURE ProductSheet_SearchByDate(p_month INT, p_year INT, p_strSearch DATETIME)
  SELECT * FROM ProductSheet WHERE MONTH(Date) = p_month AND YEAR(Date) = p_year
  AND DATE(Date) = DATE(p_strSearch) ORDER BY Date, Number //
CREATE PROCEDURE ProductSheet_SearchAll(p_month INT, p_year INT, p_strSearch VARCHAR(255))
  SELECT * FROM ProductSheet WHERE MONTH(Date) = p_month AND YEAR(Date) = p_year
  AND (Number LIKE CONCAT('%', p_strSearch, '%') OR Description LIKE CONCAT('%', p_strSearch, '%')) ORDER BY Date, Number //

CREATE PROCEDURE ProductSheetDetail_GetAll()
  SELECT * FROM ProductSheetDetail ORDER BY ProductSheetID, ID //
CREATE PROCEDURE ProductSheetDetail_ListByMonthYear(p_fromDate DATETIME, p_toDate DATETIME)
  SELECT d.*, h.Number, h.Date, h.Sign FROM ProductSheetDetail d JOIN ProductSheet h ON h.ID = d.ProductSheetID
  WHERE h.Date >= DATE(p_fromDate) AND h.Date < DATE(p_toDate) + INTERVAL 1 DAY ORDER BY h.Date, h.Number, d.ID //
CREATE PROCEDURE ProductSheetDetail_ListByProductSheetID(p_ProductSheetID VARCHAR(50))
  SELECT d.*, p.Name AS ProductName FROM ProductSheetDetail d LEFT JOIN Product p ON p.ID = d.ProductID
  WHERE d.ProductSheetID = p_ProductSheetID ORDER BY d.ID //
-- What each employee made on the sheet, in total.
CREATE PROCEDURE ListByProductSheetID_GroupBy(p_ProductSheetID VARCHAR(50))
  SELECT EmployeeID, SUM(Quantity) AS Quantity, SUM(Amount) AS Amount FROM ProductSheetDetail
  WHERE ProductSheetID = p_ProductSheetID GROUP BY EmployeeID ORDER BY EmployeeID //
CREATE PROCEDURE ListByProductSheetID_EmployeeID(p_ProductSheetID VARCHAR(50), p_EmployeeID VARCHAR(50))
  SELECT d.*, p.Name AS ProductName FROM ProductSheetDetail d LEFT JOIN Product p ON p.ID = d.ProductID
  WHERE d.ProductSheetID = p_ProductSheetID AND d.EmployeeID = p_EmployeeID ORDER BY d.ID //
-- A new sheet starts from the lines of the user's latest sheet, with no quantity yet.
CREATE PROCEDURE ProductSheetDetail_ListForNewProductSheet(p_userID VARCHAR(50))
  SELECT d.EmployeeID, d.ProductID, d.Price, 0e0 AS Quantity, 0e0 AS Amount FROM ProductSheetDetail d
  WHERE d.ProductSheetID = (SELECT h.ID FROM ProductSheet h WHERE h.UserID = p_userID ORDER BY h.Date DESC, h.Number DESC LIMIT 1)
  ORDER BY d.ID //
CREATE PROCEDURE ProductSheetDetail_GetItemByKey(p_ID VARCHAR(50))
  SELECT * FROM ProductSheetDetail WHERE ID = p_ID //
CREATE PROCEDURE ProductSheetDetail_AddNew(p_ID VARCHAR(50), p_ProductSheetID VARCHAR(50), p_EmployeeID VARCHAR(50),
    p_ProductID VARCHAR(50), p_Quantity DOUBLE, p_Price DOUBLE, p_Amount DOUBLE)
  INSERT INTO ProductSheetDetail (ID, ProductSheetID, EmployeeID, ProductID, Quantity, Price, Amount)
  VALUES (p_ID, p_ProductSheetID, p_EmployeeID, p_ProductID, p_Quantity, p_Price, p_Amount) //
CREATE PROCEDURE ProductSheetDetail_Update(p_ID VARCHAR(50), p_ProductSheetID VARCHAR(50), p_EmployeeID VARCHAR(50),
    p_ProductID VARCHAR(50), p_Quantity DOUBLE, p_Price DOUBLE, p_Amount DOUBLE)
  UPDATE ProductSheetDetail SET ProductSheetID = p_ProductSheetID, EmployeeID = p_EmployeeID, ProductID = p_ProductID,
    Quantity = p_Quantity, Price = p_Price, Amount = p_Amount WHERE ID = p_ID //
CREATE PROCEDURE ProductSheetDetail_Save(p_ID VARCHAR(50), p_ProductSheetID VARCHAR(50), p_EmployeeID VARCHAR(50),
    p_ProductID VARCHAR(50), p_Quantity DOUBLE, p_Price DOUBLE, p_Amount DOUBLE)
  REPLACE INTO ProductSheetDetail (ID, ProductSheetID, EmployeeID, ProductID, Quantity, Price, Amount)
  VALUES (p_ID, p_ProductSheetID, p_EmployeeID, p_ProductID, p_Quantity, p_Price, p_Amount) //
CREATE PROCEDURE ProductSheetDetail_Delete(p_ID VARCHAR(50))
  DELETE FROM ProductSheetDetail WHERE ID = p_ID //

-- Stock quantities and prices (GlobalBus). Stock on a date: the opening stock of its year plus
-- the movements from the first day of that year.
-- The quantity on hand at p_toDate, counted from the opening of p_fromDate's year.
CREATE PROCEDURE maGetInventoryByCondition(p_productID VARCHAR(50), p_storeID VARCHAR(50), p_fromDate DATETIME, p_toDate DATETIME)
  SELECT COALESCE(SUM(q.Quantity), 0) AS Quantity FROM (
    SELECT Quantity FROM Inventories WHERE StoreID = p_storeID AND ProductID = p_productID AND Year = YEAR(p_fromDate)
    UNION ALL
    SELECT QtyIn - QtyOut FROM StockMove WHERE StoreID = p_storeID AND ProductID = p_productID
    AND Date >= MAKEDATE(YEAR(p_fromDate), 1) AND Date < DATE(p_toDate) + INTERVAL 1 DAY) q //
-- The quantity of the product that one voucher moves in or out of the store.
CREATE PROCEDURE maGetQuantityByStockTransferID(p_productID VARCHAR(50), p_storeID VARCHAR(50), p_stockTransferID VARCHAR(50))
  SELECT COALESCE(SUM(QtyIn + QtyOut), 0) FROM StockMove
  WHERE Kind = 'StockTransfer' AND VoucherID = p_stockTransferID AND ProductID = p_productID AND StoreID = p_storeID //
CREATE PROCEDURE maGetQuantityByInnerImExportID(p_productID VARCHAR(50), p_storeID VARCHAR(50), p_innerImExportID VARCHAR(50))
  SELECT COALESCE(SUM(QtyIn + QtyOut), 0) FROM StockMove
  WHERE Kind = 'InnerImExport' AND VoucherID = p_innerImExportID AND ProductID = p_productID AND StoreID = p_storeID //
CREATE PROCEDURE maGetOutQuantityFromExportID(p_productID VARCHAR(50), p_storeID VARCHAR(50), p_exportID VARCHAR(50))
  SELECT COALESCE(SUM(QtyOut), 0) FROM StockMove
  WHERE Kind IN ('Export', 'ExportReturn', 'ExportConsignment') AND VoucherID = p_exportID AND ProductID = p_productID AND StoreID = p_storeID //
CREATE PROCEDURE maGetInQuantityFromImportID(p_productID VARCHAR(50), p_storeID VARCHAR(50), p_importID VARCHAR(50))
  SELECT COALESCE(SUM(QtyIn), 0) FROM StockMove
  WHERE Kind = 'Import' AND VoucherID = p_importID AND ProductID = p_productID AND StoreID = p_storeID //
CREATE PROCEDURE maGetQuantityBySaleReturnID(p_productID VARCHAR(50), p_storeID VARCHAR(50), p_saleReturnID VARCHAR(50))
  SELECT COALESCE(SUM(QtyIn), 0) FROM StockMove
  WHERE Kind = 'SaleReturn' AND VoucherID = p_saleReturnID AND ProductID = p_productID AND StoreID = p_storeID //
-- The quantities returned against one sale or one purchase, in every store.
CREATE PROCEDURE maGetSumQuantitySaleReturn(p_productID VARCHAR(50), p_exportID VARCHAR(50))
  SELECT COALESCE(SUM(QtyIn), 0) FROM StockMove WHERE Kind = 'SaleReturn' AND RefID = p_exportID AND ProductID = p_productID //
CREATE PROCEDURE maGetSumQuantityExportReturn(p_productID VARCHAR(50), p_importID VARCHAR(50))
  SELECT COALESCE(SUM(QtyOut), 0) FROM StockMove WHERE Kind = 'ExportReturn' AND RefID = p_importID AND ProductID = p_productID //
CREATE PROCEDURE maGetSumquantityConsignment(p_productID VARCHAR(50), p_importID VARCHAR(50))
  SELECT COALESCE(SUM(QtyOut), 0) FROM StockMove WHERE Kind = 'ExportConsignment' AND RefID = p_importID AND ProductID = p_productID //
-- Weighted average receipt price: (value at the start + value received) / (quantity at the
-- start + quantity received). By time: from the opening of the year to p_toDate.
CREATE PROCEDURE maspGetAvgPriceByTime(p_productID VARCHAR(50), p_storeID VARCHAR(50), p_toDate DATETIME)
  SELECT COALESCE(SUM(q.Amount) / NULLIF(SUM(q.Quantity), 0), 0) AS Price FROM (
    SELECT Quantity, Amount FROM Inventories WHERE StoreID = p_storeID AND ProductID = p_productID AND Year = YEAR(p_toDate)
    UNION ALL
    SELECT QtyIn, AmtIn FROM StockMove WHERE StoreID = p_storeID AND ProductID = p_productID
    AND Date >= MAKEDATE(YEAR(p_toDate), 1) AND Date < DATE(p_toDate) + INTERVAL 1 DAY) q //
-- The book stock of every store and product at the end of the month p_month (0: the year's
-- opening): the opening of the year plus what StockMove moves up to then, into the temporary
-- table BookStock.
CREATE PROCEDURE BookStockOfMonth(p_month INT, p_year INT)
BEGIN
  DROP TEMPORARY TABLE IF EXISTS BookStock;
  CREATE TEMPORARY TABLE BookStock AS
    SELECT q.StoreID, q.ProductID, SUM(q.Quantity) AS Quantity, SUM(q.Amount) AS Amount FROM (
      SELECT StoreID, ProductID, Quantity, Amount FROM Inventories WHERE Year = p_year
      UNION ALL
      SELECT StoreID, ProductID, QtyIn - QtyOut, AmtIn - AmtOut FROM StockMove
      WHERE Date >= MAKEDATE(p_year, 1) AND Date < MAKEDATE(p_year, 1) + INTERVAL p_month MONTH) q
    GROUP BY q.StoreID, q.ProductID;
END //
-- By month, for each store and product: (value at the month's start + value received in the
-- month) / (quantity at the start + quantity received), into the temporary table AvgPrice.
CREATE PROCEDURE AvgPriceOfMonth(p_month INT, p_year INT)
BEGIN
  DECLARE v_start DATE DEFAULT MAKEDATE(p_year, 1) + INTERVAL (p_month - 1) MONTH;
  CALL BookStockOfMonth(p_month - 1, p_year);
  DROP TEMPORARY TABLE IF EXISTS AvgPrice;
  CREATE TEMPORARY TABLE AvgPrice AS
    SELECT q.StoreID, q.ProductID, SUM(q.Amount) / NULLIF(SUM(q.Quantity), 0) AS Price FROM (
      SELECT StoreID, ProductID, Quantity, Amount FROM BookStock
      UNION ALL
      SELECT StoreID, ProductID, QtyIn, AmtIn FROM StockMove
      WHERE Date >= v_start AND Date < v_start + INTERVAL 1 MONTH) q
    GROUP BY q.StoreID, q.ProductID;
  DROP TEMPORARY TABLE BookStock;
END //
CREATE PROCEDURE maGetAvgPriceByMonth(p_productID VARCHAR(50), p_storeID VARCHAR(50), p_month INT, p_year INT)
BEGIN
  CALL AvgPriceOfMonth(p_month, p_year);
  SELECT COALESCE((SELECT Price FROM AvgPrice WHERE StoreID = p_storeID AND ProductID = p_productID), 0) AS Price;
  DROP TEMPORARY TABLE AvgPrice;
END //
-- The stores, and the products of a store, that have opening stock in the year of p_fromDate
-- or movements from the first day of that year to p_toDate.
CREATE PROCEDURE maspGetListStoreHasDataByTime(p_fromDate DATETIME, p_toDate DATETIME)
  SELECT s.* FROM Store s
  WHERE EXISTS (SELECT 1 FROM Inventories i WHERE i.StoreID = s.ID AND i.Year = YEAR(p_fromDate))
  OR EXISTS (SELECT 1 FROM StockMove m WHERE m.StoreID = s.ID AND m.Date >= MAKEDATE(YEAR(p_fromDate), 1) AND m.Date < DATE(p_toDate) + INTERVAL 1 DAY)
  ORDER BY s.ID //
CREATE PROCEDURE maspGetListProductHasDataByStoreID_Time(p_storeID VARCHAR(50), p_fromDate DATETIME, p_toDate DATETIME)
  SELECT p.* FROM Product p
  WHERE EXISTS (SELECT 1 FROM Inventories i WHERE i.ProductID = p.ID AND i.StoreID = p_storeID AND i.Year = YEAR(p_fromDate))
  OR EXISTS (SELECT 1 FROM StockMove m WHERE m.ProductID = p.ID AND m.StoreID = p_storeID
    AND m.Date >= MAKEDATE(YEAR(p_fromDate), 1) AND m.Date < DATE(p_toDate) + INTERVAL 1 DAY)
  ORDER BY p.ID //
-- The book stock of every store and product at the end of the month, for the stock count.
CREATE PROCEDURE maspGetProductListToAdjustInventory(p_month INT, p_year INT)
BEGIN
  CALL BookStockOfMonth(p_month, p_year);
  SELECT b.StoreID, b.ProductID, p.Name AS ProductName, b.Quantity, b.Amount FROM BookStock b
  LEFT JOIN Product p ON p.ID = b.ProductID ORDER BY b.StoreID, b.ProductID;
  DROP TEMPORARY TABLE BookStock;
END //
DELIMITER ;
