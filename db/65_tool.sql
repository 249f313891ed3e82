-- Tools and deferred expenses. A tool's value is apportioned in equal monthly parts over its
-- months from its start date; ToolEntries holds the parts apportioned, one row per tool and month,
-- and posts them. Tool_balance holds what was apportioned before a year. Deferred expenses keep
-- the same scheme in DE_balance (with their months and accounts) and DE_depEntries.
DROP TABLE IF EXISTS ApportionType;
CREATE TABLE ApportionType (
  ID INT NOT NULL PRIMARY KEY,
  Name VARCHAR(255) NULL
);

DROP TABLE IF EXISTS Tool;
CREATE TABLE Tool (
  ID VARCHAR(50) NOT NULL PRIMARY KEY,
  Name VARCHAR(255) NULL,
  ApportionTypeID INT NULL,
  StartDate DATE NULL,
  Amount DOUBLE NOT NULL DEFAULT 0,
  Months INT NOT NULL DEFAULT 1,
  DebitAccountID VARCHAR(20) NULL,
  CreditAccountID VARCHAR(20) NULL,
  CurrencyID VARCHAR(10) NULL,
  HideYear INT NULL
);

-- The expense accounts a tool is charged to, with the rate each bears.
DROP TABLE IF EXISTS ApportionTool;
CREATE TABLE ApportionTool (
  ID VARCHAR(50) NOT NULL PRIMARY KEY,
  ProductID VARCHAR(50) NULL,
  AccountID VARCHAR(20) NULL,
  Rate DOUBLE NOT NULL DEFAULT 0
);

DROP TABLE IF EXISTS Tool_balance;
CREATE TABLE Tool_balance (
  ProductID VARCHAR(50) NOT NULL,
  Year INT NOT NULL,
  Amount DOUBLE NOT NULL DEFAULT 0,
  ProgAppValue DOUBLE NOT NULL DEFAULT 0,
  PRIMARY KEY (ProductID, Year)
);

DROP TABLE IF EXISTS ToolEntries;
CREATE TABLE ToolEntries (
  ID VARCHAR(50) NOT NULL,
  Month INT NOT NULL,
  Year INT NOT NULL,
  `Date` DATE NULL,
  Number VARCHAR(50) NULL,
  Description VARCHAR(255) NULL,
  DebitAccountID VARCHAR(20) NULL,
  CreditAccountID VARCHAR(20) NULL,
  CurrencyID VARCHAR(10) NULL,
  Amount DOUBLE NOT NULL DEFAULT 0,
  ConvertedAmount DOUBLE NOT NULL DEFAULT 0,
  PRIMARY KEY (ID, Month, Year)
);

DROP TABLE IF EXISTS StopApportionTool;
CREATE TABLE StopApportionTool (
  ProductID VARCHAR(50) NOT NULL PRIMARY KEY,
  StopDate DATE NULL,
  Description VARCHAR(255) NULL
);

DROP TABLE IF EXISTS DamageTool;
CREATE TABLE DamageTool (
  ProductID VARCHAR(50) NOT NULL PRIMARY KEY,
  DamageDate DATE NULL,
  Description VARCHAR(255) NULL
);

DROP TABLE IF EXISTS DE_balance;
CREATE TABLE DE_balance (
  DEID VARCHAR(50) NOT NULL,
  Year INT NOT NULL,
  Name VARCHAR(255) NULL,
  Amount DOUBLE NOT NULL DEFAULT 0,
  ProgAppValue DOUBLE NOT NULL DEFAULT 0,
  Months INT NOT NULL DEFAULT 1,
  DebitAccountID VARCHAR(20) NULL,
  CreditAccountID VARCHAR(20) NULL,
  CurrencyID VARCHAR(10) NULL,
  PRIMARY KEY (DEID, Year)
);

DROP TABLE IF EXISTS DE_depEntries;
CREATE TABLE DE_depEntries (
  ID VARCHAR(50) NOT NULL,
  Month INT NOT NULL,
  Year INT NOT NULL,
  `Date` DATE NULL,
  Number VARCHAR(50) NULL,
  Description VARCHAR(255) NULL,
  DebitAccountID VARCHAR(20) NULL,
  CreditAccountID VARCHAR(20) NULL,
  CurrencyID VARCHAR(10) NULL,
  Amount DOUBLE NOT NULL DEFAULT 0,
  ConvertedAmount DOUBLE NOT NULL DEFAULT 0,
  PRIMARY KEY (ID, Month, Year)
);

