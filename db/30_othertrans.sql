-- Cash, bank and general vouchers (receipts, expenses, bank vouchers, debit and credit notes,
-- others), one kind per transaction type; their posting lines and the VAT invoices recorded on
-- them. A voucher is active with Status 1; AppVoucherID names the voucher of another area that
-- made it by itself.
DROP VIEW IF EXISTS OtherTransView;
DROP TABLE IF EXISTS OtherTransType;
DROP TABLE IF EXISTS OtherTrans;
DROP TABLE IF EXISTS OtherTransDetail;
DROP TABLE IF EXISTS OtherTransVatInvoice;
CREATE TABLE OtherTransType (
  ID INT NOT NULL PRIMARY KEY,
  Name VARCHAR(255) NULL
);
CREATE TABLE OtherTrans (
  ID VARCHAR(50) NOT NULL PRIMARY KEY,
  TransTypeID INT NULL,
  Number VARCHAR(50) NULL,
  Date DATETIME NULL,
  ObjectID VARCHAR(50) NULL,
  ObjectName VARCHAR(255) NULL,
  Description VARCHAR(500) NULL,
  AppVoucherID VARCHAR(50) NULL,
  Status INT NULL
);
-- A line posts Amount from CreditAccount to DebitAccount, and its VAT, TaxAmount, from
-- CreditAccount to TaxAccount. RefID names the document the line settles (a free invoice).
CREATE TABLE OtherTransDetail (
  ID VARCHAR(50) NOT NULL PRIMARY KEY,
  OtherTransID VARCHAR(50) NOT NULL,
  Description VARCHAR(500) NULL,
  CurrencyID VARCHAR(10) NULL,
  Amount DOUBLE NOT NULL DEFAULT 0,
  ConvertedAmount DOUBLE NOT NULL DEFAULT 0,
  DebitAccount VARCHAR(20) NULL,
  DebitDetail1 VARCHAR(50) NULL,
  DebitDetail2 VARCHAR(50) NULL,
  CreditAccount VARCHAR(20) NULL,
  CreditDetail1 VARCHAR(50) NULL,
  CreditDetail2 VARCHAR(50) NULL,
  TaxAccount VARCHAR(20) NULL,
  TaxDetail1 VARCHAR(50) NULL,
  TaxDetail2 VARCHAR(50) NULL,
  TaxAmount DOUBLE NOT NULL DEFAULT 0,
  TaxConvertedAmount DOUBLE NOT NULL DEFAULT 0,
  RefID VARCHAR(50) NULL
);
CREATE TABLE OtherTransVatInvoice (
  ID VARCHAR(50) NOT NULL PRIMARY KEY,
  OtherTransID VARCHAR(50) NOT NULL,
  Serial VARCHAR(50) NULL,
  InvoiceNumber VARCHAR(50) NULL,
  InvoiceDate DATETIME NULL,
  ObjectName VARCHAR(255) NULL,
  TaxCode VARCHAR(50) NULL,
  Description VARCHAR(500) NULL,
  Amount DOUBLE NOT NULL DEFAULT 0,
  TaxRate DOUBLE NOT NULL DEFAULT 0,
  TaxAmount DOUBLE NOT NULL DEFAULT 0
);
-- The vouchers with the total of their lines, as their lists and searches show them.
CREATE VIEW OtherTransView AS
  SELECT h.*, (SELECT COALESCE(SUM(d.Amount), 0) FROM OtherTransDetail d WHERE d.OtherTransID = h.ID) AS TotalAmount
  FROM OtherTrans h;

