-- Fixed assets: the assets, their yearly balances, depreciation entries, cost adjustments with
-- their reasons, increase reasons and liquidations. An asset is depreciated on a straight line:
-- OrgCost / LifeMonths a month, from the month of UsedDate for LifeMonths months, and not from
-- the month it is liquidated on, debiting its DebitAccountID and crediting its CreditAccountID.
DROP TABLE IF EXISTS FixedAsset;
CREATE TABLE FixedAsset (
  ID VARCHAR(20) NOT NULL PRIMARY KEY,
  Name VARCHAR(255) NULL,
  OrgCost DOUBLE NOT NULL DEFAULT 0,
  UsedDate DATE NULL,
  LifeMonths INT NOT NULL DEFAULT 0,
  DebitAccountID VARCHAR(20) NULL,
  CreditAccountID VARCHAR(20) NULL
);

-- The opening balance of an asset for a year: its cost and the depreciation accumulated before.
DROP TABLE IF EXISTS FA_balance;
CREATE TABLE FA_balance (
  FAID VARCHAR(20) NOT NULL,
  Year INT NOT NULL,
  OrgCost DOUBLE NOT NULL DEFAULT 0,
  DepValue DOUBLE NOT NULL DEFAULT 0,
  PRIMARY KEY (FAID, Year)
);

-- One depreciation posting of a month: debit the expense account, credit accumulated depreciation.
DROP TABLE IF EXISTS FA_depEntries;
CREATE TABLE FA_depEntries (
  ID INT NOT NULL PRIMARY KEY,
  Month INT NOT NULL,
  Year INT NOT NULL,
  Number VARCHAR(20) NULL,
  Description VARCHAR(255) NULL,
  FAID VARCHAR(20) NULL,
  DebitAccountID VARCHAR(20) NULL,
  CreditAccountID VARCHAR(20) NULL,
  CurrencyID VARCHAR(10) NULL,
  Amount DOUBLE NOT NULL DEFAULT 0,
  ConvertedAmount DOUBLE NOT NULL DEFAULT 0
);

DROP TABLE IF EXISTS FACostAdjustedReason;
CREATE TABLE FACostAdjustedReason (
  ID INT NOT NULL PRIMARY KEY,
  Name VARCHAR(255) NULL
);

DROP TABLE IF EXISTS FAIncreasedReason;
CREATE TABLE FAIncreasedReason (
  ID VARCHAR(20) NOT NULL PRIMARY KEY,
  Name VARCHAR(255) NULL
);

-- A change of an asset's cost on a date: an increase or a decrease.
DROP TABLE IF EXISTS FACostAdjustment;
CREATE TABLE FACostAdjustment (
  ID VARCHAR(20) NOT NULL PRIMARY KEY,
  Number VARCHAR(20) NULL,
  DateAdjustment DATE NULL,
  FAID VARCHAR(20) NULL,
  ReasonID INT NULL,
  AmountIncreased DOUBLE NOT NULL DEFAULT 0,
  AmountDecreased DOUBLE NOT NULL DEFAULT 0,
  Description VARCHAR(255) NULL
);

-- An asset is liquidated once.
DROP TABLE IF EXISTS FALiquidation;
CREATE TABLE FALiquidation (
  ID VARCHAR(20) NOT NULL PRIMARY KEY,
  Number VARCHAR(20) NULL,
  LiquidationDate DATE NULL,
  FAID VARCHAR(20) NOT NULL UNIQUE,
  Description VARCHAR(255) NULL
);

