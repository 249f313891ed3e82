-- Voucher history, recovery of deleted vouchers and renumbering. Triggers on the voucher tables
-- of the other areas (cash, bank and general vouchers, purchases, sales, inner import/exports,
-- sale returns, stock transfers, off-balance items) write the log VoucherHistory: one row for
-- each insert, update and delete of a voucher, with its values after the change (before it for a
-- delete). A deleted voucher and its deleted lines are kept in Deleted_<table>, a copy of the
-- table's columns; a line added to a voucher drops the lines it lost before (an edit), so the
-- lines kept are those deleted last. While @recovering is set, a recovery puts them back.
-- OtherTransKind names the transaction type of each kind of cash and bank voucher; the types it
-- does not name are the others.
DROP TABLE IF EXISTS VoucherHistory;
DROP TABLE IF EXISTS OtherTransKind;
DROP TABLE IF EXISTS Deleted_OtherTrans;
DROP TABLE IF EXISTS Deleted_Import;
DROP TABLE IF EXISTS Deleted_A1_Export;
DROP TABLE IF EXISTS Deleted_InnerImExport;
DROP TABLE IF EXISTS Deleted_Table_Sys_SaleReturn;
DROP TABLE IF EXISTS Deleted_StockTransfer;
DROP TABLE IF EXISTS Deleted_OffBalanceItem;
DROP TABLE IF EXISTS Deleted_OtherTransDetail;
DROP TABLE IF EXISTS Deleted_OtherTransVatInvoice;
DROP TABLE IF EXISTS Deleted_ImportDetail;
DROP TABLE IF EXISTS Deleted_ImportCost;
DROP TABLE IF EXISTS Deleted_ImportTax;
DROP TABLE IF EXISTS Deleted_ExportDetail;
DROP TABLE IF EXISTS Deleted_InnerImExportDetail;
DROP TABLE IF EXISTS Deleted_SaleReturnDetail;
DROP TABLE IF EXISTS Deleted_StockTransferDetail;
DROP TABLE IF EXISTS Deleted_OffBalanceItemDetail;
DROP TRIGGER IF EXISTS OtherTrans_ai;
DROP TRIGGER IF EXISTS OtherTrans_au;
DROP TRIGGER IF EXISTS OtherTrans_bd;
DROP TRIGGER IF EXISTS Import_ai;
DROP TRIGGER IF EXISTS Import_au;
DROP TRIGGER IF EXISTS Import_bd;
DROP TRIGGER IF EXISTS A1_Export_ai;
DROP TRIGGER IF EXISTS A1_Export_au;
DROP TRIGGER IF EXISTS A1_Export_bd;
DROP TRIGGER IF EXISTS InnerImExport_ai;
DROP TRIGGER IF EXISTS InnerImExport_au;
DROP TRIGGER IF EXISTS InnerImExport_bd;
DROP TRIGGER IF EXISTS Table_Sys_SaleReturn_ai;
DROP TRIGGER IF EXISTS Table_Sys_SaleReturn_au;
DROP TRIGGER IF EXISTS Table_Sys_SaleReturn_bd;
DROP TRIGGER IF EXISTS StockTransfer_ai;
DROP TRIGGER IF EXISTS StockTransfer_au;
DROP TRIGGER IF EXISTS StockTransfer_bd;
DROP TRIGGER IF EXISTS OffBalanceItem_ai;
DROP TRIGGER IF EXISTS OffBalanceItem_au;
DROP TRIGGER IF EXISTS OffBalanceItem_bd;
DROP TRIGGER IF EXISTS OtherTransDetail_ai;
DROP TRIGGER IF EXISTS OtherTransDetail_bd;
DROP TRIGGER IF EXISTS OtherTransVatInvoice_ai;
DROP TRIGGER IF EXISTS OtherTransVatInvoice_bd;
DROP TRIGGER IF EXISTS ImportDetail_ai;
DROP TRIGGER IF EXISTS ImportDetail_bd;
DROP TRIGGER IF EXISTS ImportCost_ai;
DROP TRIGGER IF EXISTS ImportCost_bd;
DROP TRIGGER IF EXISTS ImportTax_ai;
DROP TRIGGER IF EXISTS ImportTax_bd;
DROP TRIGGER IF EXISTS ExportDetail_ai;
DROP TRIGGER IF EXISTS ExportDetail_bd;
DROP TRIGGER IF EXISTS InnerImExportDetail_ai;
DROP TRIGGER IF EXISTS InnerImExportDetail_bd;
DROP TRIGGER IF EXISTS SaleReturnDetail_ai;
DROP TRIGGER IF EXISTS SaleReturnDetail_bd;
DROP TRIGGER IF EXISTS StockTransferDetail_ai;
DROP TRIGGER IF EXISTS StockTransferDetail_bd;
DROP TRIGGER IF EXISTS OffBalanceItemDetail_ai;
DROP TRIGGER IF EXISTS OffBalanceItemDetail_bd;
DROP PROCEDURE IF EXISTS VoucherHistory_Add;
DROP PROCEDURE IF EXISTS GET_SQ_ACT_SEARCH;
DROP PROCEDURE IF EXISTS GET_SQ_REC_SEARCH;
DROP PROCEDURE IF EXISTS GET_SQ_EXP_SEARCH;
DROP PROCEDURE IF EXISTS GET_SQ_DEB_SEARCH;
DROP PROCEDURE IF EXISTS GET_SQ_CRE_SEARCH;
DROP PROCEDURE IF EXISTS GET_SQ_BNK_SEARCH;
DROP PROCEDURE IF EXISTS GET_SQ_OTH_SEARCH;
DROP PROCEDURE IF EXISTS GET_SQ_INV_IMP_SEARCH;
DROP PROCEDURE IF EXISTS GET_SQ_INV_EXP_SEARCH;
DROP PROCEDURE IF EXISTS GET_SQ_INV_IOEXP_SEARCH;
DROP PROCEDURE IF EXISTS GET_SQ_SR_SEARCH;
DROP PROCEDURE IF EXISTS GET_SQ_INV_TST_SEARCH;
DROP PROCEDURE IF EXISTS GET_SQ_INV_IADJ_OB_SEARCH;
DROP PROCEDURE IF EXISTS GET_SQ_MODIFY_ACT;
DROP PROCEDURE IF EXISTS spRecoverVoucherDeletedGetAll;
DROP PROCEDURE IF EXISTS spRecoverVoucherDeletedReceiptGetAll;
DROP PROCEDURE IF EXISTS spRecoverVoucherDeletedExpenseGetAll;
DROP PROCEDURE IF EXISTS spRecoverVoucherDeletedDebitNoteGetAll;
DROP PROCEDURE IF EXISTS spRecoverVoucherDeletedCreditNoteGetAll;
DROP PROCEDURE IF EXISTS spRecoverVoucherDeletedBankGetAll;
DROP PROCEDURE IF EXISTS spRecoverVoucherDeletedOthersGetAll;
DROP PROCEDURE IF EXISTS spRecoverVoucherDeletedImportGetAll;
DROP PROCEDURE IF EXISTS spRecoverVoucherDeletedExportGetAll;
DROP PROCEDURE IF EXISTS spRecoverVoucherDeletedInnerImExportGetAll;
DROP PROCEDURE IF EXISTS spRecoverVoucherDeletedSaleReturnGetAll;
DROP PROCEDURE IF EXISTS spRecoverVoucherDeletedStockTransferGetAll;
DROP PROCEDURE IF EXISTS spRecoverVoucherDeletedOffBalanceItemGetAll;
DROP PROCEDURE IF EXISTS spRecoverVoucherDeletedGetAllItemByID;
DROP PROCEDURE IF EXISTS VoucherNumber_OtherTrans;
DROP PROCEDURE IF EXISTS VoucherNumber_Receipt;
DROP PROCEDURE IF EXISTS VoucherNumber_Expense;
DROP PROCEDURE IF EXISTS VoucherNumber_Bank;
DROP PROCEDURE IF EXISTS VoucherNumber_DebitNote;
DROP PROCEDURE IF EXISTS VoucherNumber_CreditNote;
DROP PROCEDURE IF EXISTS VoucherNumber_Others;
DROP PROCEDURE IF EXISTS VoucherNumber_Import;
DROP PROCEDURE IF EXISTS VoucherNumber_Export;
DROP PROCEDURE IF EXISTS VoucherNumber_InnerImExport;
DROP PROCEDURE IF EXISTS VoucherNumber_SaleReturn;
DROP PROCEDURE IF EXISTS VoucherNumber_StockTransfer;
DROP PROCEDURE IF EXISTS VoucherNumber_OffBalanceItem;
CREATE TABLE VoucherHistory (
  ID INT NOT NULL AUTO_INCREMENT PRIMARY KEY,
  TableName VARCHAR(64) NOT NULL,
  RootID VARCHAR(50) NOT NULL,
  TypeID INT NULL,
  Number VARCHAR(50) NULL,
  VoucherDate DATETIME NULL,
  ObjectName VARCHAR(255) NULL,
  Description VARCHAR(500) NULL,
  Status INT NULL,
  Action VARCHAR(10) NOT NULL,
  ActionTime DATETIME NOT NULL,
  INDEX (RootID)
);
CREATE TABLE OtherTransKind (
  Kind VARCHAR(20) NOT NULL PRIMARY KEY,
  TransTypeID INT NOT NULL
);
INSERT INTO OtherTransKind (Kind, TransTypeID) VALUES
  ('Receipt', 1), ('Expense', 2), ('DebitNote', 3), ('CreditNote', 4), ('Bank', 5);
