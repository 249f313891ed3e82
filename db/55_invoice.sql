-- Invoices: the VAT invoices in and out (Invoice, by invoice type and declaration item), their
-- types, the tax rates and the use cases of goods and services; the invoice books issued
-- (InvoiceIssue and its lines, one serial each, IsUsing marking the one in print), the book lists
-- and their pages; the invoices printed for vouchers (Invoice_Voucher); the sale lines, purchase
-- costs and purchase lines an invoice covers (Invoice_expdt, Invoice_impCost, Invoice_impdt);
-- the invoices not tied to a voucher (FreeInvoice) and their lines. An invoice is active with
-- Status 1. Invoices post nothing: their vouchers do.
DROP VIEW IF EXISTS FreeInvoiceView;
DROP TABLE IF EXISTS Invoice;
DROP TABLE IF EXISTS InvoiceType;
DROP TABLE IF EXISTS TaxRate;
DROP TABLE IF EXISTS UseCaseGoodsAndService;
DROP TABLE IF EXISTS InvoiceIssue;
DROP TABLE IF EXISTS InvoiceIssueDetail;
DROP TABLE IF EXISTS InvoiceListIssue;
DROP TABLE IF EXISTS InvoicePage;
DROP TABLE IF EXISTS Invoice_Voucher;
DROP TABLE IF EXISTS Invoice_expdt;
DROP TABLE IF EXISTS Invoice_impCost;
DROP TABLE IF EXISTS Invoice_impdt;
DROP TABLE IF EXISTS FreeInvoice;
DROP TABLE IF EXISTS FreeInvoiceDetail;
CREATE TABLE Invoice (
  ID VARCHAR(50) NOT NULL PRIMARY KEY,
  InvoiceTypeID INT NULL,
  DeclareItemID INT NULL,
  Serial VARCHAR(50) NULL,
  InvoiceNumber VARCHAR(50) NULL,
  Date DATETIME NULL,
  ObjectID VARCHAR(50) NULL,
  ObjectName VARCHAR(255) NULL,
  TaxCode VARCHAR(50) NULL,
  Description VARCHAR(500) NULL,
  Amount DOUBLE NOT NULL DEFAULT 0,
  TaxRate DOUBLE NOT NULL DEFAULT 0,
  TaxAmount DOUBLE NOT NULL DEFAULT 0,
  Status INT NOT NULL DEFAULT 1
);
CREATE TABLE InvoiceType (
  ID INT NOT NULL PRIMARY KEY,
  Name VARCHAR(255) NULL
);
-- A rate of one kind of tax (TaxType: 'VAT', ...), in percent.
CREATE TABLE TaxRate (
  ID VARCHAR(20) NOT NULL PRIMARY KEY,
  Name VARCHAR(255) NULL,
  TaxType VARCHAR(20) NULL,
  Rate DOUBLE NOT NULL DEFAULT 0
);
CREATE TABLE UseCaseGoodsAndService (
  ID INT NOT NULL PRIMARY KEY,
  Name VARCHAR(255) NULL
);
CREATE TABLE InvoiceIssue (
  ID VARCHAR(50) NOT NULL PRIMARY KEY,
  Number VARCHAR(50) NULL,
  Date DATETIME NULL,
  Description VARCHAR(500) NULL
);
CREATE TABLE InvoiceIssueDetail (
  ID VARCHAR(50) NOT NULL PRIMARY KEY,
  InvoiceIssueID VARCHAR(50) NULL,
  Name VARCHAR(255) NULL,
  FormNo VARCHAR(50) NULL,
  Serial VARCHAR(50) NULL,
  FromNumber INT NOT NULL DEFAULT 0,
  ToNumber INT NOT NULL DEFAULT 0,
  IsUsing BOOLEAN NOT NULL DEFAULT FALSE
);
CREATE TABLE InvoiceListIssue (
  ID INT NOT NULL PRIMARY KEY,
  InvoiceIssueDetailID VARCHAR(50) NULL,
  FromNumber INT NOT NULL DEFAULT 0,
  ToNumber INT NOT NULL DEFAULT 0,
  Date DATETIME NULL,
  Description VARCHAR(500) NULL
);
CREATE TABLE InvoicePage (
  ID INT NOT NULL PRIMARY KEY,
  InvoiceListIssueID INT NULL,
  InvoiceNumber VARCHAR(50) NULL,
  Description VARCHAR(500) NULL
);
CREATE TABLE Invoice_Voucher (
  VoucherID VARCHAR(50) NOT NULL PRIMARY KEY,
  InvoiceID VARCHAR(50) NULL,
  SeriNumber VARCHAR(50) NULL,
  InvoiceNumber VARCHAR(50) NULL,
  InvoiceDate DATETIME NULL,
  PrintNumber INT NOT NULL DEFAULT 0,
  TaxRateID VARCHAR(20) NULL
);
CREATE TABLE Invoice_expdt (
  InvoiceID VARCHAR(50) NOT NULL,
  ExportDetailID VARCHAR(50) NOT NULL,
  PRIMARY KEY (InvoiceID, ExportDetailID)
);
CREATE TABLE Invoice_impCost (
  InvoiceID VARCHAR(50) NOT NULL,
  ImportCostID VARCHAR(50) NOT NULL,
  PRIMARY KEY (InvoiceID, ImportCostID)
);
CREATE TABLE Invoice_impdt (
  InvoiceID VARCHAR(50) NOT NULL,
  ImportDetailID VARCHAR(50) NOT NULL,
  PRIMARY KEY (InvoiceID, ImportDetailID)
);
CREATE TABLE FreeInvoice (
  ID VARCHAR(50) NOT NULL PRIMARY KEY,
  Serial VARCHAR(50) NULL,
  InvoiceNumber VARCHAR(50) NULL,
  Date DATETIME NULL,
  ObjectID VARCHAR(50) NULL,
  ObjectName VARCHAR(255) NULL,
  TaxCode VARCHAR(50) NULL,
  Description VARCHAR(500) NULL,
  Status INT NOT NULL DEFAULT 1
);
CREATE TABLE FreeInvoiceDetail (
  ID VARCHAR(50) NOT NULL PRIMARY KEY,
  FreeInvoiceID VARCHAR(50) NOT NULL,
  Description VARCHAR(500) NULL,
  Quantity DOUBLE NOT NULL DEFAULT 0,
  Price DOUBLE NOT NULL DEFAULT 0,
  Amount DOUBLE NOT NULL DEFAULT 0,
  TaxRate DOUBLE NOT NULL DEFAULT 0,
  TaxAmount DOUBLE NOT NULL DEFAULT 0
);
-- The free invoices with their total (lines and their tax), as their search shows them.
CREATE VIEW FreeInvoiceView AS
  SELECT h.*, (SELECT COALESCE(SUM(d.Amount + d.TaxAmount), 0) FROM FreeInvoiceDetail d WHERE d.FreeInvoiceID = h.ID) AS TotalAmount
  FROM FreeInvoice h;

