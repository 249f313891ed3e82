-- Purchases (Import, with their lines, costs and import taxes), sales (A1_Export, with their
-- lines) and sale returns (Table_Sys_SaleReturn, with their lines), and their voucher types.
-- Vouchers: Status 1 is an active voucher, as a new one is; only active vouchers move stock and
-- post. Every amount of a line is in the line's currency; ExchangeRate converts it (1 when none or
-- 0 is given).

DROP VIEW IF EXISTS ImportView;
DROP VIEW IF EXISTS ExportView;
DROP VIEW IF EXISTS SaleReturnView;
DROP TABLE IF EXISTS ImportType;
DROP TABLE IF EXISTS Import;
DROP TABLE IF EXISTS ImportDetail;
DROP TABLE IF EXISTS ImportCost;
DROP TABLE IF EXISTS ImportTax;
DROP TABLE IF EXISTS ExportType;
DROP TABLE IF EXISTS A1_Export;
DROP TABLE IF EXISTS ExportDetail;
DROP TABLE IF EXISTS Table_Sys_SaleReturn;
DROP TABLE IF EXISTS SaleReturnDetail;
DROP PROCEDURE IF EXISTS SP_ImportType_List;
DROP PROCEDURE IF EXISTS SP_ImportType_Get_ByID;
DROP PROCEDURE IF EXISTS SP_ImportType_Add;
DROP PROCEDURE IF EXISTS SP_ImportType_Update;
DROP PROCEDURE IF EXISTS SP_ImportType_Save;
DROP PROCEDURE IF EXISTS SP_ImportType_Delete;
DROP PROCEDURE IF EXISTS st_Import_SelectByParams;
DROP PROCEDURE IF EXISTS st_Import_ListInTimePeriod;
DROP PROCEDURE IF EXISTS st_Import_GetListActive;
DROP PROCEDURE IF EXISTS st_Import_ListByImportTypeID_Month_Year;
DROP PROCEDURE IF EXISTS st_Import_SelectByPK;
DROP PROCEDURE IF EXISTS st_Import_IsExistNumber;
DROP PROCEDURE IF EXISTS st_Import_Insert;
DROP PROCEDURE IF EXISTS st_Import_Update;
DROP PROCEDURE IF EXISTS st_Import_Save;
DROP PROCEDURE IF EXISTS st_Import_Delete;
DROP PROCEDURE IF EXISTS st_Import_UpdateStatus;
DROP PROCEDURE IF EXISTS st_Import_GetNewNumberImport;
DROP PROCEDURE IF EXISTS st_Import_SearchByNumber;
DROP PROCEDURE IF EXISTS st_Import_SearchByDate;
DROP PROCEDURE IF EXISTS st_Import_SearchByObjectName;
DROP PROCEDURE IF EXISTS st_Import_SearchByTotalAmount;
DROP PROCEDURE IF EXISTS st_Import_SearchByDetailAmount;
DROP PROCEDURE IF EXISTS st_Import_SearchByDescription;
DROP PROCEDURE IF EXISTS st_Import_SearchByDetailDescription;
DROP PROCEDURE IF EXISTS st_Import_SearchAll;
DROP PROCEDURE IF EXISTS st_Import_SearchByObjectID;
DROP PROCEDURE IF EXISTS st_Import_SearchAllForInvoice;
DROP PROCEDURE IF EXISTS st_Import_ListByInvoiceID;
DROP PROCEDURE IF EXISTS st_Import_GetAmountByKey;
DROP PROCEDURE IF EXISTS st_Import_ListByYear;
DROP PROCEDURE IF EXISTS st_Import_ListForApportion;
DROP PROCEDURE IF EXISTS spt_ImportDetail_SelImportDetail;
DROP PROCEDURE IF EXISTS spt_ImportDetail_Date;
DROP PROCEDURE IF EXISTS spt_ImportDetail_SelectByImportID;
DROP PROCEDURE IF EXISTS spt_ImportDetail_SelItem;
DROP PROCEDURE IF EXISTS spt_ImportDetail_GetApportionDetailByImportID;
DROP PROCEDURE IF EXISTS spt_ImportDetail_GetApportionTaxDetailByImportID;
DROP PROCEDURE IF EXISTS spt_ImportDetail_Add;
DROP PROCEDURE IF EXISTS spt_ImportDetail_Update;
DROP PROCEDURE IF EXISTS spt_ImportDetail_Save;
DROP PROCEDURE IF EXISTS spt_ImportDetail_Delete;
DROP PROCEDURE IF EXISTS spt_ImportDetail_SumTotalPayableAmount;
DROP PROCEDURE IF EXISTS spt_ImportDetail_SumTotalCostAmount;
DROP PROCEDURE IF EXISTS spt_ImportDetail_SumTotalStockAmount;
DROP PROCEDURE IF EXISTS spt_ImportDetail_SumTotalTaxAmount;
DROP PROCEDURE IF EXISTS spt_ImportCost_SelImportCost;
DROP PROCEDURE IF EXISTS spt_ImportCost_Date;
DROP PROCEDURE IF EXISTS spt_ImportCost_SelByImportID;
DROP PROCEDURE IF EXISTS spt_ImportCost_SelItem;
DROP PROCEDURE IF EXISTS spt_ImportCost_Add;
DROP PROCEDURE IF EXISTS spt_ImportCost_Update;
DROP PROCEDURE IF EXISTS spt_ImportCost_Save;
DROP PROCEDURE IF EXISTS spt_ImportCost_Delete;
DROP PROCEDURE IF EXISTS spt_ImportCost_SumTotalPayableAmount;
DROP PROCEDURE IF EXISTS spt_ImportCost_SumTotalStockAmount;
DROP PROCEDURE IF EXISTS spt_ImportCost_SumTotalTaxAmount;
DROP PROCEDURE IF EXISTS spt_ImportTax_SelImportTax;
DROP PROCEDURE IF EXISTS spt_ImportTax_Date;
DROP PROCEDURE IF EXISTS spt_ImportTax_SelByImportID;
DROP PROCEDURE IF EXISTS spt_ImportTax_SelItem;
DROP PROCEDURE IF EXISTS spt_ImportTax_Add;
DROP PROCEDURE IF EXISTS spt_ImportTax_Update;
DROP PROCEDURE IF EXISTS spt_ImportTax_Save;
DROP PROCEDURE IF EXISTS spt_ImportTax_Delete;
DROP PROCEDURE IF EXISTS spt_ImportTax_SumTotalDebitAmount;
DROP PROCEDURE IF EXISTS spt_ImportTax_SumTotalCreditAmount;
DROP PROCEDURE IF EXISTS ExportType_getAll;
DROP PROCEDURE IF EXISTS ExportType_getItemByKey;
DROP PROCEDURE IF EXISTS ExportType_addnew;
DROP PROCEDURE IF EXISTS ExportType_update;
DROP PROCEDURE IF EXISTS ExportType_save;
DROP PROCEDURE IF EXISTS ExportType_deleteEntity;
DROP PROCEDURE IF EXISTS sy_Export_GetData;
DROP PROCEDURE IF EXISTS sy_Export_ListInTimePeriod;
DROP PROCEDURE IF EXISTS sy_Export_GetDataActive;
DROP PROCEDURE IF EXISTS sy_Export_ListByExportTypeID_Month_Year;
DROP PROCEDURE IF EXISTS sy_Export_GetItemByKey;
DROP PROCEDURE IF EXISTS sy_Export_IsExistNumber;
DROP PROCEDURE IF EXISTS sy_Export_AddNew;
DROP PROCEDURE IF EXISTS sy_Export_Update;
DROP PROCEDURE IF EXISTS sy_Export_Save;
DROP PROCEDURE IF EXISTS sy_Export_Delete;
DROP PROCEDURE IF EXISTS sy_Export_UpdateStatus;
DROP PROCEDURE IF EXISTS sy_Export_GetNewNumber;
DROP PROCEDURE IF EXISTS sy_Export_SearchByNumber;
DROP PROCEDURE IF EXISTS sy_Export_SearchByDate;
DROP PROCEDURE IF EXISTS sy_Export_SearchByObjectName;
DROP PROCEDURE IF EXISTS sy_Export_SearchByTotalAmount;
DROP PROCEDURE IF EXISTS sy_Export_SearchByDetailAmount;
DROP PROCEDURE IF EXISTS sy_Export_SearchByDescription;
DROP PROCEDURE IF EXISTS sy_Export_SearchByDetailDescription;
DROP PROCEDURE IF EXISTS sy_Export_SearchAll;
DROP PROCEDURE IF EXISTS sy_Export_SearchAllForInvoice;
DROP PROCEDURE IF EXISTS sy_Export_ListByInvoiceID;
DROP PROCEDURE IF EXISTS sy_Export_GetAmountByKey;
DROP PROCEDURE IF EXISTS sy_Export_ListByYear;
DROP PROCEDURE IF EXISTS ExportDetail_getAll;
DROP PROCEDURE IF EXISTS ExportDetail_listInTimePeriod;
DROP PROCEDURE IF EXISTS ExportDetail_listByExportID;
DROP PROCEDURE IF EXISTS ExportDetail_getItemByKey;
DROP PROCEDURE IF EXISTS ExportDetail_addnew;
DROP PROCEDURE IF EXISTS ExportDetail_update;
DROP PROCEDURE IF EXISTS ExportDetail_save;
DROP PROCEDURE IF EXISTS ExportDetail_deleteEntity;
DROP PROCEDURE IF EXISTS ExportDetail_getSumReceivableAmount;
DROP PROCEDURE IF EXISTS ExportDetail_getSumSaleAmount;
DROP PROCEDURE IF EXISTS ExportDetail_getSumCostAmount;
DROP PROCEDURE IF EXISTS ExportDetail_getSumStockAmount;
DROP PROCEDURE IF EXISTS ExportDetail_getSumTaxAmount;
DROP PROCEDURE IF EXISTS SaleReturn_RunSql;
DROP PROCEDURE IF EXISTS SaleReturnListInTimePeriod;
DROP PROCEDURE IF EXISTS SaleReturnListActive;
DROP PROCEDURE IF EXISTS SaleReturnListByMonthAndYear;
DROP PROCEDURE IF EXISTS SaleReturnGetInformation;
DROP PROCEDURE IF EXISTS SaleReturnIsExistNumber;
DROP PROCEDURE IF EXISTS SaleReturnAddNew;
DROP PROCEDURE IF EXISTS SaleReturnUpdate;
DROP PROCEDURE IF EXISTS SaleReturnSave;
DROP PROCEDURE IF EXISTS SaleReturnDelete;
DROP PROCEDURE IF EXISTS SaleReturnUpdateStatus;
DROP PROCEDURE IF EXISTS SaleReturnGetMaxAIDByMonthYear;
DROP PROCEDURE IF EXISTS SaleReturnSearchByNumber;
DROP PROCEDURE IF EXISTS SaleReturnSearchByDate;
DROP PROCEDURE IF EXISTS SaleReturnSearchByObjectName;
DROP PROCEDURE IF EXISTS SaleReturnSearchByTotalAmount;
DROP PROCEDURE IF EXISTS SaleReturnSearchByDetailAmount;
DROP PROCEDURE IF EXISTS SaleReturnSearchByDescription;
DROP PROCEDURE IF EXISTS SaleReturnSearchByDetailDescription;
DROP PROCEDURE IF EXISTS SaleReturnSearchAll;
DROP PROCEDURE IF EXISTS SaleReturnGetAmount;
DROP PROCEDURE IF EXISTS SaleReturnDetail_GetList;
DROP PROCEDURE IF EXISTS SaleReturnDetail_ListInTimePeriod;
DROP PROCEDURE IF EXISTS SaleReturnDetail_ListBySaleReturnID;
DROP PROCEDURE IF EXISTS SaleReturnDetail_GetItemByKey;
DROP PROCEDURE IF EXISTS SaleReturnDetail_AddNew;
DROP PROCEDURE IF EXISTS SaleReturnDetail_UpdateBy;
DROP PROCEDURE IF EXISTS SaleReturnDetail_SaveBy;
DROP PROCEDURE IF EXISTS SaleReturnDetail_DeleteBy;
DROP PROCEDURE IF EXISTS SaleReturnDetail_GetSumPayableAmount;
DROP PROCEDURE IF EXISTS SaleReturnDetail_GetSumCostAmount;
DROP PROCEDURE IF EXISTS SaleReturnDetail_GetSumStockAmount;
DROP PROCEDURE IF EXISTS SaleReturnDetail_GetSumTaxAmount;
DROP PROCEDURE IF EXISTS SaleReturnDetail_GetSumSaleReturnAmount;