DROP FUNCTION IF EXISTS FA_depToMonth;
DROP PROCEDURE IF EXISTS pr_Ass_FixedAsset_List;
DROP PROCEDURE IF EXISTS pr_Ass_FixedAsset_SelectByPK;
DROP PROCEDURE IF EXISTS pr_Ass_FixedAsset_Add;
DROP PROCEDURE IF EXISTS pr_Ass_FixedAsset_Update;
DROP PROCEDURE IF EXISTS pr_Ass_FixedAsset_Save;
DROP PROCEDURE IF EXISTS pr_Ass_FixedAsset_Delete;
DROP PROCEDURE IF EXISTS pr_Ass_FixedAsset_SearchByID;
DROP PROCEDURE IF EXISTS pr_Ass_FixedAsset_SearchByName;
DROP PROCEDURE IF EXISTS pr_Ass_FixedAsset_SearchByOrgCost;
DROP PROCEDURE IF EXISTS pr_Ass_FixedAsset_ForCommonInfo;
DROP PROCEDURE IF EXISTS FA_balance_getAll;
DROP PROCEDURE IF EXISTS FA_balance_getItemByKey;
DROP PROCEDURE IF EXISTS FA_balance_addnew;
DROP PROCEDURE IF EXISTS FA_balance_update;
DROP PROCEDURE IF EXISTS FA_balance_save;
DROP PROCEDURE IF EXISTS FA_balance_deleteEntity;
DROP PROCEDURE IF EXISTS FA_balance_getApportionValueByMonth_Year;
DROP PROCEDURE IF EXISTS FA_balance_getProgressiveAppValueByMonth_Year;
DROP PROCEDURE IF EXISTS FA_balance_getTotalAppValueByMonth_Year;
DROP PROCEDURE IF EXISTS FA_depEntries_getAll;
DROP PROCEDURE IF EXISTS FA_depEntries_getItemByKey;
DROP PROCEDURE IF EXISTS FA_depEntries_addnew;
DROP PROCEDURE IF EXISTS FA_depEntries_update;
DROP PROCEDURE IF EXISTS FA_depEntries_save;
DROP PROCEDURE IF EXISTS FA_depEntries_deleteEntity;
DROP PROCEDURE IF EXISTS FA_depEntries_getMaxID;
DROP PROCEDURE IF EXISTS FA_depEntries_listByMonth_Year;
DROP PROCEDURE IF EXISTS FA_depEntries_deleteByMonth_Year;
DROP PROCEDURE IF EXISTS FACostAdjustedReason_GetAll;
DROP PROCEDURE IF EXISTS FACostAdjustedReason_GetItem;
DROP PROCEDURE IF EXISTS FACostAdjustedReason_Ins;
DROP PROCEDURE IF EXISTS FACostAdjustedReason_Upd;
DROP PROCEDURE IF EXISTS FACostAdjustedReason_Merge;
DROP PROCEDURE IF EXISTS FACostAdjustedReason_Del;
DROP PROCEDURE IF EXISTS FACostAdjustedReason_SearchByID;
DROP PROCEDURE IF EXISTS FACostAdjustedReason_SearchByName;
DROP PROCEDURE IF EXISTS FAIncreasedReason_GetAll;
DROP PROCEDURE IF EXISTS FAIncreasedReason_GetItem;
DROP PROCEDURE IF EXISTS FAIncreasedReason_Ins;
DROP PROCEDURE IF EXISTS FAIncreasedReason_Upd;
DROP PROCEDURE IF EXISTS FAIncreasedReason_Merge;
DROP PROCEDURE IF EXISTS FAIncreasedReason_Del;
DROP PROCEDURE IF EXISTS FAIncreasedReason_SearchByID;
DROP PROCEDURE IF EXISTS FAIncreasedReason_SearchByName;
DROP PROCEDURE IF EXISTS FACostAdjustment_GetAll;
DROP PROCEDURE IF EXISTS FACostAdjustment_GetItem;
DROP PROCEDURE IF EXISTS FACostAdjustment_Ins;
DROP PROCEDURE IF EXISTS FACostAdjustment_Upd;
DROP PROCEDURE IF EXISTS FACostAdjustment_Merge;
DROP PROCEDURE IF EXISTS FACostAdjustment_Del;
DROP PROCEDURE IF EXISTS FACostAdjustment_GetAllFACostAdjusted;
DROP PROCEDURE IF EXISTS FACostAdjustment_GetAmountIncreased;
DROP PROCEDURE IF EXISTS FACostAdjustment_GetAmountDecreased;
DROP PROCEDURE IF EXISTS FACostAdjustment_SearchByID;
DROP PROCEDURE IF EXISTS FACostAdjustment_IsExistNumberFA;
DROP PROCEDURE IF EXISTS FALiquidation_GetAll;
DROP PROCEDURE IF EXISTS FALiquidation_GetItem;
DROP PROCEDURE IF EXISTS FALiquidation_Ins;
DROP PROCEDURE IF EXISTS FALiquidation_Upd;
DROP PROCEDURE IF EXISTS FALiquidation_Merge;
DROP PROCEDURE IF EXISTS FALiquidation_Del;
DROP PROCEDURE IF EXISTS FALiquidation_GetItemByFAID;
DROP PROCEDURE IF EXISTS FALiquidation_IsExistFAID;
DROP PROCEDURE IF EXISTS FALiquidation_IsExistNumberFA;
DROP PROCEDURE IF EXISTS FALiquidation_SearchByID;
DROP PROCEDURE IF EXISTS FALiquidation_GetAllFALiquidated;
DELIMITER //
-- The depreciation of an asset accumulated up to and including a month, the month given as
-- Year * 12 + Month - 1. 0 for an unknown asset or one without a life.
CREATE FUNCTION FA_depToMonth(p_FAID VARCHAR(20), p_MonthIndex INT) RETURNS DOUBLE
READS SQL DATA
  RETURN IFNULL((
    SELECT GREATEST(0, LEAST(p_MonthIndex,
                             YEAR(f.UsedDate) * 12 + MONTH(f.UsedDate) - 2 + f.LifeMonths,
                             IFNULL(YEAR(l.LiquidationDate) * 12 + MONTH(l.LiquidationDate) - 2, p_MonthIndex))
                       - (YEAR(f.UsedDate) * 12 + MONTH(f.UsedDate) - 1) + 1)
           * f.OrgCost / f.LifeMonths
    FROM FixedAsset f LEFT JOIN FALiquidation l ON l.FAID = f.ID
    WHERE f.ID = p_FAID), 0) //