DROP PROCEDURE IF EXISTS OtherTransType_GetList;
DROP PROCEDURE IF EXISTS OtherTransType_GetByKey;
DROP PROCEDURE IF EXISTS OtherTransType_GetByName;
DROP PROCEDURE IF EXISTS OtherTransType_AddNew;
DROP PROCEDURE IF EXISTS OtherTransType_Update;
DROP PROCEDURE IF EXISTS OtherTransType_Save;
DROP PROCEDURE IF EXISTS OtherTransType_Delete;
DROP PROCEDURE IF EXISTS OtherTransType_ListInStrID;
DROP PROCEDURE IF EXISTS OtherTrans_GetList;
DROP PROCEDURE IF EXISTS OtherTrans_GetListActive;
DROP PROCEDURE IF EXISTS OtherTrans_ListInTimePeriod;
DROP PROCEDURE IF EXISTS OtherTrans_ListByTransTypeID_Month_Year;
DROP PROCEDURE IF EXISTS OtherTrans_ListByTransTypeID_Month_Year_Autogeny;
DROP PROCEDURE IF EXISTS OtherTrans_ListByStrTransTypeID_Month_Year;
DROP PROCEDURE IF EXISTS OtherTrans_ListByTransTypeID_Date;
DROP PROCEDURE IF EXISTS OtherTrans_GetItemByKey;
DROP PROCEDURE IF EXISTS OtherTrans_GetItemByAppVoucherID;
DROP PROCEDURE IF EXISTS OtherTrans_IsExistNumber;
DROP PROCEDURE IF EXISTS OtherTrans_AddNew;
DROP PROCEDURE IF EXISTS OtherTrans_Update;
DROP PROCEDURE IF EXISTS OtherTrans_Save;
DROP PROCEDURE IF EXISTS OtherTrans_Delete;
DROP PROCEDURE IF EXISTS OtherTrans_UpdateStatus;
DROP PROCEDURE IF EXISTS OtherTrans_GetNumber;
DROP PROCEDURE IF EXISTS OtherTrans_SearchByNumber;
DROP PROCEDURE IF EXISTS OtherTrans_SearchByDate;
DROP PROCEDURE IF EXISTS OtherTrans_SearchByObjectName;
DROP PROCEDURE IF EXISTS OtherTrans_SearchByTotalAmount;
DROP PROCEDURE IF EXISTS OtherTrans_SearchByDetailAmount;
DROP PROCEDURE IF EXISTS OtherTrans_SearchByDescription;
DROP PROCEDURE IF EXISTS OtherTrans_SearchByDetailDescription;
DROP PROCEDURE IF EXISTS OtherTrans_SearchAll;
DROP PROCEDURE IF EXISTS OtherTransDetail_GetList;
DROP PROCEDURE IF EXISTS OtherTransDetail_ListByOtherTransID;
DROP PROCEDURE IF EXISTS OtherTransDetail_GetByKey;
DROP PROCEDURE IF EXISTS OtherTransDetail_AddNew;
DROP PROCEDURE IF EXISTS OtherTransDetail_Update;
DROP PROCEDURE IF EXISTS OtherTransDetail_Save;
DROP PROCEDURE IF EXISTS OtherTransDetail_Delete;
DROP PROCEDURE IF EXISTS OtherTransDetail_DeleteByOtherTransID;
DROP PROCEDURE IF EXISTS OtherTransDetail_GetSumDebitAmount;
DROP PROCEDURE IF EXISTS OtherTransDetail_GetSumCreditAmount;
DROP PROCEDURE IF EXISTS OtherTransDetail_GetSumTaxAmount;
DROP PROCEDURE IF EXISTS OtherTransVatInvoice_GetList;
DROP PROCEDURE IF EXISTS OtherTransVatInvoice_ListByOtherTransID;
DROP PROCEDURE IF EXISTS OtherTransVatInvoice_GetByKey;
DROP PROCEDURE IF EXISTS OtherTransVatInvoice_AddNew;
DROP PROCEDURE IF EXISTS OtherTransVatInvoice_Update;
DROP PROCEDURE IF EXISTS OtherTransVatInvoice_Save;
DROP PROCEDURE IF EXISTS OtherTransVatInvoice_Delete;
DROP PROCEDURE IF EXISTS OtherTransVatInvoice_DeleteByOtherTransID;
DELIMITER //
-- Transaction types.
CREATE PROCEDURE OtherTransType_GetList()
  SELECT * FROM OtherTransType ORDER BY ID //
CREATE PROCEDURE OtherTransType_GetByKey(p_ID INT)
  SELECT * FROM OtherTransType WHERE ID = p_ID //