DROP PROCEDURE IF EXISTS usp_ApportionType_GetAction;
DROP PROCEDURE IF EXISTS usp_ApportionType_GetItemByKey;
DROP PROCEDURE IF EXISTS usp_ApportionType_InsertEntity;
DROP PROCEDURE IF EXISTS usp_ApportionType_UpdateEntity;
DROP PROCEDURE IF EXISTS usp_ApportionType_SaveEntity;
DROP PROCEDURE IF EXISTS usp_ApportionType_DeleteEntity;
DROP PROCEDURE IF EXISTS ToolGetAll;
DROP PROCEDURE IF EXISTS ToolListData;
DROP PROCEDURE IF EXISTS ToolGetByKeyArr;
DROP PROCEDURE IF EXISTS ToolAddNew;
DROP PROCEDURE IF EXISTS ToolUpdate;
DROP PROCEDURE IF EXISTS ToolSave;
DROP PROCEDURE IF EXISTS ToolDelete;
DROP PROCEDURE IF EXISTS ToolGetAllAssetApportion;
DROP PROCEDURE IF EXISTS usp_ApportionTool_GetAction;
DROP PROCEDURE IF EXISTS usp_ApportionTool_GetItemByKey;
DROP PROCEDURE IF EXISTS usp_ApportionTool_InsertEntity;
DROP PROCEDURE IF EXISTS usp_ApportionTool_UpdateEntity;
DROP PROCEDURE IF EXISTS usp_ApportionTool_SaveEntity;
DROP PROCEDURE IF EXISTS usp_ApportionTool_DeleteEntity;
DROP PROCEDURE IF EXISTS usp_ApportionTool_DeleteByProductID;
DROP PROCEDURE IF EXISTS usp_ApportionTool_ListByProductID;
DROP PROCEDURE IF EXISTS Tool_balanceGetAll;
DROP PROCEDURE IF EXISTS Tool_balanceGetByKey;
DROP PROCEDURE IF EXISTS Tool_balanceAddNew;
DROP PROCEDURE IF EXISTS Tool_balanceUpdate;
DROP PROCEDURE IF EXISTS Tool_balanceSave;
DROP PROCEDURE IF EXISTS Tool_balanceDelete;
DROP PROCEDURE IF EXISTS Tool_balanceGetApportionValue;
DROP PROCEDURE IF EXISTS Tool_balanceGetProgAppValue;
DROP PROCEDURE IF EXISTS Tool_balanceGetTotalAppValue;
DROP PROCEDURE IF EXISTS ToolEntries_SelectAll;
DROP PROCEDURE IF EXISTS ToolEntries_SelectByKey;
DROP PROCEDURE IF EXISTS ToolEntries_InsertNew;
DROP PROCEDURE IF EXISTS ToolEntries_UpdateByKey;
DROP PROCEDURE IF EXISTS ToolEntries_SaveInsertUpdate;
DROP PROCEDURE IF EXISTS ToolEntries_DeleteByKey;
DROP PROCEDURE IF EXISTS ToolEntries_SelectByMonthYear;
DROP PROCEDURE IF EXISTS ToolEntries_DeleteByMonthYear;
DROP PROCEDURE IF EXISTS StopApportionTool_ArrayListALL;
DROP PROCEDURE IF EXISTS StopApportionTool_ListAllInTimePeriod;
DROP PROCEDURE IF EXISTS StopApportionTool_GetItemByKey;
DROP PROCEDURE IF EXISTS StopApportionTool_AddStopApportionTool;
DROP PROCEDURE IF EXISTS StopApportionTool_UpdateStopApportionTool;
DROP PROCEDURE IF EXISTS StopApportionTool_SaveStopApportionTool;
DROP PROCEDURE IF EXISTS StopApportionTool_DeleteStopApportionTool;
DROP PROCEDURE IF EXISTS DamageTool_SelectAll;
DROP PROCEDURE IF EXISTS DamageTool_SelectByKey;
DROP PROCEDURE IF EXISTS DamageTool_Insert;
DROP PROCEDURE IF EXISTS DamageTool_Update;
DROP PROCEDURE IF EXISTS DamageTool_Save;
DROP PROCEDURE IF EXISTS DamageTool_Delete;
DROP PROCEDURE IF EXISTS DE_balance_SelectAll;
DROP PROCEDURE IF EXISTS DE_balance_SelectByKey;
DROP PROCEDURE IF EXISTS DE_balance_Insert;
DROP PROCEDURE IF EXISTS DE_balance_Update;
DROP PROCEDURE IF EXISTS DE_balance_Save;
DROP PROCEDURE IF EXISTS DE_balance_Delete;
DROP PROCEDURE IF EXISTS EIP_GetApportionValueByMonth_Year;
DROP PROCEDURE IF EXISTS EIP_GetProgressiveAppValueByMonth_Year;
DROP PROCEDURE IF EXISTS EIP_GetTotalAppValueByMonth_Year;
DROP PROCEDURE IF EXISTS DE_depEntries_SelectAll;
DROP PROCEDURE IF EXISTS DE_depEntries_SelectByKey;
DROP PROCEDURE IF EXISTS DE_depEntries_Insert;
DROP PROCEDURE IF EXISTS DE_depEntries_Update;
DROP PROCEDURE IF EXISTS DE_depEntries_Save;
DROP PROCEDURE IF EXISTS DE_depEntries_Delete;
DROP PROCEDURE IF EXISTS EIP_ListDE_depEntriesByByMonth_Year;
DROP PROCEDURE IF EXISTS EIP_DeleteDE_depEntriesByByMonth_Year;
DELIMITER //
-- Apportion types.
CREATE PROCEDURE usp_ApportionType_GetAction()
  SELECT * FROM ApportionType ORDER BY ID //