CREATE PROCEDURE pr_Ass_FixedAsset_List()
  SELECT * FROM FixedAsset ORDER BY ID //
CREATE PROCEDURE pr_Ass_FixedAsset_SelectByPK(p_ID VARCHAR(20))
  SELECT * FROM FixedAsset WHERE ID = p_ID //
CREATE PROCEDURE pr_Ass_FixedAsset_Add(p_ID VARCHAR(20), p_Name VARCHAR(255), p_OrgCost DOUBLE, p_UsedDate DATE, p_LifeMonths INT,
    p_DebitAccountID VARCHAR(20), p_CreditAccountID VARCHAR(20))
  INSERT INTO FixedAsset (ID, Name, OrgCost, UsedDate, LifeMonths, DebitAccountID, CreditAccountID)
  VALUES (p_ID, p_Name, p_OrgCost, p_UsedDate, p_LifeMonths, p_DebitAccountID, p_CreditAccountID) //
CREATE PROCEDURE pr_Ass_FixedAsset_Update(p_ID VARCHAR(20), p_Name VARCHAR(255), p_OrgCost DOUBLE, p_UsedDate DATE, p_LifeMonths INT,
    p_DebitAccountID VARCHAR(20), p_CreditAccountID VARCHAR(20))
  UPDATE FixedAsset SET Name = p_Name, OrgCost = p_OrgCost, UsedDate = p_UsedDate, LifeMonths = p_LifeMonths,
    DebitAccountID = p_DebitAccountID, CreditAccountID = p_CreditAccountID
  WHERE ID = p_ID //