CREATE PROCEDURE OtherTransType_GetByName(p_Name VARCHAR(255))
  SELECT * FROM OtherTransType WHERE Name = p_Name ORDER BY ID //
CREATE PROCEDURE OtherTransType_AddNew(p_ID INT, p_Name VARCHAR(255))
  INSERT INTO OtherTransType (ID, Name) VALUES (p_ID, p_Name) //
CREATE PROCEDURE OtherTransType_Update(p_ID INT, p_Name VARCHAR(255))
  UPDATE OtherTransType SET Name = p_Name WHERE ID = p_ID //
CREATE PROCEDURE OtherTransType_Save(p_ID INT, p_Name VARCHAR(255))
  INSERT INTO OtherTransType (ID, Name) VALUES (p_ID, p_Name) ON DUPLICATE KEY UPDATE Name = p_Name //
CREATE PROCEDURE OtherTransType_Delete(p_ID INT)
  DELETE FROM OtherTransType WHERE ID = p_ID //
-- The types whose IDs stand in the comma-separated string.
CREATE PROCEDURE OtherTransType_ListInStrID(p_strID VARCHAR(4000))
  SELECT * FROM OtherTransType WHERE FIND_IN_SET(ID, REPLACE(p_strID, ' ', '')) > 0 ORDER BY ID //

-- Vouchers. The lists by a string of types take the comma-separated type IDs.
CREATE PROCEDURE OtherTrans_GetList()
  SELECT * FROM OtherTransView ORDER BY Date, Number //
CREATE PROCEDURE OtherTrans_GetListActive()
  SELECT * FROM OtherTransView WHERE Status = 1 ORDER BY Date, Number //
CREATE PROCEDURE OtherTrans_ListInTimePeriod(p_FromDate DATETIME, p_ToDate DATETIME)
  SELECT * FROM OtherTransView WHERE Date >= DATE(p_FromDate) AND Date < DATE(p_ToDate) + INTERVAL 1 DAY
  ORDER BY Date, Number //
CREATE PROCEDURE OtherTrans_ListByTransTypeID_Month_Year(p_TransTypeID INT, p_Month INT, p_Year INT)
  SELECT * FROM OtherTransView WHERE TransTypeID = p_TransTypeID AND MONTH(Date) = p_Month AND YEAR(Date) = p_Year
  ORDER BY Date, Number //
-- The vouchers of the month that another voucher made by itself.
CREATE PROCEDURE OtherTrans_ListByTransTypeID_Month_Year_Autogeny(p_TransTypeID INT, p_Month INT, p_Year INT)
  SELECT * FROM OtherTransView WHERE TransTypeID = p_TransTypeID AND MONTH(Date) = p_Month AND YEAR(Date) = p_Year
  AND COALESCE(AppVoucherID, '') <> '' ORDER BY Date, Number //
CREATE PROCEDURE OtherTrans_ListByStrTransTypeID_Month_Year(p_TransTypeID VARCHAR(4000), p_Month INT, p_Year INT)
  SELECT * FROM OtherTransView WHERE FIND_IN_SET(TransTypeID, REPLACE(p_TransTypeID, ' ', '')) > 0
  AND MONTH(Date) = p_Month AND YEAR(Date) = p_Year ORDER BY Date, Number //
CREATE PROCEDURE OtherTrans_ListByTransTypeID_Date(p_Date DATETIME, p_TransTypeID INT)
  SELECT * FROM OtherTransView WHERE TransTypeID = p_TransTypeID AND DATE(Date) = DATE(p_Date) ORDER BY Number //
CREATE PROCEDURE OtherTrans_GetItemByKey(p_ID VARCHAR(50))
  SELECT * FROM OtherTransView WHERE ID = p_ID //
CREATE PROCEDURE OtherTrans_GetItemByAppVoucherID(p_AppVoucherID VARCHAR(50))
  SELECT * FROM OtherTransView WHERE AppVoucherID = p_AppVoucherID //
CREATE PROCEDURE OtherTrans_IsExistNumber(p_TransTypeID INT, p_Number VARCHAR(50))
  SELECT ID FROM OtherTrans WHERE TransTypeID = p_TransTypeID AND Number = p_Number //