CREATE PROCEDURE usp_ApportionType_GetItemByKey(p_ID INT)
  SELECT * FROM ApportionType WHERE ID = p_ID //
CREATE PROCEDURE usp_ApportionType_InsertEntity(p_ID INT, p_Name VARCHAR(255))
  INSERT INTO ApportionType (ID, Name) VALUES (p_ID, p_Name) //
CREATE PROCEDURE usp_ApportionType_UpdateEntity(p_ID INT, p_Name VARCHAR(255))
  UPDATE ApportionType SET Name = p_Name WHERE ID = p_ID //
CREATE PROCEDURE usp_ApportionType_SaveEntity(p_ID INT, p_Name VARCHAR(255))
  INSERT INTO ApportionType (ID, Name) VALUES (p_ID, p_Name)
  ON DUPLICATE KEY UPDATE Name = p_Name //
CREATE PROCEDURE usp_ApportionType_DeleteEntity(p_ID INT)
  DELETE FROM ApportionType WHERE ID = p_ID //

-- Tools.
CREATE PROCEDURE ToolGetAll()
  SELECT * FROM Tool ORDER BY ID //
-- The tools not hidden in the year: a tool is hidden from its HideYear on (none when 0 or NULL).
CREATE PROCEDURE ToolListData(p_HideYear INT)
  SELECT * FROM Tool WHERE COALESCE(HideYear, 0) = 0 OR HideYear > p_HideYear ORDER BY ID //
CREATE PROCEDURE ToolGetByKeyArr(p_ID VARCHAR(50))
  SELECT * FROM Tool WHERE ID = p_ID //
CREATE PROCEDURE ToolAddNew(p_ID VARCHAR(50), p_Name VARCHAR(255), p_ApportionTypeID INT, p_StartDate DATE,
    p_Amount DOUBLE, p_Months INT, p_DebitAccountID VARCHAR(20), p_CreditAccountID VARCHAR(20),
    p_CurrencyID VARCHAR(10), p_HideYear INT)
  INSERT INTO Tool (ID, Name, ApportionTypeID, StartDate, Amount, Months, DebitAccountID, CreditAccountID, CurrencyID, HideYear)
  VALUES (p_ID, p_Name, p_ApportionTypeID, p_StartDate, p_Amount, p_Months, p_DebitAccountID, p_CreditAccountID, p_CurrencyID, p_HideYear) //
CREATE PROCEDURE ToolUpdate(p_ID VARCHAR(50), p_Name VARCHAR(255), p_ApportionTypeID INT, p_StartDate DATE,
    p_Amount DOUBLE, p_Months INT, p_DebitAccountID VARCHAR(20), p_CreditAccountID VARCHAR(20),
    p_CurrencyID VARCHAR(10), p_HideYear INT)
  UPDATE Tool SET Name = p_Name, ApportionTypeID = p_ApportionTypeID, StartDate = p_StartDate, Amount = p_Amount,
    Months = p_Months, DebitAccountID = p_DebitAccountID, CreditAccountID = p_CreditAccountID,
    CurrencyID = p_CurrencyID, HideYear = p_HideYear
  WHERE ID = p_ID //