CREATE PROCEDURE pr_Ass_FixedAsset_Save(p_ID VARCHAR(20), p_Name VARCHAR(255), p_OrgCost DOUBLE, p_UsedDate DATE, p_LifeMonths INT,
    p_DebitAccountID VARCHAR(20), p_CreditAccountID VARCHAR(20))
  INSERT INTO FixedAsset (ID, Name, OrgCost, UsedDate, LifeMonths, DebitAccountID, CreditAccountID)
  VALUES (p_ID, p_Name, p_OrgCost, p_UsedDate, p_LifeMonths, p_DebitAccountID, p_CreditAccountID)
  ON DUPLICATE KEY UPDATE Name = p_Name, OrgCost = p_OrgCost, UsedDate = p_UsedDate, LifeMonths = p_LifeMonths,
    DebitAccountID = p_DebitAccountID, CreditAccountID = p_CreditAccountID //
CREATE PROCEDURE pr_Ass_FixedAsset_Delete(p_ID VARCHAR(20))
  DELETE FROM FixedAsset WHERE ID = p_ID //
CREATE PROCEDURE pr_Ass_FixedAsset_SearchByID(p_ID VARCHAR(20))
  SELECT * FROM FixedAsset WHERE ID LIKE CONCAT('%', p_ID, '%') ORDER BY ID //
CREATE PROCEDURE pr_Ass_FixedAsset_SearchByName(p_Name VARCHAR(255))
  SELECT * FROM FixedAsset WHERE Name LIKE CONCAT('%', p_Name, '%') ORDER BY ID //
CREATE PROCEDURE pr_Ass_FixedAsset_SearchByOrgCost(p_OrgCost DOUBLE)
  SELECT * FROM FixedAsset WHERE OrgCost = p_OrgCost ORDER BY ID //
-- The depreciation table: each asset with its depreciation a month.
CREATE PROCEDURE pr_Ass_FixedAsset_ForCommonInfo()
  SELECT ID, Name, OrgCost, UsedDate, LifeMonths, OrgCost / LifeMonths AS MonthlyDepreciation
  FROM FixedAsset ORDER BY ID //

CREATE PROCEDURE FA_balance_getAll()
  SELECT * FROM FA_balance ORDER BY FAID, Year //
CREATE PROCEDURE FA_balance_getItemByKey(p_FAID VARCHAR(20), p_Year INT)
  SELECT * FROM FA_balance WHERE FAID = p_FAID AND Year = p_Year //
CREATE PROCEDURE FA_balance_addnew(p_FAID VARCHAR(20), p_Year INT, p_OrgCost DOUBLE, p_DepValue DOUBLE)
  INSERT INTO FA_balance (FAID, Year, OrgCost, DepValue) VALUES (p_FAID, p_Year, p_OrgCost, p_DepValue) //
CREATE PROCEDURE FA_balance_update(p_FAID VARCHAR(20), p_Year INT, p_OrgCost DOUBLE, p_DepValue DOUBLE)
  UPDATE FA_balance SET OrgCost = p_OrgCost, DepValue = p_DepValue WHERE FAID = p_FAID AND Year = p_Year //
CREATE PROCEDURE FA_balance_save(p_FAID VARCHAR(20), p_Year INT, p_OrgCost DOUBLE, p_DepValue DOUBLE)
  INSERT INTO FA_balance (FAID, Year, OrgCost, DepValue) VALUES (p_FAID, p_Year, p_OrgCost, p_DepValue)
  ON DUPLICATE KEY UPDATE OrgCost = p_OrgCost, DepValue = p_DepValue //
CREATE PROCEDURE FA_balance_deleteEntity(p_FAID VARCHAR(20), p_Year INT)
  DELETE FROM FA_balance WHERE FAID = p_FAID AND Year = p_Year //
-- The depreciation of one asset in one month.
CREATE PROCEDURE FA_balance_getApportionValueByMonth_Year(p_FAID VARCHAR(20), p_month INT, p_year INT)
  SELECT FA_depToMonth(p_FAID, p_year * 12 + p_month - 1) - FA_depToMonth(p_FAID, p_year * 12 + p_month - 2) AS ApportionValue //
-- The depreciation of one asset accumulated up to and including the month.
CREATE PROCEDURE FA_balance_getProgressiveAppValueByMonth_Year(p_FAID VARCHAR(20), p_month INT, p_year INT)
  SELECT FA_depToMonth(p_FAID, p_year * 12 + p_month - 1) AS ProgressiveValue //