CREATE TABLE ImportType (
  ID INT NOT NULL PRIMARY KEY,
  Name VARCHAR(255) NULL
);
-- A purchase voucher; ObjectID is the vendor (a Detail1 object), InvoiceID the invoice that
-- holds it.
CREATE TABLE Import (
  ID VARCHAR(50) NOT NULL PRIMARY KEY,
  ImportTypeID INT NULL,
  Number VARCHAR(50) NULL,
  Date DATETIME NULL,
  ObjectID VARCHAR(50) NULL,
  ObjectName VARCHAR(255) NULL,
  Description VARCHAR(500) NULL,
  InvoiceID VARCHAR(50) NULL,
  Status INT NOT NULL DEFAULT 1
);
-- A purchase line goes into stock (StockAccount) or straight to a cost (CostAccount); it and its
-- tax are owed on PayableAccount.
CREATE TABLE ImportDetail (
  ID VARCHAR(50) NOT NULL PRIMARY KEY,
  ImportID VARCHAR(50) NOT NULL,
  ProductID VARCHAR(50) NULL,
  StoreID VARCHAR(50) NULL,
  Quantity DOUBLE NOT NULL DEFAULT 0,
  Price DOUBLE NOT NULL DEFAULT 0,
  CurrencyID VARCHAR(10) NULL,
  ExchangeRate DOUBLE NOT NULL DEFAULT 1,
  Amount DOUBLE NOT NULL DEFAULT 0,
  TaxAmount DOUBLE NOT NULL DEFAULT 0,
  StockAccount VARCHAR(20) NULL,
  StockDetail1 VARCHAR(50) NULL,
  StockDetail2 VARCHAR(50) NULL,
  CostAccount VARCHAR(20) NULL,
  CostDetail1 VARCHAR(50) NULL,
  CostDetail2 VARCHAR(50) NULL,
  PayableAccount VARCHAR(20) NULL,
  PayableDetail1 VARCHAR(50) NULL,
  PayableDetail2 VARCHAR(50) NULL,
  TaxAccount VARCHAR(20) NULL,
  TaxDetail1 VARCHAR(50) NULL,
  TaxDetail2 VARCHAR(50) NULL,
  Description VARCHAR(500) NULL
);
-- A cost of a purchase (freight, handling): it goes into stock and, with its tax, is owed on
-- PayableAccount.
CREATE TABLE ImportCost (
  ID VARCHAR(50) NOT NULL PRIMARY KEY,
  ImportID VARCHAR(50) NOT NULL,
  CurrencyID VARCHAR(10) NULL,
  ExchangeRate DOUBLE NOT NULL DEFAULT 1,
  Amount DOUBLE NOT NULL DEFAULT 0,
  TaxAmount DOUBLE NOT NULL DEFAULT 0,
  StockAccount VARCHAR(20) NULL,
  StockDetail1 VARCHAR(50) NULL,
  StockDetail2 VARCHAR(50) NULL,
  PayableAccount VARCHAR(20) NULL,
  PayableDetail1 VARCHAR(50) NULL,
  PayableDetail2 VARCHAR(50) NULL,
  TaxAccount VARCHAR(20) NULL,
  TaxDetail1 VARCHAR(50) NULL,
  TaxDetail2 VARCHAR(50) NULL,
  Description VARCHAR(500) NULL
);
-- An import tax of a purchase (duty, VAT on import), one posting each.
CREATE TABLE ImportTax (
  ID VARCHAR(50) NOT NULL PRIMARY KEY,
  ImportID VARCHAR(50) NOT NULL,
  CurrencyID VARCHAR(10) NULL,
  ExchangeRate DOUBLE NOT NULL DEFAULT 1,
  Amount DOUBLE NOT NULL DEFAULT 0,
  DebitAccount VARCHAR(20) NULL,
  DebitDetail1 VARCHAR(50) NULL,
  DebitDetail2 VARCHAR(50) NULL,
  CreditAccount VARCHAR(20) NULL,
  CreditDetail1 VARCHAR(50) NULL,
  CreditDetail2 VARCHAR(50) NULL,
  Description VARCHAR(500) NULL
);
-- A kind of sale voucher. StockKind names how its lines leave the stock: 'Export' (a sale),
-- 'ExportReturn' (goods sent back against the purchase ImportID) or 'ExportConsignment' (goods
-- on consignment against the purchase ImportID).
CREATE TABLE ExportType (
  ID INT NOT NULL PRIMARY KEY,
  Name VARCHAR(255) NULL,
  StockKind VARCHAR(20) NOT NULL DEFAULT 'Export'
);
CREATE TABLE A1_Export (
  ID VARCHAR(50) NOT NULL PRIMARY KEY,
  ExportTypeID INT NULL,
  Number VARCHAR(50) NULL,
  Date DATETIME NULL,
  ObjectID VARCHAR(50) NULL,
  ObjectName VARCHAR(255) NULL,
  Description VARCHAR(500) NULL,
  InvoiceID VARCHAR(50) NULL,
  ImportID VARCHAR(50) NULL,
  Status INT NOT NULL DEFAULT 1
);
-- A sale line: the sale and its tax are receivable; CostAmount is the stock value that leaves
-- the store for the cost of sales.
CREATE TABLE ExportDetail (
  ID VARCHAR(50) NOT NULL PRIMARY KEY,
  ExportID VARCHAR(50) NOT NULL,
  ProductID VARCHAR(50) NULL,
  StoreID VARCHAR(50) NULL,
  Quantity DOUBLE NOT NULL DEFAULT 0,
  Price DOUBLE NOT NULL DEFAULT 0,
  CurrencyID VARCHAR(10) NULL,
  ExchangeRate DOUBLE NOT NULL DEFAULT 1,
  Amount DOUBLE NOT NULL DEFAULT 0,
  TaxAmount DOUBLE NOT NULL DEFAULT 0,
  CostAmount DOUBLE NOT NULL DEFAULT 0,
  ReceivableAccount VARCHAR(20) NULL,
  ReceivableDetail1 VARCHAR(50) NULL,
  ReceivableDetail2 VARCHAR(50) NULL,
  SaleAccount VARCHAR(20) NULL,
  SaleDetail1 VARCHAR(50) NULL,
  SaleDetail2 VARCHAR(50) NULL,
  TaxAccount VARCHAR(20) NULL,
  TaxDetail1 VARCHAR(50) NULL,
  TaxDetail2 VARCHAR(50) NULL,
  CostAccount VARCHAR(20) NULL,
  CostDetail1 VARCHAR(50) NULL,
  CostDetail2 VARCHAR(50) NULL,
  StockAccount VARCHAR(20) NULL,
  StockDetail1 VARCHAR(50) NULL,
  StockDetail2 VARCHAR(50) NULL,
  Description VARCHAR(500) NULL
);
-- A sale return against the sale ExportID.
CREATE TABLE Table_Sys_SaleReturn (
  ID VARCHAR(50) NOT NULL PRIMARY KEY,
  Number VARCHAR(50) NULL,
  Date DATETIME NULL,
  ObjectID VARCHAR(50) NULL,
  ObjectName VARCHAR(255) NULL,
  Description VARCHAR(500) NULL,
  ExportID VARCHAR(50) NULL,
  Status INT NOT NULL DEFAULT 1
);
-- A returned line: the return and its tax are owed to the customer on PayableAccount; CostAmount
-- is the stock value that comes back out of the cost of sales.
CREATE TABLE SaleReturnDetail (
  ID VARCHAR(50) NOT NULL PRIMARY KEY,
  SaleReturnID VARCHAR(50) NOT NULL,
  ProductID VARCHAR(50) NULL,
  StoreID VARCHAR(50) NULL,
  Quantity DOUBLE NOT NULL DEFAULT 0,
  Price DOUBLE NOT NULL DEFAULT 0,
  CurrencyID VARCHAR(10) NULL,
  ExchangeRate DOUBLE NOT NULL DEFAULT 1,
  Amount DOUBLE NOT NULL DEFAULT 0,
  TaxAmount DOUBLE NOT NULL DEFAULT 0,
  CostAmount DOUBLE NOT NULL DEFAULT 0,
  SaleReturnAccount VARCHAR(20) NULL,
  SaleReturnDetail1 VARCHAR(50) NULL,
  SaleReturnDetail2 VARCHAR(50) NULL,
  PayableAccount VARCHAR(20) NULL,
  PayableDetail1 VARCHAR(50) NULL,
  PayableDetail2 VARCHAR(50) NULL,
  TaxAccount VARCHAR(20) NULL,
  TaxDetail1 VARCHAR(50) NULL,
  TaxDetail2 VARCHAR(50) NULL,
  StockAccount VARCHAR(20) NULL,
  StockDetail1 VARCHAR(50) NULL,
  StockDetail2 VARCHAR(50) NULL,
  CostAccount VARCHAR(20) NULL,
  CostDetail1 VARCHAR(50) NULL,
  CostDetail2 VARCHAR(50) NULL,
  Description VARCHAR(500) NULL
);

-- The vouchers with their total (lines and their tax), as their lists and searches show them.
CREATE VIEW ImportView AS
  SELECT h.*, (SELECT COALESCE(SUM(d.Amount + d.TaxAmount), 0) FROM ImportDetail d WHERE d.ImportID = h.ID) AS TotalAmount
  FROM Import h;
CREATE VIEW ExportView AS
  SELECT h.*, (SELECT COALESCE(SUM(d.Amount + d.TaxAmount), 0) FROM ExportDetail d WHERE d.ExportID = h.ID) AS TotalAmount
  FROM A1_Export h;
CREATE VIEW SaleReturnView AS
  SELECT h.*, (SELECT COALESCE(SUM(d.Amount + d.TaxAmount), 0) FROM SaleReturnDetail d WHERE d.SaleReturnID = h.ID) AS TotalAmount
  FROM Table_Sys_SaleReturn h;

-- Every stock movement of an active voucher, one row per line and store: Kind ('StockTransfer',
-- 'InnerImExport', 'Import', 'Export', 'SaleReturn', 'ExportReturn', 'ExportConsignment') and
-- VoucherID name the voucher, RefID the voucher it returns against. The procedures of
-- db/40_stock.sql read it.
CREATE OR REPLACE VIEW StockMove AS
  SELECT 'StockTransfer' AS Kind, h.ID AS VoucherID, CAST(NULL AS CHAR(50)) AS RefID, h.Date, h.FromStoreID AS StoreID, d.ProductID,
         0e0 AS QtyIn, 0e0 AS AmtIn, d.Quantity AS QtyOut, d.ConvertedAmount AS AmtOut
  FROM StockTransfer h JOIN StockTransferDetail d ON d.StockTransferID = h.ID WHERE h.Status = 1
  UNION ALL
  SELECT 'StockTransfer', h.ID, NULL, h.Date, h.ToStoreID, d.ProductID, d.Quantity, d.ConvertedAmount, 0, 0
  FROM StockTransfer h JOIN StockTransferDetail d ON d.StockTransferID = h.ID WHERE h.Status = 1
  UNION ALL
  SELECT 'InnerImExport', h.ID, NULL, h.Date, h.StoreID, d.ProductID,
         IF(t.IsImport, d.Quantity, 0), IF(t.IsImport, d.ConvertedAmount, 0), IF(t.IsImport, 0, d.Quantity), IF(t.IsImport, 0, d.ConvertedAmount)
  FROM InnerImExport h JOIN InnerImExportDetail d ON d.InnerImExportID = h.ID
  JOIN InnerImExportType t ON t.ID = h.InnerImExTypeID WHERE h.Status = 1
  UNION ALL
  SELECT 'Import', h.ID, NULL, h.Date, d.StoreID, d.ProductID, d.Quantity, d.Amount * d.ExchangeRate, 0, 0
  FROM Import h JOIN ImportDetail d ON d.ImportID = h.ID WHERE h.Status = 1
  UNION ALL
  SELECT COALESCE(t.StockKind, 'Export'), h.ID, IF(COALESCE(t.StockKind, 'Export') = 'Export', NULL, h.ImportID), h.Date,
         d.StoreID, d.ProductID, 0, 0, d.Quantity, d.CostAmount * d.ExchangeRate
  FROM A1_Export h JOIN ExportDetail d ON d.ExportID = h.ID LEFT JOIN ExportType t ON t.ID = h.ExportTypeID WHERE h.Status = 1
  UNION ALL
  SELECT 'SaleReturn', h.ID, h.ExportID, h.Date, d.StoreID, d.ProductID, d.Quantity, d.CostAmount * d.ExchangeRate, 0, 0
  FROM Table_Sys_SaleReturn h JOIN SaleReturnDetail d ON d.SaleReturnID = h.ID WHERE h.Status = 1;