CREATE TABLE Deleted_OtherTrans (INDEX (ID)) AS SELECT * FROM OtherTrans WHERE FALSE;
CREATE TABLE Deleted_Import (INDEX (ID)) AS SELECT * FROM Import WHERE FALSE;
CREATE TABLE Deleted_A1_Export (INDEX (ID)) AS SELECT * FROM A1_Export WHERE FALSE;
CREATE TABLE Deleted_InnerImExport (INDEX (ID)) AS SELECT * FROM InnerImExport WHERE FALSE;
CREATE TABLE Deleted_Table_Sys_SaleReturn (INDEX (ID)) AS SELECT * FROM Table_Sys_SaleReturn WHERE FALSE;
CREATE TABLE Deleted_StockTransfer (INDEX (ID)) AS SELECT * FROM StockTransfer WHERE FALSE;
CREATE TABLE Deleted_OffBalanceItem (INDEX (ID)) AS SELECT * FROM OffBalanceItem WHERE FALSE;
CREATE TABLE Deleted_OtherTransDetail (INDEX (ID)) AS SELECT * FROM OtherTransDetail WHERE FALSE;
CREATE TABLE Deleted_OtherTransVatInvoice (INDEX (ID)) AS SELECT * FROM OtherTransVatInvoice WHERE FALSE;
CREATE TABLE Deleted_ImportDetail (INDEX (ID)) AS SELECT * FROM ImportDetail WHERE FALSE;
CREATE TABLE Deleted_ImportCost (INDEX (ID)) AS SELECT * FROM ImportCost WHERE FALSE;
CREATE TABLE Deleted_ImportTax (INDEX (ID)) AS SELECT * FROM ImportTax WHERE FALSE;
CREATE TABLE Deleted_ExportDetail (INDEX (ID)) AS SELECT * FROM ExportDetail WHERE FALSE;
CREATE TABLE Deleted_InnerImExportDetail (INDEX (ID)) AS SELECT * FROM InnerImExportDetail WHERE FALSE;
CREATE TABLE Deleted_SaleReturnDetail (INDEX (ID)) AS SELECT * FROM SaleReturnDetail WHERE FALSE;
CREATE TABLE Deleted_StockTransferDetail (INDEX (ID)) AS SELECT * FROM StockTransferDetail WHERE FALSE;
CREATE TABLE Deleted_OffBalanceItemDetail (INDEX (ID)) AS SELECT * FROM OffBalanceItemDetail WHERE FALSE;

DELIMITER //
CREATE PROCEDURE VoucherHistory_Add(p_TableName VARCHAR(64), p_RootID VARCHAR(50), p_TypeID INT, p_Number VARCHAR(50),
    p_VoucherDate DATETIME, p_ObjectName VARCHAR(255), p_Description VARCHAR(500), p_Status INT, p_Action VARCHAR(10))
  INSERT INTO VoucherHistory (TableName, RootID, TypeID, Number, VoucherDate, ObjectName, Description, Status, Action, ActionTime)
  VALUES (p_TableName, p_RootID, p_TypeID, p_Number, p_VoucherDate, p_ObjectName, p_Description, p_Status, p_Action, NOW()) //