-- The depreciation of all assets in one month.
CREATE PROCEDURE FA_balance_getTotalAppValueByMonth_Year(p_month INT, p_year INT)
  SELECT IFNULL(SUM(FA_depToMonth(ID, p_year * 12 + p_month - 1) - FA_depToMonth(ID, p_year * 12 + p_month - 2)), 0) AS TotalValue
  FROM FixedAsset //

CREATE PROCEDURE FA_depEntries_getAll()
  SELECT * FROM FA_depEntries ORDER BY ID //
CREATE PROCEDURE FA_depEntries_getItemByKey(p_ID INT)
  SELECT * FROM FA_depEntries WHERE ID = p_ID //
CREATE PROCEDURE FA_depEntries_addnew(p_ID INT, p_Month INT, p_Year INT, p_Number VARCHAR(20), p_Description VARCHAR(255),
    p_FAID VARCHAR(20), p_DebitAccountID VARCHAR(20), p_CreditAccountID VARCHAR(20), p_CurrencyID VARCHAR(10),
    p_Amount DOUBLE, p_ConvertedAmount DOUBLE)
  INSERT INTO FA_depEntries (ID, Month, Year, Number, Description, FAID, DebitAccountID, CreditAccountID, CurrencyID, Amount, ConvertedAmount)
  VALUES (p_ID, p_Month, p_Year, p_Number, p_Description, p_FAID, p_DebitAccountID, p_CreditAccountID, p_CurrencyID, p_Amount, p_ConvertedAmount) //
CREATE PROCEDURE FA_depEntries_update(p_ID INT, p_Month INT, p_Year INT, p_Number VARCHAR(20), p_Description VARCHAR(255),
    p_FAID VARCHAR(20), p_DebitAccountID VARCHAR(20), p_CreditAccountID VARCHAR(20), p_CurrencyID VARCHAR(10),
    p_Amount DOUBLE, p_ConvertedAmount DOUBLE)
  UPDATE FA_depEntries SET Month = p_Month, Year = p_Year, Number = p_Number, Description = p_Description, FAID = p_FAID,
    DebitAccountID = p_DebitAccountID, CreditAccountID = p_CreditAccountID, CurrencyID = p_CurrencyID,
    Amount = p_Amount, ConvertedAmount = p_ConvertedAmount
  WHERE ID = p_ID //
CREATE PROCEDURE FA_depEntries_save(p_ID INT, p_Month INT, p_Year INT, p_Number VARCHAR(20), p_Description VARCHAR(255),
    p_FAID VARCHAR(20), p_DebitAccountID VARCHAR(20), p_CreditAccountID VARCHAR(20), p_CurrencyID VARCHAR(10),
    p_Amount DOUBLE, p_ConvertedAmount DOUBLE)
  INSERT INTO FA_depEntries (ID, Month, Year, Number, Description, FAID, DebitAccountID, CreditAccountID, CurrencyID, Amount, ConvertedAmount)
  VALUES (p_ID, p_Month, p_Year, p_Number, p_Description, p_FAID, p_DebitAccountID, p_CreditAccountID, p_CurrencyID, p_Amount, p_ConvertedAmount)
  ON DUPLICATE KEY UPDATE Month = p_Month, Year = p_Year, Number = p_Number, Description = p_Description, FAID = p_FAID,
    DebitAccountID = p_DebitAccountID, CreditAccountID = p_CreditAccountID, CurrencyID = p_CurrencyID,
    Amount = p_Amount, ConvertedAmount = p_ConvertedAmount //
CREATE PROCEDURE FA_depEntries_deleteEntity(p_ID INT)
  DELETE FROM FA_depEntries WHERE ID = p_ID //
CREATE PROCEDURE FA_depEntries_getMaxID()
  SELECT IFNULL(MAX(ID), 0) AS MaxID FROM FA_depEntries //