DELIMITER //
-- Purchase voucher types.
CREATE PROCEDURE SP_ImportType_List()
  SELECT * FROM ImportType ORDER BY ID //
CREATE PROCEDURE SP_ImportType_Get_ByID(p_ID INT)
  SELECT * FROM ImportType WHERE ID = p_ID //
CREATE PROCEDURE SP_ImportType_Add(p_ID INT, p_Name VARCHAR(255))
  INSERT INTO ImportType (ID, Name) VALUES (p_ID, p_Name) //
CREATE PROCEDURE SP_ImportType_Update(p_ID INT, p_Name VARCHAR(255))
  UPDATE ImportType SET Name = p_Name WHERE ID = p_ID //
CREATE PROCEDURE SP_ImportType_Save(p_ID INT, p_Name VARCHAR(255))
  INSERT INTO ImportType (ID, Name) VALUES (p_ID, p_Name) ON DUPLICATE KEY UPDATE Name = p_Name //
CREATE PROCEDURE SP_ImportType_Delete(p_ID INT)
  DELETE FROM ImportType WHERE ID = p_ID //

-- Purchase vouchers. The Bus names whole procedures.
CREATE PROCEDURE st_Import_SelectByParams()
  SELECT * FROM ImportView ORDER BY Date, Number //
CREATE PROCEDURE st_Import_ListInTimePeriod(p_FromDate DATETIME, p_ToDate DATETIME)
  SELECT * FROM ImportView WHERE Date >= DATE(p_FromDate) AND Date < DATE(p_ToDate) + INTERVAL 1 DAY ORDER BY Date, Number //
CREATE PROCEDURE st_Import_GetListActive()
  SELECT * FROM ImportView WHERE Status = 1 ORDER BY Date, Number //
CREATE PROCEDURE st_Import_ListByImportTypeID_Month_Year(p_ImportTypeID INT, p_Month INT, p_Year INT)
  SELECT * FROM ImportView WHERE ImportTypeID = p_ImportTypeID AND MONTH(Date) = p_Month AND YEAR(Date) = p_Year
  ORDER BY Date, Number //
CREATE PROCEDURE st_Import_SelectByPK(p_ID VARCHAR(50))
  SELECT * FROM ImportView WHERE ID = p_ID //
CREATE PROCEDURE st_Import_IsExistNumber(p_ImportTypeID INT, p_Number VARCHAR(50))
  SELECT ID FROM Import WHERE ImportTypeID = p_ImportTypeID AND Number = p_Number //
CREATE PROCEDURE st_Import_Insert(p_ID VARCHAR(50), p_ImportTypeID INT, p_Number VARCHAR(50), p_Date DATETIME,
    p_ObjectID VARCHAR(50), p_ObjectName VARCHAR(255), p_Description VARCHAR(500), p_InvoiceID VARCHAR(50))
  INSERT INTO Import (ID, ImportTypeID, Number, Date, ObjectID, ObjectName, Description, InvoiceID)
  VALUES (p_ID, p_ImportTypeID, p_Number, p_Date, p_ObjectID, p_ObjectName, p_Description, p_InvoiceID) //
CREATE PROCEDURE st_Import_Update(p_ID VARCHAR(50), p_ImportTypeID INT, p_Number VARCHAR(50), p_Date DATETIME,
    p_ObjectID VARCHAR(50), p_ObjectName VARCHAR(255), p_Description VARCHAR(500), p_InvoiceID VARCHAR(50))
  UPDATE Import SET ImportTypeID = p_ImportTypeID, Number = p_Number, Date = p_Date, ObjectID = p_ObjectID,
    ObjectName = p_ObjectName, Description = p_Description, InvoiceID = p_InvoiceID WHERE ID = p_ID //
CREATE PROCEDURE st_Import_Save(p_ID VARCHAR(50), p_ImportTypeID INT, p_Number VARCHAR(50), p_Date DATETIME,
    p_ObjectID VARCHAR(50), p_ObjectName VARCHAR(255), p_Description VARCHAR(500), p_InvoiceID VARCHAR(50))
  INSERT INTO Import (ID, ImportTypeID, Number, Date, ObjectID, ObjectName, Description, InvoiceID)
  VALUES (p_ID, p_ImportTypeID, p_Number, p_Date, p_ObjectID, p_ObjectName, p_Description, p_InvoiceID)
  ON DUPLICATE KEY UPDATE ImportTypeID = p_ImportTypeID, Number = p_Number, Date = p_Date, ObjectID = p_ObjectID,
    ObjectName = p_ObjectName, Description = p_Description, InvoiceID = p_InvoiceID //
CREATE PROCEDURE st_Import_Delete(p_ID VARCHAR(50))
BEGIN
  DELETE FROM ImportDetail WHERE ImportID = p_ID;
  DELETE FROM ImportCost WHERE ImportID = p_ID;
  DELETE FROM ImportTax WHERE ImportID = p_ID;
  DELETE FROM Import WHERE ID = p_ID;
END //
CREATE PROCEDURE st_Import_UpdateStatus(p_ID VARCHAR(50), p_Status INT)
  UPDATE Import SET Status = p_Status WHERE ID = p_ID //
-- The highest number of the type and month; NULL when the month has none.
CREATE PROCEDURE st_Import_GetNewNumberImport(p_ImportTypeID INT, p_Month INT, p_Year INT)
  SELECT MAX(Number) AS MaxNumber FROM Import WHERE ImportTypeID = p_ImportTypeID AND MONTH(Date) = p_Month AND YEAR(Date) = p_Year //
-- The searches look in one type and month; amounts match as text containing the search.
CREATE PROCEDURE st_Import_SearchByNumber(p_ImportTypeID INT, p_Month INT, p_Year INT, p_Search VARCHAR(255))
  SELECT * FROM ImportView WHERE ImportTypeID = p_ImportTypeID AND MONTH(Date) = p_Month AND YEAR(Date) = p_Year
  AND Number LIKE CONCAT('%', p_Search, '%') ORDER BY Date, Number //
CREATE PROCEDURE st_Import_SearchByDate(p_ImportTypeID INT, p_Month INT, p_Year INT, p_Search DATETIME)
  SELECT * FROM ImportView WHERE ImportTypeID = p_ImportTypeID AND MONTH(Date) = p_Month AND YEAR(Date) = p_Year
  AND DATE(Date) = DATE(p_Search) ORDER BY Date, Number //
CREATE PROCEDURE st_Import_SearchByObjectName(p_ImportTypeID INT, p_Month INT, p_Year INT, p_Search VARCHAR(255))
  SELECT * FROM ImportView WHERE ImportTypeID = p_ImportTypeID AND MONTH(Date) = p_Month AND YEAR(Date) = p_Year
  AND ObjectName LIKE CONCAT('%', p_Search, '%') ORDER BY Date, Number //
CREATE PROCEDURE st_Import_SearchByObjectID(p_ImportTypeID INT, p_Month INT, p_Year INT, p_Search VARCHAR(255))
  SELECT * FROM ImportView WHERE ImportTypeID = p_ImportTypeID AND MONTH(Date) = p_Month AND YEAR(Date) = p_Year
  AND ObjectID LIKE CONCAT('%', p_Search, '%') ORDER BY Date, Number //
CREATE PROCEDURE st_Import_SearchByTotalAmount(p_ImportTypeID INT, p_Month INT, p_Year INT, p_Search VARCHAR(255))
  SELECT * FROM ImportView WHERE ImportTypeID = p_ImportTypeID AND MONTH(Date) = p_Month AND YEAR(Date) = p_Year
  AND CAST(TotalAmount AS CHAR) LIKE CONCAT('%', p_Search, '%') ORDER BY Date, Number //
CREATE PROCEDURE st_Import_SearchByDetailAmount(p_ImportTypeID INT, p_Month INT, p_Year INT, p_Search VARCHAR(255))
  SELECT * FROM ImportView h WHERE ImportTypeID = p_ImportTypeID AND MONTH(Date) = p_Month AND YEAR(Date) = p_Year
  AND EXISTS (SELECT 1 FROM ImportDetail d WHERE d.ImportID = h.ID AND CAST(d.Amount AS CHAR) LIKE CONCAT('%', p_Search, '%'))
  ORDER BY Date, Number //
CREATE PROCEDURE st_Import_SearchByDescription(p_ImportTypeID INT, p_Month INT, p_Year INT, p_Search VARCHAR(255))
  SELECT * FROM ImportView WHERE ImportTypeID = p_ImportTypeID AND MONTH(Date) = p_Month AND YEAR(Date) = p_Year
  AND Description LIKE CONCAT('%', p_Search, '%') ORDER BY Date, Number //
CREATE PROCEDURE st_Import_SearchByDetailDescription(p_ImportTypeID INT, p_Month INT, p_Year INT, p_Search VARCHAR(255))
  SELECT * FROM ImportView h WHERE ImportTypeID = p_ImportTypeID AND MONTH(Date) = p_Month AND YEAR(Date) = p_Year
  AND EXISTS (SELECT 1 FROM ImportDetail d WHERE d.ImportID = h.ID AND d.Description LIKE CONCAT('%', p_Search, '%'))
  ORDER BY Date, Number //
CREATE PROCEDURE st_Import_SearchAll(p_ImportTypeID INT, p_Month INT, p_Year INT, p_Search VARCHAR(255))
  SELECT * FROM ImportView h WHERE ImportTypeID = p_ImportTypeID AND MONTH(Date) = p_Month AND YEAR(Date) = p_Year
  AND (Number LIKE CONCAT('%', p_Search, '%') OR ObjectName LIKE CONCAT('%', p_Search, '%')
    OR Description LIKE CONCAT('%', p_Search, '%') OR CAST(TotalAmount AS CHAR) LIKE CONCAT('%', p_Search, '%')
    OR EXISTS (SELECT 1 FROM ImportDetail d WHERE d.ImportID = h.ID
      AND (d.Description LIKE CONCAT('%', p_Search, '%') OR CAST(d.Amount AS CHAR) LIKE CONCAT('%', p_Search, '%'))))
  ORDER BY Date, Number //
-- SearchAll among the vouchers that no invoice holds yet.
CREATE PROCEDURE st_Import_SearchAllForInvoice(p_ImportTypeID INT, p_Month INT, p_Year INT, p_Search VARCHAR(255))
  SELECT * FROM ImportView h WHERE ImportTypeID = p_ImportTypeID AND MONTH(Date) = p_Month AND YEAR(Date) = p_Year
  AND InvoiceID IS NULL
  AND (Number LIKE CONCAT('%', p_Search, '%') OR ObjectName LIKE CONCAT('%', p_Search, '%')
    OR Description LIKE CONCAT('%', p_Search, '%') OR CAST(TotalAmount AS CHAR) LIKE CONCAT('%', p_Search, '%')
    OR EXISTS (SELECT 1 FROM ImportDetail d WHERE d.ImportID = h.ID
      AND (d.Description LIKE CONCAT('%', p_Search, '%') OR CAST(d.Amount AS CHAR) LIKE CONCAT('%', p_Search, '%'))))
  ORDER BY Date, Number //
CREATE PROCEDURE st_Import_ListByInvoiceID(p_ImportTypeID INT, p_Month INT, p_Year INT, p_InvoiceID VARCHAR(50))
  SELECT * FROM ImportView WHERE ImportTypeID = p_ImportTypeID AND MONTH(Date) = p_Month AND YEAR(Date) = p_Year
  AND InvoiceID = p_InvoiceID ORDER BY Date, Number //
CREATE PROCEDURE st_Import_GetAmountByKey(p_ID VARCHAR(50))
  SELECT TotalAmount FROM ImportView WHERE ID = p_ID //
CREATE PROCEDURE st_Import_ListByYear(p_Year INT)
  SELECT * FROM ImportView WHERE YEAR(Date) = p_Year ORDER BY Date, Number //
-- The purchases of a type and year whose costs and taxes are spread over their lines.
CREATE PROCEDURE st_Import_ListForApportion(p_ImportTypeID INT, p_Year INT)
  SELECT * FROM ImportView h WHERE ImportTypeID = p_ImportTypeID AND YEAR(Date) = p_Year
  AND (EXISTS (SELECT 1 FROM ImportCost c WHERE c.ImportID = h.ID) OR EXISTS (SELECT 1 FROM ImportTax t WHERE t.ImportID = h.ID))
  ORDER BY Date, Number //

-- Purchase lines.
CREATE PROCEDURE spt_ImportDetail_SelImportDetail()
  SELECT * FROM ImportDetail ORDER BY ImportID, ID //