DROP PROCEDURE IF EXISTS Invoice_SelectAll;
DROP PROCEDURE IF EXISTS Invoice_SelectByTime;
DROP PROCEDURE IF EXISTS Invoice_SelectByDeclareItemMonthYear;
DROP PROCEDURE IF EXISTS Invoice_SelectByMonthYearInItems;
DROP PROCEDURE IF EXISTS Invoice_ListActive;
DROP PROCEDURE IF EXISTS Invoice_SelectByKey;
DROP PROCEDURE IF EXISTS Invoice_Insert;
DROP PROCEDURE IF EXISTS Invoice_Update;
DROP PROCEDURE IF EXISTS Invoice_Save;
DROP PROCEDURE IF EXISTS Invoice_DeleteByKey;
DROP PROCEDURE IF EXISTS Invoice_UpdateStatus;
DROP PROCEDURE IF EXISTS Invoice_SelectAllImportProduct;
DROP PROCEDURE IF EXISTS Invoice_SelectAllExportProduct;
DROP PROCEDURE IF EXISTS InvoiceType_GetAction;
DROP PROCEDURE IF EXISTS InvoiceType_GetItemByKey;
DROP PROCEDURE IF EXISTS InvoiceType_AddNew;
DROP PROCEDURE IF EXISTS InvoiceType_Update;
DROP PROCEDURE IF EXISTS InvoiceType_Save;
DROP PROCEDURE IF EXISTS InvoiceType_Delete;
DROP PROCEDURE IF EXISTS TaxRate_SelectAll;
DROP PROCEDURE IF EXISTS TaxRate_SelectByPK;
DROP PROCEDURE IF EXISTS TaxRate_Insert;
DROP PROCEDURE IF EXISTS TaxRate_Update;
DROP PROCEDURE IF EXISTS TaxRate_Save;
DROP PROCEDURE IF EXISTS TaxRate_Delete;
DROP PROCEDURE IF EXISTS UseCaseGoodsAndService_SelectAll;
DROP PROCEDURE IF EXISTS UseCaseGoodsAndService_SelectByKey;
DROP PROCEDURE IF EXISTS UseCaseGoodsAndService_InsertNew;
DROP PROCEDURE IF EXISTS UseCaseGoodsAndService_UpdateByKey;
DROP PROCEDURE IF EXISTS UseCaseGoodsAndService_SaveInsertUpdate;
DROP PROCEDURE IF EXISTS UseCaseGoodsAndService_DeleteByKey;
DROP PROCEDURE IF EXISTS InvoiceIssue_SelectAll;
DROP PROCEDURE IF EXISTS InvoiceIssue_SelectByKey;
DROP PROCEDURE IF EXISTS InvoiceIssue_Insert;
DROP PROCEDURE IF EXISTS InvoiceIssue_Update;
DROP PROCEDURE IF EXISTS InvoiceIssue_Save;
DROP PROCEDURE IF EXISTS InvoiceIssue_DeleteByKey;
DROP PROCEDURE IF EXISTS InvoiceIssue_SearchByID;
DROP PROCEDURE IF EXISTS InvoiceIssueDetail_GetAction;
DROP PROCEDURE IF EXISTS InvoiceIssueDetail_ListByInvoiceIssueID;
DROP PROCEDURE IF EXISTS InvoiceIssueDetail_GetItemByKey;
DROP PROCEDURE IF EXISTS InvoiceIssueDetail_AddNew;
DROP PROCEDURE IF EXISTS InvoiceIssueDetail_Update;
DROP PROCEDURE IF EXISTS InvoiceIssueDetail_Save;
DROP PROCEDURE IF EXISTS InvoiceIssueDetail_Delete;
DROP PROCEDURE IF EXISTS InvoiceIssueDetail_SearchByID;
DROP PROCEDURE IF EXISTS InvoiceIssueDetail_SearchByName;
DROP PROCEDURE IF EXISTS InvoiceIssueDetail_GetItemIsUsing;
DROP PROCEDURE IF EXISTS InvoiceListIssue_GetAction;
DROP PROCEDURE IF EXISTS InvoiceListIssue_GetItemByKey;
DROP PROCEDURE IF EXISTS InvoiceListIssue_AddNew;
DROP PROCEDURE IF EXISTS InvoiceListIssue_Update;
DROP PROCEDURE IF EXISTS InvoiceListIssue_Save;
DROP PROCEDURE IF EXISTS InvoiceListIssue_Delete;
DROP PROCEDURE IF EXISTS InvoiceListIssue_GetMaxID;
DROP PROCEDURE IF EXISTS InvoicePage_GetAction;
DROP PROCEDURE IF EXISTS InvoicePage_GetItemByKey;
DROP PROCEDURE IF EXISTS InvoicePage_AddNew;
DROP PROCEDURE IF EXISTS InvoicePage_Update;
DROP PROCEDURE IF EXISTS InvoicePage_Save;
DROP PROCEDURE IF EXISTS InvoicePage_Delete;
DROP PROCEDURE IF EXISTS InvoicePage_GetMaxID;
DROP PROCEDURE IF EXISTS InvoicePage_ListByInvoiceListIssueID;
DROP PROCEDURE IF EXISTS Invoice_Voucher_SelectAll;
DROP PROCEDURE IF EXISTS Invoice_Voucher_SelectByKey;
DROP PROCEDURE IF EXISTS Invoice_Voucher_Insert;
DROP PROCEDURE IF EXISTS Invoice_Voucher_Update;
DROP PROCEDURE IF EXISTS Invoice_Voucher_Save;
DROP PROCEDURE IF EXISTS Invoice_Voucher_DeleteByKey;
DROP PROCEDURE IF EXISTS Invoice_Voucher_GetMaxInvoice;
DROP PROCEDURE IF EXISTS Invoice_Voucher_CheckForPrintInvoice;
DROP PROCEDURE IF EXISTS Invoice_Voucher_SelectByMonthYear;
DROP PROCEDURE IF EXISTS Invoice_Voucher_GetTaxRate;
DROP PROCEDURE IF EXISTS Invoice_Voucher_SelectParam;
DROP PROCEDURE IF EXISTS Invoice_expdt_getList;
DROP PROCEDURE IF EXISTS Invoice_expdt_ListInTimePeriod;
DROP PROCEDURE IF EXISTS Invoice_expdt_ListDataByInvoiceID;
DROP PROCEDURE IF EXISTS Invoice_expdt_getbyPrimarykey;
DROP PROCEDURE IF EXISTS Invoice_expdt_AddNew;
DROP PROCEDURE IF EXISTS Invoice_expdt_Update;
DROP PROCEDURE IF EXISTS Invoice_expdt_Save;
DROP PROCEDURE IF EXISTS Invoice_expdt_Delete;
DROP PROCEDURE IF EXISTS Invoice_impCost_getList;
DROP PROCEDURE IF EXISTS Invoice_impCost_ListInTimePeriod;
DROP PROCEDURE IF EXISTS Invoice_impCost_ListDataByInvoiceID;
DROP PROCEDURE IF EXISTS Invoice_impCost_getbyPrimarykey;
DROP PROCEDURE IF EXISTS Invoice_impCost_AddNew;
DROP PROCEDURE IF EXISTS Invoice_impCost_Update;
DROP PROCEDURE IF EXISTS Invoice_impCost_Save;
DROP PROCEDURE IF EXISTS Invoice_impCost_Delete;
DROP PROCEDURE IF EXISTS Invoice_impdt_SelectAll;
DROP PROCEDURE IF EXISTS Invoice_impdt_SelectByTime;
DROP PROCEDURE IF EXISTS Invoice_impdt_SelectByInvoiceID;
DROP PROCEDURE IF EXISTS Invoice_impdt_SelectByKey;
DROP PROCEDURE IF EXISTS Invoice_impdt_Insert;
DROP PROCEDURE IF EXISTS Invoice_impdt_Update;
DROP PROCEDURE IF EXISTS Invoice_impdt_Save;
DROP PROCEDURE IF EXISTS Invoice_impdt_DeleteByKey;
DROP PROCEDURE IF EXISTS pr_Ass_FreeInvoice_List;
DROP PROCEDURE IF EXISTS pr_Ass_FreeInvoice_ListInTimePeriod;
DROP PROCEDURE IF EXISTS pr_Ass_FreeInvoice_ListByMonth_Year;
DROP PROCEDURE IF EXISTS pr_Ass_FreeInvoice_SearchByMonth_Year;
DROP PROCEDURE IF EXISTS pr_Ass_FreeInvoice_ListActive;
DROP PROCEDURE IF EXISTS pr_Ass_FreeInvoice_SelectByPK;
DROP PROCEDURE IF EXISTS pr_Ass_FreeInvoice_Add;
DROP PROCEDURE IF EXISTS pr_Ass_FreeInvoice_Update;
DROP PROCEDURE IF EXISTS pr_Ass_FreeInvoice_Save;
DROP PROCEDURE IF EXISTS pr_Ass_FreeInvoice_Delete;
DROP PROCEDURE IF EXISTS pr_Ass_FreeInvoice_UpdateStatus;
DROP PROCEDURE IF EXISTS FreeInvoiceDetail_GetList;
DROP PROCEDURE IF EXISTS FreeInvoiceDetail_ListByPeriod;
DROP PROCEDURE IF EXISTS FreeInvoiceDetail_ListByFreeInvoiceID;
DROP PROCEDURE IF EXISTS FreeInvoiceDetail_GetItemByKey;
DROP PROCEDURE IF EXISTS FreeInvoiceDetail_AddNew;
DROP PROCEDURE IF EXISTS FreeInvoiceDetail_Update;
DROP PROCEDURE IF EXISTS FreeInvoiceDetail_Save;
DROP PROCEDURE IF EXISTS FreeInvoiceDetail_Delete;
DROP PROCEDURE IF EXISTS OtherTransDetail_GetDebitAmount;
DROP PROCEDURE IF EXISTS OtherTransDetail_GetCreditAmount;
DROP PROCEDURE IF EXISTS maspGetInvoiceDetail_impdt_impcost;
DROP PROCEDURE IF EXISTS maspGetImportByInvoiceID;
DROP PROCEDURE IF EXISTS maspGetImportDetailByImportID;
DROP PROCEDURE IF EXISTS maspDeleteInvoiceImportDetailByImportID;
DROP PROCEDURE IF EXISTS maspGetInvoiceDetail_expdt;
DROP PROCEDURE IF EXISTS maspGetExportByInvoiceID;
DROP PROCEDURE IF EXISTS maspGetExportDetailByExportID;
DROP PROCEDURE IF EXISTS maspDeleteInvoiceExportDetailByExportID;
DELIMITER //
-- VAT invoices.
CREATE PROCEDURE Invoice_SelectAll()
  SELECT * FROM Invoice ORDER BY Date, InvoiceNumber //