CREATE PROCEDURE ToolSave(p_ID VARCHAR(50), p_Name VARCHAR(255), p_ApportionTypeID INT, p_StartDate DATE,
    p_Amount DOUBLE, p_Months INT, p_DebitAccountID VARCHAR(20), p_CreditAccountID VARCHAR(20),
    p_CurrencyID VARCHAR(10), p_HideYear INT)
  INSERT INTO Tool (ID, Name, ApportionTypeID, StartDate, Amount, Months, DebitAccountID, CreditAccountID, CurrencyID, HideYear)
  VALUES (p_ID, p_Name, p_ApportionTypeID, p_StartDate, p_Amount, p_Months, p_DebitAccountID, p_CreditAccountID, p_CurrencyID, p_HideYear)
  ON DUPLICATE KEY UPDATE Name = p_Name, ApportionTypeID = p_ApportionTypeID, StartDate = p_StartDate, Amount = p_Amount,
    Months = p_Months, DebitAccountID = p_DebitAccountID, CreditAccountID = p_CreditAccountID,
    CurrencyID = p_CurrencyID, HideYear = p_HideYear //
CREATE PROCEDURE ToolDelete(p_ID VARCHAR(50))
  DELETE FROM Tool WHERE ID = p_ID //
-- The tools to apportion in a month, shaped as ToolEntries rows: those started by the month's end,
-- not stopped or damaged by then, with value left after what was apportioned before the month
-- (the year's opening Tool_balance plus the year's earlier entries). Each takes Amount / Months,
-- or the rest when less is left.
CREATE PROCEDURE ToolGetAllAssetApportion(p_Month INT, p_Year INT)
BEGIN
  DECLARE monthEnd DATE DEFAULT LAST_DAY(MAKEDATE(p_Year, 1) + INTERVAL (p_Month - 1) MONTH);
  SELECT t.ID, p_Month AS Month, p_Year AS Year, monthEnd AS `Date`, t.Name AS Description,
         t.DebitAccountID, t.CreditAccountID, t.CurrencyID,
         LEAST(t.Amount / t.Months, t.Amount - t.Done) AS Amount,
         LEAST(t.Amount / t.Months, t.Amount - t.Done) AS ConvertedAmount
  FROM (SELECT Tool.*,
               COALESCE((SELECT b.ProgAppValue FROM Tool_balance b WHERE b.ProductID = Tool.ID AND b.Year = p_Year), 0)
             + COALESCE((SELECT SUM(e.Amount) FROM ToolEntries e
                         WHERE e.ID = Tool.ID AND e.Year = p_Year AND e.Month < p_Month), 0) AS Done
        FROM Tool) t
  WHERE t.StartDate <= monthEnd AND t.Done < t.Amount
    AND NOT EXISTS (SELECT 1 FROM StopApportionTool s WHERE s.ProductID = t.ID AND s.StopDate <= monthEnd)
    AND NOT EXISTS (SELECT 1 FROM DamageTool d WHERE d.ProductID = t.ID AND d.DamageDate <= monthEnd)
  ORDER BY t.ID;
END //

-- The expense accounts of a tool.
CREATE PROCEDURE usp_ApportionTool_GetAction()
  SELECT * FROM ApportionTool ORDER BY ID //
CREATE PROCEDURE usp_ApportionTool_GetItemByKey(p_ID VARCHAR(50))
  SELECT * FROM ApportionTool WHERE ID = p_ID //
CREATE PROCEDURE usp_ApportionTool_InsertEntity(p_ID VARCHAR(50), p_ProductID VARCHAR(50), p_AccountID VARCHAR(20), p_Rate DOUBLE)
  INSERT INTO ApportionTool (ID, ProductID, AccountID, Rate) VALUES (p_ID, p_ProductID, p_AccountID, p_Rate) //
CREATE PROCEDURE usp_ApportionTool_UpdateEntity(p_ID VARCHAR(50), p_ProductID VARCHAR(50), p_AccountID VARCHAR(20), p_Rate DOUBLE)
  UPDATE ApportionTool SET ProductID = p_ProductID, AccountID = p_AccountID, Rate = p_Rate WHERE ID = p_ID //
CREATE PROCEDURE usp_ApportionTool_SaveEntity(p_ID VARCHAR(50), p_ProductID VARCHAR(50), p_AccountID VARCHAR(20), p_Rate DOUBLE)
  INSERT INTO ApportionTool (ID, ProductID, AccountID, Rate) VALUES (p_ID, p_ProductID, p_AccountID, p_Rate)
  ON DUPLICATE KEY UPDATE ProductID = p_ProductID, AccountID = p_AccountID, Rate = p_Rate //
CREATE PROCEDURE usp_ApportionTool_DeleteEntity(p_ID VARCHAR(50))
  DELETE FROM ApportionTool WHERE ID = p_ID //
CREATE PROCEDURE usp_ApportionTool_DeleteByProductID(p_prmProductID VARCHAR(50))
  DELETE FROM ApportionTool WHERE ProductID = p_prmProductID //