-- Each write of a voucher leaves its row in the log (a recovered one logs 'Recover'); a deleted
-- voucher or line is kept, and a voucher or line added drops what was kept of it.
CREATE TRIGGER OtherTrans_ai AFTER INSERT ON OtherTrans FOR EACH ROW BEGIN
  IF @recovering IS NULL THEN DELETE FROM Deleted_OtherTrans WHERE ID = NEW.ID; END IF;
  CALL VoucherHistory_Add('OtherTrans', NEW.ID, NEW.TransTypeID, NEW.Number, NEW.Date, NEW.ObjectName, NEW.Description, NEW.Status,
    IF(@recovering IS NULL, 'Insert', 'Recover'));
END //
CREATE TRIGGER OtherTrans_au AFTER UPDATE ON OtherTrans FOR EACH ROW
  CALL VoucherHistory_Add('OtherTrans', NEW.ID, NEW.TransTypeID, NEW.Number, NEW.Date, NEW.ObjectName, NEW.Description, NEW.Status, 'Update') //
CREATE TRIGGER OtherTrans_bd BEFORE DELETE ON OtherTrans FOR EACH ROW BEGIN
  DELETE FROM Deleted_OtherTrans WHERE ID = OLD.ID;
  INSERT INTO Deleted_OtherTrans SELECT * FROM OtherTrans WHERE ID = OLD.ID;
  CALL VoucherHistory_Add('OtherTrans', OLD.ID, OLD.TransTypeID, OLD.Number, OLD.Date, OLD.ObjectName, OLD.Description, OLD.Status, 'Delete');
END //
CREATE TRIGGER Import_ai AFTER INSERT ON Import FOR EACH ROW BEGIN
  IF @recovering IS NULL THEN DELETE FROM Deleted_Import WHERE ID = NEW.ID; END IF;
  CALL VoucherHistory_Add('Import', NEW.ID, NEW.ImportTypeID, NEW.Number, NEW.Date, NEW.ObjectName, NEW.Description, NEW.Status,
    IF(@recovering IS NULL, 'Insert', 'Recover'));
END //
CREATE TRIGGER Import_au AFTER UPDATE ON Import FOR EACH ROW
  CALL VoucherHistory_Add('Import', NEW.ID, NEW.ImportTypeID, NEW.Number, NEW.Date, NEW.ObjectName, NEW.Description, NEW.Status, 'Update') //
CREATE TRIGGER Import_bd BEFORE DELETE ON Import FOR EACH ROW BEGIN
  DELETE FROM Deleted_Import WHERE ID = OLD.ID;
  INSERT INTO Deleted_Import SELECT * FROM Import WHERE ID = OLD.ID;
  CALL VoucherHistory_Add('Import', OLD.ID, OLD.ImportTypeID, OLD.Number, OLD.Date, OLD.ObjectName, OLD.Description, OLD.Status, 'Delete');
END //
CREATE TRIGGER A1_Export_ai AFTER INSERT ON A1_Export FOR EACH ROW BEGIN
  IF @recovering IS NULL THEN DELETE FROM Deleted_A1_Export WHERE ID = NEW.ID; END IF;
  CALL VoucherHistory_Add('A1_Export', NEW.ID, NEW.ExportTypeID, NEW.Number, NEW.Date, NEW.ObjectName, NEW.Description, NEW.Status,
    IF(@recovering IS NULL, 'Insert', 'Recover'));
END //
CREATE TRIGGER A1_Export_au AFTER UPDATE ON A1_Export FOR EACH ROW
  CALL VoucherHistory_Add('A1_Export', NEW.ID, NEW.ExportTypeID, NEW.Number, NEW.Date, NEW.ObjectName, NEW.Description, NEW.Status, 'Update') //
CREATE TRIGGER A1_Export_bd BEFORE DELETE ON A1_Export FOR EACH ROW BEGIN
  DELETE FROM Deleted_A1_Export WHERE ID = OLD.ID;
  INSERT INTO Deleted_A1_Export SELECT * FROM A1_Export WHERE ID = OLD.ID;
  CALL VoucherHistory_Add('A1_Export', OLD.ID, OLD.ExportTypeID, OLD.Number, OLD.Date, OLD.ObjectName, OLD.Description, OLD.Status, 'Delete');
END //
CREATE TRIGGER InnerImExport_ai AFTER INSERT ON InnerImExport FOR EACH ROW BEGIN
  IF @recovering IS NULL THEN DELETE FROM Deleted_InnerImExport WHERE ID = NEW.ID; END IF;
  CALL VoucherHistory_Add('InnerImExport', NEW.ID, NEW.InnerImExTypeID, NEW.Number, NEW.Date, NEW.ObjectName, NEW.Description, NEW.Status,
    IF(@recovering IS NULL, 'Insert', 'Recover'));
END //
CREATE TRIGGER InnerImExport_au AFTER UPDATE ON InnerImExport FOR EACH ROW
  CALL VoucherHistory_Add('InnerImExport', NEW.ID, NEW.InnerImExTypeID, NEW.Number, NEW.Date, NEW.ObjectName, NEW.Description, NEW.Status, 'Update') //
CREATE TRIGGER InnerImExport_bd BEFORE DELETE ON InnerImExport FOR EACH ROW BEGIN
  DELETE FROM Deleted_InnerImExport WHERE ID = OLD.ID;
  INSERT INTO Deleted_InnerImExport SELECT * FROM InnerImExport WHERE ID = OLD.ID;
  CALL VoucherHistory_Add('InnerImExport', OLD.ID, OLD.InnerImExTypeID, OLD.Number, OLD.Date, OLD.ObjectName, OLD.Description, OLD.Status, 'Delete');
END //
CREATE TRIGGER Table_Sys_SaleReturn_ai AFTER INSERT ON Table_Sys_SaleReturn FOR EACH ROW BEGIN
  IF @recovering IS NULL THEN DELETE FROM Deleted_Table_Sys_SaleReturn WHERE ID = NEW.ID; END IF;
  CALL VoucherHistory_Add('Table_Sys_SaleReturn', NEW.ID, NULL, NEW.Number, NEW.Date, NEW.ObjectName, NEW.Description, NEW.Status,
    IF(@recovering IS NULL, 'Insert', 'Recover'));