CREATE PROCEDURE Invoice_SelectByTime(p_FromDate DATETIME, p_ToDate DATETIME)
  SELECT * FROM Invoice WHERE Date >= DATE(p_FromDate) AND Date < DATE(p_ToDate) + INTERVAL 1 DAY
  ORDER BY Date, InvoiceNumber //
CREATE PROCEDURE Invoice_SelectByDeclareItemMonthYear(p_DeclareItem INT, p_Month INT, p_Year INT)
  SELECT * FROM Invoice WHERE DeclareItemID = p_DeclareItem AND MONTH(Date) = p_Month AND YEAR(Date) = p_Year
  ORDER BY Date, InvoiceNumber //
-- The invoices of the month whose declaration item stands in the comma-separated SearchField.
CREATE PROCEDURE Invoice_SelectByMonthYearInItems(p_SearchField VARCHAR(4000), p_Month INT, p_Year INT)
  SELECT * FROM Invoice
  WHERE FIND_IN_SET(DeclareItemID, REPLACE(p_SearchField, ' ', '')) > 0 AND MONTH(Date) = p_Month AND YEAR(Date) = p_Year
  ORDER BY Date, InvoiceNumber //
CREATE PROCEDURE Invoice_ListActive()
  SELECT * FROM Invoice WHERE Status = 1 ORDER BY Date, InvoiceNumber //
CREATE PROCEDURE Invoice_SelectByKey(p_ID VARCHAR(50))
  SELECT * FROM Invoice WHERE ID = p_ID //
CREATE PROCEDURE Invoice_Insert(p_ID VARCHAR(50), p_InvoiceTypeID INT, p_DeclareItemID INT, p_Serial VARCHAR(50),
    p_InvoiceNumber VARCHAR(50), p_Date DATETIME, p_ObjectID VARCHAR(50), p_ObjectName VARCHAR(255), p_TaxCode VARCHAR(50),
    p_Description VARCHAR(500), p_Amount DOUBLE, p_TaxRate DOUBLE, p_TaxAmount DOUBLE)
  INSERT INTO Invoice (ID, InvoiceTypeID, DeclareItemID, Serial, InvoiceNumber, Date, ObjectID, ObjectName, TaxCode,
    Description, Amount, TaxRate, TaxAmount)
  VALUES (p_ID, p_InvoiceTypeID, p_DeclareItemID, p_Serial, p_InvoiceNumber, p_Date, p_ObjectID, p_ObjectName, p_TaxCode,
    p_Description, p_Amount, p_TaxRate, p_TaxAmount) //
CREATE PROCEDURE Invoice_Update(p_ID VARCHAR(50), p_InvoiceTypeID INT, p_DeclareItemID INT, p_Serial VARCHAR(50),
    p_InvoiceNumber VARCHAR(50), p_Date DATETIME, p_ObjectID VARCHAR(50), p_ObjectName VARCHAR(255), p_TaxCode VARCHAR(50),
    p_Description VARCHAR(500), p_Amount DOUBLE, p_TaxRate DOUBLE, p_TaxAmount DOUBLE)
  UPDATE Invoice SET InvoiceTypeID = p_InvoiceTypeID, DeclareItemID = p_DeclareItemID, Serial = p_Serial,
    InvoiceNumber = p_InvoiceNumber, Date = p_Date, ObjectID = p_ObjectID, ObjectName = p_ObjectName, TaxCode = p_TaxCode,
    Description = p_Description, Amount = p_Amount, TaxRate = p_TaxRate, TaxAmount = p_TaxAmount
  WHERE ID = p_ID //
CREATE PROCEDURE Invoice_Save(p_ID VARCHAR(50), p_InvoiceTypeID INT, p_DeclareItemID INT, p_Serial VARCHAR(50),
    p_InvoiceNumber VARCHAR(50), p_Date DATETIME, p_ObjectID VARCHAR(50), p_ObjectName VARCHAR(255), p_TaxCode VARCHAR(50),
    p_Description VARCHAR(500), p_Amount DOUBLE, p_TaxRate DOUBLE, p_TaxAmount DOUBLE)
  INSERT INTO Invoice (ID, InvoiceTypeID, DeclareItemID, Serial, InvoiceNumber, Date, ObjectID, ObjectName, TaxCode,
    Description, Amount, TaxRate, TaxAmount)
  VALUES (p_ID, p_InvoiceTypeID, p_DeclareItemID, p_Serial, p_InvoiceNumber, p_Date, p_ObjectID, p_ObjectName, p_TaxCode,
    p_Description, p_Amount, p_TaxRate, p_TaxAmount)
  ON DUPLICATE KEY UPDATE InvoiceTypeID = p_InvoiceTypeID, DeclareItemID = p_DeclareItemID, Serial = p_Serial,
    InvoiceNumber = p_InvoiceNumber, Date = p_Date, ObjectID = p_ObjectID, ObjectName = p_ObjectName, TaxCode = p_TaxCode,
    Description = p_Description, Amount = p_Amount, TaxRate = p_TaxRate, TaxAmount = p_TaxAmount //
-- An invoice goes with its links to the lines and costs it covers.
CREATE PROCEDURE Invoice_DeleteByKey(p_ID VARCHAR(50))
BEGIN
  DELETE FROM Invoice_expdt WHERE InvoiceID = p_ID;
  DELETE FROM Invoice_impCost WHERE InvoiceID = p_ID;
  DELETE FROM Invoice_impdt WHERE InvoiceID = p_ID;
  DELETE FROM Invoice WHERE ID = p_ID;
END //
CREATE PROCEDURE Invoice_UpdateStatus(p_ID VARCHAR(50), p_Status INT)
  UPDATE Invoice SET Status = p_Status WHERE ID = p_ID //
-- The purchase lines that the invoices of the declaration item and month cover, with the invoice.
CREATE PROCEDURE Invoice_SelectAllImportProduct(p_DeclareItem INT, p_Month INT, p_Year INT, p_Search VARCHAR(255))
  SELECT i.ID AS InvoiceID, i.Serial, i.InvoiceNumber, i.Date, i.ObjectName, i.TaxCode,
         d.ID AS ImportDetailID, d.ImportID, d.ProductID, d.Quantity, d.Price, d.Amount, d.TaxAmount, d.Description
  FROM Invoice i JOIN Invoice_impdt l ON l.InvoiceID = i.ID JOIN ImportDetail d ON d.ID = l.ImportDetailID
  WHERE i.DeclareItemID = p_DeclareItem AND MONTH(i.Date) = p_Month AND YEAR(i.Date) = p_Year
    AND CONCAT_WS(' ', i.InvoiceNumber, i.ObjectName, i.TaxCode, d.ProductID, d.Description) LIKE CONCAT('%', COALESCE(p_Search, ''), '%')
  ORDER BY i.Date, i.InvoiceNumber, d.ID //
-- The sale lines that the invoices of the declaration item and month cover, with the invoice.
CREATE PROCEDURE Invoice_SelectAllExportProduct(p_DeclareItem INT, p_Month INT, p_Year INT, p_Search VARCHAR(255))
  SELECT i.ID AS InvoiceID, i.Serial, i.InvoiceNumber, i.Date, i.ObjectName, i.TaxCode,
         d.ID AS ExportDetailID, d.ExportID, d.ProductID, d.Quantity, d.Price, d.Amount, d.TaxAmount, d.Description
  FROM Invoice i JOIN Invoice_expdt l ON l.InvoiceID = i.ID JOIN ExportDetail d ON d.ID = l.ExportDetailID
  WHERE i.DeclareItemID = p_DeclareItem AND MONTH(i.Date) = p_Month AND YEAR(i.Date) = p_Year
    AND CONCAT_WS(' ', i.InvoiceNumber, i.ObjectName, i.TaxCode, d.ProductID, d.Description) LIKE CONCAT('%', COALESCE(p_Search, ''), '%')
  ORDER BY i.Date, i.InvoiceNumber, d.ID //