CREATE PROCEDURE spt_ImportDetail_Date(p_fromdate DATETIME, p_todate DATETIME)
  SELECT d.*, h.Number, h.Date, h.ImportTypeID FROM ImportDetail d JOIN Import h ON h.ID = d.ImportID
  WHERE h.Date >= DATE(p_fromdate) AND h.Date < DATE(p_todate) + INTERVAL 1 DAY ORDER BY h.Date, h.Number, d.ID //
CREATE PROCEDURE spt_ImportDetail_SelectByImportID(p_ImportID VARCHAR(50))
  SELECT d.*, p.Name AS ProductName FROM ImportDetail d LEFT JOIN Product p ON p.ID = d.ProductID
  WHERE d.ImportID = p_ImportID ORDER BY d.ID //
CREATE PROCEDURE spt_ImportDetail_SelItem(p_ID VARCHAR(50))
  SELECT * FROM ImportDetail WHERE ID = p_ID //
-- The lines of a purchase with their share of its costs (ApportionAmount), by line amount.
CREATE PROCEDURE spt_ImportDetail_GetApportionDetailByImportID(p_ImportID VARCHAR(50))
  SELECT d.*, (SELECT COALESCE(SUM(c.Amount * c.ExchangeRate), 0) FROM ImportCost c WHERE c.ImportID = d.ImportID)
    * d.Amount * d.ExchangeRate / NULLIF((SELECT SUM(x.Amount * x.ExchangeRate) FROM ImportDetail x WHERE x.ImportID = d.ImportID), 0)
    AS ApportionAmount
  FROM ImportDetail d WHERE d.ImportID = p_ImportID ORDER BY d.ID //
-- The lines of a purchase with their share of its import taxes (ApportionAmount), by line amount.
CREATE PROCEDURE spt_ImportDetail_GetApportionTaxDetailByImportID(p_ImportID VARCHAR(50))
  SELECT d.*, (SELECT COALESCE(SUM(t.Amount * t.ExchangeRate), 0) FROM ImportTax t WHERE t.ImportID = d.ImportID)
    * d.Amount * d.ExchangeRate / NULLIF((SELECT SUM(x.Amount * x.ExchangeRate) FROM ImportDetail x WHERE x.ImportID = d.ImportID), 0)
    AS ApportionAmount
  FROM ImportDetail d WHERE d.ImportID = p_ImportID ORDER BY d.ID //
CREATE PROCEDURE spt_ImportDetail_Add(p_ID VARCHAR(50), p_ImportID VARCHAR(50), p_ProductID VARCHAR(50), p_StoreID VARCHAR(50),
    p_Quantity DOUBLE, p_Price DOUBLE, p_CurrencyID VARCHAR(10), p_ExchangeRate DOUBLE, p_Amount DOUBLE, p_TaxAmount DOUBLE,
    p_StockAccount VARCHAR(20), p_StockDetail1 VARCHAR(50), p_StockDetail2 VARCHAR(50),
    p_CostAccount VARCHAR(20), p_CostDetail1 VARCHAR(50), p_CostDetail2 VARCHAR(50),
    p_PayableAccount VARCHAR(20), p_PayableDetail1 VARCHAR(50), p_PayableDetail2 VARCHAR(50),
    p_TaxAccount VARCHAR(20), p_TaxDetail1 VARCHAR(50), p_TaxDetail2 VARCHAR(50), p_Description VARCHAR(500))
  INSERT INTO ImportDetail VALUES (p_ID, p_ImportID, p_ProductID, p_StoreID, COALESCE(p_Quantity, 0), COALESCE(p_Price, 0),
    p_CurrencyID, COALESCE(NULLIF(p_ExchangeRate, 0), 1), COALESCE(p_Amount, 0), COALESCE(p_TaxAmount, 0),
    p_StockAccount, p_StockDetail1, p_StockDetail2, p_CostAccount, p_CostDetail1, p_CostDetail2,
    p_PayableAccount, p_PayableDetail1, p_PayableDetail2, p_TaxAccount, p_TaxDetail1, p_TaxDetail2, p_Description) //
CREATE PROCEDURE spt_ImportDetail_Update(p_ID VARCHAR(50), p_ImportID VARCHAR(50), p_ProductID VARCHAR(50), p_StoreID VARCHAR(50),
    p_Quantity DOUBLE, p_Price DOUBLE, p_CurrencyID VARCHAR(10), p_ExchangeRate DOUBLE, p_Amount DOUBLE, p_TaxAmount DOUBLE,
    p_StockAccount VARCHAR(20), p_StockDetail1 VARCHAR(50), p_StockDetail2 VARCHAR(50),
    p_CostAccount VARCHAR(20), p_CostDetail1 VARCHAR(50), p_CostDetail2 VARCHAR(50),
    p_PayableAccount VARCHAR(20), p_PayableDetail1 VARCHAR(50), p_PayableDetail2 VARCHAR(50),
    p_TaxAccount VARCHAR(20), p_TaxDetail1 VARCHAR(50), p_TaxDetail2 VARCHAR(50), p_Description VARCHAR(500))
  UPDATE ImportDetail SET ImportID = p_ImportID, ProductID = p_ProductID, StoreID = p_StoreID, Quantity = COALESCE(p_Quantity, 0),
    Price = COALESCE(p_Price, 0), CurrencyID = p_CurrencyID, ExchangeRate = COALESCE(NULLIF(p_ExchangeRate, 0), 1), Amount = COALESCE(p_Amount, 0),
    TaxAmount = COALESCE(p_TaxAmount, 0), StockAccount = p_StockAccount, StockDetail1 = p_StockDetail1, StockDetail2 = p_StockDetail2,
    CostAccount = p_CostAccount, CostDetail1 = p_CostDetail1, CostDetail2 = p_CostDetail2,
    PayableAccount = p_PayableAccount, PayableDetail1 = p_PayableDetail1, PayableDetail2 = p_PayableDetail2,
    TaxAccount = p_TaxAccount, TaxDetail1 = p_TaxDetail1, TaxDetail2 = p_TaxDetail2, Description = p_Description WHERE ID = p_ID //
CREATE PROCEDURE spt_ImportDetail_Save(p_ID VARCHAR(50), p_ImportID VARCHAR(50), p_ProductID VARCHAR(50), p_StoreID VARCHAR(50),
    p_Quantity DOUBLE, p_Price DOUBLE, p_CurrencyID VARCHAR(10), p_ExchangeRate DOUBLE, p_Amount DOUBLE, p_TaxAmount DOUBLE,
    p_StockAccount VARCHAR(20), p_StockDetail1 VARCHAR(50), p_StockDetail2 VARCHAR(50),
    p_CostAccount VARCHAR(20), p_CostDetail1 VARCHAR(50), p_CostDetail2 VARCHAR(50),
    p_PayableAccount VARCHAR(20), p_PayableDetail1 VARCHAR(50), p_PayableDetail2 VARCHAR(50),
    p_TaxAccount VARCHAR(20), p_TaxDetail1 VARCHAR(50), p_TaxDetail2 VARCHAR(50), p_Description VARCHAR(500))
  REPLACE INTO ImportDetail VALUES (p_ID, p_ImportID, p_ProductID, p_StoreID, COALESCE(p_Quantity, 0), COALESCE(p_Price, 0),
    p_CurrencyID, COALESCE(NULLIF(p_ExchangeRate, 0), 1), COALESCE(p_Amount, 0), COALESCE(p_TaxAmount, 0),
    p_StockAccount, p_StockDetail1, p_StockDetail2, p_CostAccount, p_CostDetail1, p_CostDetail2,
    p_PayableAccount, p_PayableDetail1, p_PayableDetail2, p_TaxAccount, p_TaxDetail1, p_TaxDetail2, p_Description) //
CREATE PROCEDURE spt_ImportDetail_Delete(p_ID VARCHAR(50))
  DELETE FROM ImportDetail WHERE ID = p_ID //
-- The sums of a purchase's lines on one account and its objects: owed (lines and tax), charged to
-- a cost, put in stock, and tax.
CREATE PROCEDURE spt_ImportDetail_SumTotalPayableAmount(p_ImportID VARCHAR(50), p_PayableAccount VARCHAR(20),
    p_PayableDetail1 VARCHAR(50), p_PayableDetail2 VARCHAR(50))
  SELECT COALESCE(SUM(Amount + TaxAmount), 0) FROM ImportDetail WHERE ImportID = p_ImportID
  AND PayableAccount = p_PayableAccount AND PayableDetail1 <=> p_PayableDetail1 AND PayableDetail2 <=> p_PayableDetail2 //
CREATE PROCEDURE spt_ImportDetail_SumTotalCostAmount(p_ImportID VARCHAR(50), p_CostAccount VARCHAR(20),
    p_CostDetail1 VARCHAR(50), p_CostDetail2 VARCHAR(50))
  SELECT COALESCE(SUM(Amount), 0) FROM ImportDetail WHERE ImportID = p_ImportID
  AND CostAccount = p_CostAccount AND CostDetail1 <=> p_CostDetail1 AND CostDetail2 <=> p_CostDetail2 //
CREATE PROCEDURE spt_ImportDetail_SumTotalStockAmount(p_ImportID VARCHAR(50), p_StockAccount VARCHAR(20),
    p_StockDetail1 VARCHAR(50), p_StockDetail2 VARCHAR(50))
  SELECT COALESCE(SUM(Amount), 0) FROM ImportDetail WHERE ImportID = p_ImportID
  AND StockAccount = p_StockAccount AND StockDetail1 <=> p_StockDetail1 AND StockDetail2 <=> p_StockDetail2 //
CREATE PROCEDURE spt_ImportDetail_SumTotalTaxAmount(p_ImportID VARCHAR(50), p_TaxAccount VARCHAR(20),
    p_TaxDetail1 VARCHAR(50), p_TaxDetail2 VARCHAR(50))
  SELECT COALESCE(SUM(TaxAmount), 0) FROM ImportDetail WHERE ImportID = p_ImportID
  AND TaxAccount = p_TaxAccount AND TaxDetail1 <=> p_TaxDetail1 AND TaxDetail2 <=> p_TaxDetail2 //

-- Costs of a purchase.
CREATE PROCEDURE spt_ImportCost_SelImportCost()
  SELECT * FROM ImportCost ORDER BY ImportID, ID //
CREATE PROCEDURE spt_ImportCost_Date(p_fromdate DATETIME, p_todate DATETIME)
  SELECT c.*, h.Number, h.Date, h.ImportTypeID FROM ImportCost c JOIN Import h ON h.ID = c.ImportID
  WHERE h.Date >= DATE(p_fromdate) AND h.Date < DATE(p_todate) + INTERVAL 1 DAY ORDER BY h.Date, h.Number, c.ID //
CREATE PROCEDURE spt_ImportCost_SelByImportID(p_ImportID VARCHAR(50))
  SELECT * FROM ImportCost WHERE ImportID = p_ImportID ORDER BY ID //
CREATE PROCEDURE spt_ImportCost_SelItem(p_ID VARCHAR(50))
  SELECT * FROM ImportCost WHERE ID = p_ID //
CREATE PROCEDURE spt_ImportCost_Add(p_ID VARCHAR(50), p_ImportID VARCHAR(50), p_CurrencyID VARCHAR(10), p_ExchangeRate DOUBLE,
    p_Amount DOUBLE, p_TaxAmount DOUBLE, p_StockAccount VARCHAR(20), p_StockDetail1 VARCHAR(50), p_StockDetail2 VARCHAR(50),
    p_PayableAccount VARCHAR(20), p_PayableDetail1 VARCHAR(50), p_PayableDetail2 VARCHAR(50),
    p_TaxAccount VARCHAR(20), p_TaxDetail1 VARCHAR(50), p_TaxDetail2 VARCHAR(50), p_Description VARCHAR(500))
  INSERT INTO ImportCost VALUES (p_ID, p_ImportID, p_CurrencyID, COALESCE(NULLIF(p_ExchangeRate, 0), 1), COALESCE(p_Amount, 0),
    COALESCE(p_TaxAmount, 0), p_StockAccount, p_StockDetail1, p_StockDetail2, p_PayableAccount, p_PayableDetail1, p_PayableDetail2,
    p_TaxAccount, p_TaxDetail1, p_TaxDetail2, p_Description) //
