-- Goods held off the balance sheet (OffBalanceItem, its lines and types), and the links of cash,
-- bank and general vouchers (OtherTrans) to the purchase lines (ImportDetail) and the inner
-- import/export lines (InnerImExportDetail) they pay.
DROP VIEW IF EXISTS OffBalanceItemView;
DROP TABLE IF EXISTS OffBalanceItemType;
DROP TABLE IF EXISTS OffBalanceItem;
DROP TABLE IF EXISTS OffBalanceItemDetail;
DROP TABLE IF EXISTS OtherTrans_impdt;
DROP TABLE IF EXISTS OtherTrans_imexpdt;

DROP PROCEDURE IF EXISTS OffBalanceItemType_GetList;
DROP PROCEDURE IF EXISTS OffBalanceItemType_GetItemByKey;
DROP PROCEDURE IF EXISTS OffBalanceItemType_Insert;
DROP PROCEDURE IF EXISTS OffBalanceItemType_Update;
DROP PROCEDURE IF EXISTS OffBalanceItemType_Save;
DROP PROCEDURE IF EXISTS OffBalanceItemType_Delete;
DROP PROCEDURE IF EXISTS spOffBalanceItem_SelectAction;
DROP PROCEDURE IF EXISTS spOffBalanceItem_ListInTimePeriod;
DROP PROCEDURE IF EXISTS spOffBalanceItem_ListActive;
DROP PROCEDURE IF EXISTS spOffBalanceItem_ListByOffBalanceTypeID_Month_Year;
DROP PROCEDURE IF EXISTS spOffBalanceItem_ListByYear_OffBalanceTypeID;
DROP PROCEDURE IF EXISTS spOffBalanceItem_GetItemByKey;
DROP PROCEDURE IF EXISTS spOffBalanceItem_IsExistNumber;
DROP PROCEDURE IF EXISTS spOffBalanceItem_GetNewNumberOffBalanceItem;
DROP PROCEDURE IF EXISTS spOffBalanceItem_AddNew;
DROP PROCEDURE IF EXISTS spOffBalanceItem_Update;
DROP PROCEDURE IF EXISTS spOffBalanceItem_Save;
DROP PROCEDURE IF EXISTS spOffBalanceItem_Delete;
DROP PROCEDURE IF EXISTS spOffBalanceItem_UpdateStatus;
DROP PROCEDURE IF EXISTS spOffBalanceItem_SearchByNumber;
DROP PROCEDURE IF EXISTS spOffBalanceItem_SearchByDate;
DROP PROCEDURE IF EXISTS spOffBalanceItem_SearchByObjectName;
DROP PROCEDURE IF EXISTS spOffBalanceItem_SearchByTotalAmount;
DROP PROCEDURE IF EXISTS spOffBalanceItem_SearchByDetailAmount;
DROP PROCEDURE IF EXISTS spOffBalanceItem_SearchByDescription;
DROP PROCEDURE IF EXISTS spOffBalanceItem_SearchByDetailDescription;
DROP PROCEDURE IF EXISTS spOffBalanceItem_SearchAll;
DROP PROCEDURE IF EXISTS spOffBalanceItemDetail_SelectAction;
DROP PROCEDURE IF EXISTS spOffBalanceItemDetail_ListInTimePeriod;
DROP PROCEDURE IF EXISTS spOffBalanceItemDetail_ListByOffBalanceItemID;
DROP PROCEDURE IF EXISTS spOffBalanceItemDetail_GetItemByKey;
DROP PROCEDURE IF EXISTS spOffBalanceItemDetail_AddNew;
DROP PROCEDURE IF EXISTS spOffBalanceItemDetail_Update;
DROP PROCEDURE IF EXISTS spOffBalanceItemDetail_Save;
DROP PROCEDURE IF EXISTS spOffBalanceItemDetail_Delete;
DROP PROCEDURE IF EXISTS spOffBalanceItemDetail_DeleteByOffBalanceItemID;
DROP PROCEDURE IF EXISTS spOffBalanceItemDetail_GetSumDebitAmount;
DROP PROCEDURE IF EXISTS spOffBalanceItemDetail_GetSumCreditAmount;
DROP PROCEDURE IF EXISTS maGetQuantityByOffBalanceItemID;
DROP PROCEDURE IF EXISTS OtherTrans_impdt_GetList;
DROP PROCEDURE IF EXISTS OtherTrans_impdt_GetListWithDate;
DROP PROCEDURE IF EXISTS OtherTrans_impdt_GetItemByKey;
DROP PROCEDURE IF EXISTS OtherTrans_impdt_Insert;
DROP PROCEDURE IF EXISTS OtherTrans_impdt_Update;
DROP PROCEDURE IF EXISTS OtherTrans_impdt_Save;
DROP PROCEDURE IF EXISTS OtherTrans_impdt_Delete;
DROP PROCEDURE IF EXISTS OtherTrans_impdt_SEL_BY_OTHERTRANSID;
DROP PROCEDURE IF EXISTS OtherTrans_impdt_DeleteByOtherTransID;
DROP PROCEDURE IF EXISTS OtherTrans_impdt_DeleteByImportID;
DROP PROCEDURE IF EXISTS OffbBal_SEL_GetProgressiveAmountByImportDetailID;
DROP PROCEDURE IF EXISTS OtherTrans_imexpdt_GetList;
DROP PROCEDURE IF EXISTS OtherTrans_imexpdt_GetListWithDate;
DROP PROCEDURE IF EXISTS OtherTrans_imexpdt_GetItemByKey;
DROP PROCEDURE IF EXISTS OtherTrans_imexpdt_Insert;
DROP PROCEDURE IF EXISTS OtherTrans_imexpdt_Update;
DROP PROCEDURE IF EXISTS OtherTrans_imexpdt_Save;
DROP PROCEDURE IF EXISTS OtherTrans_imexpdt_Delete;
DROP PROCEDURE IF EXISTS OtherTrans_imexpdt_GetListInnerImExportByOtherTransID;
DROP PROCEDURE IF EXISTS OtherTrans_imexpdt_DeleteByOtherTransID;
DROP PROCEDURE IF EXISTS OtherTrans_imexpdt_DeleteByInnerImExportID;
DROP PROCEDURE IF EXISTS OffbBal_SEL_GetProgressiveAmountByImexpDetailID;
DROP PROCEDURE IF EXISTS OffbalanceImExp_DetailItem_SEL_BY_OTHERTRANSID;