END //
CREATE TRIGGER Table_Sys_SaleReturn_au AFTER UPDATE ON Table_Sys_SaleReturn FOR EACH ROW
  CALL VoucherHistory_Add('Table_Sys_SaleReturn', NEW.ID, NULL, NEW.Number, NEW.Date, NEW.ObjectName, NEW.Description, NEW.Status, 'Update') //
CREATE TRIGGER Table_Sys_SaleReturn_bd BEFORE DELETE ON Table_Sys_SaleReturn FOR EACH ROW BEGIN
  DELETE FROM Deleted_Table_Sys_SaleReturn WHERE ID = OLD.ID;
  INSERT INTO Deleted_Table_Sys_SaleReturn SELECT * FROM Table_Sys_SaleReturn WHERE ID = OLD.ID;
  CALL VoucherHistory_Add('Table_Sys_SaleReturn', OLD.ID, NULL, OLD.Number, OLD.Date, OLD.ObjectName, OLD.Description, OLD.Status, 'Delete');
END //
CREATE TRIGGER StockTransfer_ai AFTER INSERT ON StockTransfer FOR EACH ROW BEGIN
  IF @recovering IS NULL THEN DELETE FROM Deleted_StockTransfer WHERE ID = NEW.ID; END IF;
  CALL VoucherHistory_Add('StockTransfer', NEW.ID, NULL, NEW.Number, NEW.Date, NEW.ObjectName, NEW.Description, NEW.Status,
    IF(@recovering IS NULL, 'Insert', 'Recover'));
END //
CREATE TRIGGER StockTransfer_au AFTER UPDATE ON StockTransfer FOR EACH ROW
  CALL VoucherHistory_Add('StockTransfer', NEW.ID, NULL, NEW.Number, NEW.Date, NEW.ObjectName, NEW.Description, NEW.Status, 'Update') //
CREATE TRIGGER StockTransfer_bd BEFORE DELETE ON StockTransfer FOR EACH ROW BEGIN
  DELETE FROM Deleted_StockTransfer WHERE ID = OLD.ID;
  INSERT INTO Deleted_StockTransfer SELECT * FROM StockTransfer WHERE ID = OLD.ID;
  CALL VoucherHistory_Add('StockTransfer', OLD.ID, NULL, OLD.Number, OLD.Date, OLD.ObjectName, OLD.Description, OLD.Status, 'Delete');
END //
CREATE TRIGGER OffBalanceItem_ai AFTER INSERT ON OffBalanceItem FOR EACH ROW BEGIN
  IF @recovering IS NULL THEN DELETE FROM Deleted_OffBalanceItem WHERE ID = NEW.ID; END IF;
  CALL VoucherHistory_Add('OffBalanceItem', NEW.ID, NEW.OffBalanceTypeID, NEW.Number, NEW.Date, NEW.ObjectName, NEW.Description, NEW.Status,
    IF(@recovering IS NULL, 'Insert', 'Recover'));
END //
CREATE TRIGGER OffBalanceItem_au AFTER UPDATE ON OffBalanceItem FOR EACH ROW
  CALL VoucherHistory_Add('OffBalanceItem', NEW.ID, NEW.OffBalanceTypeID, NEW.Number, NEW.Date, NEW.ObjectName, NEW.Description, NEW.Status, 'Update') //
CREATE TRIGGER OffBalanceItem_bd BEFORE DELETE ON OffBalanceItem FOR EACH ROW BEGIN
  DELETE FROM Deleted_OffBalanceItem WHERE ID = OLD.ID;
  INSERT INTO Deleted_OffBalanceItem SELECT * FROM OffBalanceItem WHERE ID = OLD.ID;
  CALL VoucherHistory_Add('OffBalanceItem', OLD.ID, OLD.OffBalanceTypeID, OLD.Number, OLD.Date, OLD.ObjectName, OLD.Description, OLD.Status, 'Delete');
END //
CREATE TRIGGER OtherTransDetail_ai AFTER INSERT ON OtherTransDetail FOR EACH ROW
  IF @recovering IS NULL THEN DELETE FROM Deleted_OtherTransDetail WHERE OtherTransID = NEW.OtherTransID; END IF //
CREATE TRIGGER OtherTransDetail_bd BEFORE DELETE ON OtherTransDetail FOR EACH ROW BEGIN
  DELETE FROM Deleted_OtherTransDetail WHERE ID = OLD.ID;
  INSERT INTO Deleted_OtherTransDetail SELECT * FROM OtherTransDetail WHERE ID = OLD.ID;
END //
CREATE TRIGGER OtherTransVatInvoice_ai AFTER INSERT ON OtherTransVatInvoice FOR EACH ROW
  IF @recovering IS NULL THEN DELETE FROM Deleted_OtherTransVatInvoice WHERE OtherTransID = NEW.OtherTransID; END IF //
CREATE TRIGGER OtherTransVatInvoice_bd BEFORE DELETE ON OtherTransVatInvoice FOR EACH ROW BEGIN
  DELETE FROM Deleted_OtherTransVatInvoice WHERE ID = OLD.ID;
  INSERT INTO Deleted_OtherTransVatInvoice SELECT * FROM OtherTransVatInvoice WHERE ID = OLD.ID;
END //
CREATE TRIGGER ImportDetail_ai AFTER INSERT ON ImportDetail FOR EACH ROW
  IF @recovering IS NULL THEN DELETE FROM Deleted_ImportDetail WHERE ImportID = NEW.ImportID; END IF //
CREATE TRIGGER ImportDetail_bd BEFORE DELETE ON ImportDetail FOR EACH ROW BEGIN
  DELETE FROM Deleted_ImportDetail WHERE ID = OLD.ID;
  INSERT INTO Deleted_ImportDetail SELECT * FROM ImportDetail WHERE ID = OLD.ID;
END //
CREATE TRIGGER ImportCost_ai AFTER INSERT ON ImportCost FOR EACH ROW
  IF @recovering IS NULL THEN DELETE FROM Deleted_ImportCost WHERE ImportID = NEW.ImportID; END IF //
CREATE TRIGGER ImportCost_bd BEFORE DELETE ON ImportCost FOR EACH ROW BEGIN
  DELETE FROM Deleted_ImportCost WHERE ID = OLD.ID;
  INSERT INTO Deleted_ImportCost SELECT * FROM ImportCost WHERE ID = OLD.ID;