CREATE PROCEDURE FA_depEntries_listByMonth_Year(p_month INT, p_year INT)
  SELECT d.*, f.Name AS FAName FROM FA_depEntries d LEFT JOIN FixedAsset f ON f.ID = d.FAID
  WHERE d.Month = p_month AND d.Year = p_year ORDER BY d.ID //
CREATE PROCEDURE FA_depEntries_deleteByMonth_Year(p_month INT, p_year INT)
  DELETE FROM FA_depEntries WHERE Month = p_month AND Year = p_year //

CREATE PROCEDURE FACostAdjustedReason_GetAll()
  SELECT * FROM FACostAdjustedReason ORDER BY ID //
CREATE PROCEDURE FACostAdjustedReason_GetItem(p_ID INT)
  SELECT * FROM FACostAdjustedReason WHERE ID = p_ID //
CREATE PROCEDURE FACostAdjustedReason_Ins(p_ID INT, p_Name VARCHAR(255))
  INSERT INTO FACostAdjustedReason (ID, Name) VALUES (p_ID, p_Name) //
CREATE PROCEDURE FACostAdjustedReason_Upd(p_ID INT, p_Name VARCHAR(255))
  UPDATE FACostAdjustedReason SET Name = p_Name WHERE ID = p_ID //
CREATE PROCEDURE FACostAdjustedReason_Merge(p_ID INT, p_Name VARCHAR(255))
  INSERT INTO FACostAdjustedReason (ID, Name) VALUES (p_ID, p_Name) ON DUPLICATE KEY UPDATE Name = p_Name //
CREATE PROCEDURE FACostAdjustedReason_Del(p_ID INT)
  DELETE FROM FACostAdjustedReason WHERE ID = p_ID //
CREATE PROCEDURE FACostAdjustedReason_SearchByID(p_ID INT)
  SELECT * FROM FACostAdjustedReason WHERE ID LIKE CONCAT('%', p_ID, '%') ORDER BY ID //
CREATE PROCEDURE FACostAdjustedReason_SearchByName(p_Name VARCHAR(255))
  SELECT * FROM FACostAdjustedReason WHERE Name LIKE CONCAT('%', p_Name, '%') ORDER BY ID //

CREATE PROCEDURE FAIncreasedReason_GetAll()
  SELECT * FROM FAIncreasedReason ORDER BY ID //
CREATE PROCEDURE FAIncreasedReason_GetItem(p_ID VARCHAR(20))
  SELECT * FROM FAIncreasedReason WHERE ID = p_ID //
CREATE PROCEDURE FAIncreasedReason_Ins(p_ID VARCHAR(20), p_Name VARCHAR(255))
  INSERT INTO FAIncreasedReason (ID, Name) VALUES (p_ID, p_Name) //
CREATE PROCEDURE FAIncreasedReason_Upd(p_ID VARCHAR(20), p_Name VARCHAR(255))
  UPDATE FAIncreasedReason SET Name = p_Name WHERE ID = p_ID //
CREATE PROCEDURE FAIncreasedReason_Merge(p_ID VARCHAR(20), p_Name VARCHAR(255))
  INSERT INTO FAIncreasedReason (ID, Name) VALUES (p_ID, p_Name) ON DUPLICATE KEY UPDATE Name = p_Name //
CREATE PROCEDURE FAIncreasedReason_Del(p_ID VARCHAR(20))
  DELETE FROM FAIncreasedReason WHERE ID = p_ID //
CREATE PROCEDURE FAIncreasedReason_SearchByID(p_ID VARCHAR(20))
  SELECT * FROM FAIncreasedReason WHERE ID LIKE CONCAT('%', p_ID, '%') ORDER BY ID //
CREATE PROCEDURE FAIncreasedReason_SearchByName(p_Name VARCHAR(255))
  SELECT * FROM FAIncreasedReason WHERE Name LIKE CONCAT('%', p_Name, '%') ORDER BY ID //

CREATE PROCEDURE FACostAdjustment_GetAll()
  SELECT * FROM FACostAdjustment ORDER BY ID //