-- A new voucher is active unless the caller says otherwise; its status changes by UpdateStatus.
CREATE PROCEDURE OtherTrans_AddNew(p_ID VARCHAR(50), p_TransTypeID INT, p_Number VARCHAR(50), p_Date DATETIME,
    p_ObjectID VARCHAR(50), p_ObjectName VARCHAR(255), p_Description VARCHAR(500), p_AppVoucherID VARCHAR(50), p_Status INT)
  INSERT INTO OtherTrans (ID, TransTypeID, Number, Date, ObjectID, ObjectName, Description, AppVoucherID, Status)
  VALUES (p_ID, p_TransTypeID, p_Number, p_Date, p_ObjectID, p_ObjectName, p_Description, p_AppVoucherID, COALESCE(p_Status, 1)) //
CREATE PROCEDURE OtherTrans_Update(p_ID VARCHAR(50), p_TransTypeID INT, p_Number VARCHAR(50), p_Date DATETIME,
    p_ObjectID VARCHAR(50), p_ObjectName VARCHAR(255), p_Description VARCHAR(500), p_AppVoucherID VARCHAR(50))
  UPDATE OtherTrans SET TransTypeID = p_TransTypeID, Number = p_Number, Date = p_Date, ObjectID = p_ObjectID,
    ObjectName = p_ObjectName, Description = p_Description, AppVoucherID = p_AppVoucherID WHERE ID = p_ID //
CREATE PROCEDURE OtherTrans_Save(p_ID VARCHAR(50), p_TransTypeID INT, p_Number VARCHAR(50), p_Date DATETIME,
    p_ObjectID VARCHAR(50), p_ObjectName VARCHAR(255), p_Description VARCHAR(500), p_AppVoucherID VARCHAR(50), p_Status INT)
  INSERT INTO OtherTrans (ID, TransTypeID, Number, Date, ObjectID, ObjectName, Description, AppVoucherID, Status)
  VALUES (p_ID, p_TransTypeID, p_Number, p_Date, p_ObjectID, p_ObjectName, p_Description, p_AppVoucherID, COALESCE(p_Status, 1))
  ON DUPLICATE KEY UPDATE TransTypeID = p_TransTypeID, Number = p_Number, Date = p_Date, ObjectID = p_ObjectID,
    ObjectName = p_ObjectName, Description = p_Description, AppVoucherID = p_AppVoucherID //
-- A voucher goes with its lines and VAT invoices.
CREATE PROCEDURE OtherTrans_Delete(p_ID VARCHAR(50))
BEGIN
  DELETE FROM OtherTransDetail WHERE OtherTransID = p_ID;
  DELETE FROM OtherTransVatInvoice WHERE OtherTransID = p_ID;
  DELETE FROM OtherTrans WHERE ID = p_ID;
END //
CREATE PROCEDURE OtherTrans_UpdateStatus(p_ID VARCHAR(50), p_Status INT)
  UPDATE OtherTrans SET Status = p_Status WHERE ID = p_ID //
-- The highest number of the type in the month; with a sign, among the numbers that hold it.
-- OtherTransBus takes its first four characters as the running number.
CREATE PROCEDURE OtherTrans_GetNumber(p_TransTypeID INT, p_Month INT, p_Year INT, p_Sign VARCHAR(20))
  SELECT MAX(Number) AS Number FROM OtherTrans
  WHERE TransTypeID = p_TransTypeID AND MONTH(Date) = p_Month AND YEAR(Date) = p_Year
  AND Number LIKE CONCAT('%', COALESCE(p_Sign, ''), '%') //
-- The searches look in the types' vouchers of one month; the search travels as p_Number;
-- amounts match as text containing it.
CREATE PROCEDURE OtherTrans_SearchByNumber(p_TransTypeID VARCHAR(4000), p_Month INT, p_Year INT, p_Number VARCHAR(255))
  SELECT * FROM OtherTransView WHERE FIND_IN_SET(TransTypeID, REPLACE(p_TransTypeID, ' ', '')) > 0
  AND MONTH(Date) = p_Month AND YEAR(Date) = p_Year
  AND Number LIKE CONCAT('%', p_Number, '%') ORDER BY Date, Number //