END //
CREATE TRIGGER ImportTax_ai AFTER INSERT ON ImportTax FOR EACH ROW
  IF @recovering IS NULL THEN DELETE FROM Deleted_ImportTax WHERE ImportID = NEW.ImportID; END IF //
CREATE TRIGGER ImportTax_bd BEFORE DELETE ON ImportTax FOR EACH ROW BEGIN
  DELETE FROM Deleted_ImportTax WHERE ID = OLD.ID;
  INSERT INTO Deleted_ImportTax SELECT * FROM ImportTax WHERE ID = OLD.ID;
END //
CREATE TRIGGER ExportDetail_ai AFTER INSERT ON ExportDetail FOR EACH ROW
  IF @recovering IS NULL THEN DELETE FROM Deleted_ExportDetail WHERE ExportID = NEW.ExportID; END IF //
CREATE TRIGGER ExportDetail_bd BEFORE DELETE ON ExportDetail FOR EACH ROW BEGIN
  DELETE FROM Deleted_ExportDetail WHERE ID = OLD.ID;
  INSERT INTO Deleted_ExportDetail SELECT * FROM ExportDetail WHERE ID = OLD.ID;
END //
CREATE TRIGGER InnerImExportDetail_ai AFTER INSERT ON InnerImExportDetail FOR EACH ROW
  IF @recovering IS NULL THEN DELETE FROM Deleted_InnerImExportDetail WHERE InnerImExportID = NEW.InnerImExportID; END IF //
CREATE TRIGGER InnerImExportDetail_bd BEFORE DELETE ON InnerImExportDetail FOR EACH ROW BEGIN
  DELETE FROM Deleted_InnerImExportDetail WHERE ID = OLD.ID;
  INSERT INTO Deleted_InnerImExportDetail SELECT * FROM InnerImExportDetail WHERE ID = OLD.ID;
END //
CREATE TRIGGER SaleReturnDetail_ai AFTER INSERT ON SaleReturnDetail FOR EACH ROW
  IF @recovering IS NULL THEN DELETE FROM Deleted_SaleReturnDetail WHERE SaleReturnID = NEW.SaleReturnID; END IF //
CREATE TRIGGER SaleReturnDetail_bd BEFORE DELETE ON SaleReturnDetail FOR EACH ROW BEGIN
  DELETE FROM Deleted_SaleReturnDetail WHERE ID = OLD.ID;
  INSERT INTO Deleted_SaleReturnDetail SELECT * FROM SaleReturnDetail WHERE ID = OLD.ID;
END //
CREATE TRIGGER StockTransferDetail_ai AFTER INSERT ON StockTransferDetail FOR EACH ROW
  IF @recovering IS NULL THEN DELETE FROM Deleted_StockTransferDetail WHERE StockTransferID = NEW.StockTransferID; END IF //
CREATE TRIGGER StockTransferDetail_bd BEFORE DELETE ON StockTransferDetail FOR EACH ROW BEGIN
  DELETE FROM Deleted_StockTransferDetail WHERE ID = OLD.ID;
  INSERT INTO Deleted_StockTransferDetail SELECT * FROM StockTransferDetail WHERE ID = OLD.ID;
END //
CREATE TRIGGER OffBalanceItemDetail_ai AFTER INSERT ON OffBalanceItemDetail FOR EACH ROW
  IF @recovering IS NULL THEN DELETE FROM Deleted_OffBalanceItemDetail WHERE OffBalanceItemID = NEW.OffBalanceItemID; END IF //
CREATE TRIGGER OffBalanceItemDetail_bd BEFORE DELETE ON OffBalanceItemDetail FOR EACH ROW BEGIN
  DELETE FROM Deleted_OffBalanceItemDetail WHERE ID = OLD.ID;
  INSERT INTO Deleted_OffBalanceItemDetail SELECT * FROM OffBalanceItemDetail WHERE ID = OLD.ID;
END //

-- The log of a month (by voucher date), in the order the changes were made; the cash and bank
-- kinds by the transaction type given.
CREATE PROCEDURE GET_SQ_ACT_SEARCH(p_Month_ INT, p_Year_ INT)
  SELECT * FROM VoucherHistory WHERE MONTH(VoucherDate) = p_Month_ AND YEAR(VoucherDate) = p_Year_ ORDER BY ID //
CREATE PROCEDURE GET_SQ_REC_SEARCH(p_Month_ INT, p_Year_ INT, p_TypeID_ INT)
  SELECT * FROM VoucherHistory WHERE TableName = 'OtherTrans' AND TypeID = p_TypeID_
  AND MONTH(VoucherDate) = p_Month_ AND YEAR(VoucherDate) = p_Year_ ORDER BY ID //
CREATE PROCEDURE GET_SQ_EXP_SEARCH(p_Month_ INT, p_Year_ INT, p_TypeID_ INT)
  CALL GET_SQ_REC_SEARCH(p_Month_, p_Year_, p_TypeID_) //
CREATE PROCEDURE GET_SQ_DEB_SEARCH(p_Month_ INT, p_Year_ INT, p_TypeID_ INT)
  CALL GET_SQ_REC_SEARCH(p_Month_, p_Year_, p_TypeID_) //
CREATE PROCEDURE GET_SQ_CRE_SEARCH(p_Month_ INT, p_Year_ INT, p_TypeID_ INT)
  CALL GET_SQ_REC_SEARCH(p_Month_, p_Year_, p_TypeID_) //
CREATE PROCEDURE GET_SQ_BNK_SEARCH(p_Month_ INT, p_Year_ INT, p_TypeID_ INT)
  CALL GET_SQ_REC_SEARCH(p_Month_, p_Year_, p_TypeID_) //
CREATE PROCEDURE GET_SQ_OTH_SEARCH(p_Month_ INT, p_Year_ INT)
  SELECT * FROM VoucherHistory WHERE TableName = 'OtherTrans'
  AND NOT COALESCE(TypeID IN (SELECT TransTypeID FROM OtherTransKind), FALSE)
  AND MONTH(VoucherDate) = p_Month_ AND YEAR(VoucherDate) = p_Year_ ORDER BY ID //