CREATE PROCEDURE usp_ApportionTool_ListByProductID(p_prmProductID VARCHAR(50))
  SELECT * FROM ApportionTool WHERE ProductID = p_prmProductID ORDER BY ID //

-- Tool balances: a tool's value and what was apportioned of it before the year.
CREATE PROCEDURE Tool_balanceGetAll()
  SELECT * FROM Tool_balance ORDER BY ProductID, Year //
CREATE PROCEDURE Tool_balanceGetByKey(p_ProductID VARCHAR(50), p_Year INT)
  SELECT * FROM Tool_balance WHERE ProductID = p_ProductID AND Year = p_Year //
CREATE PROCEDURE Tool_balanceAddNew(p_ProductID VARCHAR(50), p_Year INT, p_Amount DOUBLE, p_ProgAppValue DOUBLE)
  INSERT INTO Tool_balance (ProductID, Year, Amount, ProgAppValue) VALUES (p_ProductID, p_Year, p_Amount, p_ProgAppValue) //
CREATE PROCEDURE Tool_balanceUpdate(p_ProductID VARCHAR(50), p_Year INT, p_Amount DOUBLE, p_ProgAppValue DOUBLE)
  UPDATE Tool_balance SET Amount = p_Amount, ProgAppValue = p_ProgAppValue WHERE ProductID = p_ProductID AND Year = p_Year //
CREATE PROCEDURE Tool_balanceSave(p_ProductID VARCHAR(50), p_Year INT, p_Amount DOUBLE, p_ProgAppValue DOUBLE)
  INSERT INTO Tool_balance (ProductID, Year, Amount, ProgAppValue) VALUES (p_ProductID, p_Year, p_Amount, p_ProgAppValue)
  ON DUPLICATE KEY UPDATE Amount = p_Amount, ProgAppValue = p_ProgAppValue //
CREATE PROCEDURE Tool_balanceDelete(p_ProductID VARCHAR(50), p_Year INT)
  DELETE FROM Tool_balance WHERE ProductID = p_ProductID AND Year = p_Year //
-- What a tool's entries apportion in the month.
CREATE PROCEDURE Tool_balanceGetApportionValue(p_ProductID VARCHAR(50), p_Month INT, p_Year INT)
  SELECT COALESCE(SUM(Amount), 0) AS AppValue FROM ToolEntries
  WHERE ID = p_ProductID AND Month = p_Month AND Year = p_Year //
-- What is apportioned of a tool by the month's end: before the year, then the year's entries.
CREATE PROCEDURE Tool_balanceGetProgAppValue(p_ProductID VARCHAR(50), p_Month INT, p_Year INT)
  SELECT COALESCE((SELECT ProgAppValue FROM Tool_balance WHERE ProductID = p_ProductID AND Year = p_Year), 0)
       + COALESCE((SELECT SUM(Amount) FROM ToolEntries WHERE ID = p_ProductID AND Year = p_Year AND Month <= p_Month), 0)
       AS ProgAppValue //
-- What all tools apportion in the month.
CREATE PROCEDURE Tool_balanceGetTotalAppValue(p_Month INT, p_Year INT)
  SELECT COALESCE(SUM(Amount), 0) AS AppValue FROM ToolEntries WHERE Month = p_Month AND Year = p_Year //

-- Tool entries: one a tool and month.
CREATE PROCEDURE ToolEntries_SelectAll()
  SELECT * FROM ToolEntries ORDER BY Year, Month, ID //
CREATE PROCEDURE ToolEntries_SelectByKey(p_ID VARCHAR(50), p_Month INT, p_Year INT)
  SELECT * FROM ToolEntries WHERE ID = p_ID AND Month = p_Month AND Year = p_Year //
CREATE PROCEDURE ToolEntries_InsertNew(p_ID VARCHAR(50), p_Month INT, p_Year INT, p_Date DATE, p_Number VARCHAR(50),
    p_Description VARCHAR(255), p_DebitAccountID VARCHAR(20), p_CreditAccountID VARCHAR(20), p_CurrencyID VARCHAR(10),
    p_Amount DOUBLE, p_ConvertedAmount DOUBLE)
  INSERT INTO ToolEntries (ID, Month, Year, `Date`, Number, Description, DebitAccountID, CreditAccountID, CurrencyID, Amount, ConvertedAmount)
  VALUES (p_ID, p_Month, p_Year, p_Date, p_Number, p_Description, p_DebitAccountID, p_CreditAccountID, p_CurrencyID, p_Amount, p_ConvertedAmount) //