CREATE PROCEDURE spt_ImportCost_Update(p_ID VARCHAR(50), p_ImportID VARCHAR(50), p_CurrencyID VARCHAR(10), p_ExchangeRate DOUBLE,
    p_Amount DOUBLE, p_TaxAmount DOUBLE, p_StockAccount VARCHAR(20), p_StockDetail1 VARCHAR(50), p_StockDetail2 VARCHAR(50),
    p_PayableAccount VARCHAR(20), p_PayableDetail1 VARCHAR(50), p_PayableDetail2 VARCHAR(50),
    p_TaxAccount VARCHAR(20), p_TaxDetail1 VARCHAR(50), p_TaxDetail2 VARCHAR(50), p_Description VARCHAR(500))
  UPDATE ImportCost SET ImportID = p_ImportID, CurrencyID = p_CurrencyID, ExchangeRate = COALESCE(NULLIF(p_ExchangeRate, 0), 1),
    Amount = COALESCE(p_Amount, 0), TaxAmount = COALESCE(p_TaxAmount, 0),
    StockAccount = p_StockAccount, StockDetail1 = p_StockDetail1, StockDetail2 = p_StockDetail2,
    PayableAccount = p_PayableAccount, PayableDetail1 = p_PayableDetail1, PayableDetail2 = p_PayableDetail2,
    TaxAccount = p_TaxAccount, TaxDetail1 = p_TaxDetail1, TaxDetail2 = p_TaxDetail2, Description = p_Description WHERE ID = p_ID //
CREATE PROCEDURE spt_ImportCost_Save(p_ID VARCHAR(50), p_ImportID VARCHAR(50), p_CurrencyID VARCHAR(10), p_ExchangeRate DOUBLE,
    p_Amount DOUBLE, p_TaxAmount DOUBLE, p_StockAccount VARCHAR(20), p_StockDetail1 VARCHAR(50), p_StockDetail2 VARCHAR(50),
    p_PayableAccount VARCHAR(20), p_PayableDetail1 VARCHAR(50), p_PayableDetail2 VARCHAR(50),
    p_TaxAccount VARCHAR(20), p_TaxDetail1 VARCHAR(50), p_TaxDetail2 VARCHAR(50), p_Description VARCHAR(500))
  REPLACE INTO ImportCost VALUES (p_ID, p_ImportID, p_CurrencyID, COALESCE(NULLIF(p_ExchangeRate, 0), 1), COALESCE(p_Amount, 0),
    COALESCE(p_TaxAmount, 0), p_StockAccount, p_StockDetail1, p_StockDetail2, p_PayableAccount, p_PayableDetail1, p_PayableDetail2,
    p_TaxAccount, p_TaxDetail1, p_TaxDetail2, p_Description) //
CREATE PROCEDURE spt_ImportCost_Delete(p_ID VARCHAR(50))
  DELETE FROM ImportCost WHERE ID = p_ID //
CREATE PROCEDURE spt_ImportCost_SumTotalPayableAmount(p_ImportID VARCHAR(50), p_PayableAccount VARCHAR(20),
    p_PayableDetail1 VARCHAR(50), p_PayableDetail2 VARCHAR(50))
  SELECT COALESCE(SUM(Amount + TaxAmount), 0) FROM ImportCost WHERE ImportID = p_ImportID
  AND PayableAccount = p_PayableAccount AND PayableDetail1 <=> p_PayableDetail1 AND PayableDetail2 <=> p_PayableDetail2 //
CREATE PROCEDURE spt_ImportCost_SumTotalStockAmount(p_ImportID VARCHAR(50), p_StockAccount VARCHAR(20),
    p_StockDetail1 VARCHAR(50), p_StockDetail2 VARCHAR(50))
  SELECT COALESCE(SUM(Amount), 0) FROM ImportCost WHERE ImportID = p_ImportID
  AND StockAccount = p_StockAccount AND StockDetail1 <=> p_StockDetail1 AND StockDetail2 <=> p_StockDetail2 //
CREATE PROCEDURE spt_ImportCost_SumTotalTaxAmount(p_ImportID VARCHAR(50), p_TaxAccount VARCHAR(20),
    p_TaxDetail1 VARCHAR(50), p_TaxDetail2 VARCHAR(50))
  SELECT COALESCE(SUM(TaxAmount), 0) FROM ImportCost WHERE ImportID = p_ImportID
  AND TaxAccount = p_TaxAccount AND TaxDetail1 <=> p_TaxDetail1 AND TaxDetail2 <=> p_TaxDetail2 //

-- Import taxes of a purchase.
CREATE PROCEDURE spt_ImportTax_SelImportTax()
  SELECT * FROM ImportTax ORDER BY ImportID, ID //
CREATE PROCEDURE spt_ImportTax_Date(p_fromdate DATETIME, p_todate DATETIME)
  SELECT t.*, h.Number, h.Date, h.ImportTypeID FROM ImportTax t JOIN Import h ON h.ID = t.ImportID
  WHERE h.Date >= DATE(p_fromdate) AND h.Date < DATE(p_todate) + INTERVAL 1 DAY ORDER BY h.Date, h.Number, t.ID //
CREATE PROCEDURE spt_ImportTax_SelByImportID(p_ImportID VARCHAR(50))
  SELECT * FROM ImportTax WHERE ImportID = p_ImportID ORDER BY ID //
CREATE PROCEDURE spt_ImportTax_SelItem(p_ID VARCHAR(50))
  SELECT * FROM ImportTax WHERE ID = p_ID //
CREATE PROCEDURE spt_ImportTax_Add(p_ID VARCHAR(50), p_ImportID VARCHAR(50), p_CurrencyID VARCHAR(10), p_ExchangeRate DOUBLE,
    p_Amount DOUBLE, p_DebitAccount VARCHAR(20), p_DebitDetail1 VARCHAR(50), p_DebitDetail2 VARCHAR(50),
    p_CreditAccount VARCHAR(20), p_CreditDetail1 VARCHAR(50), p_CreditDetail2 VARCHAR(50), p_Description VARCHAR(500))
  INSERT INTO ImportTax VALUES (p_ID, p_ImportID, p_CurrencyID, COALESCE(NULLIF(p_ExchangeRate, 0), 1), COALESCE(p_Amount, 0),
    p_DebitAccount, p_DebitDetail1, p_DebitDetail2, p_CreditAccount, p_CreditDetail1, p_CreditDetail2, p_Description) //
CREATE PROCEDURE spt_ImportTax_Update(p_ID VARCHAR(50), p_ImportID VARCHAR(50), p_CurrencyID VARCHAR(10), p_ExchangeRate DOUBLE,
    p_Amount DOUBLE, p_DebitAccount VARCHAR(20), p_DebitDetail1 VARCHAR(50), p_DebitDetail2 VARCHAR(50),
    p_CreditAccount VARCHAR(20), p_CreditDetail1 VARCHAR(50), p_CreditDetail2 VARCHAR(50), p_Description VARCHAR(500))
  UPDATE ImportTax SET ImportID = p_ImportID, CurrencyID = p_CurrencyID, ExchangeRate = COALESCE(NULLIF(p_ExchangeRate, 0), 1),
    Amount = COALESCE(p_Amount, 0), DebitAccount = p_DebitAccount, DebitDetail1 = p_DebitDetail1, DebitDetail2 = p_DebitDetail2,
    CreditAccount = p_CreditAccount, CreditDetail1 = p_CreditDetail1, CreditDetail2 = p_CreditDetail2, Description = p_Description
  WHERE ID = p_ID //
CREATE PROCEDURE spt_ImportTax_Save(p_ID VARCHAR(50), p_ImportID VARCHAR(50), p_CurrencyID VARCHAR(10), p_ExchangeRate DOUBLE,
    p_Amount DOUBLE, p_DebitAccount VARCHAR(20), p_DebitDetail1 VARCHAR(50), p_DebitDetail2 VARCHAR(50),
    p_CreditAccount VARCHAR(20), p_CreditDetail1 VARCHAR(50), p_CreditDetail2 VARCHAR(50), p_Description VARCHAR(500))
  REPLACE INTO ImportTax VALUES (p_ID, p_ImportID, p_CurrencyID, COALESCE(NULLIF(p_ExchangeRate, 0), 1), COALESCE(p_Amount, 0),
    p_DebitAccount, p_DebitDetail1, p_DebitDetail2, p_CreditAccount, p_CreditDetail1, p_CreditDetail2, p_Description) //
CREATE PROCEDURE spt_ImportTax_Delete(p_ID VARCHAR(50))
  DELETE FROM ImportTax WHERE ID = p_ID //
CREATE PROCEDURE spt_ImportTax_SumTotalDebitAmount(p_ImportID VARCHAR(50), p_DebitAccount VARCHAR(20),
    p_DebitDetail1 VARCHAR(50), p_DebitDetail2 VARCHAR(50))
  SELECT COALESCE(SUM(Amount), 0) FROM ImportTax WHERE ImportID = p_ImportID
  AND DebitAccount = p_DebitAccount AND DebitDetail1 <=> p_DebitDetail1 AND DebitDetail2 <=> p_DebitDetail2 //
CREATE PROCEDURE spt_ImportTax_SumTotalCreditAmount(p_ImportID VARCHAR(50), p_CreditAccount VARCHAR(20),
    p_CreditDetail1 VARCHAR(50), p_CreditDetail2 VARCHAR(50))
  SELECT COALESCE(SUM(Amount), 0) FROM ImportTax WHERE ImportID = p_ImportID
  AND CreditAccount = p_CreditAccount AND CreditDetail1 <=> p_CreditDetail1 AND CreditDetail2 <=> p_CreditDetail2 //

-- Sale voucher types.
CREATE PROCEDURE ExportType_getAll()
  SELECT * FROM ExportType ORDER BY ID //
CREATE PROCEDURE ExportType_getItemByKey(p_ID INT)
  SELECT * FROM ExportType WHERE ID = p_ID //
CREATE PROCEDURE ExportType_addnew(p_ID INT, p_Name VARCHAR(255), p_StockKind VARCHAR(20))
  INSERT INTO ExportType (ID, Name, StockKind) VALUES (p_ID, p_Name, COALESCE(p_StockKind, 'Export')) //
CREATE PROCEDURE ExportType_update(p_ID INT, p_Name VARCHAR(255), p_StockKind VARCHAR(20))
  UPDATE ExportType SET Name = p_Name, StockKind = COALESCE(p_StockKind, 'Export') WHERE ID = p_ID //
CREATE PROCEDURE ExportType_save(p_ID INT, p_Name VARCHAR(255), p_StockKind VARCHAR(20))
  INSERT INTO ExportType (ID, Name, StockKind) VALUES (p_ID, p_Name, COALESCE(p_StockKind, 'Export'))
  ON DUPLICATE KEY UPDATE Name = p_Name, StockKind = COALESCE(p_StockKind, 'Export') //
CREATE PROCEDURE ExportType_deleteEntity(p_ID INT)
  DELETE FROM ExportType WHERE ID = p_ID //

-- Sale vouchers. The Bus names whole procedures.
CREATE PROCEDURE sy_Export_GetData()
  SELECT * FROM ExportView ORDER BY Date, Number //
CREATE PROCEDURE sy_Export_ListInTimePeriod(p_FromDate DATETIME, p_ToDate DATETIME)
  SELECT * FROM ExportView WHERE Date >= DATE(p_FromDate) AND Date < DATE(p_ToDate) + INTERVAL 1 DAY ORDER BY Date, Number //
CREATE PROCEDURE sy_Export_GetDataActive()
  SELECT * FROM ExportView WHERE Status = 1 ORDER BY Date, Number //
CREATE PROCEDURE sy_Export_ListByExportTypeID_Month_Year(p_ExportTypeID INT, p_month INT, p_year INT)
  SELECT * FROM ExportView WHERE ExportTypeID = p_ExportTypeID AND MONTH(Date) = p_month AND YEAR(Date) = p_year
  ORDER BY Date, Number //
CREATE PROCEDURE sy_Export_GetItemByKey(p_ID VARCHAR(50))
  SELECT * FROM ExportView WHERE ID = p_ID //
CREATE PROCEDURE sy_Export_IsExistNumber(p_ExportTypeID INT, p_Number VARCHAR(50))
  SELECT ID FROM A1_Export WHERE ExportTypeID = p_ExportTypeID AND Number = p_Number //
CREATE PROCEDURE sy_Export_AddNew(p_ID VARCHAR(50), p_ExportTypeID INT, p_Number VARCHAR(50), p_Date DATETIME,
    p_ObjectID VARCHAR(50), p_ObjectName VARCHAR(255), p_Description VARCHAR(500), p_InvoiceID VARCHAR(50), p_ImportID VARCHAR(50))
  INSERT INTO A1_Export (ID, ExportTypeID, Number, Date, ObjectID, ObjectName, Description, InvoiceID, ImportID)
  VALUES (p_ID, p_ExportTypeID, p_Number, p_Date, p_ObjectID, p_ObjectName, p_Description, p_InvoiceID, p_ImportID) //