CREATE PROCEDURE OtherTrans_SearchByDate(p_TransTypeID VARCHAR(4000), p_Month INT, p_Year INT, p_Number DATETIME)
  SELECT * FROM OtherTransView WHERE FIND_IN_SET(TransTypeID, REPLACE(p_TransTypeID, ' ', '')) > 0
  AND MONTH(Date) = p_Month AND YEAR(Date) = p_Year
  AND DATE(Date) = DATE(p_Number) ORDER BY Date, Number //
CREATE PROCEDURE OtherTrans_SearchByObjectName(p_TransTypeID VARCHAR(4000), p_Month INT, p_Year INT, p_Number VARCHAR(255))
  SELECT * FROM OtherTransView WHERE FIND_IN_SET(TransTypeID, REPLACE(p_TransTypeID, ' ', '')) > 0
  AND MONTH(Date) = p_Month AND YEAR(Date) = p_Year
  AND ObjectName LIKE CONCAT('%', p_Number, '%') ORDER BY Date, Number //
CREATE PROCEDURE OtherTrans_SearchByTotalAmount(p_TransTypeID VARCHAR(4000), p_Month INT, p_Year INT, p_Number VARCHAR(255))
  SELECT * FROM OtherTransView WHERE FIND_IN_SET(TransTypeID, REPLACE(p_TransTypeID, ' ', '')) > 0
  AND MONTH(Date) = p_Month AND YEAR(Date) = p_Year
  AND CAST(TotalAmount AS CHAR) LIKE CONCAT('%', p_Number, '%') ORDER BY Date, Number //
CREATE PROCEDURE OtherTrans_SearchByDetailAmount(p_TransTypeID VARCHAR(4000), p_Month INT, p_Year INT, p_Number VARCHAR(255))
  SELECT * FROM OtherTransView h WHERE FIND_IN_SET(TransTypeID, REPLACE(p_TransTypeID, ' ', '')) > 0
  AND MONTH(Date) = p_Month AND YEAR(Date) = p_Year
  AND EXISTS (SELECT 1 FROM OtherTransDetail d WHERE d.OtherTransID = h.ID AND CAST(d.Amount AS CHAR) LIKE CONCAT('%', p_Number, '%'))
  ORDER BY Date, Number //
CREATE PROCEDURE OtherTrans_SearchByDescription(p_TransTypeID VARCHAR(4000), p_Month INT, p_Year INT, p_Number VARCHAR(255))
  SELECT * FROM OtherTransView WHERE FIND_IN_SET(TransTypeID, REPLACE(p_TransTypeID, ' ', '')) > 0
  AND MONTH(Date) = p_Month AND YEAR(Date) = p_Year
  AND Description LIKE CONCAT('%', p_Number, '%') ORDER BY Date, Number //
CREATE PROCEDURE OtherTrans_SearchByDetailDescription(p_TransTypeID VARCHAR(4000), p_Month INT, p_Year INT, p_Number VARCHAR(255))
  SELECT * FROM OtherTransView h WHERE FIND_IN_SET(TransTypeID, REPLACE(p_TransTypeID, ' ', '')) > 0
  AND MONTH(Date) = p_Month AND YEAR(Date) = p_Year
  AND EXISTS (SELECT 1 FROM OtherTransDetail d WHERE d.OtherTransID = h.ID AND d.Description LIKE CONCAT('%', p_Number, '%'))
  ORDER BY Date, Number //
CREATE PROCEDURE OtherTrans_SearchAll(p_TransTypeID VARCHAR(4000), p_Month INT, p_Year INT, p_Number VARCHAR(255))
  SELECT * FROM OtherTransView h WHERE FIND_IN_SET(TransTypeID, REPLACE(p_TransTypeID, ' ', '')) > 0
  AND MONTH(Date) = p_Month AND YEAR(Date) = p_Year
  AND (Number LIKE CONCAT('%', p_Number, '%') OR ObjectName LIKE CONCAT('%', p_Number, '%')
    OR Description LIKE CONCAT('%', p_Number, '%') OR CAST(TotalAmount AS CHAR) LIKE CONCAT('%', p_Number, '%')
    OR EXISTS (SELECT 1 FROM OtherTransDetail d WHERE d.OtherTransID = h.ID
      AND (d.Description LIKE CONCAT('%', p_Number, '%') OR CAST(d.Amount AS CHAR) LIKE CONCAT('%', p_Number, '%'))))
  ORDER BY Date, Number //