-- Invoice types.
CREATE PROCEDURE InvoiceType_GetAction()
  SELECT * FROM InvoiceType ORDER BY ID //
CREATE PROCEDURE InvoiceType_GetItemByKey(p_ID INT)
  SELECT * FROM InvoiceType WHERE ID = p_ID //
CREATE PROCEDURE InvoiceType_AddNew(p_ID INT, p_Name VARCHAR(255))
  INSERT INTO InvoiceType (ID, Name) VALUES (p_ID, p_Name) //
CREATE PROCEDURE InvoiceType_Update(p_ID INT, p_Name VARCHAR(255))
  UPDATE InvoiceType SET Name = p_Name WHERE ID = p_ID //
CREATE PROCEDURE InvoiceType_Save(p_ID INT, p_Name VARCHAR(255))
  INSERT INTO InvoiceType (ID, Name) VALUES (p_ID, p_Name) ON DUPLICATE KEY UPDATE Name = p_Name //
CREATE PROCEDURE InvoiceType_Delete(p_ID INT)
  DELETE FROM InvoiceType WHERE ID = p_ID //

-- Tax rates.
CREATE PROCEDURE TaxRate_SelectAll()
  SELECT * FROM TaxRate ORDER BY ID //
CREATE PROCEDURE TaxRate_SelectByPK(p_ID VARCHAR(20))
  SELECT * FROM TaxRate WHERE ID = p_ID //
CREATE PROCEDURE TaxRate_Insert(p_ID VARCHAR(20), p_Name VARCHAR(255), p_TaxType VARCHAR(20), p_Rate DOUBLE)
  INSERT INTO TaxRate (ID, Name, TaxType, Rate) VALUES (p_ID, p_Name, p_TaxType, p_Rate) //
CREATE PROCEDURE TaxRate_Update(p_ID VARCHAR(20), p_Name VARCHAR(255), p_TaxType VARCHAR(20), p_Rate DOUBLE)
  UPDATE TaxRate SET Name = p_Name, TaxType = p_TaxType, Rate = p_Rate WHERE ID = p_ID //
CREATE PROCEDURE TaxRate_Save(p_ID VARCHAR(20), p_Name VARCHAR(255), p_TaxType VARCHAR(20), p_Rate DOUBLE)
  INSERT INTO TaxRate (ID, Name, TaxType, Rate) VALUES (p_ID, p_Name, p_TaxType, p_Rate)
  ON DUPLICATE KEY UPDATE Name = p_Name, TaxType = p_TaxType, Rate = p_Rate //
CREATE PROCEDURE TaxRate_Delete(p_ID VARCHAR(20))
  DELETE FROM TaxRate WHERE ID = p_ID //

-- Use cases of goods and services.
CREATE PROCEDURE UseCaseGoodsAndService_SelectAll()
  SELECT * FROM UseCaseGoodsAndService ORDER BY ID //
CREATE PROCEDURE UseCaseGoodsAndService_SelectByKey(p_ID INT)
  SELECT * FROM UseCaseGoodsAndService WHERE ID = p_ID //
CREATE PROCEDURE UseCaseGoodsAndService_InsertNew(p_ID INT, p_Name VARCHAR(255))
  INSERT INTO UseCaseGoodsAndService (ID, Name) VALUES (p_ID, p_Name) //
CREATE PROCEDURE UseCaseGoodsAndService_UpdateByKey(p_ID INT, p_Name VARCHAR(255))
  UPDATE UseCaseGoodsAndService SET Name = p_Name WHERE ID = p_ID //
CREATE PROCEDURE UseCaseGoodsAndService_SaveInsertUpdate(p_ID INT, p_Name VARCHAR(255))
  INSERT INTO UseCaseGoodsAndService (ID, Name) VALUES (p_ID, p_Name) ON DUPLICATE KEY UPDATE Name = p_Name //
CREATE PROCEDURE UseCaseGoodsAndService_DeleteByKey(p_ID INT)
  DELETE FROM UseCaseGoodsAndService WHERE ID = p_ID //

-- Notices of invoice issue.
CREATE PROCEDURE InvoiceIssue_SelectAll()
  SELECT * FROM InvoiceIssue ORDER BY Date, ID //
CREATE PROCEDURE InvoiceIssue_SelectByKey(p_ID VARCHAR(50))
  SELECT * FROM InvoiceIssue WHERE ID = p_ID //
CREATE PROCEDURE InvoiceIssue_Insert(p_ID VARCHAR(50), p_Number VARCHAR(50), p_Date DATETIME, p_Description VARCHAR(500))
  INSERT INTO InvoiceIssue (ID, Number, Date, Description) VALUES (p_ID, p_Number, p_Date, p_Description) //
CREATE PROCEDURE InvoiceIssue_Update(p_ID VARCHAR(50), p_Number VARCHAR(50), p_Date DATETIME, p_Description VARCHAR(500))
  UPDATE InvoiceIssue SET Number = p_Number, Date = p_Date, Description = p_Description WHERE ID = p_ID //
CREATE PROCEDURE InvoiceIssue_Save(p_ID VARCHAR(50), p_Number VARCHAR(50), p_Date DATETIME, p_Description VARCHAR(500))
  INSERT INTO InvoiceIssue (ID, Number, Date, Description) VALUES (p_ID, p_Number, p_Date, p_Description)
  ON DUPLICATE KEY UPDATE Number = p_Number, Date = p_Date, Description = p_Description //
-- A notice goes with its lines.
CREATE PROCEDURE InvoiceIssue_DeleteByKey(p_ID VARCHAR(50))
BEGIN
  DELETE FROM InvoiceIssueDetail WHERE InvoiceIssueID = p_ID;
  DELETE FROM InvoiceIssue WHERE ID = p_ID;
END //
CREATE PROCEDURE InvoiceIssue_SearchByID(p_ID VARCHAR(50))
  SELECT * FROM InvoiceIssue WHERE ID LIKE CONCAT('%', p_ID, '%') ORDER BY ID //

-- The lines of a notice: one invoice form and serial each, numbered FromNumber to ToNumber.
CREATE PROCEDURE InvoiceIssueDetail_GetAction()
  SELECT * FROM InvoiceIssueDetail ORDER BY ID //
CREATE PROCEDURE InvoiceIssueDetail_ListByInvoiceIssueID(p_invoiceIssueID VARCHAR(50))
  SELECT * FROM InvoiceIssueDetail WHERE InvoiceIssueID = p_invoiceIssueID ORDER BY ID //
CREATE PROCEDURE InvoiceIssueDetail_GetItemByKey(p_ID VARCHAR(50))
  SELECT * FROM InvoiceIssueDetail WHERE ID = p_ID //
CREATE PROCEDURE InvoiceIssueDetail_AddNew(p_ID VARCHAR(50), p_InvoiceIssueID VARCHAR(50), p_Name VARCHAR(255),
    p_FormNo VARCHAR(50), p_Serial VARCHAR(50), p_FromNumber INT, p_ToNumber INT, p_IsUsing BOOLEAN)
  INSERT INTO InvoiceIssueDetail (ID, InvoiceIssueID, Name, FormNo, Serial, FromNumber, ToNumber, IsUsing)
  VALUES (p_ID, p_InvoiceIssueID, p_Name, p_FormNo, p_Serial, p_FromNumber, p_ToNumber, p_IsUsing) //
CREATE PROCEDURE InvoiceIssueDetail_Update(p_ID VARCHAR(50), p_InvoiceIssueID VARCHAR(50), p_Name VARCHAR(255),
    p_FormNo VARCHAR(50), p_Serial VARCHAR(50), p_FromNumber INT, p_ToNumber INT, p_IsUsing BOOLEAN)
  UPDATE InvoiceIssueDetail SET InvoiceIssueID = p_InvoiceIssueID, Name = p_Name, FormNo = p_FormNo, Serial = p_Serial,
    FromNumber = p_FromNumber, ToNumber = p_ToNumber, IsUsing = p_IsUsing WHERE ID = p_ID //