CREATE PROCEDURE GET_SQ_INV_IMP_SEARCH(p_Month_ INT, p_Year_ INT)
  SELECT * FROM VoucherHistory WHERE TableName = 'Import'
  AND MONTH(VoucherDate) = p_Month_ AND YEAR(VoucherDate) = p_Year_ ORDER BY ID //
CREATE PROCEDURE GET_SQ_INV_EXP_SEARCH(p_Month_ INT, p_Year_ INT)
  SELECT * FROM VoucherHistory WHERE TableName = 'A1_Export'
  AND MONTH(VoucherDate) = p_Month_ AND YEAR(VoucherDate) = p_Year_ ORDER BY ID //
CREATE PROCEDURE GET_SQ_INV_IOEXP_SEARCH(p_Month_ INT, p_Year_ INT)
  SELECT * FROM VoucherHistory WHERE TableName = 'InnerImExport'
  AND MONTH(VoucherDate) = p_Month_ AND YEAR(VoucherDate) = p_Year_ ORDER BY ID //
CREATE PROCEDURE GET_SQ_SR_SEARCH(p_Month_ INT, p_Year_ INT)
  SELECT * FROM VoucherHistory WHERE TableName = 'Table_Sys_SaleReturn'
  AND MONTH(VoucherDate) = p_Month_ AND YEAR(VoucherDate) = p_Year_ ORDER BY ID //
CREATE PROCEDURE GET_SQ_INV_TST_SEARCH(p_Month_ INT, p_Year_ INT)
  SELECT * FROM VoucherHistory WHERE TableName = 'StockTransfer'
  AND MONTH(VoucherDate) = p_Month_ AND YEAR(VoucherDate) = p_Year_ ORDER BY ID //
CREATE PROCEDURE GET_SQ_INV_IADJ_OB_SEARCH(p_Month_ INT, p_Year_ INT)
  SELECT * FROM VoucherHistory WHERE TableName = 'OffBalanceItem'
  AND MONTH(VoucherDate) = p_Month_ AND YEAR(VoucherDate) = p_Year_ ORDER BY ID //
-- Every change of one voucher, in order.
CREATE PROCEDURE GET_SQ_MODIFY_ACT(p_RootID_ VARCHAR(50), p_TableName_ VARCHAR(64))
  SELECT * FROM VoucherHistory WHERE RootID = p_RootID_ AND TableName = p_TableName_ ORDER BY ID //

-- The deleted vouchers of a month, with the table that RecoverVoucherByID_tableName takes.
CREATE PROCEDURE spRecoverVoucherDeletedGetAll(p_Month INT, p_Year INT)
  SELECT * FROM (
    SELECT 'OtherTrans' AS TableName, ID, TransTypeID AS TypeID, Number, Date, ObjectName, Description FROM Deleted_OtherTrans
    UNION ALL SELECT 'Import', ID, ImportTypeID, Number, Date, ObjectName, Description FROM Deleted_Import
    UNION ALL SELECT 'A1_Export', ID, ExportTypeID, Number, Date, ObjectName, Description FROM Deleted_A1_Export
    UNION ALL SELECT 'InnerImExport', ID, InnerImExTypeID, Number, Date, ObjectName, Description FROM Deleted_InnerImExport
    UNION ALL SELECT 'Table_Sys_SaleReturn', ID, NULL, Number, Date, ObjectName, Description FROM Deleted_Table_Sys_SaleReturn
    UNION ALL SELECT 'StockTransfer', ID, NULL, Number, Date, ObjectName, Description FROM Deleted_StockTransfer
    UNION ALL SELECT 'OffBalanceItem', ID, OffBalanceTypeID, Number, Date, ObjectName, Description FROM Deleted_OffBalanceItem
  ) d WHERE MONTH(Date) = p_Month AND YEAR(Date) = p_Year ORDER BY Date, Number //
CREATE PROCEDURE spRecoverVoucherDeletedReceiptGetAll(p_Month INT, p_Year INT, p_TypeID INT)
  SELECT d.*, 'OtherTrans' AS TableName FROM Deleted_OtherTrans d
  WHERE TransTypeID = p_TypeID AND MONTH(Date) = p_Month AND YEAR(Date) = p_Year ORDER BY Date, Number //
CREATE PROCEDURE spRecoverVoucherDeletedExpenseGetAll(p_Month INT, p_Year INT, p_TypeID INT)
  CALL spRecoverVoucherDeletedReceiptGetAll(p_Month, p_Year, p_TypeID) //
CREATE PROCEDURE spRecoverVoucherDeletedDebitNoteGetAll(p_Month INT, p_Year INT, p_TypeID INT)
  CALL spRecoverVoucherDeletedReceiptGetAll(p_Month, p_Year, p_TypeID) //
CREATE PROCEDURE spRecoverVoucherDeletedCreditNoteGetAll(p_Month INT, p_Year INT, p_TypeID INT)
  CALL spRecoverVoucherDeletedReceiptGetAll(p_Month, p_Year, p_TypeID) //
CREATE PROCEDURE spRecoverVoucherDeletedBankGetAll(p_Month INT, p_Year INT, p_TypeID INT)
  CALL spRecoverVoucherDeletedReceiptGetAll(p_Month, p_Year, p_TypeID) //
CREATE PROCEDURE spRecoverVoucherDeletedOthersGetAll(p_Month INT, p_Year INT)
  SELECT d.*, 'OtherTrans' AS TableName FROM Deleted_OtherTrans d
  WHERE NOT COALESCE(TransTypeID IN (SELECT TransTypeID FROM OtherTransKind), FALSE)
  AND MONTH(Date) = p_Month AND YEAR(Date) = p_Year ORDER BY Date, Number //
CREATE PROCEDURE spRecoverVoucherDeletedImportGetAll(p_Month INT, p_Year INT)
  SELECT d.*, 'Import' AS TableName FROM Deleted_Import d
  WHERE MONTH(Date) = p_Month AND YEAR(Date) = p_Year ORDER BY Date, Number //
CREATE PROCEDURE spRecoverVoucherDeletedExportGetAll(p_Month INT, p_Year INT)
  SELECT d.*, 'A1_Export' AS TableName FROM Deleted_A1_Export d
  WHERE MONTH(Date) = p_Month AND YEAR(Date) = p_Year ORDER BY Date, Number //