CREATE PROCEDURE FACostAdjustment_GetItem(p_ID VARCHAR(20))
  SELECT * FROM FACostAdjustment WHERE ID = p_ID //
CREATE PROCEDURE FACostAdjustment_Ins(p_ID VARCHAR(20), p_Number VARCHAR(20), p_DateAdjustment DATE, p_FAID VARCHAR(20),
    p_ReasonID INT, p_AmountIncreased DOUBLE, p_AmountDecreased DOUBLE, p_Description VARCHAR(255))
  INSERT INTO FACostAdjustment (ID, Number, DateAdjustment, FAID, ReasonID, AmountIncreased, AmountDecreased, Description)
  VALUES (p_ID, p_Number, p_DateAdjustment, p_FAID, p_ReasonID, p_AmountIncreased, p_AmountDecreased, p_Description) //
CREATE PROCEDURE FACostAdjustment_Upd(p_ID VARCHAR(20), p_Number VARCHAR(20), p_DateAdjustment DATE, p_FAID VARCHAR(20),
    p_ReasonID INT, p_AmountIncreased DOUBLE, p_AmountDecreased DOUBLE, p_Description VARCHAR(255))
  UPDATE FACostAdjustment SET Number = p_Number, DateAdjustment = p_DateAdjustment, FAID = p_FAID, ReasonID = p_ReasonID,
    AmountIncreased = p_AmountIncreased, AmountDecreased = p_AmountDecreased, Description = p_Description
  WHERE ID = p_ID //
CREATE PROCEDURE FACostAdjustment_Merge(p_ID VARCHAR(20), p_Number VARCHAR(20), p_DateAdjustment DATE, p_FAID VARCHAR(20),
    p_ReasonID INT, p_AmountIncreased DOUBLE, p_AmountDecreased DOUBLE, p_Description VARCHAR(255))
  INSERT INTO FACostAdjustment (ID, Number, DateAdjustment, FAID, ReasonID, AmountIncreased, AmountDecreased, Description)
  VALUES (p_ID, p_Number, p_DateAdjustment, p_FAID, p_ReasonID, p_AmountIncreased, p_AmountDecreased, p_Description)
  ON DUPLICATE KEY UPDATE Number = p_Number, DateAdjustment = p_DateAdjustment, FAID = p_FAID, ReasonID = p_ReasonID,
    AmountIncreased = p_AmountIncreased, AmountDecreased = p_AmountDecreased, Description = p_Description //
CREATE PROCEDURE FACostAdjustment_Del(p_ID VARCHAR(20))
  DELETE FROM FACostAdjustment WHERE ID = p_ID //
-- The adjusted assets: each asset with adjustments, their totals and the cost they lead to.
CREATE PROCEDURE FACostAdjustment_GetAllFACostAdjusted()
  SELECT f.ID AS FAID, f.Name, f.OrgCost, SUM(a.AmountIncreased) AS AmountIncreased,
         SUM(a.AmountDecreased) AS AmountDecreased,
         f.OrgCost + SUM(a.AmountIncreased) - SUM(a.AmountDecreased) AS AdjustedCost
  FROM FixedAsset f JOIN FACostAdjustment a ON a.FAID = f.ID
  GROUP BY f.ID, f.Name, f.OrgCost ORDER BY f.ID //
-- What an asset's cost was increased, or decreased, by up to and including a date.
CREATE PROCEDURE FACostAdjustment_GetAmountIncreased(p_FAID VARCHAR(20), p_DateAdjustment DATE)
  SELECT IFNULL(SUM(AmountIncreased), 0) AS AmountIncreased FROM FACostAdjustment
  WHERE FAID = p_FAID AND DateAdjustment <= p_DateAdjustment //
CREATE PROCEDURE FACostAdjustment_GetAmountDecreased(p_FAID VARCHAR(20), p_DateAdjustment DATE)
  SELECT IFNULL(SUM(AmountDecreased), 0) AS AmountDecreased FROM FACostAdjustment
  WHERE FAID = p_FAID AND DateAdjustment <= p_DateAdjustment //