CREATE PROCEDURE InvoiceIssueDetail_Save(p_ID VARCHAR(50), p_InvoiceIssueID VARCHAR(50), p_Name VARCHAR(255),
    p_FormNo VARCHAR(50), p_Serial VARCHAR(50), p_FromNumber INT, p_ToNumber INT, p_IsUsing BOOLEAN)
  INSERT INTO InvoiceIssueDetail (ID, InvoiceIssueID, Name, FormNo, Serial, FromNumber, ToNumber, IsUsing)
  VALUES (p_ID, p_InvoiceIssueID, p_Name, p_FormNo, p_Serial, p_FromNumber, p_ToNumber, p_IsUsing)
  ON DUPLICATE KEY UPDATE InvoiceIssueID = p_InvoiceIssueID, Name = p_Name, FormNo = p_FormNo, Serial = p_Serial,
    FromNumber = p_FromNumber, ToNumber = p_ToNumber, IsUsing = p_IsUsing //
CREATE PROCEDURE InvoiceIssueDetail_Delete(p_ID VARCHAR(50))
  DELETE FROM InvoiceIssueDetail WHERE ID = p_ID //
CREATE PROCEDURE InvoiceIssueDetail_SearchByID(p_ID VARCHAR(50))
  SELECT * FROM InvoiceIssueDetail WHERE ID LIKE CONCAT('%', p_ID, '%') ORDER BY ID //
CREATE PROCEDURE InvoiceIssueDetail_SearchByName(p_Name VARCHAR(255))
  SELECT * FROM InvoiceIssueDetail WHERE Name LIKE CONCAT('%', p_Name, '%') ORDER BY ID //
-- The line whose invoices are being printed.
CREATE PROCEDURE InvoiceIssueDetail_GetItemIsUsing()
  SELECT * FROM InvoiceIssueDetail WHERE IsUsing ORDER BY ID //

-- The books made from a notice line, numbered FromNumber to ToNumber.
CREATE PROCEDURE InvoiceListIssue_GetAction()
  SELECT * FROM InvoiceListIssue ORDER BY ID //
CREATE PROCEDURE InvoiceListIssue_GetItemByKey(p_ID INT)
  SELECT * FROM InvoiceListIssue WHERE ID = p_ID //
CREATE PROCEDURE InvoiceListIssue_AddNew(p_ID INT, p_InvoiceIssueDetailID VARCHAR(50), p_FromNumber INT, p_ToNumber INT,
    p_Date DATETIME, p_Description VARCHAR(500))
  INSERT INTO InvoiceListIssue (ID, InvoiceIssueDetailID, FromNumber, ToNumber, Date, Description)
  VALUES (p_ID, p_InvoiceIssueDetailID, p_FromNumber, p_ToNumber, p_Date, p_Description) //
CREATE PROCEDURE InvoiceListIssue_Update(p_ID INT, p_InvoiceIssueDetailID VARCHAR(50), p_FromNumber INT, p_ToNumber INT,
    p_Date DATETIME, p_Description VARCHAR(500))
  UPDATE InvoiceListIssue SET InvoiceIssueDetailID = p_InvoiceIssueDetailID, FromNumber = p_FromNumber,
    ToNumber = p_ToNumber, Date = p_Date, Description = p_Description WHERE ID = p_ID //
CREATE PROCEDURE InvoiceListIssue_Save(p_ID INT, p_InvoiceIssueDetailID VARCHAR(50), p_FromNumber INT, p_ToNumber INT,
    p_Date DATETIME, p_Description VARCHAR(500))
  INSERT INTO InvoiceListIssue (ID, InvoiceIssueDetailID, FromNumber, ToNumber, Date, Description)
  VALUES (p_ID, p_InvoiceIssueDetailID, p_FromNumber, p_ToNumber, p_Date, p_Description)
  ON DUPLICATE KEY UPDATE InvoiceIssueDetailID = p_InvoiceIssueDetailID, FromNumber = p_FromNumber,
    ToNumber = p_ToNumber, Date = p_Date, Description = p_Description //
-- A book goes with its pages.
CREATE PROCEDURE InvoiceListIssue_Delete(p_ID INT)
BEGIN
  DELETE FROM InvoicePage WHERE InvoiceListIssueID = p_ID;
  DELETE FROM InvoiceListIssue WHERE ID = p_ID;
END //
CREATE PROCEDURE InvoiceListIssue_GetMaxID()
  SELECT MAX(ID) FROM InvoiceListIssue //

-- The pages of a book, one invoice number each.
CREATE PROCEDURE InvoicePage_GetAction()
  SELECT * FROM InvoicePage ORDER BY ID //
CREATE PROCEDURE InvoicePage_GetItemByKey(p_ID INT)
  SELECT * FROM InvoicePage WHERE ID = p_ID //
CREATE PROCEDURE InvoicePage_AddNew(p_ID INT, p_InvoiceListIssueID INT, p_InvoiceNumber VARCHAR(50), p_Description VARCHAR(500))
  INSERT INTO InvoicePage (ID, InvoiceListIssueID, InvoiceNumber, Description)
  VALUES (p_ID, p_InvoiceListIssueID, p_InvoiceNumber, p_Description) //
CREATE PROCEDURE InvoicePage_Update(p_ID INT, p_InvoiceListIssueID INT, p_InvoiceNumber VARCHAR(50), p_Description VARCHAR(500))
  UPDATE InvoicePage SET InvoiceListIssueID = p_InvoiceListIssueID, InvoiceNumber = p_InvoiceNumber,
    Description = p_Description WHERE ID = p_ID //
CREATE PROCEDURE InvoicePage_Save(p_ID INT, p_InvoiceListIssueID INT, p_InvoiceNumber VARCHAR(50), p_Description VARCHAR(500))
  INSERT INTO InvoicePage (ID, InvoiceListIssueID, InvoiceNumber, Description)
  VALUES (p_ID, p_InvoiceListIssueID, p_InvoiceNumber, p_Description)
  ON DUPLICATE KEY UPDATE InvoiceListIssueID = p_InvoiceListIssueID, InvoiceNumber = p_InvoiceNumber,
    Description = p_Description //
CREATE PROCEDURE InvoicePage_Delete(p_ID INT)
  DELETE FROM InvoicePage WHERE ID = p_ID //
CREATE PROCEDURE InvoicePage_GetMaxID()
  SELECT MAX(ID) FROM InvoicePage //
CREATE PROCEDURE InvoicePage_ListByInvoiceListIssueID(p_invoiceListIssueID INT)
  SELECT * FROM InvoicePage WHERE InvoiceListIssueID = p_invoiceListIssueID ORDER BY ID //

-- The invoices printed for vouchers, one a voucher.
CREATE PROCEDURE Invoice_Voucher_SelectAll()
  SELECT * FROM Invoice_Voucher ORDER BY InvoiceDate, InvoiceNumber //
CREATE PROCEDURE Invoice_Voucher_SelectByKey(p_VoucherID VARCHAR(50))
  SELECT * FROM Invoice_Voucher WHERE VoucherID = p_VoucherID //
CREATE PROCEDURE Invoice_Voucher_Insert(p_VoucherID VARCHAR(50), p_InvoiceID VARCHAR(50), p_SeriNumber VARCHAR(50),
    p_InvoiceNumber VARCHAR(50), p_InvoiceDate DATETIME, p_PrintNumber INT, p_TaxRateID VARCHAR(20))
  INSERT INTO Invoice_Voucher (VoucherID, InvoiceID, SeriNumber, InvoiceNumber, InvoiceDate, PrintNumber, TaxRateID)
  VALUES (p_VoucherID, p_InvoiceID, p_SeriNumber, p_InvoiceNumber, p_InvoiceDate, p_PrintNumber, p_TaxRateID) //
CREATE PROCEDURE Invoice_Voucher_Update(p_VoucherID VARCHAR(50), p_InvoiceID VARCHAR(50), p_SeriNumber VARCHAR(50),
    p_InvoiceNumber VARCHAR(50), p_InvoiceDate DATETIME, p_PrintNumber INT, p_TaxRateID VARCHAR(20))
  UPDATE Invoice_Voucher SET InvoiceID = p_InvoiceID, SeriNumber = p_SeriNumber, InvoiceNumber = p_InvoiceNumber,
    InvoiceDate = p_InvoiceDate, PrintNumber = p_PrintNumber, TaxRateID = p_TaxRateID WHERE VoucherID = p_VoucherID //