CREATE PROCEDURE spRecoverVoucherDeletedInnerImExportGetAll(p_Month INT, p_Year INT)
  SELECT d.*, 'InnerImExport' AS TableName FROM Deleted_InnerImExport d
  WHERE MONTH(Date) = p_Month AND YEAR(Date) = p_Year ORDER BY Date, Number //
CREATE PROCEDURE spRecoverVoucherDeletedSaleReturnGetAll(p_Month INT, p_Year INT)
  SELECT d.*, 'Table_Sys_SaleReturn' AS TableName FROM Deleted_Table_Sys_SaleReturn d
  WHERE MONTH(Date) = p_Month AND YEAR(Date) = p_Year ORDER BY Date, Number //
CREATE PROCEDURE spRecoverVoucherDeletedStockTransferGetAll(p_Month INT, p_Year INT)
  SELECT d.*, 'StockTransfer' AS TableName FROM Deleted_StockTransfer d
  WHERE MONTH(Date) = p_Month AND YEAR(Date) = p_Year ORDER BY Date, Number //
CREATE PROCEDURE spRecoverVoucherDeletedOffBalanceItemGetAll(p_Month INT, p_Year INT)
  SELECT d.*, 'OffBalanceItem' AS TableName FROM Deleted_OffBalanceItem d
  WHERE MONTH(Date) = p_Month AND YEAR(Date) = p_Year ORDER BY Date, Number //
-- Puts a deleted voucher of the table back with the lines it was deleted with; the kept copies
-- go. An ID that is not among the deleted vouchers of the table changes nothing.
CREATE PROCEDURE spRecoverVoucherDeletedGetAllItemByID(p_ID VARCHAR(50), p_TableName VARCHAR(64))
BEGIN
  SET @recovering = 1;
  IF p_TableName = 'OtherTrans' AND EXISTS (SELECT 1 FROM Deleted_OtherTrans WHERE ID = p_ID) THEN
    INSERT INTO OtherTrans SELECT * FROM Deleted_OtherTrans WHERE ID = p_ID;
    DELETE FROM Deleted_OtherTrans WHERE ID = p_ID;
    INSERT INTO OtherTransDetail SELECT * FROM Deleted_OtherTransDetail WHERE OtherTransID = p_ID;
    DELETE FROM Deleted_OtherTransDetail WHERE OtherTransID = p_ID;
    INSERT INTO OtherTransVatInvoice SELECT * FROM Deleted_OtherTransVatInvoice WHERE OtherTransID = p_ID;
    DELETE FROM Deleted_OtherTransVatInvoice WHERE OtherTransID = p_ID;
  ELSEIF p_TableName = 'Import' AND EXISTS (SELECT 1 FROM Deleted_Import WHERE ID = p_ID) THEN
    INSERT INTO Import SELECT * FROM Deleted_Import WHERE ID = p_ID;
    DELETE FROM Deleted_Import WHERE ID = p_ID;
    INSERT INTO ImportDetail SELECT * FROM Deleted_ImportDetail WHERE ImportID = p_ID;
    DELETE FROM Deleted_ImportDetail WHERE ImportID = p_ID;
    INSERT INTO ImportCost SELECT * FROM Deleted_ImportCost WHERE ImportID = p_ID;
    DELETE FROM Deleted_ImportCost WHERE ImportID = p_ID;
    INSERT INTO ImportTax SELECT * FROM Deleted_ImportTax WHERE ImportID = p_ID;
    DELETE FROM Deleted_ImportTax WHERE ImportID = p_ID;
  ELSEIF p_TableName = 'A1_Export' AND EXISTS (SELECT 1 FROM Deleted_A1_Export WHERE ID = p_ID) THEN
    INSERT INTO A1_Export SELECT * FROM Deleted_A1_Export WHERE ID = p_ID;
    DELETE FROM Deleted_A1_Export WHERE ID = p_ID;
    INSERT INTO ExportDetail SELECT * FROM Deleted_ExportDetail WHERE ExportID = p_ID;
    DELETE FROM Deleted_ExportDetail WHERE ExportID = p_ID;
  ELSEIF p_TableName = 'InnerImExport' AND EXISTS (SELECT 1 FROM Deleted_InnerImExport WHERE ID = p_ID) THEN
    INSERT INTO InnerImExport SELECT * FROM Deleted_InnerImExport WHERE ID = p_ID;
    DELETE FROM Deleted_InnerImExport WHERE ID = p_ID;
    INSERT INTO InnerImExportDetail SELECT * FROM Deleted_InnerImExportDetail WHERE InnerImExportID = p_ID;
    DELETE FROM Deleted_InnerImExportDetail WHERE InnerImExportID = p_ID;
  ELSEIF p_TableName = 'Table_Sys_SaleReturn' AND EXISTS (SELECT 1 FROM Deleted_Table_Sys_SaleReturn WHERE ID = p_ID) THEN
    INSERT INTO Table_Sys_SaleReturn SELECT * FROM Deleted_Table_Sys_SaleReturn WHERE ID = p_ID;
    DELETE FROM Deleted_Table_Sys_SaleReturn WHERE ID = p_ID;
    INSERT INTO SaleReturnDetail SELECT * FROM Deleted_SaleReturnDetail WHERE SaleReturnID = p_ID;
    DELETE FROM Deleted_SaleReturnDetail WHERE SaleReturnID = p_ID;
  ELSEIF p_TableName = 'StockTransfer' AND EXISTS (SELECT 1 FROM Deleted_StockTransfer WHERE ID = p_ID) THEN
    INSERT INTO StockTransfer SELECT * FROM Deleted_StockTransfer WHERE ID = p_ID;
    DELETE FROM Deleted_StockTransfer WHERE ID = p_ID;
    INSERT INTO StockTransferDetail SELECT * FROM Deleted_StockTransferDetail WHERE StockTransferID = p_ID;
    DELETE FROM Deleted_StockTransferDetail WHERE StockTransferID = p_ID;
  ELSEIF p_TableName = 'OffBalanceItem' AND EXISTS (SELECT 1 FROM Deleted_OffBalanceItem WHERE ID = p_ID) THEN
    INSERT INTO OffBalanceItem SELECT * FROM Deleted_OffBalanceItem WHERE ID = p_ID;
    DELETE FROM Deleted_OffBalanceItem WHERE ID = p_ID;
    INSERT INTO OffBalanceItemDetail SELECT * FROM Deleted_OffBalanceItemDetail WHERE OffBalanceItemID = p_ID;
    DELETE FROM Deleted_OffBalanceItemDetail WHERE OffBalanceItemID = p_ID;
  END IF;
  SET @recovering = NULL;