CREATE PROCEDURE FACostAdjustment_SearchByID(p_ID VARCHAR(20))
  SELECT * FROM FACostAdjustment WHERE ID LIKE CONCAT('%', p_ID, '%') ORDER BY ID //
CREATE PROCEDURE FACostAdjustment_IsExistNumberFA(p_Number VARCHAR(20))
  SELECT ID FROM FACostAdjustment WHERE Number = p_Number //

CREATE PROCEDURE FALiquidation_GetAll()
  SELECT * FROM FALiquidation ORDER BY ID //
CREATE PROCEDURE FALiquidation_GetItem(p_ID VARCHAR(20))
  SELECT * FROM FALiquidation WHERE ID = p_ID //
CREATE PROCEDURE FALiquidation_Ins(p_ID VARCHAR(20), p_Number VARCHAR(20), p_LiquidationDate DATE, p_FAID VARCHAR(20), p_Description VARCHAR(255))
  INSERT INTO FALiquidation (ID, Number, LiquidationDate, FAID, Description)
  VALUES (p_ID, p_Number, p_LiquidationDate, p_FAID, p_Description) //
CREATE PROCEDURE FALiquidation_Upd(p_ID VARCHAR(20), p_Number VARCHAR(20), p_LiquidationDate DATE, p_FAID VARCHAR(20), p_Description VARCHAR(255))
  UPDATE FALiquidation SET Number = p_Number, LiquidationDate = p_LiquidationDate, FAID = p_FAID, Description = p_Description
  WHERE ID = p_ID //
-- Keyed by ID alone: a new ID for an asset already liquidated fails on FAID.
CREATE PROCEDURE FALiquidation_Merge(p_ID VARCHAR(20), p_Number VARCHAR(20), p_LiquidationDate DATE, p_FAID VARCHAR(20), p_Description VARCHAR(255))
  IF EXISTS (SELECT 1 FROM FALiquidation WHERE ID = p_ID) THEN
    CALL FALiquidation_Upd(p_ID, p_Number, p_LiquidationDate, p_FAID, p_Description);
  ELSE
    CALL FALiquidation_Ins(p_ID, p_Number, p_LiquidationDate, p_FAID, p_Description);
  END IF //
CREATE PROCEDURE FALiquidation_Del(p_ID VARCHAR(20))
  DELETE FROM FALiquidation WHERE ID = p_ID //
CREATE PROCEDURE FALiquidation_GetItemByFAID(p_FAID VARCHAR(20))
  SELECT * FROM FALiquidation WHERE FAID = p_FAID //
CREATE PROCEDURE FALiquidation_IsExistFAID(p_FAID VARCHAR(20))
  SELECT ID FROM FALiquidation WHERE FAID = p_FAID //
CREATE PROCEDURE FALiquidation_IsExistNumberFA(p_Number VARCHAR(20))
  SELECT ID FROM FALiquidation WHERE Number = p_Number //
CREATE PROCEDURE FALiquidation_SearchByID(p_ID VARCHAR(20))
  SELECT * FROM FALiquidation WHERE ID LIKE CONCAT('%', p_ID, '%') ORDER BY ID //
-- The liquidated assets with the depreciation accumulated before the liquidation month and the
-- value that remained.
CREATE PROCEDURE FALiquidation_GetAllFALiquidated()
  SELECT l.ID, l.Number, l.LiquidationDate, l.FAID, f.Name, f.OrgCost, l.Description,
         FA_depToMonth(f.ID, YEAR(l.LiquidationDate) * 12 + MONTH(l.LiquidationDate) - 2) AS DepValue,
         f.OrgCost - FA_depToMonth(f.ID, YEAR(l.LiquidationDate) * 12 + MONTH(l.LiquidationDate) - 2) AS RemainValue
  FROM FALiquidation l JOIN FixedAsset f ON f.ID = l.FAID
  ORDER BY l.ID //
DELIMITER ;