-- Posting lines.
CREATE PROCEDURE OtherTransDetail_GetList()
  SELECT * FROM OtherTransDetail ORDER BY OtherTransID, ID //
CREATE PROCEDURE OtherTransDetail_ListByOtherTransID(p_OtherTransID VARCHAR(50))
  SELECT * FROM OtherTransDetail WHERE OtherTransID = p_OtherTransID ORDER BY ID //
CREATE PROCEDURE OtherTransDetail_GetByKey(p_ID VARCHAR(50))
  SELECT * FROM OtherTransDetail WHERE ID = p_ID //
CREATE PROCEDURE OtherTransDetail_AddNew(p_ID VARCHAR(50), p_OtherTransID VARCHAR(50), p_Description VARCHAR(500),
    p_CurrencyID VARCHAR(10), p_Amount DOUBLE, p_ConvertedAmount DOUBLE,
    p_DebitAccount VARCHAR(20), p_DebitDetail1 VARCHAR(50), p_DebitDetail2 VARCHAR(50),
    p_CreditAccount VARCHAR(20), p_CreditDetail1 VARCHAR(50), p_CreditDetail2 VARCHAR(50),
    p_TaxAccount VARCHAR(20), p_TaxDetail1 VARCHAR(50), p_TaxDetail2 VARCHAR(50),
    p_TaxAmount DOUBLE, p_TaxConvertedAmount DOUBLE, p_RefID VARCHAR(50))
  INSERT INTO OtherTransDetail (ID, OtherTransID, Description, CurrencyID, Amount, ConvertedAmount,
    DebitAccount, DebitDetail1, DebitDetail2, CreditAccount, CreditDetail1, CreditDetail2,
    TaxAccount, TaxDetail1, TaxDetail2, TaxAmount, TaxConvertedAmount, RefID)
  VALUES (p_ID, p_OtherTransID, p_Description, p_CurrencyID, p_Amount, p_ConvertedAmount,
    p_DebitAccount, p_DebitDetail1, p_DebitDetail2, p_CreditAccount, p_CreditDetail1, p_CreditDetail2,
    p_TaxAccount, p_TaxDetail1, p_TaxDetail2, p_TaxAmount, p_TaxConvertedAmount, p_RefID) //
CREATE PROCEDURE OtherTransDetail_Update(p_ID VARCHAR(50), p_OtherTransID VARCHAR(50), p_Description VARCHAR(500),
    p_CurrencyID VARCHAR(10), p_Amount DOUBLE, p_ConvertedAmount DOUBLE,
    p_DebitAccount VARCHAR(20), p_DebitDetail1 VARCHAR(50), p_DebitDetail2 VARCHAR(50),
    p_CreditAccount VARCHAR(20), p_CreditDetail1 VARCHAR(50), p_CreditDetail2 VARCHAR(50),
    p_TaxAccount VARCHAR(20), p_TaxDetail1 VARCHAR(50), p_TaxDetail2 VARCHAR(50),
    p_TaxAmount DOUBLE, p_TaxConvertedAmount DOUBLE, p_RefID VARCHAR(50))
  UPDATE OtherTransDetail SET OtherTransID = p_OtherTransID, Description = p_Description, CurrencyID = p_CurrencyID,
    Amount = p_Amount, ConvertedAmount = p_ConvertedAmount,
    DebitAccount = p_DebitAccount, DebitDetail1 = p_DebitDetail1, DebitDetail2 = p_DebitDetail2,
    CreditAccount = p_CreditAccount, CreditDetail1 = p_CreditDetail1, CreditDetail2 = p_CreditDetail2,
    TaxAccount = p_TaxAccount, TaxDetail1 = p_TaxDetail1, TaxDetail2 = p_TaxDetail2,
    TaxAmount = p_TaxAmount, TaxConvertedAmount = p_TaxConvertedAmount, RefID = p_RefID WHERE ID = p_ID //