CREATE PROCEDURE ToolEntries_UpdateByKey(p_ID VARCHAR(50), p_Month INT, p_Year INT, p_Date DATE, p_Number VARCHAR(50),
    p_Description VARCHAR(255), p_DebitAccountID VARCHAR(20), p_CreditAccountID VARCHAR(20), p_CurrencyID VARCHAR(10),
    p_Amount DOUBLE, p_ConvertedAmount DOUBLE)
  UPDATE ToolEntries SET `Date` = p_Date, Number = p_Number, Description = p_Description, DebitAccountID = p_DebitAccountID,
    CreditAccountID = p_CreditAccountID, CurrencyID = p_CurrencyID, Amount = p_Amount, ConvertedAmount = p_ConvertedAmount
  WHERE ID = p_ID AND Month = p_Month AND Year = p_Year //
CREATE PROCEDURE ToolEntries_SaveInsertUpdate(p_ID VARCHAR(50), p_Month INT, p_Year INT, p_Date DATE, p_Number VARCHAR(50),
    p_Description VARCHAR(255), p_DebitAccountID VARCHAR(20), p_CreditAccountID VARCHAR(20), p_CurrencyID VARCHAR(10),
    p_Amount DOUBLE, p_ConvertedAmount DOUBLE)
  INSERT INTO ToolEntries (ID, Month, Year, `Date`, Number, Description, DebitAccountID, CreditAccountID, CurrencyID, Amount, ConvertedAmount)
  VALUES (p_ID, p_Month, p_Year, p_Date, p_Number, p_Description, p_DebitAccountID, p_CreditAccountID, p_CurrencyID, p_Amount, p_ConvertedAmount)
  ON DUPLICATE KEY UPDATE `Date` = p_Date, Number = p_Number, Description = p_Description, DebitAccountID = p_DebitAccountID,
    CreditAccountID = p_CreditAccountID, CurrencyID = p_CurrencyID, Amount = p_Amount, ConvertedAmount = p_ConvertedAmount //
CREATE PROCEDURE ToolEntries_DeleteByKey(p_ID VARCHAR(50), p_Month INT, p_Year INT)
  DELETE FROM ToolEntries WHERE ID = p_ID AND Month = p_Month AND Year = p_Year //
CREATE PROCEDURE ToolEntries_SelectByMonthYear(p_Month INT, p_Year INT)
  SELECT * FROM ToolEntries WHERE Month = p_Month AND Year = p_Year ORDER BY ID //
CREATE PROCEDURE ToolEntries_DeleteByMonthYear(p_Month INT, p_Year INT)
  DELETE FROM ToolEntries WHERE Month = p_Month AND Year = p_Year //

-- Tools whose apportionment stops from a date.
CREATE PROCEDURE StopApportionTool_ArrayListALL()
  SELECT * FROM StopApportionTool ORDER BY ProductID //
CREATE PROCEDURE StopApportionTool_ListAllInTimePeriod(p_fromDate DATE, p_toDate DATE)
  SELECT * FROM StopApportionTool WHERE StopDate BETWEEN p_fromDate AND p_toDate ORDER BY StopDate, ProductID //
CREATE PROCEDURE StopApportionTool_GetItemByKey(p_ProductID VARCHAR(50))
  SELECT * FROM StopApportionTool WHERE ProductID = p_ProductID //
CREATE PROCEDURE StopApportionTool_AddStopApportionTool(p_ProductID VARCHAR(50), p_StopDate DATE, p_Description VARCHAR(255))
  INSERT INTO StopApportionTool (ProductID, StopDate, Description) VALUES (p_ProductID, p_StopDate, p_Description) //
CREATE PROCEDURE StopApportionTool_UpdateStopApportionTool(p_ProductID VARCHAR(50), p_StopDate DATE, p_Description VARCHAR(255))
  UPDATE StopApportionTool SET StopDate = p_StopDate, Description = p_Description WHERE ProductID = p_ProductID //
CREATE PROCEDURE StopApportionTool_SaveStopApportionTool(p_ProductID VARCHAR(50), p_StopDate DATE, p_Description VARCHAR(255))
  INSERT INTO StopApportionTool (ProductID, StopDate, Description) VALUES (p_ProductID, p_StopDate, p_Description)
  ON DUPLICATE KEY UPDATE StopDate = p_StopDate, Description = p_Description //
CREATE PROCEDURE StopApportionTool_DeleteStopApportionTool(p_ProductID VARCHAR(50))
  DELETE FROM StopApportionTool WHERE ProductID = p_ProductID //

-- Damaged tools.
CREATE PROCEDURE DamageTool_SelectAll()
  SELECT * FROM DamageTool ORDER BY ProductID //
CREATE PROCEDURE DamageTool_SelectByKey(p_ProductID VARCHAR(50))
  SELECT * FROM DamageTool WHERE ProductID = p_ProductID //