CREATE PROCEDURE Invoice_Voucher_Save(p_VoucherID VARCHAR(50), p_InvoiceID VARCHAR(50), p_SeriNumber VARCHAR(50),
    p_InvoiceNumber VARCHAR(50), p_InvoiceDate DATETIME, p_PrintNumber INT, p_TaxRateID VARCHAR(20))
  INSERT INTO Invoice_Voucher (VoucherID, InvoiceID, SeriNumber, InvoiceNumber, InvoiceDate, PrintNumber, TaxRateID)
  VALUES (p_VoucherID, p_InvoiceID, p_SeriNumber, p_InvoiceNumber, p_InvoiceDate, p_PrintNumber, p_TaxRateID)
  ON DUPLICATE KEY UPDATE InvoiceID = p_InvoiceID, SeriNumber = p_SeriNumber, InvoiceNumber = p_InvoiceNumber,
    InvoiceDate = p_InvoiceDate, PrintNumber = p_PrintNumber, TaxRateID = p_TaxRateID //
CREATE PROCEDURE Invoice_Voucher_DeleteByKey(p_VoucherID VARCHAR(50))
  DELETE FROM Invoice_Voucher WHERE VoucherID = p_VoucherID //
-- The highest invoice number printed in the serial of the notice line in use.
CREATE PROCEDURE Invoice_Voucher_GetMaxInvoice()
  SELECT (SELECT v.InvoiceNumber FROM Invoice_Voucher v
          WHERE v.SeriNumber = (SELECT Serial FROM InvoiceIssueDetail WHERE IsUsing ORDER BY ID LIMIT 1)
          ORDER BY CAST(v.InvoiceNumber AS UNSIGNED) DESC LIMIT 1) AS InvoiceNumber //
-- Before a voucher prints an invoice: the voucher that already holds this number in the serial,
-- or one whose lower number bears a later date or whose higher number an earlier date; '' when
-- the number may be printed.
CREATE PROCEDURE Invoice_Voucher_CheckForPrintInvoice(p_VoucherID VARCHAR(50), p_SeriNumber VARCHAR(50),
    p_InvoiceNumber VARCHAR(50), p_InvoiceDate DATETIME)
  SELECT COALESCE((SELECT v.VoucherID FROM Invoice_Voucher v
    WHERE v.SeriNumber = p_SeriNumber AND NOT (v.VoucherID <=> p_VoucherID)
      AND (CAST(v.InvoiceNumber AS UNSIGNED) = CAST(p_InvoiceNumber AS UNSIGNED)
        OR (CAST(v.InvoiceNumber AS UNSIGNED) < CAST(p_InvoiceNumber AS UNSIGNED) AND DATE(v.InvoiceDate) > DATE(p_InvoiceDate))
        OR (CAST(v.InvoiceNumber AS UNSIGNED) > CAST(p_InvoiceNumber AS UNSIGNED) AND DATE(v.InvoiceDate) < DATE(p_InvoiceDate)))
    ORDER BY CAST(v.InvoiceNumber AS UNSIGNED) LIMIT 1), '') AS VoucherID //
CREATE PROCEDURE Invoice_Voucher_SelectByMonthYear(p_Month INT, p_Year INT)
  SELECT * FROM Invoice_Voucher WHERE MONTH(InvoiceDate) = p_Month AND YEAR(InvoiceDate) = p_Year
  ORDER BY InvoiceDate, InvoiceNumber //
-- The rate of the voucher's invoice when it is of the tax type, else 0.
CREATE PROCEDURE Invoice_Voucher_GetTaxRate(p_VoucherID VARCHAR(50), p_TaxType VARCHAR(20))
  SELECT COALESCE((SELECT r.Rate FROM Invoice_Voucher v JOIN TaxRate r ON r.ID = v.TaxRateID
    WHERE v.VoucherID = p_VoucherID AND r.TaxType = p_TaxType), 0) AS Rate //
-- How many times the voucher's invoice was printed, 0 when it has none.
CREATE PROCEDURE Invoice_Voucher_SelectParam(p_VoucherID VARCHAR(50))
  SELECT COALESCE((SELECT PrintNumber FROM Invoice_Voucher WHERE VoucherID = p_VoucherID), 0) AS PrintNumber //

-- The sale lines an invoice covers.
CREATE PROCEDURE Invoice_expdt_getList()
  SELECT * FROM Invoice_expdt ORDER BY InvoiceID, ExportDetailID //
CREATE PROCEDURE Invoice_expdt_ListInTimePeriod(p_fromDate DATETIME, p_toDate DATETIME)
  SELECT l.*, i.InvoiceNumber, i.Date FROM Invoice_expdt l JOIN Invoice i ON i.ID = l.InvoiceID
  WHERE i.Date >= DATE(p_fromDate) AND i.Date < DATE(p_toDate) + INTERVAL 1 DAY
  ORDER BY i.Date, l.InvoiceID, l.ExportDetailID //
CREATE PROCEDURE Invoice_expdt_ListDataByInvoiceID(p_InvoiceID VARCHAR(50))
  SELECT * FROM Invoice_expdt WHERE InvoiceID = p_InvoiceID ORDER BY ExportDetailID //
CREATE PROCEDURE Invoice_expdt_getbyPrimarykey(p_InvoiceID VARCHAR(50), p_ExportDetailID VARCHAR(50))
  SELECT * FROM Invoice_expdt WHERE InvoiceID = p_InvoiceID AND ExportDetailID = p_ExportDetailID //
CREATE PROCEDURE Invoice_expdt_AddNew(p_InvoiceID VARCHAR(50), p_ExportDetailID VARCHAR(50))
  INSERT INTO Invoice_expdt (InvoiceID, ExportDetailID) VALUES (p_InvoiceID, p_ExportDetailID) //
CREATE PROCEDURE Invoice_expdt_Update(p_InvoiceID VARCHAR(50), p_ExportDetailID VARCHAR(50))
  UPDATE Invoice_expdt SET InvoiceID = p_InvoiceID, ExportDetailID = p_ExportDetailID
  WHERE InvoiceID = p_InvoiceID AND ExportDetailID = p_ExportDetailID //
CREATE PROCEDURE Invoice_expdt_Save(p_InvoiceID VARCHAR(50), p_ExportDetailID VARCHAR(50))
  INSERT IGNORE INTO Invoice_expdt (InvoiceID, ExportDetailID) VALUES (p_InvoiceID, p_ExportDetailID) //
CREATE PROCEDURE Invoice_expdt_Delete(p_InvoiceID VARCHAR(50), p_ExportDetailID VARCHAR(50))
  DELETE FROM Invoice_expdt WHERE InvoiceID = p_InvoiceID AND ExportDetailID = p_ExportDetailID //

-- The purchase costs an invoice covers.
CREATE PROCEDURE Invoice_impCost_getList()
  SELECT * FROM Invoice_impCost ORDER BY InvoiceID, ImportCostID //
CREATE PROCEDURE Invoice_impCost_ListInTimePeriod(p_fromDate DATETIME, p_toDate DATETIME)
  SELECT l.*, i.InvoiceNumber, i.Date FROM Invoice_impCost l JOIN Invoice i ON i.ID = l.InvoiceID
  WHERE i.Date >= DATE(p_fromDate) AND i.Date < DATE(p_toDate) + INTERVAL 1 DAY
  ORDER BY i.Date, l.InvoiceID, l.ImportCostID //
CREATE PROCEDURE Invoice_impCost_ListDataByInvoiceID(p_InvoiceID VARCHAR(50))
  SELECT * FROM Invoice_impCost WHERE InvoiceID = p_InvoiceID ORDER BY ImportCostID //
CREATE PROCEDURE Invoice_impCost_getbyPrimarykey(p_InvoiceID VARCHAR(50), p_ImportCostID VARCHAR(50))
  SELECT * FROM Invoice_impCost WHERE InvoiceID = p_InvoiceID AND ImportCostID = p_ImportCostID //
CREATE PROCEDURE Invoice_impCost_AddNew(p_InvoiceID VARCHAR(50), p_ImportCostID VARCHAR(50))
  INSERT INTO Invoice_impCost (InvoiceID, ImportCostID) VALUES (p_InvoiceID, p_ImportCostID) //