CREATE PROCEDURE OtherTransDetail_Save(p_ID VARCHAR(50), p_OtherTransID VARCHAR(50), p_Description VARCHAR(500),
    p_CurrencyID VARCHAR(10), p_Amount DOUBLE, p_ConvertedAmount DOUBLE,
    p_DebitAccount VARCHAR(20), p_DebitDetail1 VARCHAR(50), p_DebitDetail2 VARCHAR(50),
    p_CreditAccount VARCHAR(20), p_CreditDetail1 VARCHAR(50), p_CreditDetail2 VARCHAR(50),
    p_TaxAccount VARCHAR(20), p_TaxDetail1 VARCHAR(50), p_TaxDetail2 VARCHAR(50),
    p_TaxAmount DOUBLE, p_TaxConvertedAmount DOUBLE, p_RefID VARCHAR(50))
  REPLACE INTO OtherTransDetail (ID, OtherTransID, Description, CurrencyID, Amount, ConvertedAmount,
    DebitAccount, DebitDetail1, DebitDetail2, CreditAccount, CreditDetail1, CreditDetail2,
    TaxAccount, TaxDetail1, TaxDetail2, TaxAmount, TaxConvertedAmount, RefID)
  VALUES (p_ID, p_OtherTransID, p_Description, p_CurrencyID, p_Amount, p_ConvertedAmount,
    p_DebitAccount, p_DebitDetail1, p_DebitDetail2, p_CreditAccount, p_CreditDetail1, p_CreditDetail2,
    p_TaxAccount, p_TaxDetail1, p_TaxDetail2, p_TaxAmount, p_TaxConvertedAmount, p_RefID) //
CREATE PROCEDURE OtherTransDetail_Delete(p_ID VARCHAR(50))
  DELETE FROM OtherTransDetail WHERE ID = p_ID //
CREATE PROCEDURE OtherTransDetail_DeleteByOtherTransID(p_OtherTransID VARCHAR(50))
  DELETE FROM OtherTransDetail WHERE OtherTransID = p_OtherTransID //
-- The sums of the voucher's lines that post to one account and its objects; no object given
-- matches lines without one.
CREATE PROCEDURE OtherTransDetail_GetSumDebitAmount(p_OtherTransID VARCHAR(50), p_DebitAccount VARCHAR(20),
    p_DebitDetail1 VARCHAR(50), p_DebitDetail2 VARCHAR(50))
  SELECT COALESCE(SUM(Amount), 0) FROM OtherTransDetail WHERE OtherTransID = p_OtherTransID
  AND DebitAccount = p_DebitAccount AND COALESCE(DebitDetail1, '') = COALESCE(p_DebitDetail1, '')
  AND COALESCE(DebitDetail2, '') = COALESCE(p_DebitDetail2, '') //
CREATE PROCEDURE OtherTransDetail_GetSumCreditAmount(p_OtherTransID VARCHAR(50), p_CreditAccount VARCHAR(20),
    p_CreditDetail1 VARCHAR(50), p_CreditDetail2 VARCHAR(50))
  SELECT COALESCE(SUM(Amount), 0) FROM OtherTransDetail WHERE OtherTransID = p_OtherTransID
  AND CreditAccount = p_CreditAccount AND COALESCE(CreditDetail1, '') = COALESCE(p_CreditDetail1, '')
  AND COALESCE(CreditDetail2, '') = COALESCE(p_CreditDetail2, '') //
CREATE PROCEDURE OtherTransDetail_GetSumTaxAmount(p_OtherTransID VARCHAR(50), p_TaxAccount VARCHAR(20),
    p_TaxDetail1 VARCHAR(50), p_TaxDetail2 VARCHAR(50))
  SELECT COALESCE(SUM(TaxAmount), 0) FROM OtherTransDetail WHERE OtherTransID = p_OtherTransID
  AND TaxAccount = p_TaxAccount AND COALESCE(TaxDetail1, '') = COALESCE(p_TaxDetail1, '')
  AND COALESCE(TaxDetail2, '') = COALESCE(p_TaxDetail2, '') //