CREATE PROCEDURE sy_Export_Update(p_ID VARCHAR(50), p_ExportTypeID INT, p_Number VARCHAR(50), p_Date DATETIME,
    p_ObjectID VARCHAR(50), p_ObjectName VARCHAR(255), p_Description VARCHAR(500), p_InvoiceID VARCHAR(50), p_ImportID VARCHAR(50))
  UPDATE A1_Export SET ExportTypeID = p_ExportTypeID, Number = p_Number, Date = p_Date, ObjectID = p_ObjectID,
    ObjectName = p_ObjectName, Description = p_Description, InvoiceID = p_InvoiceID, ImportID = p_ImportID WHERE ID = p_ID //
CREATE PROCEDURE sy_Export_Save(p_ID VARCHAR(50), p_ExportTypeID INT, p_Number VARCHAR(50), p_Date DATETIME,
    p_ObjectID VARCHAR(50), p_ObjectName VARCHAR(255), p_Description VARCHAR(500), p_InvoiceID VARCHAR(50), p_ImportID VARCHAR(50))
  INSERT INTO A1_Export (ID, ExportTypeID, Number, Date, ObjectID, ObjectName, Description, InvoiceID, ImportID)
  VALUES (p_ID, p_ExportTypeID, p_Number, p_Date, p_ObjectID, p_ObjectName, p_Description, p_InvoiceID, p_ImportID)
  ON DUPLICATE KEY UPDATE ExportTypeID = p_ExportTypeID, Number = p_Number, Date = p_Date, ObjectID = p_ObjectID,
    ObjectName = p_ObjectName, Description = p_Description, InvoiceID = p_InvoiceID, ImportID = p_ImportID //
CREATE PROCEDURE sy_Export_Delete(p_ID VARCHAR(50))
BEGIN
  DELETE FROM ExportDetail WHERE ExportID = p_ID;
  DELETE FROM A1_Export WHERE ID = p_ID;
END //
CREATE PROCEDURE sy_Export_UpdateStatus(p_ID VARCHAR(50), p_Status INT)
  UPDATE A1_Export SET Status = p_Status WHERE ID = p_ID //
-- The highest number of the type and month; NULL when the month has none.
CREATE PROCEDURE sy_Export_GetNewNumber(p_ExportTypeID INT, p_month INT, p_year INT)
  SELECT MAX(Number) AS MaxNumber FROM A1_Export WHERE ExportTypeID = p_ExportTypeID AND MONTH(Date) = p_month AND YEAR(Date) = p_year //
CREATE PROCEDURE sy_Export_SearchByNumber(p_ExportTypeID INT, p_month INT, p_year INT, p_strSearch VARCHAR(255))
  SELECT * FROM ExportView WHERE ExportTypeID = p_ExportTypeID AND MONTH(Date) = p_month AND YEAR(Date) = p_year
  AND Number LIKE CONCAT('%', p_strSearch, '%') ORDER BY Date, Number //
CREATE PROCEDURE sy_Export_SearchByDate(p_ExportTypeID INT, p_month INT, p_year INT, p_strSearch DATETIME)
  SELECT * FROM ExportView WHERE ExportTypeID = p_ExportTypeID AND MONTH(Date) = p_month AND YEAR(Date) = p_year
  AND DATE(Date) = DATE(p_strSearch) ORDER BY Date, Number //
CREATE PROCEDURE sy_Export_SearchByObjectName(p_ExportTypeID INT, p_month INT, p_year INT, p_strSearch VARCHAR(255))
  SELECT * FROM ExportView WHERE ExportTypeID = p_ExportTypeID AND MONTH(Date) = p_month AND YEAR(Date) = p_year
  AND ObjectName LIKE CONCAT('%', p_strSearch, '%') ORDER BY Date, Number //
CREATE PROCEDURE sy_Export_SearchByTotalAmount(p_ExportTypeID INT, p_month INT, p_year INT, p_strSearch VARCHAR(255))
  SELECT * FROM ExportView WHERE ExportTypeID = p_ExportTypeID AND MONTH(Date) = p_month AND YEAR(Date) = p_year
  AND CAST(TotalAmount AS CHAR) LIKE CONCAT('%', p_strSearch, '%') ORDER BY Date, Number //
CREATE PROCEDURE sy_Export_SearchByDetailAmount(p_ExportTypeID INT, p_month INT, p_year INT, p_strSearch VARCHAR(255))
  SELECT * FROM ExportView h WHERE ExportTypeID = p_ExportTypeID AND MONTH(Date) = p_month AND YEAR(Date) = p_year
  AND EXISTS (SELECT 1 FROM ExportDetail d WHERE d.ExportID = h.ID AND CAST(d.Amount AS CHAR) LIKE CONCAT('%', p_strSearch, '%'))
  ORDER BY Date, Number //
CREATE PROCEDURE sy_Export_SearchByDescription(p_ExportTypeID INT, p_month INT, p_year INT, p_strSearch VARCHAR(255))
  SELECT * FROM ExportView WHERE ExportTypeID = p_ExportTypeID AND MONTH(Date) = p_month AND YEAR(Date) = p_year
  AND Description LIKE CONCAT('%', p_strSearch, '%') ORDER BY Date, Number //
CREATE PROCEDURE sy_Export_SearchByDetailDescription(p_ExportTypeID INT, p_month INT, p_year INT, p_strSearch VARCHAR(255))
  SELECT * FROM ExportView h WHERE ExportTypeID = p_ExportTypeID AND MONTH(Date) = p_month AND YEAR(Date) = p_year
  AND EXISTS (SELECT 1 FROM ExportDetail d WHERE d.ExportID = h.ID AND d.Description LIKE CONCAT('%', p_strSearch, '%'))
  ORDER BY Date, Number //
CREATE PROCEDURE sy_Export_SearchAll(p_ExportTypeID INT, p_month INT, p_year INT, p_strSearch VARCHAR(255))
  SELECT * FROM ExportView h WHERE ExportTypeID = p_ExportTypeID AND MONTH(Date) = p_month AND YEAR(Date) = p_year
  AND (Number LIKE CONCAT('%', p_strSearch, '%') OR ObjectName LIKE CONCAT('%', p_strSearch, '%')
    OR Description LIKE CONCAT('%', p_strSearch, '%') OR CAST(TotalAmount AS CHAR) LIKE CONCAT('%', p_strSearch, '%')
    OR EXISTS (SELECT 1 FROM ExportDetail d WHERE d.ExportID = h.ID
      AND (d.Description LIKE CONCAT('%', p_strSearch, '%') OR CAST(d.Amount AS CHAR) LIKE CONCAT('%', p_strSearch, '%'))))
  ORDER BY Date, Number //
CREATE PROCEDURE sy_Export_SearchAllForInvoice(p_ExportTypeID INT, p_month INT, p_year INT, p_strSearch VARCHAR(255))
  SELECT * FROM ExportView h WHERE ExportTypeID = p_ExportTypeID AND MONTH(Date) = p_month AND YEAR(Date) = p_year
  AND InvoiceID IS NULL
  AND (Number LIKE CONCAT('%', p_strSearch, '%') OR ObjectName LIKE CONCAT('%', p_strSearch, '%')
    OR Description LIKE CONCAT('%', p_strSearch, '%') OR CAST(TotalAmount AS CHAR) LIKE CONCAT('%', p_strSearch, '%')
    OR EXISTS (SELECT 1 FROM ExportDetail d WHERE d.ExportID = h.ID
      AND (d.Description LIKE CONCAT('%', p_strSearch, '%') OR CAST(d.Amount AS CHAR) LIKE CONCAT('%', p_strSearch, '%'))))
  ORDER BY Date, Number //
CREATE PROCEDURE sy_Export_ListByInvoiceID(p_ExportTypeID INT, p_month INT, p_year INT, p_InvoiceID VARCHAR(50))
  SELECT * FROM ExportView WHERE ExportTypeID = p_ExportTypeID AND MONTH(Date) = p_month AND YEAR(Date) = p_year
  AND InvoiceID = p_InvoiceID ORDER BY Date, Number //
CREATE PROCEDURE sy_Export_GetAmountByKey(p_ID VARCHAR(50))
  SELECT TotalAmount FROM ExportView WHERE ID = p_ID //
CREATE PROCEDURE sy_Export_ListByYear(p_year INT)
  SELECT * FROM ExportView WHERE YEAR(Date) = p_year ORDER BY Date, Number //

-- Sale lines.
CREATE PROCEDURE ExportDetail_getAll()
  SELECT * FROM ExportDetail ORDER BY ExportID, ID //
CREATE PROCEDURE ExportDetail_listInTimePeriod(p_fromDate DATETIME, p_toDate DATETIME)
  SELECT d.*, h.Number, h.Date, h.ExportTypeID FROM ExportDetail d JOIN A1_Export h ON h.ID = d.ExportID
  WHERE h.Date >= DATE(p_fromDate) AND h.Date < DATE(p_toDate) + INTERVAL 1 DAY ORDER BY h.Date, h.Number, d.ID //
CREATE PROCEDURE ExportDetail_listByExportID(p_ExportID VARCHAR(50))
  SELECT d.*, p.Name AS ProductName FROM ExportDetail d LEFT JOIN Product p ON p.ID = d.ProductID
  WHERE d.ExportID = p_ExportID ORDER BY d.ID //
CREATE PROCEDURE ExportDetail_getItemByKey(p_ID VARCHAR(50))
  SELECT * FROM ExportDetail WHERE ID = p_ID //
CREATE PROCEDURE ExportDetail_addnew(p_ID VARCHAR(50), p_ExportID VARCHAR(50), p_ProductID VARCHAR(50), p_StoreID VARCHAR(50),
    p_Quantity DOUBLE, p_Price DOUBLE, p_CurrencyID VARCHAR(10), p_ExchangeRate DOUBLE, p_Amount DOUBLE, p_TaxAmount DOUBLE,
    p_CostAmount DOUBLE, p_ReceivableAccount VARCHAR(20), p_ReceivableDetail1 VARCHAR(50), p_ReceivableDetail2 VARCHAR(50),
    p_SaleAccount VARCHAR(20), p_SaleDetail1 VARCHAR(50), p_SaleDetail2 VARCHAR(50),
    p_TaxAccount VARCHAR(20), p_TaxDetail1 VARCHAR(50), p_TaxDetail2 VARCHAR(50),
    p_CostAccount VARCHAR(20), p_CostDetail1 VARCHAR(50), p_CostDetail2 VARCHAR(50),
    p_StockAccount VARCHAR(20), p_StockDetail1 VARCHAR(50), p_StockDetail2 VARCHAR(50), p_Description VARCHAR(500))
  INSERT INTO ExportDetail VALUES (p_ID, p_ExportID, p_ProductID, p_StoreID, COALESCE(p_Quantity, 0), COALESCE(p_Price, 0),
    p_CurrencyID, COALESCE(NULLIF(p_ExchangeRate, 0), 1), COALESCE(p_Amount, 0), COALESCE(p_TaxAmount, 0), COALESCE(p_CostAmount, 0),
    p_ReceivableAccount, p_ReceivableDetail1, p_ReceivableDetail2, p_SaleAccount, p_SaleDetail1, p_SaleDetail2,
    p_TaxAccount, p_TaxDetail1, p_TaxDetail2, p_CostAccount, p_CostDetail1, p_CostDetail2,
    p_StockAccount, p_StockDetail1, p_StockDetail2, p_Description) //