CREATE PROCEDURE Invoice_impCost_Update(p_InvoiceID VARCHAR(50), p_ImportCostID VARCHAR(50))
  UPDATE Invoice_impCost SET InvoiceID = p_InvoiceID, ImportCostID = p_ImportCostID
  WHERE InvoiceID = p_InvoiceID AND ImportCostID = p_ImportCostID //
CREATE PROCEDURE Invoice_impCost_Save(p_InvoiceID VARCHAR(50), p_ImportCostID VARCHAR(50))
  INSERT IGNORE INTO Invoice_impCost (InvoiceID, ImportCostID) VALUES (p_InvoiceID, p_ImportCostID) //
CREATE PROCEDURE Invoice_impCost_Delete(p_InvoiceID VARCHAR(50), p_ImportCostID VARCHAR(50))
  DELETE FROM Invoice_impCost WHERE InvoiceID = p_InvoiceID AND ImportCostID = p_ImportCostID //

-- The purchase lines an invoice covers.
CREATE PROCEDURE Invoice_impdt_SelectAll()
  SELECT * FROM Invoice_impdt ORDER BY InvoiceID, ImportDetailID //
CREATE PROCEDURE Invoice_impdt_SelectByTime(p_FromDate DATETIME, p_ToDate DATETIME)
  SELECT l.*, i.InvoiceNumber, i.Date FROM Invoice_impdt l JOIN Invoice i ON i.ID = l.InvoiceID
  WHERE i.Date >= DATE(p_FromDate) AND i.Date < DATE(p_ToDate) + INTERVAL 1 DAY
  ORDER BY i.Date, l.InvoiceID, l.ImportDetailID //
CREATE PROCEDURE Invoice_impdt_SelectByInvoiceID(p_InvoiceID VARCHAR(50))
  SELECT * FROM Invoice_impdt WHERE InvoiceID = p_InvoiceID ORDER BY ImportDetailID //
CREATE PROCEDURE Invoice_impdt_SelectByKey(p_InvoiceID VARCHAR(50), p_ImportDetailID VARCHAR(50))
  SELECT * FROM Invoice_impdt WHERE InvoiceID = p_InvoiceID AND ImportDetailID = p_ImportDetailID //
CREATE PROCEDURE Invoice_impdt_Insert(p_InvoiceID VARCHAR(50), p_ImportDetailID VARCHAR(50))
  INSERT INTO Invoice_impdt (InvoiceID, ImportDetailID) VALUES (p_InvoiceID, p_ImportDetailID) //
CREATE PROCEDURE Invoice_impdt_Update(p_InvoiceID VARCHAR(50), p_ImportDetailID VARCHAR(50))
  UPDATE Invoice_impdt SET InvoiceID = p_InvoiceID, ImportDetailID = p_ImportDetailID
  WHERE InvoiceID = p_InvoiceID AND ImportDetailID = p_ImportDetailID //
CREATE PROCEDURE Invoice_impdt_Save(p_InvoiceID VARCHAR(50), p_ImportDetailID VARCHAR(50))
  INSERT IGNORE INTO Invoice_impdt (InvoiceID, ImportDetailID) VALUES (p_InvoiceID, p_ImportDetailID) //
CREATE PROCEDURE Invoice_impdt_DeleteByKey(p_InvoiceID VARCHAR(50), p_ImportDetailID VARCHAR(50))
  DELETE FROM Invoice_impdt WHERE InvoiceID = p_InvoiceID AND ImportDetailID = p_ImportDetailID //

-- Free invoices. The Bus names whole procedures.
CREATE PROCEDURE pr_Ass_FreeInvoice_List()
  SELECT * FROM FreeInvoice ORDER BY Date, InvoiceNumber //
CREATE PROCEDURE pr_Ass_FreeInvoice_ListInTimePeriod(p_fromDate DATETIME, p_toDate DATETIME)
  SELECT * FROM FreeInvoice WHERE Date >= DATE(p_fromDate) AND Date < DATE(p_toDate) + INTERVAL 1 DAY
  ORDER BY Date, InvoiceNumber //
CREATE PROCEDURE pr_Ass_FreeInvoice_ListByMonth_Year(p_month INT, p_year INT)
  SELECT * FROM FreeInvoice WHERE MONTH(Date) = p_month AND YEAR(Date) = p_year ORDER BY Date, InvoiceNumber //
-- The active invoices of the month with their total.
CREATE PROCEDURE pr_Ass_FreeInvoice_SearchByMonth_Year(p_month INT, p_year INT)
  SELECT * FROM FreeInvoiceView WHERE Status = 1 AND MONTH(Date) = p_month AND YEAR(Date) = p_year
  ORDER BY Date, InvoiceNumber //
CREATE PROCEDURE pr_Ass_FreeInvoice_ListActive()
  SELECT * FROM FreeInvoice WHERE Status = 1 ORDER BY Date, InvoiceNumber //
CREATE PROCEDURE pr_Ass_FreeInvoice_SelectByPK(p_ID VARCHAR(50))
  SELECT * FROM FreeInvoice WHERE ID = p_ID //
CREATE PROCEDURE pr_Ass_FreeInvoice_Add(p_ID VARCHAR(50), p_Serial VARCHAR(50), p_InvoiceNumber VARCHAR(50), p_Date DATETIME,
    p_ObjectID VARCHAR(50), p_ObjectName VARCHAR(255), p_TaxCode VARCHAR(50), p_Description VARCHAR(500))
  INSERT INTO FreeInvoice (ID, Serial, InvoiceNumber, Date, ObjectID, ObjectName, TaxCode, Description)
  VALUES (p_ID, p_Serial, p_InvoiceNumber, p_Date, p_ObjectID, p_ObjectName, p_TaxCode, p_Description) //
CREATE PROCEDURE pr_Ass_FreeInvoice_Update(p_ID VARCHAR(50), p_Serial VARCHAR(50), p_InvoiceNumber VARCHAR(50), p_Date DATETIME,
    p_ObjectID VARCHAR(50), p_ObjectName VARCHAR(255), p_TaxCode VARCHAR(50), p_Description VARCHAR(500))
  UPDATE FreeInvoice SET Serial = p_Serial, InvoiceNumber = p_InvoiceNumber, Date = p_Date, ObjectID = p_ObjectID,
    ObjectName = p_ObjectName, TaxCode = p_TaxCode, Description = p_Description WHERE ID = p_ID //
CREATE PROCEDURE pr_Ass_FreeInvoice_Save(p_ID VARCHAR(50), p_Serial VARCHAR(50), p_InvoiceNumber VARCHAR(50), p_Date DATETIME,
    p_ObjectID VARCHAR(50), p_ObjectName VARCHAR(255), p_TaxCode VARCHAR(50), p_Description VARCHAR(500))
  INSERT INTO FreeInvoice (ID, Serial, InvoiceNumber, Date, ObjectID, ObjectName, TaxCode, Description)
  VALUES (p_ID, p_Serial, p_InvoiceNumber, p_Date, p_ObjectID, p_ObjectName, p_TaxCode, p_Description)
  ON DUPLICATE KEY UPDATE Serial = p_Serial, InvoiceNumber = p_InvoiceNumber, Date = p_Date, ObjectID = p_ObjectID,
    ObjectName = p_ObjectName, TaxCode = p_TaxCode, Description = p_Description //
-- A free invoice goes with its lines.
CREATE PROCEDURE pr_Ass_FreeInvoice_Delete(p_ID VARCHAR(50))
BEGIN
  DELETE FROM FreeInvoiceDetail WHERE FreeInvoiceID = p_ID;
  DELETE FROM FreeInvoice WHERE ID = p_ID;
END //
CREATE PROCEDURE pr_Ass_FreeInvoice_UpdateStatus(p_ID VARCHAR(50), p_Status INT)
  UPDATE FreeInvoice SET Status = p_Status WHERE ID = p_ID //

-- The lines of free invoices.
CREATE PROCEDURE FreeInvoiceDetail_GetList()
  SELECT * FROM FreeInvoiceDetail ORDER BY FreeInvoiceID, ID //
CREATE PROCEDURE FreeInvoiceDetail_ListByPeriod(p_vfromDate DATETIME, p_vtoDate DATETIME)
  SELECT d.*, h.InvoiceNumber, h.Date FROM FreeInvoiceDetail d JOIN FreeInvoice h ON h.ID = d.FreeInvoiceID
  WHERE h.Date >= DATE(p_vfromDate) AND h.Date < DATE(p_vtoDate) + INTERVAL 1 DAY
  ORDER BY h.Date, h.InvoiceNumber, d.ID //