CREATE PROCEDURE DamageTool_Insert(p_ProductID VARCHAR(50), p_DamageDate DATE, p_Description VARCHAR(255))
  INSERT INTO DamageTool (ProductID, DamageDate, Description) VALUES (p_ProductID, p_DamageDate, p_Description) //
CREATE PROCEDURE DamageTool_Update(p_ProductID VARCHAR(50), p_DamageDate DATE, p_Description VARCHAR(255))
  UPDATE DamageTool SET DamageDate = p_DamageDate, Description = p_Description WHERE ProductID = p_ProductID //
CREATE PROCEDURE DamageTool_Save(p_ProductID VARCHAR(50), p_DamageDate DATE, p_Description VARCHAR(255))
  INSERT INTO DamageTool (ProductID, DamageDate, Description) VALUES (p_ProductID, p_DamageDate, p_Description)
  ON DUPLICATE KEY UPDATE DamageDate = p_DamageDate, Description = p_Description //
CREATE PROCEDURE DamageTool_Delete(p_ProductID VARCHAR(50))
  DELETE FROM DamageTool WHERE ProductID = p_ProductID //

-- Deferred expense balances: an expense's value and what was apportioned of it before the year.
CREATE PROCEDURE DE_balance_SelectAll()
  SELECT * FROM DE_balance ORDER BY DEID, Year //
CREATE PROCEDURE DE_balance_SelectByKey(p_DEID VARCHAR(50), p_Year INT)
  SELECT * FROM DE_balance WHERE DEID = p_DEID AND Year = p_Year //
CREATE PROCEDURE DE_balance_Insert(p_DEID VARCHAR(50), p_Year INT, p_Name VARCHAR(255), p_Amount DOUBLE, p_ProgAppValue DOUBLE,
    p_Months INT, p_DebitAccountID VARCHAR(20), p_CreditAccountID VARCHAR(20), p_CurrencyID VARCHAR(10))
  INSERT INTO DE_balance (DEID, Year, Name, Amount, ProgAppValue, Months, DebitAccountID, CreditAccountID, CurrencyID)
  VALUES (p_DEID, p_Year, p_Name, p_Amount, p_ProgAppValue, p_Months, p_DebitAccountID, p_CreditAccountID, p_CurrencyID) //
CREATE PROCEDURE DE_balance_Update(p_DEID VARCHAR(50), p_Year INT, p_Name VARCHAR(255), p_Amount DOUBLE, p_ProgAppValue DOUBLE,
    p_Months INT, p_DebitAccountID VARCHAR(20), p_CreditAccountID VARCHAR(20), p_CurrencyID VARCHAR(10))
  UPDATE DE_balance SET Name = p_Name, Amount = p_Amount, ProgAppValue = p_ProgAppValue,
    Months = p_Months, DebitAccountID = p_DebitAccountID, CreditAccountID = p_CreditAccountID, CurrencyID = p_CurrencyID
  WHERE DEID = p_DEID AND Year = p_Year //
CREATE PROCEDURE DE_balance_Save(p_DEID VARCHAR(50), p_Year INT, p_Name VARCHAR(255), p_Amount DOUBLE, p_ProgAppValue DOUBLE,
    p_Months INT, p_DebitAccountID VARCHAR(20), p_CreditAccountID VARCHAR(20), p_CurrencyID VARCHAR(10))
  INSERT INTO DE_balance (DEID, Year, Name, Amount, ProgAppValue, Months, DebitAccountID, CreditAccountID, CurrencyID)
  VALUES (p_DEID, p_Year, p_Name, p_Amount, p_ProgAppValue, p_Months, p_DebitAccountID, p_CreditAccountID, p_CurrencyID)
  ON DUPLICATE KEY UPDATE Name = p_Name, Amount = p_Amount, ProgAppValue = p_ProgAppValue,
    Months = p_Months, DebitAccountID = p_DebitAccountID, CreditAccountID = p_CreditAccountID, CurrencyID = p_CurrencyID //
CREATE PROCEDURE DE_balance_Delete(p_DEID VARCHAR(50), p_Year INT)
  DELETE FROM DE_balance WHERE DEID = p_DEID AND Year = p_Year //
CREATE PROCEDURE EIP_GetApportionValueByMonth_Year(p_DEID VARCHAR(50), p_month INT, p_year INT)
  SELECT COALESCE(SUM(Amount), 0) AS AppValue FROM DE_depEntries
  WHERE ID = p_DEID AND Month = p_month AND Year = p_year //