CREATE TABLE OffBalanceItemType (
  ID INT NOT NULL PRIMARY KEY,
  Name VARCHAR(255) NULL
);
-- Goods received into or released from a store off the balance sheet; Status 1 is active.
CREATE TABLE OffBalanceItem (
  ID VARCHAR(50) NOT NULL PRIMARY KEY,
  OffBalanceTypeID INT NULL,
  Number VARCHAR(50) NULL,
  Date DATETIME NULL,
  StoreID VARCHAR(50) NULL,
  ObjectID VARCHAR(50) NULL,
  ObjectName VARCHAR(255) NULL,
  Description VARCHAR(500) NULL,
  Status INT NOT NULL DEFAULT 1
);
-- A line posts Amount from CreditAccount to DebitAccount (off-balance accounts).
CREATE TABLE OffBalanceItemDetail (
  ID VARCHAR(50) NOT NULL PRIMARY KEY,
  OffBalanceItemID VARCHAR(50) NOT NULL,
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
-- The amount a voucher pays on a purchase line, and on an inner import/export line.
CREATE TABLE OtherTrans_impdt (
  ImportDetailID VARCHAR(50) NOT NULL,
  OtherTransID VARCHAR(50) NOT NULL,
  Amount DOUBLE NOT NULL DEFAULT 0,
  PRIMARY KEY (ImportDetailID, OtherTransID)
);
CREATE TABLE OtherTrans_imexpdt (
  ImexpDetailID VARCHAR(50) NOT NULL,
  OtherTransID VARCHAR(50) NOT NULL,
  Amount DOUBLE NOT NULL DEFAULT 0,
  PRIMARY KEY (ImexpDetailID, OtherTransID)
);

-- The items with the total of their lines, as their lists and searches show them.
CREATE VIEW OffBalanceItemView AS
  SELECT h.*, (SELECT COALESCE(SUM(d.Amount), 0) FROM OffBalanceItemDetail d WHERE d.OffBalanceItemID = h.ID) AS TotalAmount
  FROM OffBalanceItem h;

DELIMITER //
CREATE PROCEDURE OffBalanceItemType_GetList()
  SELECT * FROM OffBalanceItemType ORDER BY ID //
CREATE PROCEDURE OffBalanceItemType_GetItemByKey(p_ID INT)
  SELECT * FROM OffBalanceItemType WHERE ID = p_ID //
CREATE PROCEDURE OffBalanceItemType_Insert(p_ID INT, p_Name VARCHAR(255))
  INSERT INTO OffBalanceItemType (ID, Name) VALUES (p_ID, p_Name) //
CREATE PROCEDURE OffBalanceItemType_Update(p_ID INT, p_Name VARCHAR(255))
  UPDATE OffBalanceItemType SET Name = p_Name WHERE ID = p_ID //
CREATE PROCEDURE OffBalanceItemType_Save(p_ID INT, p_Name VARCHAR(255))
  INSERT INTO OffBalanceItemType (ID, Name) VALUES (p_ID, p_Name) ON DUPLICATE KEY UPDATE Name = p_Name //
CREATE PROCEDURE OffBalanceItemType_Delete(p_ID INT)
  DELETE FROM OffBalanceItemType WHERE ID = p_ID //

-- Items.
CREATE PROCEDURE spOffBalanceItem_SelectAction()
  SELECT * FROM OffBalanceItemView ORDER BY Date, Number //
CREATE PROCEDURE spOffBalanceItem_ListInTimePeriod(p_fromDate DATETIME, p_toDate DATETIME)
  SELECT * FROM OffBalanceItemView WHERE Date >= DATE(p_fromDate) AND Date < DATE(p_toDate) + INTERVAL 1 DAY ORDER BY Date, Number //
CREATE PROCEDURE spOffBalanceItem_ListActive()
  SELECT * FROM OffBalanceItemView WHERE Status = 1 ORDER BY Date, Number //
CREATE PROCEDURE spOffBalanceItem_ListByOffBalanceTypeID_Month_Year(p_OffBalanceTypeID INT, p_month INT, p_year INT)
  SELECT * FROM OffBalanceItemView WHERE OffBalanceTypeID = p_OffBalanceTypeID AND MONTH(Date) = p_month AND YEAR(Date) = p_year
  ORDER BY Date, Number //
CREATE PROCEDURE spOffBalanceItem_ListByYear_OffBalanceTypeID(p_year INT, p_OffBalanceTypeID INT)
  SELECT * FROM OffBalanceItemView WHERE OffBalanceTypeID = p_OffBalanceTypeID AND YEAR(Date) = p_year ORDER BY Date, Number //
CREATE PROCEDURE spOffBalanceItem_GetItemByKey(p_ID VARCHAR(50))
  SELECT * FROM OffBalanceItemView WHERE ID = p_ID //
CREATE PROCEDURE spOffBalanceItem_IsExistNumber(p_OffBalanceTypeID INT, p_Number VARCHAR(50))
  SELECT ID FROM OffBalanceItem WHERE OffBalanceTypeID = p_OffBalanceTypeID AND Number = p_Number //
-- The latest number of a type and month; the Bus counts on from its first four characters.
CREATE PROCEDURE spOffBalanceItem_GetNewNumberOffBalanceItem(p_OffBalanceTypeID INT, p_month INT, p_year INT)
  SELECT MAX(Number) AS MaxNumber FROM OffBalanceItem
  WHERE OffBalanceTypeID = p_OffBalanceTypeID AND MONTH(Date) = p_month AND YEAR(Date) = p_year //
CREATE PROCEDURE spOffBalanceItem_AddNew(p_ID VARCHAR(50), p_OffBalanceTypeID INT, p_Number VARCHAR(50), p_Date DATETIME,
    p_StoreID VARCHAR(50), p_ObjectID VARCHAR(50), p_ObjectName VARCHAR(255), p_Description VARCHAR(500), p_Status INT)
  INSERT INTO OffBalanceItem (ID, OffBalanceTypeID, Number, Date, StoreID, ObjectID, ObjectName, Description, Status)
  VALUES (p_ID, p_OffBalanceTypeID, p_Number, p_Date, p_StoreID, p_ObjectID, p_ObjectName, p_Description, COALESCE(p_Status, 1)) //
CREATE PROCEDURE spOffBalanceItem_Update(p_ID VARCHAR(50), p_OffBalanceTypeID INT, p_Number VARCHAR(50), p_Date DATETIME,
    p_StoreID VARCHAR(50), p_ObjectID VARCHAR(50), p_ObjectName VARCHAR(255), p_Description VARCHAR(500), p_Status INT)
  UPDATE OffBalanceItem SET OffBalanceTypeID = p_OffBalanceTypeID, Number = p_Number, Date = p_Date, StoreID = p_StoreID,
    ObjectID = p_ObjectID, ObjectName = p_ObjectName, Description = p_Description, Status = COALESCE(p_Status, Status)
  WHERE ID = p_ID //
CREATE PROCEDURE spOffBalanceItem_Save(p_ID VARCHAR(50), p_OffBalanceTypeID INT, p_Number VARCHAR(50), p_Date DATETIME,
    p_StoreID VARCHAR(50), p_ObjectID VARCHAR(50), p_ObjectName VARCHAR(255), p_Description VARCHAR(500), p_Status INT)
  INSERT INTO OffBalanceItem (ID, OffBalanceTypeID, Number, Date, StoreID, ObjectID, ObjectName, Description, Status)
  VALUES (p_ID, p_OffBalanceTypeID, p_Number, p_Date, p_StoreID, p_ObjectID, p_ObjectName, p_Description, COALESCE(p_Status, 1))
  ON DUPLICATE KEY UPDATE OffBalanceTypeID = p_OffBalanceTypeID, Number = p_Number, Date = p_Date, StoreID = p_StoreID,
    ObjectID = p_ObjectID, ObjectName = p_ObjectName, Description = p_Description, Status = COALESCE(p_Status, Status) //
CREATE PROCEDURE spOffBalanceItem_Delete(p_ID VARCHAR(50))
  DELETE FROM OffBalanceItem WHERE ID = p_ID //
CREATE PROCEDURE spOffBalanceItem_UpdateStatus(p_ID VARCHAR(50), p_Status INT)
  UPDATE OffBalanceItem SET Status = p_Status WHERE ID = p_ID //
-- The searches look in one type and month; amounts match as text containing the search.
CREATE PROCEDURE spOffBalanceItem_SearchByNumber(p_OffBalanceTypeID INT, p_month INT, p_year INT, p_strSearch VARCHAR(255))
  SELECT * FROM OffBalanceItemView WHERE OffBalanceTypeID = p_OffBalanceTypeID AND MONTH(Date) = p_month AND YEAR(Date) = p_year
  AND Number LIKE CONCAT('%', p_strSearch, '%') ORDER BY Date, Number //
CREATE PROCEDURE spOffBalanceItem_SearchByDate(p_OffBalanceTypeID INT, p_month INT, p_year INT, p_strSearch DATETIME)
  SELECT * FROM OffBalanceItemView WHERE OffBalanceTypeID = p_OffBalanceTypeID AND MONTH(Date) = p_month AND YEAR(Date) = p_year
  AND DATE(Date) = DATE(p_strSearch) ORDER BY Date, Number //
CREATE PROCEDURE spOffBalanceItem_SearchByObjectName(p_OffBalanceTypeID INT, p_month INT, p_year INT, p_strSearch VARCHAR(255))
  SELECT * FROM OffBalanceItemView WHERE OffBalanceTypeID = p_OffBalanceTypeID AND MONTH(Date) = p_month AND YEAR(Date) = p_year
  AND ObjectName LIKE CONCAT('%', p_strSearch, '%') ORDER BY Date, Number //
CREATE PROCEDURE spOffBalanceItem_SearchByTotalAmount(p_OffBalanceTypeID INT, p_month INT, p_year INT, p_strSearch VARCHAR(255))
  SELECT * FROM OffBalanceItemView WHERE OffBalanceTypeID = p_OffBalanceTypeID AND MONTH(Date) = p_month AND YEAR(Date) = p_year
  AND CAST(TotalAmount AS CHAR) LIKE CONCAT('%', p_strSearch, '%') ORDER BY Date, Number //
CREATE PROCEDURE spOffBalanceItem_SearchByDetailAmount(p_OffBalanceTypeID INT, p_month INT, p_year INT, p_strSearch VARCHAR(255))
  SELECT * FROM OffBalanceItemView h WHERE OffBalanceTypeID = p_OffBalanceTypeID AND MONTH(Date) = p_month AND YEAR(Date) = p_year
  AND EXISTS (SELECT 1 FROM OffBalanceItemDetail d WHERE d.OffBalanceItemID = h.ID AND CAST(d.Amount AS CHAR) LIKE CONCAT('%', p_strSearch, '%'))
  ORDER BY Date, Number //
CREATE PROCEDURE spOffBalanceItem_SearchByDescription(p_OffBalanceTypeID INT, p_month INT, p_year INT, p_strSearch VARCHAR(255))
  SELECT * FROM OffBalanceItemView WHERE OffBalanceTypeID = p_OffBalanceTypeID AND MONTH(Date) = p_month AND YEAR(Date) = p_year
  AND Description LIKE CONCAT('%', p_strSearch, '%') ORDER BY Date, Number //
CREATE PROCEDURE spOffBalanceItem_SearchByDetailDescription(p_OffBalanceTypeID INT, p_month INT, p_year INT, p_strSearch VARCHAR(255))
  SELECT * FROM OffBalanceItemView h WHERE OffBalanceTypeID = p_OffBalanceTypeID AND MONTH(Date) = p_month AND YEAR(Date) = p_year
  AND EXISTS (SELECT 1 FROM OffBalanceItemDetail d WHERE d.OffBalanceItemID = h.ID AND d.Description LIKE CONCAT('%', p_strSearch, '%'))
  ORDER BY Date, Number //
CREATE PROCEDURE spOffBalanceItem_SearchAll(p_OffBalanceTypeID INT, p_month INT, p_year INT, p_strSearch VARCHAR(255))
  SELECT * FROM OffBalanceItemView h WHERE OffBalanceTypeID = p_OffBalanceTypeID AND MONTH(Date) = p_month AND YEAR(Date) = p_year
  AND (Number LIKE CONCAT('%', p_strSearch, '%') OR ObjectName LIKE CONCAT('%', p_strSearch, '%')
    OR Description LIKE CONCAT('%', p_strSearch, '%') OR CAST(TotalAmount AS CHAR) LIKE CONCAT('%', p_strSearch, '%')
    OR EXISTS (SELECT 1 FROM OffBalanceItemDetail d WHERE d.OffBalanceItemID = h.ID
      AND (d.Description LIKE CONCAT('%', p_strSearch, '%') OR CAST(d.Amount AS CHAR) LIKE CONCAT('%', p_strSearch, '%'))))
  ORDER BY Date, Number //

-- Item lines.
CREATE PROCEDURE spOffBalanceItemDetail_SelectAction()
  SELECT * FROM OffBalanceItemDetail ORDER BY OffBalanceItemID, ID //
CREATE PROCEDURE spOffBalanceItemDetail_ListInTimePeriod(p_fromDate DATETIME, p_toDate DATETIME)
  SELECT d.*, h.Number, h.Date, h.StoreID, h.OffBalanceTypeID FROM OffBalanceItemDetail d JOIN OffBalanceItem h ON h.ID = d.OffBalanceItemID
  WHERE h.Date >= DATE(p_fromDate) AND h.Date < DATE(p_toDate) + INTERVAL 1 DAY ORDER BY h.Date, h.Number, d.ID //
CREATE PROCEDURE spOffBalanceItemDetail_ListByOffBalanceItemID(p_OffBalanceItemID VARCHAR(50))
  SELECT d.*, p.Name AS ProductName FROM OffBalanceItemDetail d LEFT JOIN Product p ON p.ID = d.ProductID
  WHERE d.OffBalanceItemID = p_OffBalanceItemID ORDER BY d.ID //
CREATE PROCEDURE spOffBalanceItemDetail_GetItemByKey(p_ID VARCHAR(50))
  SELECT * FROM OffBalanceItemDetail WHERE ID = p_ID //
CREATE PROCEDURE spOffBalanceItemDetail_AddNew(p_ID VARCHAR(50), p_OffBalanceItemID VARCHAR(50), p_ProductID VARCHAR(50),
    p_Quantity DOUBLE, p_Price DOUBLE, p_CurrencyID VARCHAR(10), p_Amount DOUBLE, p_ConvertedAmount DOUBLE,
    p_DebitAccount VARCHAR(20), p_DebitDetail1 VARCHAR(50), p_DebitDetail2 VARCHAR(50),
    p_CreditAccount VARCHAR(20), p_CreditDetail1 VARCHAR(50), p_CreditDetail2 VARCHAR(50), p_Description VARCHAR(500))
  INSERT INTO OffBalanceItemDetail (ID, OffBalanceItemID, ProductID, Quantity, Price, CurrencyID, Amount, ConvertedAmount,
    DebitAccount, DebitDetail1, DebitDetail2, CreditAccount, CreditDetail1, CreditDetail2, Description)
  VALUES (p_ID, p_OffBalanceItemID, p_ProductID, p_Quantity, p_Price, p_CurrencyID, p_Amount, p_ConvertedAmount,
    p_DebitAccount, p_DebitDetail1, p_DebitDetail2, p_CreditAccount, p_CreditDetail1, p_CreditDetail2, p_Description) //
CREATE PROCEDURE spOffBalanceItemDetail_Update(p_ID VARCHAR(50), p_OffBalanceItemID VARCHAR(50), p_ProductID VARCHAR(50),
    p_Quantity DOUBLE, p_Price DOUBLE, p_CurrencyID VARCHAR(10), p_Amount DOUBLE, p_ConvertedAmount DOUBLE,
    p_DebitAccount VARCHAR(20), p_DebitDetail1 VARCHAR(50), p_DebitDetail2 VARCHAR(50),
    p_CreditAccount VARCHAR(20), p_CreditDetail1 VARCHAR(50), p_CreditDetail2 VARCHAR(50), p_Description VARCHAR(500))
  UPDATE OffBalanceItemDetail SET OffBalanceItemID = p_OffBalanceItemID, ProductID = p_ProductID, Quantity = p_Quantity,
    Price = p_Price, CurrencyID = p_CurrencyID, Amount = p_Amount, ConvertedAmount = p_ConvertedAmount,
    DebitAccount = p_DebitAccount, DebitDetail1 = p_DebitDetail1, DebitDetail2 = p_DebitDetail2,
    CreditAccount = p_CreditAccount, CreditDetail1 = p_CreditDetail1, CreditDetail2 = p_CreditDetail2, Description = p_Description
  WHERE ID = p_ID //
CREATE PROCEDURE spOffBalanceItemDetail_Save(p_ID VARCHAR(50), p_OffBalanceItemID VARCHAR(50), p_ProductID VARCHAR(50),
    p_Quantity DOUBLE, p_Price DOUBLE, p_CurrencyID VARCHAR(10), p_Amount DOUBLE, p_ConvertedAmount DOUBLE,
    p_DebitAccount VARCHAR(20), p_DebitDetail1 VARCHAR(50), p_DebitDetail2 VARCHAR(50),
    p_CreditAccount VARCHAR(20), p_CreditDetail1 VARCHAR(50), p_CreditDetail2 VARCHAR(50), p_Description VARCHAR(500))
  INSERT INTO OffBalanceItemDetail (ID, OffBalanceItemID, ProductID, Quantity, Price, CurrencyID, Amount, ConvertedAmount,
    DebitAccount, DebitDetail1, DebitDetail2, CreditAccount, CreditDetail1, CreditDetail2, Description)
  VALUES (p_ID, p_OffBalanceItemID, p_ProductID, p_Quantity, p_Price, p_CurrencyID, p_Amount, p_ConvertedAmount,
    p_DebitAccount, p_DebitDetail1, p_DebitDetail2, p_CreditAccount, p_CreditDetail1, p_CreditDetail2, p_Description)
  ON DUPLICATE KEY UPDATE OffBalanceItemID = p_OffBalanceItemID, ProductID = p_ProductID, Quantity = p_Quantity,
    Price = p_Price, CurrencyID = p_CurrencyID, Amount = p_Amount, ConvertedAmount = p_ConvertedAmount,
    DebitAccount = p_DebitAccount, DebitDetail1 = p_DebitDetail1, DebitDetail2 = p_DebitDetail2,
    CreditAccount = p_CreditAccount, CreditDetail1 = p_CreditDetail1, CreditDetail2 = p_CreditDetail2, Description = p_Description //
CREATE PROCEDURE spOffBalanceItemDetail_Delete(p_ID VARCHAR(50))
  DELETE FROM OffBalanceItemDetail WHERE ID = p_ID //
CREATE PROCEDURE spOffBalanceItemDetail_DeleteByOffBalanceItemID(p_OffBalanceItemID VARCHAR(50))
  DELETE FROM OffBalanceItemDetail WHERE OffBalanceItemID = p_OffBalanceItemID //
CREATE PROCEDURE spOffBalanceItemDetail_GetSumDebitAmount(p_OffBalanceItemID VARCHAR(50), p_DebitAccount VARCHAR(20),
    p_DebitDetail1 VARCHAR(50), p_DebitDetail2 VARCHAR(50))
  SELECT COALESCE(SUM(Amount), 0) FROM OffBalanceItemDetail WHERE OffBalanceItemID = p_OffBalanceItemID
  AND DebitAccount = p_DebitAccount AND COALESCE(DebitDetail1, '') = COALESCE(p_DebitDetail1, '')
  AND COALESCE(DebitDetail2, '') = COALESCE(p_DebitDetail2, '') //
CREATE PROCEDURE spOffBalanceItemDetail_GetSumCreditAmount(p_OffBalanceItemID VARCHAR(50), p_CreditAccount VARCHAR(20),
    p_CreditDetail1 VARCHAR(50), p_CreditDetail2 VARCHAR(50))
  SELECT COALESCE(SUM(Amount), 0) FROM OffBalanceItemDetail WHERE OffBalanceItemID = p_OffBalanceItemID
  AND CreditAccount = p_CreditAccount AND COALESCE(CreditDetail1, '') = COALESCE(p_CreditDetail1, '')
  AND COALESCE(CreditDetail2, '') = COALESCE(p_CreditDetail2, '') //
-- The quantity of a product that an active item moves in its store.
CREATE PROCEDURE maGetQuantityByOffBalanceItemID(p_productID VARCHAR(50), p_storeID VARCHAR(50), p_offBalanceItemID VARCHAR(50))
  SELECT COALESCE(SUM(d.Quantity), 0) FROM OffBalanceItemDetail d JOIN OffBalanceItem h ON h.ID = d.OffBalanceItemID
  WHERE h.ID = p_offBalanceItemID AND h.Status = 1 AND h.StoreID = p_storeID AND d.ProductID = p_productID //

-- Links of vouchers to purchase lines.
CREATE PROCEDURE OtherTrans_impdt_GetList()
  SELECT * FROM OtherTrans_impdt ORDER BY OtherTransID, ImportDetailID //
-- The links of the vouchers dated in the period.
CREATE PROCEDURE OtherTrans_impdt_GetListWithDate(p_FromDate DATETIME, p_ToDate DATETIME)
  SELECT l.*, t.Number, t.Date FROM OtherTrans_impdt l JOIN OtherTrans t ON t.ID = l.OtherTransID
  WHERE t.Date >= DATE(p_FromDate) AND t.Date < DATE(p_ToDate) + INTERVAL 1 DAY ORDER BY t.Date, t.Number, l.ImportDetailID //
CREATE PROCEDURE OtherTrans_impdt_GetItemByKey(p_ImportDetailID VARCHAR(50), p_OtherTransID VARCHAR(50))
  SELECT * FROM OtherTrans_impdt WHERE ImportDetailID = p_ImportDetailID AND OtherTransID = p_OtherTransID //
CREATE PROCEDURE OtherTrans_impdt_Insert(p_ImportDetailID VARCHAR(50), p_OtherTransID VARCHAR(50), p_Amount DOUBLE)
  INSERT INTO OtherTrans_impdt (ImportDetailID, OtherTransID, Amount) VALUES (p_ImportDetailID, p_OtherTransID, p_Amount) //
CREATE PROCEDURE OtherTrans_impdt_Update(p_ImportDetailID VARCHAR(50), p_OtherTransID VARCHAR(50), p_Amount DOUBLE)
  UPDATE OtherTrans_impdt SET Amount = p_Amount WHERE ImportDetailID = p_ImportDetailID AND OtherTransID = p_OtherTransID //
CREATE PROCEDURE OtherTrans_impdt_Save(p_ImportDetailID VARCHAR(50), p_OtherTransID VARCHAR(50), p_Amount DOUBLE)
  INSERT INTO OtherTrans_impdt (ImportDetailID, OtherTransID, Amount) VALUES (p_ImportDetailID, p_OtherTransID, p_Amount)
  ON DUPLICATE KEY UPDATE Amount = p_Amount //
CREATE PROCEDURE OtherTrans_impdt_Delete(p_ImportDetailID VARCHAR(50), p_OtherTransID VARCHAR(50))
  DELETE FROM OtherTrans_impdt WHERE ImportDetailID = p_ImportDetailID AND OtherTransID = p_OtherTransID //
-- The purchase lines a voucher pays, with their purchase and the amount this voucher pays.
CREATE PROCEDURE OtherTrans_impdt_SEL_BY_OTHERTRANSID(p_OtherTransID VARCHAR(50))
  SELECT l.ImportDetailID, l.OtherTransID, l.Amount AS PaidAmount, d.ImportID, h.Number, h.Date, h.ObjectID, h.ObjectName,
         d.ProductID, d.Quantity, d.Amount, d.TaxAmount, d.Description
  FROM OtherTrans_impdt l JOIN ImportDetail d ON d.ID = l.ImportDetailID JOIN Import h ON h.ID = d.ImportID
  WHERE l.OtherTransID = p_OtherTransID ORDER BY h.Date, h.Number, d.ID //
CREATE PROCEDURE OtherTrans_impdt_DeleteByOtherTransID(p_OtherTransID VARCHAR(50))
  DELETE FROM OtherTrans_impdt WHERE OtherTransID = p_OtherTransID //
CREATE PROCEDURE OtherTrans_impdt_DeleteByImportID(p_ImportID VARCHAR(50))
  DELETE FROM OtherTrans_impdt WHERE ImportDetailID IN (SELECT ID FROM ImportDetail WHERE ImportID = p_ImportID) //
-- What all the vouchers have paid on a purchase line so far.
CREATE PROCEDURE OffbBal_SEL_GetProgressiveAmountByImportDetailID(p_IMPORTDETAILID VARCHAR(50))
  SELECT COALESCE(SUM(Amount), 0) FROM OtherTrans_impdt WHERE ImportDetailID = p_IMPORTDETAILID //

-- Links of vouchers to inner import/export lines.
CREATE PROCEDURE OtherTrans_imexpdt_GetList()
  SELECT * FROM OtherTrans_imexpdt ORDER BY OtherTransID, ImexpDetailID //
CREATE PROCEDURE OtherTrans_imexpdt_GetListWithDate(p_FromDate DATETIME, p_ToDate DATETIME)
  SELECT l.*, t.Number, t.Date FROM OtherTrans_imexpdt l JOIN OtherTrans t ON t.ID = l.OtherTransID
  WHERE t.Date >= DATE(p_FromDate) AND t.Date < DATE(p_ToDate) + INTERVAL 1 DAY ORDER BY t.Date, t.Number, l.ImexpDetailID //
CREATE PROCEDURE OtherTrans_imexpdt_GetItemByKey(p_ImexpDetailID VARCHAR(50), p_OtherTransID VARCHAR(50))
  SELECT * FROM OtherTrans_imexpdt WHERE ImexpDetailID = p_ImexpDetailID AND OtherTransID = p_OtherTransID //
CREATE PROCEDURE OtherTrans_imexpdt_Insert(p_ImexpDetailID VARCHAR(50), p_OtherTransID VARCHAR(50), p_Amount DOUBLE)
  INSERT INTO OtherTrans_imexpdt (ImexpDetailID, OtherTransID, Amount) VALUES (p_ImexpDetailID, p_OtherTransID, p_Amount) //
CREATE PROCEDURE OtherTrans_imexpdt_Update(p_ImexpDetailID VARCHAR(50), p_OtherTransID VARCHAR(50), p_Amount DOUBLE)
  UPDATE OtherTrans_imexpdt SET Amount = p_Amount WHERE ImexpDetailID = p_ImexpDetailID AND OtherTransID = p_OtherTransID //
CREATE PROCEDURE OtherTrans_imexpdt_Save(p_ImexpDetailID VARCHAR(50), p_OtherTransID VARCHAR(50), p_Amount DOUBLE)
  INSERT INTO OtherTrans_imexpdt (ImexpDetailID, OtherTransID, Amount) VALUES (p_ImexpDetailID, p_OtherTransID, p_Amount)
  ON DUPLICATE KEY UPDATE Amount = p_Amount //
CREATE PROCEDURE OtherTrans_imexpdt_Delete(p_ImexpDetailID VARCHAR(50), p_OtherTransID VARCHAR(50))
  DELETE FROM OtherTrans_imexpdt WHERE ImexpDetailID = p_ImexpDetailID AND OtherTransID = p_OtherTransID //
-- The inner import/export lines a voucher pays, with their voucher and the amount this voucher pays.
CREATE PROCEDURE OtherTrans_imexpdt_GetListInnerImExportByOtherTransID(p_OtherTransID VARCHAR(50))
  SELECT l.ImexpDetailID, l.OtherTransID, l.Amount AS PaidAmount, d.InnerImExportID, h.Number, h.Date, h.ObjectID, h.ObjectName,
         d.ProductID, d.Quantity, d.Amount, d.Description
  FROM OtherTrans_imexpdt l JOIN InnerImExportDetail d ON d.ID = l.ImexpDetailID JOIN InnerImExport h ON h.ID = d.InnerImExportID
  WHERE l.OtherTransID = p_OtherTransID ORDER BY h.Date, h.Number, d.ID //
CREATE PROCEDURE OtherTrans_imexpdt_DeleteByOtherTransID(p_OtherTransID VARCHAR(50))
  DELETE FROM OtherTrans_imexpdt WHERE OtherTransID = p_OtherTransID //
CREATE PROCEDURE OtherTrans_imexpdt_DeleteByInnerImExportID(p_InnerImExportID VARCHAR(50))
  DELETE FROM OtherTrans_imexpdt WHERE ImexpDetailID IN (SELECT ID FROM InnerImExportDetail WHERE InnerImExportID = p_InnerImExportID) //
CREATE PROCEDURE OffbBal_SEL_GetProgressiveAmountByImexpDetailID(p_IMPORTDETAILID VARCHAR(50))
  SELECT COALESCE(SUM(Amount), 0) FROM OtherTrans_imexpdt WHERE ImexpDetailID = p_IMPORTDETAILID //
-- Every line a voucher pays, purchase lines and inner import/export lines alike; both link
-- classes run it.
CREATE PROCEDURE OffbalanceImExp_DetailItem_SEL_BY_OTHERTRANSID(p_OtherTransID VARCHAR(50))
  SELECT 'Import' AS Kind, l.ImportDetailID AS DetailID, l.OtherTransID, l.Amount AS PaidAmount, d.ImportID AS VoucherID,
         h.Number, h.Date, d.ProductID, d.Quantity, d.Amount, d.Description
  FROM OtherTrans_impdt l JOIN ImportDetail d ON d.ID = l.ImportDetailID JOIN Import h ON h.ID = d.ImportID
  WHERE l.OtherTransID = p_OtherTransID
  UNION ALL
  SELECT 'InnerImExport', l.ImexpDetailID, l.OtherTransID, l.Amount, d.InnerImExportID,
         h.Number, h.Date, d.ProductID, d.Quantity, d.Amount, d.Description
  FROM OtherTrans_imexpdt l JOIN InnerImExportDetail d ON d.ID = l.ImexpDetailID JOIN InnerImExport h ON h.ID = d.InnerImExportID
  WHERE l.OtherTransID = p_OtherTransID
  ORDER BY Date, Number, DetailID //
DELIMITER ;