END //

-- Renumbering: in each month the vouchers of a kind (and of a type, where the kind has types)
-- take running numbers in date order; a number keeps what follows its first four characters.
CREATE PROCEDURE VoucherNumber_OtherTrans(p_Month INT, p_Year INT, p_TransTypeID INT)
  UPDATE OtherTrans t JOIN (SELECT ID, ROW_NUMBER() OVER (ORDER BY Date, Number, ID) AS n FROM OtherTrans
    WHERE TransTypeID = p_TransTypeID AND MONTH(Date) = p_Month AND YEAR(Date) = p_Year) r ON r.ID = t.ID
  SET t.Number = CONCAT(LPAD(r.n, 4, '0'), COALESCE(SUBSTRING(t.Number, 5), '')) //
CREATE PROCEDURE VoucherNumber_Receipt(p_Month INT, p_Year INT)
  CALL VoucherNumber_OtherTrans(p_Month, p_Year, (SELECT TransTypeID FROM OtherTransKind WHERE Kind = 'Receipt')) //
CREATE PROCEDURE VoucherNumber_Expense(p_Month INT, p_Year INT)
  CALL VoucherNumber_OtherTrans(p_Month, p_Year, (SELECT TransTypeID FROM OtherTransKind WHERE Kind = 'Expense')) //
CREATE PROCEDURE VoucherNumber_Bank(p_Month INT, p_Year INT)
  CALL VoucherNumber_OtherTrans(p_Month, p_Year, (SELECT TransTypeID FROM OtherTransKind WHERE Kind = 'Bank')) //
CREATE PROCEDURE VoucherNumber_DebitNote(p_Month INT, p_Year INT)
  CALL VoucherNumber_OtherTrans(p_Month, p_Year, (SELECT TransTypeID FROM OtherTransKind WHERE Kind = 'DebitNote')) //
CREATE PROCEDURE VoucherNumber_CreditNote(p_Month INT, p_Year INT)
  CALL VoucherNumber_OtherTrans(p_Month, p_Year, (SELECT TransTypeID FROM OtherTransKind WHERE Kind = 'CreditNote')) //
CREATE PROCEDURE VoucherNumber_Others(p_Month INT, p_Year INT)
  UPDATE OtherTrans t JOIN (SELECT ID, ROW_NUMBER() OVER (PARTITION BY TransTypeID ORDER BY Date, Number, ID) AS n FROM OtherTrans
    WHERE NOT COALESCE(TransTypeID IN (SELECT TransTypeID FROM OtherTransKind), FALSE)
    AND MONTH(Date) = p_Month AND YEAR(Date) = p_Year) r ON r.ID = t.ID
  SET t.Number = CONCAT(LPAD(r.n, 4, '0'), COALESCE(SUBSTRING(t.Number, 5), '')) //
CREATE PROCEDURE VoucherNumber_Import(p_Month INT, p_Year INT)
  UPDATE Import t JOIN (SELECT ID, ROW_NUMBER() OVER (PARTITION BY ImportTypeID ORDER BY Date, Number, ID) AS n FROM Import
    WHERE MONTH(Date) = p_Month AND YEAR(Date) = p_Year) r ON r.ID = t.ID
  SET t.Number = CONCAT(LPAD(r.n, 4, '0'), COALESCE(SUBSTRING(t.Number, 5), '')) //
CREATE PROCEDURE VoucherNumber_Export(p_Month INT, p_Year INT)
  UPDATE A1_Export t JOIN (SELECT ID, ROW_NUMBER() OVER (PARTITION BY ExportTypeID ORDER BY Date, Number, ID) AS n FROM A1_Export
    WHERE MONTH(Date) = p_Month AND YEAR(Date) = p_Year) r ON r.ID = t.ID
  SET t.Number = CONCAT(LPAD(r.n, 4, '0'), COALESCE(SUBSTRING(t.Number, 5), '')) //
CREATE PROCEDURE VoucherNumber_InnerImExport(p_Month INT, p_Year INT)
  UPDATE InnerImExport t JOIN (SELECT ID, ROW_NUMBER() OVER (PARTITION BY InnerImExTypeID ORDER BY Date, Number, ID) AS n
    FROM InnerImExport WHERE MONTH(Date) = p_Month AND YEAR(Date) = p_Year) r ON r.ID = t.ID
  SET t.Number = CONCAT(LPAD(r.n, 4, '0'), COALESCE(SUBSTRING(t.Number, 5), '')) //
CREATE PROCEDURE VoucherNumber_SaleReturn(p_Month INT, p_Year INT)
  UPDATE Table_Sys_SaleReturn t JOIN (SELECT ID, ROW_NUMBER() OVER (ORDER BY Date, Number, ID) AS n FROM Table_Sys_SaleReturn
    WHERE MONTH(Date) = p_Month AND YEAR(Date) = p_Year) r ON r.ID = t.ID
  SET t.Number = CONCAT(LPAD(r.n, 4, '0'), COALESCE(SUBSTRING(t.Number, 5), '')) //
CREATE PROCEDURE VoucherNumber_StockTransfer(p_Month INT, p_Year INT)
  UPDATE StockTransfer t JOIN (SELECT ID, ROW_NUMBER() OVER (ORDER BY Date, Number, ID) AS n FROM StockTransfer
    WHERE MONTH(Date) = p_Month AND YEAR(Date) = p_Year) r ON r.ID = t.ID
  SET t.Number = CONCAT(LPAD(r.n, 4, '0'), COALESCE(SUBSTRING(t.Number, 5), '')) //
CREATE PROCEDURE VoucherNumber_OffBalanceItem(p_Month INT, p_Year INT)
  UPDATE OffBalanceItem t JOIN (SELECT ID, ROW_NUMBER() OVER (PARTITION BY OffBalanceTypeID ORDER BY Date, Number, ID) AS n
    FROM OffBalanceItem WHERE MONTH(Date) = p_Month AND YEAR(Date) = p_Year) r ON r.ID = t.ID
  SET t.Number = CONCAT(LPAD(r.n, 4, '0'), COALESCE(SUBSTRING(t.Number, 5), '')) //
DELIMITER ;