CREATE PROCEDURE ExportDetail_update(p_ID VARCHAR(50), p_ExportID VARCHAR(50), p_ProductID VARCHAR(50), p_StoreID VARCHAR(50),
    p_Quantity DOUBLE, p_Price DOUBLE, p_CurrencyID VARCHAR(10), p_ExchangeRate DOUBLE, p_Amount DOUBLE, p_TaxAmount DOUBLE,
    p_CostAmount DOUBLE, p_ReceivableAccount VARCHAR(20), p_ReceivableDetail1 VARCHAR(50), p_ReceivableDetail2 VARCHAR(50),
    p_SaleAccount VARCHAR(20), p_SaleDetail1 VARCHAR(50), p_SaleDetail2 VARCHAR(50),
    p_TaxAccount VARCHAR(20), p_TaxDetail1 VARCHAR(50), p_TaxDetail2 VARCHAR(50),
    p_CostAccount VARCHAR(20), p_CostDetail1 VARCHAR(50), p_CostDetail2 VARCHAR(50),
    p_StockAccount VARCHAR(20), p_StockDetail1 VARCHAR(50), p_StockDetail2 VARCHAR(50), p_Description VARCHAR(500))
  UPDATE ExportDetail SET ExportID = p_ExportID, ProductID = p_ProductID, StoreID = p_StoreID, Quantity = COALESCE(p_Quantity, 0),
    Price = COALESCE(p_Price, 0), CurrencyID = p_CurrencyID, ExchangeRate = COALESCE(NULLIF(p_ExchangeRate, 0), 1), Amount = COALESCE(p_Amount, 0),
    TaxAmount = COALESCE(p_TaxAmount, 0), CostAmount = COALESCE(p_CostAmount, 0),
    ReceivableAccount = p_ReceivableAccount, ReceivableDetail1 = p_ReceivableDetail1, ReceivableDetail2 = p_ReceivableDetail2,
    SaleAccount = p_SaleAccount, SaleDetail1 = p_SaleDetail1, SaleDetail2 = p_SaleDetail2,
    TaxAccount = p_TaxAccount, TaxDetail1 = p_TaxDetail1, TaxDetail2 = p_TaxDetail2,
    CostAccount = p_CostAccount, CostDetail1 = p_CostDetail1, CostDetail2 = p_CostDetail2,
    StockAccount = p_StockAccount, StockDetail1 = p_StockDetail1, StockDetail2 = p_StockDetail2, Description = p_Description
  WHERE ID = p_ID //
CREATE PROCEDURE ExportDetail_save(p_ID VARCHAR(50), p_ExportID VARCHAR(50), p_ProductID VARCHAR(50), p_StoreID VARCHAR(50),
    p_Quantity DOUBLE, p_Price DOUBLE, p_CurrencyID VARCHAR(10), p_ExchangeRate DOUBLE, p_Amount DOUBLE, p_TaxAmount DOUBLE,
    p_CostAmount DOUBLE, p_ReceivableAccount VARCHAR(20), p_ReceivableDetail1 VARCHAR(50), p_ReceivableDetail2 VARCHAR(50),
    p_SaleAccount VARCHAR(20), p_SaleDetail1 VARCHAR(50), p_SaleDetail2 VARCHAR(50),
    p_TaxAccount VARCHAR(20), p_TaxDetail1 VARCHAR(50), p_TaxDetail2 VARCHAR(50),
    p_CostAccount VARCHAR(20), p_CostDetail1 VARCHAR(50), p_CostDetail2 VARCHAR(50),
    p_StockAccount VARCHAR(20), p_StockDetail1 VARCHAR(50), p_StockDetail2 VARCHAR(50), p_Description VARCHAR(500))
  REPLACE INTO ExportDetail VALUES (p_ID, p_ExportID, p_ProductID, p_StoreID, COALESCE(p_Quantity, 0), COALESCE(p_Price, 0),
    p_CurrencyID, COALESCE(NULLIF(p_ExchangeRate, 0), 1), COALESCE(p_Amount, 0), COALESCE(p_TaxAmount, 0), COALESCE(p_CostAmount, 0),
    p_ReceivableAccount, p_ReceivableDetail1, p_ReceivableDetail2, p_SaleAccount, p_SaleDetail1, p_SaleDetail2,
    p_TaxAccount, p_TaxDetail1, p_TaxDetail2, p_CostAccount, p_CostDetail1, p_CostDetail2,
    p_StockAccount, p_StockDetail1, p_StockDetail2, p_Description) //
CREATE PROCEDURE ExportDetail_deleteEntity(p_ID VARCHAR(50))
  DELETE FROM ExportDetail WHERE ID = p_ID //
-- The sums of a sale's lines on one account and its objects: receivable (lines and tax), sale,
-- cost of sales, stock out (the cost) and tax.
CREATE PROCEDURE ExportDetail_getSumReceivableAmount(p_ExportID VARCHAR(50), p_receivableAccount VARCHAR(20),
    p_receivableDetail1 VARCHAR(50), p_receivableDetail2 VARCHAR(50))
  SELECT COALESCE(SUM(Amount + TaxAmount), 0) FROM ExportDetail WHERE ExportID = p_ExportID
  AND ReceivableAccount = p_receivableAccount AND ReceivableDetail1 <=> p_receivableDetail1 AND ReceivableDetail2 <=> p_receivableDetail2 //
CREATE PROCEDURE ExportDetail_getSumSaleAmount(p_ExportID VARCHAR(50), p_saleAccount VARCHAR(20),
    p_saleDetail1 VARCHAR(50), p_saleDetail2 VARCHAR(50))
  SELECT COALESCE(SUM(Amount), 0) FROM ExportDetail WHERE ExportID = p_ExportID
  AND SaleAccount = p_saleAccount AND SaleDetail1 <=> p_saleDetail1 AND SaleDetail2 <=> p_saleDetail2 //
CREATE PROCEDURE ExportDetail_getSumCostAmount(p_ExportID VARCHAR(50), p_costAccount VARCHAR(20),
    p_costDetail1 VARCHAR(50), p_costDetail2 VARCHAR(50))
  SELECT COALESCE(SUM(CostAmount), 0) FROM ExportDetail WHERE ExportID = p_ExportID
  AND CostAccount = p_costAccount AND CostDetail1 <=> p_costDetail1 AND CostDetail2 <=> p_costDetail2 //
CREATE PROCEDURE ExportDetail_getSumStockAmount(p_ExportID VARCHAR(50), p_stockAccount VARCHAR(20),
    p_stockDetail1 VARCHAR(50), p_stockDetail2 VARCHAR(50))
  SELECT COALESCE(SUM(CostAmount), 0) FROM ExportDetail WHERE ExportID = p_ExportID
  AND StockAccount = p_stockAccount AND StockDetail1 <=> p_stockDetail1 AND StockDetail2 <=> p_stockDetail2 //
CREATE PROCEDURE ExportDetail_getSumTaxAmount(p_ExportID VARCHAR(50), p_taxAccount VARCHAR(20),
    p_taxDetail1 VARCHAR(50), p_taxDetail2 VARCHAR(50))
  SELECT COALESCE(SUM(TaxAmount), 0) FROM ExportDetail WHERE ExportID = p_ExportID
  AND TaxAccount = p_taxAccount AND TaxDetail1 <=> p_taxDetail1 AND TaxDetail2 <=> p_taxDetail2 //

-- Sale returns. The Bus names whole procedures, and hands its lists over as SQL text, which
-- SaleReturn_RunSql runs as given.
CREATE PROCEDURE SaleReturn_RunSql(p_Sql VARCHAR(1000))
BEGIN
  SET @SaleReturnSql = p_Sql;
  PREPARE stmt FROM @SaleReturnSql;
  EXECUTE stmt;
  DEALLOCATE PREPARE stmt;
END //
CREATE PROCEDURE SaleReturnListInTimePeriod(p_FromDate DATETIME, p_ToDate DATETIME)
  SELECT * FROM SaleReturnView WHERE Date >= DATE(p_FromDate) AND Date < DATE(p_ToDate) + INTERVAL 1 DAY ORDER BY Date, Number //
CREATE PROCEDURE SaleReturnListActive()
  SELECT * FROM SaleReturnView WHERE Status = 1 ORDER BY Date, Number //
CREATE PROCEDURE SaleReturnListByMonthAndYear(p_Month INT, p_Year INT)
  SELECT * FROM SaleReturnView WHERE MONTH(Date) = p_Month AND YEAR(Date) = p_Year ORDER BY Date, Number //
CREATE PROCEDURE SaleReturnGetInformation(p_ID VARCHAR(50))
  SELECT * FROM SaleReturnView WHERE ID = p_ID //
CREATE PROCEDURE SaleReturnIsExistNumber(p_Number VARCHAR(50))
  SELECT ID FROM Table_Sys_SaleReturn WHERE Number = p_Number //
CREATE PROCEDURE SaleReturnAddNew(p_ID VARCHAR(50), p_Number VARCHAR(50), p_Date DATETIME, p_ObjectID VARCHAR(50),
    p_ObjectName VARCHAR(255), p_Description VARCHAR(500), p_ExportID VARCHAR(50))
  INSERT INTO Table_Sys_SaleReturn (ID, Number, Date, ObjectID, ObjectName, Description, ExportID)
  VALUES (p_ID, p_Number, p_Date, p_ObjectID, p_ObjectName, p_Description, p_ExportID) //
CREATE PROCEDURE SaleReturnUpdate(p_ID VARCHAR(50), p_Number VARCHAR(50), p_Date DATETIME, p_ObjectID VARCHAR(50),
    p_ObjectName VARCHAR(255), p_Description VARCHAR(500), p_ExportID VARCHAR(50))
  UPDATE Table_Sys_SaleReturn SET Number = p_Number, Date = p_Date, ObjectID = p_ObjectID, ObjectName = p_ObjectName,
    Description = p_Description, ExportID = p_ExportID WHERE ID = p_ID //
CREATE PROCEDURE SaleReturnSave(p_ID VARCHAR(50), p_Number VARCHAR(50), p_Date DATETIME, p_ObjectID VARCHAR(50),
    p_ObjectName VARCHAR(255), p_Description VARCHAR(500), p_ExportID VARCHAR(50))
  INSERT INTO Table_Sys_SaleReturn (ID, Number, Date, ObjectID, ObjectName, Description, ExportID)
  VALUES (p_ID, p_Number, p_Date, p_ObjectID, p_ObjectName, p_Description, p_ExportID)
  ON DUPLICATE KEY UPDATE Number = p_Number, Date = p_Date, ObjectID = p_ObjectID, ObjectName = p_ObjectName,
    Description = p_Description, ExportID = p_ExportID //
CREATE PROCEDURE SaleReturnDelete(p_ID VARCHAR(50))
BEGIN
  DELETE FROM SaleReturnDetail WHERE SaleReturnID = p_ID;
  DELETE FROM Table_Sys_SaleReturn WHERE ID = p_ID;
END //
CREATE PROCEDURE SaleReturnUpdateStatus(p_ID VARCHAR(50), p_Status INT)
  UPDATE Table_Sys_SaleReturn SET Status = p_Status WHERE ID = p_ID //
-- The highest number of the month; NULL when the month has none.
CREATE PROCEDURE SaleReturnGetMaxAIDByMonthYear(p_Month INT, p_Year INT)
  SELECT MAX(Number) AS MaxNumber FROM Table_Sys_SaleReturn WHERE MONTH(Date) = p_Month AND YEAR(Date) = p_Year //
CREATE PROCEDURE SaleReturnSearchByNumber(p_Month INT, p_Year INT, p_strSearch VARCHAR(255))
  SELECT * FROM SaleReturnView WHERE MONTH(Date) = p_Month AND YEAR(Date) = p_Year
  AND Number LIKE CONCAT('%', p_strSearch, '%') ORDER BY Date, Number //
CREATE PROCEDURE SaleReturnSearchByDate(p_Month INT, p_Year INT, p_strSearch DATETIME)
  SELECT * FROM SaleReturnView WHERE MONTH(Date) = p_Month AND YEAR(Date) = p_Year
  AND DATE(Date) = DATE(p_strSearch) ORDER BY Date, Number //
CREATE PROCEDURE SaleReturnSearchByObjectName(p_Month INT, p_Year INT, p_strSearch VARCHAR(255))
  SELECT * FROM SaleReturnView WHERE MONTH(Date) = p_Month AND YEAR(Date) = p_Year
  AND ObjectName LIKE CONCAT('%', p_strSearch, '%') ORDER BY Date, Number //
CREATE PROCEDURE SaleReturnSearchByTotalAmount(p_Month INT, p_Year INT, p_strSearch VARCHAR(255))
  SELECT * FROM SaleReturnView WHERE MONTH(Date) = p_Month AND YEAR(Date) = p_Year
  AND CAST(TotalAmount AS CHAR) LIKE CONCAT('%', p_strSearch, '%') ORDER BY Date, Number //
CREATE PROCEDURE SaleReturnSearchByDetailAmount(p_Month INT, p_Year INT, p_strSearch VARCHAR(255))
  SELECT * FROM SaleReturnView h WHERE MONTH(Date) = p_Month AND YEAR(Date) = p_Year
  AND EXISTS (SELECT 1 FROM SaleReturnDetail d WHERE d.SaleReturnID = h.ID AND CAST(d.Amount AS CHAR) LIKE CONCAT('%', p_strSearch, '%'))
  ORDER BY Date, Number //
CREATE PROCEDURE SaleReturnSearchByDescription(p_Month INT, p_Year INT, p_strSearch VARCHAR(255))
  SELECT * FROM SaleReturnView WHERE MONTH(Date) = p_Month AND YEAR(Date) = p_Year
  AND Description LIKE CONCAT('%', p_strSearch, '%') ORDER BY Date, Number //