CREATE PROCEDURE EIP_GetProgressiveAppValueByMonth_Year(p_DEID VARCHAR(50), p_month INT, p_year INT)
  SELECT COALESCE((SELECT ProgAppValue FROM DE_balance WHERE DEID = p_DEID AND Year = p_year), 0)
       + COALESCE((SELECT SUM(Amount) FROM DE_depEntries WHERE ID = p_DEID AND Year = p_year AND Month <= p_month), 0)
       AS ProgAppValue //
CREATE PROCEDURE EIP_GetTotalAppValueByMonth_Year(p_month INT, p_year INT)
  SELECT COALESCE(SUM(Amount), 0) AS AppValue FROM DE_depEntries WHERE Month = p_month AND Year = p_year //

-- Deferred expense entries: one an expense and month.
CREATE PROCEDURE DE_depEntries_SelectAll()
  SELECT * FROM DE_depEntries ORDER BY Year, Month, ID //
CREATE PROCEDURE DE_depEntries_SelectByKey(p_ID VARCHAR(50), p_Month INT, p_Year INT)
  SELECT * FROM DE_depEntries WHERE ID = p_ID AND Month = p_Month AND Year = p_Year //
CREATE PROCEDURE DE_depEntries_Insert(p_ID VARCHAR(50), p_Month INT, p_Year INT, p_Date DATE, p_Number VARCHAR(50),
    p_Description VARCHAR(255), p_DebitAccountID VARCHAR(20), p_CreditAccountID VARCHAR(20), p_CurrencyID VARCHAR(10),
    p_Amount DOUBLE, p_ConvertedAmount DOUBLE)
  INSERT INTO DE_depEntries (ID, Month, Year, `Date`, Number, Description, DebitAccountID, CreditAccountID, CurrencyID, Amount, ConvertedAmount)
  VALUES (p_ID, p_Month, p_Year, p_Date, p_Number, p_Description, p_DebitAccountID, p_CreditAccountID, p_CurrencyID, p_Amount, p_ConvertedAmount) //
CREATE PROCEDURE DE_depEntries_Update(p_ID VARCHAR(50), p_Month INT, p_Year INT, p_Date DATE, p_Number VARCHAR(50),
    p_Description VARCHAR(255), p_DebitAccountID VARCHAR(20), p_CreditAccountID VARCHAR(20), p_CurrencyID VARCHAR(10),
    p_Amount DOUBLE, p_ConvertedAmount DOUBLE)
  UPDATE DE_depEntries SET `Date` = p_Date, Number = p_Number, Description = p_Description, DebitAccountID = p_DebitAccountID,
    CreditAccountID = p_CreditAccountID, CurrencyID = p_CurrencyID, Amount = p_Amount, ConvertedAmount = p_ConvertedAmount
  WHERE ID = p_ID AND Month = p_Month AND Year = p_Year //
CREATE PROCEDURE DE_depEntries_Save(p_ID VARCHAR(50), p_Month INT, p_Year INT, p_Date DATE, p_Number VARCHAR(50),
    p_Description VARCHAR(255), p_DebitAccountID VARCHAR(20), p_CreditAccountID VARCHAR(20), p_CurrencyID VARCHAR(10),
    p_Amount DOUBLE, p_ConvertedAmount DOUBLE)
  INSERT INTO DE_depEntries (ID, Month, Year, `Date`, Number, Description, DebitAccountID, CreditAccountID, CurrencyID, Amount, ConvertedAmount)
  VALUES (p_ID, p_Month, p_Year, p_Date, p_Number, p_Description, p_DebitAccountID, p_CreditAccountID, p_CurrencyID, p_Amount, p_ConvertedAmount)
  ON DUPLICATE KEY UPDATE `Date` = p_Date, Number = p_Number, Description = p_Description, DebitAccountID = p_DebitAccountID,
    CreditAccountID = p_CreditAccountID, CurrencyID = p_CurrencyID, Amount = p_Amount, ConvertedAmount = p_ConvertedAmount //
CREATE PROCEDURE DE_depEntries_Delete(p_ID VARCHAR(50), p_Month INT, p_Year INT)
  DELETE FROM DE_depEntries WHERE ID = p_ID AND Month = p_Month AND Year = p_Year //
CREATE PROCEDURE EIP_ListDE_depEntriesByByMonth_Year(p_month INT, p_year INT)
  SELECT * FROM DE_depEntries WHERE Month = p_month AND Year = p_year ORDER BY ID //
CREATE PROCEDURE EIP_DeleteDE_depEntriesByByMonth_Year(p_month INT, p_year INT)
  DELETE FROM DE_depEntries WHERE Month = p_month AND Year = p_year //
DELIMITER ;