CREATE PROCEDURE FreeInvoiceDetail_ListByFreeInvoiceID(p_FreeInvoiceID VARCHAR(50))
  SELECT * FROM FreeInvoiceDetail WHERE FreeInvoiceID = p_FreeInvoiceID ORDER BY ID //
CREATE PROCEDURE FreeInvoiceDetail_GetItemByKey(p_ID VARCHAR(50))
  SELECT * FROM FreeInvoiceDetail WHERE ID = p_ID //
CREATE PROCEDURE FreeInvoiceDetail_AddNew(p_ID VARCHAR(50), p_FreeInvoiceID VARCHAR(50), p_Description VARCHAR(500),
    p_Quantity DOUBLE, p_Price DOUBLE, p_Amount DOUBLE, p_TaxRate DOUBLE, p_TaxAmount DOUBLE)
  INSERT INTO FreeInvoiceDetail (ID, FreeInvoiceID, Description, Quantity, Price, Amount, TaxRate, TaxAmount)
  VALUES (p_ID, p_FreeInvoiceID, p_Description, p_Quantity, p_Price, p_Amount, p_TaxRate, p_TaxAmount) //
CREATE PROCEDURE FreeInvoiceDetail_Update(p_ID VARCHAR(50), p_FreeInvoiceID VARCHAR(50), p_Description VARCHAR(500),
    p_Quantity DOUBLE, p_Price DOUBLE, p_Amount DOUBLE, p_TaxRate DOUBLE, p_TaxAmount DOUBLE)
  UPDATE FreeInvoiceDetail SET FreeInvoiceID = p_FreeInvoiceID, Description = p_Description, Quantity = p_Quantity,
    Price = p_Price, Amount = p_Amount, TaxRate = p_TaxRate, TaxAmount = p_TaxAmount WHERE ID = p_ID //
CREATE PROCEDURE FreeInvoiceDetail_Save(p_ID VARCHAR(50), p_FreeInvoiceID VARCHAR(50), p_Description VARCHAR(500),
    p_Quantity DOUBLE, p_Price DOUBLE, p_Amount DOUBLE, p_TaxRate DOUBLE, p_TaxAmount DOUBLE)
  INSERT INTO FreeInvoiceDetail (ID, FreeInvoiceID, Description, Quantity, Price, Amount, TaxRate, TaxAmount)
  VALUES (p_ID, p_FreeInvoiceID, p_Description, p_Quantity, p_Price, p_Amount, p_TaxRate, p_TaxAmount)
  ON DUPLICATE KEY UPDATE FreeInvoiceID = p_FreeInvoiceID, Description = p_Description, Quantity = p_Quantity,
    Price = p_Price, Amount = p_Amount, TaxRate = p_TaxRate, TaxAmount = p_TaxAmount //
CREATE PROCEDURE FreeInvoiceDetail_Delete(p_ID VARCHAR(50))
  DELETE FROM FreeInvoiceDetail WHERE ID = p_ID //

-- What the active cash, bank and general vouchers settled against a free invoice (their lines
-- whose RefID names it) on one debit, or one credit, account and its objects.
CREATE PROCEDURE OtherTransDetail_GetDebitAmount(p_vRefID VARCHAR(50), p_vDebitAccount VARCHAR(20),
    p_vDebitDetail1 VARCHAR(50), p_vDebitDetail2 VARCHAR(50))
  SELECT COALESCE(SUM(d.Amount), 0) AS Amount FROM OtherTransDetail d JOIN OtherTrans h ON h.ID = d.OtherTransID
  WHERE h.Status = 1 AND d.RefID = p_vRefID AND d.DebitAccount = p_vDebitAccount
    AND COALESCE(d.DebitDetail1, '') = COALESCE(p_vDebitDetail1, '') AND COALESCE(d.DebitDetail2, '') = COALESCE(p_vDebitDetail2, '') //
CREATE PROCEDURE OtherTransDetail_GetCreditAmount(p_vRefID VARCHAR(50), p_vCreditAccount VARCHAR(20),
    p_vCreditDetail1 VARCHAR(50), p_vCreditDetail2 VARCHAR(50))
  SELECT COALESCE(SUM(d.Amount), 0) AS Amount FROM OtherTransDetail d JOIN OtherTrans h ON h.ID = d.OtherTransID
  WHERE h.Status = 1 AND d.RefID = p_vRefID AND d.CreditAccount = p_vCreditAccount
    AND COALESCE(d.CreditDetail1, '') = COALESCE(p_vCreditDetail1, '') AND COALESCE(d.CreditDetail2, '') = COALESCE(p_vCreditDetail2, '') //

-- The purchase lines and costs that an invoice covers through its links.
CREATE PROCEDURE maspGetInvoiceDetail_impdt_impcost(p_invoiceID VARCHAR(50))
  SELECT d.ID, d.ImportID, h.Number, h.Date, d.ProductID, d.Quantity, d.Price, d.Amount, d.TaxAmount, d.Description
  FROM Invoice_impdt l JOIN ImportDetail d ON d.ID = l.ImportDetailID JOIN Import h ON h.ID = d.ImportID
  WHERE l.InvoiceID = p_invoiceID
  UNION ALL
  SELECT c.ID, c.ImportID, h.Number, h.Date, NULL, 0, 0, c.Amount, c.TaxAmount, c.Description
  FROM Invoice_impCost l JOIN ImportCost c ON c.ID = l.ImportCostID JOIN Import h ON h.ID = c.ImportID
  WHERE l.InvoiceID = p_invoiceID
  ORDER BY Date, Number, ID //
-- The lines of the purchase vouchers that the invoice holds.
CREATE PROCEDURE maspGetImportByInvoiceID(p_invoiceID VARCHAR(50))
  SELECT d.*, h.Number, h.Date FROM Import h JOIN ImportDetail d ON d.ImportID = h.ID
  WHERE h.InvoiceID = p_invoiceID ORDER BY h.Date, h.Number, d.ID //
-- The lines of a purchase, each with the invoice that covers it (NULL when none).
CREATE PROCEDURE maspGetImportDetailByImportID(p_importID VARCHAR(50))
  SELECT d.*, l.InvoiceID FROM ImportDetail d LEFT JOIN Invoice_impdt l ON l.ImportDetailID = d.ID
  WHERE d.ImportID = p_importID ORDER BY d.ID //
-- The invoice no longer covers the lines of the purchase.
CREATE PROCEDURE maspDeleteInvoiceImportDetailByImportID(p_importID VARCHAR(50), p_invoiceID VARCHAR(50))
  DELETE l FROM Invoice_impdt l JOIN ImportDetail d ON d.ID = l.ImportDetailID
  WHERE d.ImportID = p_importID AND l.InvoiceID = p_invoiceID //
-- The sale lines that an invoice covers through its links.
CREATE PROCEDURE maspGetInvoiceDetail_expdt(p_invoiceID VARCHAR(50))
  SELECT d.*, h.Number, h.Date FROM Invoice_expdt l JOIN ExportDetail d ON d.ID = l.ExportDetailID
  JOIN A1_Export h ON h.ID = d.ExportID
  WHERE l.InvoiceID = p_invoiceID ORDER BY h.Date, h.Number, d.ID //
-- The lines of the sale vouchers that the invoice holds.
CREATE PROCEDURE maspGetExportByInvoiceID(p_invoiceID VARCHAR(50))
  SELECT d.*, h.Number, h.Date FROM A1_Export h JOIN ExportDetail d ON d.ExportID = h.ID
  WHERE h.InvoiceID = p_invoiceID ORDER BY h.Date, h.Number, d.ID //
-- The lines of a sale, each with the invoice that covers it (NULL when none).
CREATE PROCEDURE maspGetExportDetailByExportID(p_exportID VARCHAR(50))
  SELECT d.*, l.InvoiceID FROM ExportDetail d LEFT JOIN Invoice_expdt l ON l.ExportDetailID = d.ID
  WHERE d.ExportID = p_exportID ORDER BY d.ID //
-- The invoice no longer covers the lines of the sale.
CREATE PROCEDURE maspDeleteInvoiceExportDetailByExportID(p_exportID VARCHAR(50), p_invoiceID VARCHAR(50))
  DELETE l FROM Invoice_expdt l JOIN ExportDetail d ON d.ID = l.ExportDetailID
  WHERE d.ExportID = p_exportID AND l.InvoiceID = p_invoiceID //
DELIMITER ;