CREATE PROCEDURE SaleReturnSearchByDetailDescription(p_Month INT, p_Year INT, p_strSearch VARCHAR(255))
  SELECT * FROM SaleReturnView h WHERE MONTH(Date) = p_Month AND YEAR(Date) = p_Year
  AND EXISTS (SELECT 1 FROM SaleReturnDetail d WHERE d.SaleReturnID = h.ID AND d.Description LIKE CONCAT('%', p_strSearch, '%'))
  ORDER BY Date, Number //
CREATE PROCEDURE SaleReturnSearchAll(p_Month INT, p_Year INT, p_strSearch VARCHAR(255))
  SELECT * FROM SaleReturnView h WHERE MONTH(Date) = p_Month AND YEAR(Date) = p_Year
  AND (Number LIKE CONCAT('%', p_strSearch, '%') OR ObjectName LIKE CONCAT('%', p_strSearch, '%')
    OR Description LIKE CONCAT('%', p_strSearch, '%') OR CAST(TotalAmount AS CHAR) LIKE CONCAT('%', p_strSearch, '%')
    OR EXISTS (SELECT 1 FROM SaleReturnDetail d WHERE d.SaleReturnID = h.ID
      AND (d.Description LIKE CONCAT('%', p_strSearch, '%') OR CAST(d.Amount AS CHAR) LIKE CONCAT('%', p_strSearch, '%'))))
  ORDER BY Date, Number //
CREATE PROCEDURE SaleReturnGetAmount(p_ID VARCHAR(50))
  SELECT TotalAmount FROM SaleReturnView WHERE ID = p_ID //

-- Sale return lines.
CREATE PROCEDURE SaleReturnDetail_GetList()
  SELECT * FROM SaleReturnDetail ORDER BY SaleReturnID, ID //
CREATE PROCEDURE SaleReturnDetail_ListInTimePeriod(p_FromDate DATETIME, p_ToDate DATETIME)
  SELECT d.*, h.Number, h.Date FROM SaleReturnDetail d JOIN Table_Sys_SaleReturn h ON h.ID = d.SaleReturnID
  WHERE h.Date >= DATE(p_FromDate) AND h.Date < DATE(p_ToDate) + INTERVAL 1 DAY ORDER BY h.Date, h.Number, d.ID //
CREATE PROCEDURE SaleReturnDetail_ListBySaleReturnID(p_SaleReturnID VARCHAR(50))
  SELECT d.*, p.Name AS ProductName FROM SaleReturnDetail d LEFT JOIN Product p ON p.ID = d.ProductID
  WHERE d.SaleReturnID = p_SaleReturnID ORDER BY d.ID //
CREATE PROCEDURE SaleReturnDetail_GetItemByKey(p_ID VARCHAR(50))
  SELECT * FROM SaleReturnDetail WHERE ID = p_ID //
CREATE PROCEDURE SaleReturnDetail_AddNew(p_ID VARCHAR(50), p_SaleReturnID VARCHAR(50), p_ProductID VARCHAR(50), p_StoreID VARCHAR(50),
    p_Quantity DOUBLE, p_Price DOUBLE, p_CurrencyID VARCHAR(10), p_ExchangeRate DOUBLE, p_Amount DOUBLE, p_TaxAmount DOUBLE,
    p_CostAmount DOUBLE, p_SaleReturnAccount VARCHAR(20), p_SaleReturnDetail1 VARCHAR(50), p_SaleReturnDetail2 VARCHAR(50),
    p_PayableAccount VARCHAR(20), p_PayableDetail1 VARCHAR(50), p_PayableDetail2 VARCHAR(50),
    p_TaxAccount VARCHAR(20), p_TaxDetail1 VARCHAR(50), p_TaxDetail2 VARCHAR(50),
    p_StockAccount VARCHAR(20), p_StockDetail1 VARCHAR(50), p_StockDetail2 VARCHAR(50),
    p_CostAccount VARCHAR(20), p_CostDetail1 VARCHAR(50), p_CostDetail2 VARCHAR(50), p_Description VARCHAR(500))
  INSERT INTO SaleReturnDetail VALUES (p_ID, p_SaleReturnID, p_ProductID, p_StoreID, COALESCE(p_Quantity, 0), COALESCE(p_Price, 0),
    p_CurrencyID, COALESCE(NULLIF(p_ExchangeRate, 0), 1), COALESCE(p_Amount, 0), COALESCE(p_TaxAmount, 0), COALESCE(p_CostAmount, 0),
    p_SaleReturnAccount, p_SaleReturnDetail1, p_SaleReturnDetail2, p_PayableAccount, p_PayableDetail1, p_PayableDetail2,
    p_TaxAccount, p_TaxDetail1, p_TaxDetail2, p_StockAccount, p_StockDetail1, p_StockDetail2,
    p_CostAccount, p_CostDetail1, p_CostDetail2, p_Description) //
CREATE PROCEDURE SaleReturnDetail_UpdateBy(p_ID VARCHAR(50), p_SaleReturnID VARCHAR(50), p_ProductID VARCHAR(50), p_StoreID VARCHAR(50),
    p_Quantity DOUBLE, p_Price DOUBLE, p_CurrencyID VARCHAR(10), p_ExchangeRate DOUBLE, p_Amount DOUBLE, p_TaxAmount DOUBLE,
    p_CostAmount DOUBLE, p_SaleReturnAccount VARCHAR(20), p_SaleReturnDetail1 VARCHAR(50), p_SaleReturnDetail2 VARCHAR(50),
    p_PayableAccount VARCHAR(20), p_PayableDetail1 VARCHAR(50), p_PayableDetail2 VARCHAR(50),
    p_TaxAccount VARCHAR(20), p_TaxDetail1 VARCHAR(50), p_TaxDetail2 VARCHAR(50),
    p_StockAccount VARCHAR(20), p_StockDetail1 VARCHAR(50), p_StockDetail2 VARCHAR(50),
    p_CostAccount VARCHAR(20), p_CostDetail1 VARCHAR(50), p_CostDetail2 VARCHAR(50), p_Description VARCHAR(500))
  UPDATE SaleReturnDetail SET SaleReturnID = p_SaleReturnID, ProductID = p_ProductID, StoreID = p_StoreID,
    Quantity = COALESCE(p_Quantity, 0), Price = COALESCE(p_Price, 0), CurrencyID = p_CurrencyID,
    ExchangeRate = COALESCE(NULLIF(p_ExchangeRate, 0), 1), Amount = COALESCE(p_Amount, 0), TaxAmount = COALESCE(p_TaxAmount, 0),
    CostAmount = COALESCE(p_CostAmount, 0),
    SaleReturnAccount = p_SaleReturnAccount, SaleReturnDetail1 = p_SaleReturnDetail1, SaleReturnDetail2 = p_SaleReturnDetail2,
    PayableAccount = p_PayableAccount, PayableDetail1 = p_PayableDetail1, PayableDetail2 = p_PayableDetail2,
    TaxAccount = p_TaxAccount, TaxDetail1 = p_TaxDetail1, TaxDetail2 = p_TaxDetail2,
    StockAccount = p_StockAccount, StockDetail1 = p_StockDetail1, StockDetail2 = p_StockDetail2,
    CostAccount = p_CostAccount, CostDetail1 = p_CostDetail1, CostDetail2 = p_CostDetail2, Description = p_Description
  WHERE ID = p_ID //
CREATE PROCEDURE SaleReturnDetail_SaveBy(p_ID VARCHAR(50), p_SaleReturnID VARCHAR(50), p_ProductID VARCHAR(50), p_StoreID VARCHAR(50),
    p_Quantity DOUBLE, p_Price DOUBLE, p_CurrencyID VARCHAR(10), p_ExchangeRate DOUBLE, p_Amount DOUBLE, p_TaxAmount DOUBLE,
    p_CostAmount DOUBLE, p_SaleReturnAccount VARCHAR(20), p_SaleReturnDetail1 VARCHAR(50), p_SaleReturnDetail2 VARCHAR(50),
    p_PayableAccount VARCHAR(20), p_PayableDetail1 VARCHAR(50), p_PayableDetail2 VARCHAR(50),
    p_TaxAccount VARCHAR(20), p_TaxDetail1 VARCHAR(50), p_TaxDetail2 VARCHAR(50),
    p_StockAccount VARCHAR(20), p_StockDetail1 VARCHAR(50), p_StockDetail2 VARCHAR(50),
    p_CostAccount VARCHAR(20), p_CostDetail1 VARCHAR(50), p_CostDetail2 VARCHAR(50), p_Description VARCHAR(500))
  REPLACE INTO SaleReturnDetail VALUES (p_ID, p_SaleReturnID, p_ProductID, p_StoreID, COALESCE(p_Quantity, 0), COALESCE(p_Price, 0),
    p_CurrencyID, COALESCE(NULLIF(p_ExchangeRate, 0), 1), COALESCE(p_Amount, 0), COALESCE(p_TaxAmount, 0), COALESCE(p_CostAmount, 0),
    p_SaleReturnAccount, p_SaleReturnDetail1, p_SaleReturnDetail2, p_PayableAccount, p_PayableDetail1, p_PayableDetail2,
    p_TaxAccount, p_TaxDetail1, p_TaxDetail2, p_StockAccount, p_StockDetail1, p_StockDetail2,
    p_CostAccount, p_CostDetail1, p_CostDetail2, p_Description) //
CREATE PROCEDURE SaleReturnDetail_DeleteBy(p_ID VARCHAR(50))
  DELETE FROM SaleReturnDetail WHERE ID = p_ID //
-- The sums of a return's lines on one account and its objects: owed to the customer (lines and
-- tax), back into stock and out of the cost of sales (the cost), tax, and the return itself.
CREATE PROCEDURE SaleReturnDetail_GetSumPayableAmount(p_SaleReturnID VARCHAR(50), p_PayableAccount VARCHAR(20),
    p_PayableDetail1 VARCHAR(50), p_PayableDetail2 VARCHAR(50))
  SELECT COALESCE(SUM(Amount + TaxAmount), 0) FROM SaleReturnDetail WHERE SaleReturnID = p_SaleReturnID
  AND PayableAccount = p_PayableAccount AND PayableDetail1 <=> p_PayableDetail1 AND PayableDetail2 <=> p_PayableDetail2 //
CREATE PROCEDURE SaleReturnDetail_GetSumCostAmount(p_SaleReturnID VARCHAR(50), p_CostAccount VARCHAR(20),
    p_CostDetail1 VARCHAR(50), p_CostDetail2 VARCHAR(50))
  SELECT COALESCE(SUM(CostAmount), 0) FROM SaleReturnDetail WHERE SaleReturnID = p_SaleReturnID
  AND CostAccount = p_CostAccount AND CostDetail1 <=> p_CostDetail1 AND CostDetail2 <=> p_CostDetail2 //
CREATE PROCEDURE SaleReturnDetail_GetSumStockAmount(p_SaleReturnID VARCHAR(50), p_StockAccount VARCHAR(20),
    p_StockDetail1 VARCHAR(50), p_StockDetail2 VARCHAR(50))
  SELECT COALESCE(SUM(CostAmount), 0) FROM SaleReturnDetail WHERE SaleReturnID = p_SaleReturnID
  AND StockAccount = p_StockAccount AND StockDetail1 <=> p_StockDetail1 AND StockDetail2 <=> p_StockDetail2 //
CREATE PROCEDURE SaleReturnDetail_GetSumTaxAmount(p_SaleReturnID VARCHAR(50), p_TaxAccount VARCHAR(20),
    p_TaxDetail1 VARCHAR(50), p_TaxDetail2 VARCHAR(50))
  SELECT COALESCE(SUM(TaxAmount), 0) FROM SaleReturnDetail WHERE SaleReturnID = p_SaleReturnID
  AND TaxAccount = p_TaxAccount AND TaxDetail1 <=> p_TaxDetail1 AND TaxDetail2 <=> p_TaxDetail2 //
CREATE PROCEDURE SaleReturnDetail_GetSumSaleReturnAmount(p_SaleReturnID VARCHAR(50), p_SaleReturnAccount VARCHAR(20),
    p_SaleReturnDetail1 VARCHAR(50), p_SaleReturnDetail2 VARCHAR(50))
  SELECT COALESCE(SUM(Amount), 0) FROM SaleReturnDetail WHERE SaleReturnID = p_SaleReturnID
  AND SaleReturnAccount = p_SaleReturnAccount AND SaleReturnDetail1 <=> p_SaleReturnDetail1 AND SaleReturnDetail2 <=> p_SaleReturnDetail2 //
DELIMITER ;