-- VAT invoices recorded on a voucher.
CREATE PROCEDURE OtherTransVatInvoice_GetList()
  SELECT * FROM OtherTransVatInvoice ORDER BY OtherTransID, ID //
CREATE PROCEDURE OtherTransVatInvoice_ListByOtherTransID(p_OtherTransID VARCHAR(50))
  SELECT * FROM OtherTransVatInvoice WHERE OtherTransID = p_OtherTransID ORDER BY ID //
CREATE PROCEDURE OtherTransVatInvoice_GetByKey(p_ID VARCHAR(50))
  SELECT * FROM OtherTransVatInvoice WHERE ID = p_ID //
CREATE PROCEDURE OtherTransVatInvoice_AddNew(p_ID VARCHAR(50), p_OtherTransID VARCHAR(50), p_Serial VARCHAR(50),
    p_InvoiceNumber VARCHAR(50), p_InvoiceDate DATETIME, p_ObjectName VARCHAR(255), p_TaxCode VARCHAR(50),
    p_Description VARCHAR(500), p_Amount DOUBLE, p_TaxRate DOUBLE, p_TaxAmount DOUBLE)
  INSERT INTO OtherTransVatInvoice (ID, OtherTransID, Serial, InvoiceNumber, InvoiceDate, ObjectName, TaxCode,
    Description, Amount, TaxRate, TaxAmount)
  VALUES (p_ID, p_OtherTransID, p_Serial, p_InvoiceNumber, p_InvoiceDate, p_ObjectName, p_TaxCode,
    p_Description, p_Amount, p_TaxRate, p_TaxAmount) //
CREATE PROCEDURE OtherTransVatInvoice_Update(p_ID VARCHAR(50), p_OtherTransID VARCHAR(50), p_Serial VARCHAR(50),
    p_InvoiceNumber VARCHAR(50), p_InvoiceDate DATETIME, p_ObjectName VARCHAR(255), p_TaxCode VARCHAR(50),
    p_Description VARCHAR(500), p_Amount DOUBLE, p_TaxRate DOUBLE, p_TaxAmount DOUBLE)
  UPDATE OtherTransVatInvoice SET OtherTransID = p_OtherTransID, Serial = p_Serial, InvoiceNumber = p_InvoiceNumber,
    InvoiceDate = p_InvoiceDate, ObjectName = p_ObjectName, TaxCode = p_TaxCode, Description = p_Description,
    Amount = p_Amount, TaxRate = p_TaxRate, TaxAmount = p_TaxAmount WHERE ID = p_ID //
CREATE PROCEDURE OtherTransVatInvoice_Save(p_ID VARCHAR(50), p_OtherTransID VARCHAR(50), p_Serial VARCHAR(50),
    p_InvoiceNumber VARCHAR(50), p_InvoiceDate DATETIME, p_ObjectName VARCHAR(255), p_TaxCode VARCHAR(50),
    p_Description VARCHAR(500), p_Amount DOUBLE, p_TaxRate DOUBLE, p_TaxAmount DOUBLE)
  REPLACE INTO OtherTransVatInvoice (ID, OtherTransID, Serial, InvoiceNumber, InvoiceDate, ObjectName, TaxCode,
    Description, Amount, TaxRate, TaxAmount)
  VALUES (p_ID, p_OtherTransID, p_Serial, p_InvoiceNumber, p_InvoiceDate, p_ObjectName, p_TaxCode,
    p_Description, p_Amount, p_TaxRate, p_TaxAmount) //
CREATE PROCEDURE OtherTransVatInvoice_Delete(p_ID VARCHAR(50))
  DELETE FROM OtherTransVatInvoice WHERE ID = p_ID //
CREATE PROCEDURE OtherTransVatInvoice_DeleteByOtherTransID(p_OtherTransID VARCHAR(50))
  DELETE FROM OtherTransVatInvoice WHERE OtherTransID = p_OtherTransID //
DELIMITER ;
