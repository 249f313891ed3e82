-- Statement set-ups: the lines of the balance sheet, the income statement and the financial
-- interpretation (notes), and the notes' figures by year. A line's ID is its place in the
-- statement; UpdateID renumbers it. A note line belongs to a group; a header line only heads its
-- group; the common-information lines carry text.
DROP TABLE IF EXISTS BalanceSheet;
CREATE TABLE BalanceSheet (
  ID INT NOT NULL PRIMARY KEY,
  Name VARCHAR(255) NULL
);
DROP TABLE IF EXISTS IncomeStatement;
CREATE TABLE IncomeStatement (
  ID INT NOT NULL PRIMARY KEY,
  Name VARCHAR(255) NULL
);
DROP TABLE IF EXISTS FinancialInterpretation;
CREATE TABLE FinancialInterpretation (
  ID INT NOT NULL PRIMARY KEY,
  GroupID INT NULL,
  Name VARCHAR(255) NULL,
  IsHeader TINYINT(1) NOT NULL DEFAULT 0,
  IsCommonInfo TINYINT(1) NOT NULL DEFAULT 0
);
DROP TABLE IF EXISTS FinancialInterpretation_balance;
CREATE TABLE FinancialInterpretation_balance (
  ID INT NOT NULL,
  Year INT NOT NULL,
  Content VARCHAR(4000) NULL,
  Amount DOUBLE NOT NULL DEFAULT 0,
  PRIMARY KEY (ID, Year)
);

DROP PROCEDURE IF EXISTS usp_BalanceSheet_GetAction;
DROP PROCEDURE IF EXISTS usp_BalanceSheet_GetItemByKey;
DROP PROCEDURE IF EXISTS usp_BalanceSheet_InsertEntity;
DROP PROCEDURE IF EXISTS usp_BalanceSheet_UpdateEntity;
DROP PROCEDURE IF EXISTS usp_BalanceSheet_SaveEntity;
DROP PROCEDURE IF EXISTS usp_BalanceSheet_DeleteEntity;
DROP PROCEDURE IF EXISTS usp_BalanceSheet_UpdateID;
DROP PROCEDURE IF EXISTS SP_IncomeStatement_List;
DROP PROCEDURE IF EXISTS SP_IncomeStatement_Get_ByID;
DROP PROCEDURE IF EXISTS SP_IncomeStatement_Add;
DROP PROCEDURE IF EXISTS SP_IncomeStatement_Update;
DROP PROCEDURE IF EXISTS SP_IncomeStatement_Save;
DROP PROCEDURE IF EXISTS SP_IncomeStatement_Delete;
DROP PROCEDURE IF EXISTS SP_IncomeStatement_UpdateID;
DROP PROCEDURE IF EXISTS pr_Ass_FinancialInterpretation_List;
DROP PROCEDURE IF EXISTS pr_Ass_FinancialInterpretation_SelectByPK;
DROP PROCEDURE IF EXISTS pr_Ass_FinancialInterpretation_Add;
DROP PROCEDURE IF EXISTS pr_Ass_FinancialInterpretation_Update;
DROP PROCEDURE IF EXISTS pr_Ass_FinancialInterpretation_Save;
DROP PROCEDURE IF EXISTS pr_Ass_FinancialInterpretation_Delete;
DROP PROCEDURE IF EXISTS pr_Ass_FinancialInterpretation_ForCommonInfo;
DROP PROCEDURE IF EXISTS pr_Ass_FinancialInterpretation_ForCommonInfo_Year;
DROP PROCEDURE IF EXISTS pr_Ass_FinancialInterpretation_SelectByGroup;
DROP PROCEDURE IF EXISTS pr_Ass_FinancialInterpretation_SelectByGroupNoHeader;
DROP PROCEDURE IF EXISTS FinancialInterpretation_balance_GetAll;
DROP PROCEDURE IF EXISTS FinancialInterpretation_balance_GetItem;
DROP PROCEDURE IF EXISTS FinancialInterpretation_balance_Ins;
DROP PROCEDURE IF EXISTS FinancialInterpretation_balance_Upd;
DROP PROCEDURE IF EXISTS FinancialInterpretation_balance_Merge;
DROP PROCEDURE IF EXISTS FinancialInterpretation_balance_Del;
DROP PROCEDURE IF EXISTS FinancialInterpretation_balance_GetByGroupYear;
DELIMITER //
CREATE PROCEDURE usp_BalanceSheet_GetAction()
  SELECT ID, Name FROM BalanceSheet ORDER BY ID //
CREATE PROCEDURE usp_BalanceSheet_GetItemByKey(p_ID INT)
  SELECT ID, Name FROM BalanceSheet WHERE ID = p_ID //
CREATE PROCEDURE usp_BalanceSheet_InsertEntity(p_ID INT, p_Name VARCHAR(255))
  INSERT INTO BalanceSheet (ID, Name) VALUES (p_ID, p_Name) //
CREATE PROCEDURE usp_BalanceSheet_UpdateEntity(p_ID INT, p_Name VARCHAR(255))
  UPDATE BalanceSheet SET Name = p_Name WHERE ID = p_ID //
CREATE PROCEDURE usp_BalanceSheet_SaveEntity(p_ID INT, p_Name VARCHAR(255))
  INSERT INTO BalanceSheet (ID, Name) VALUES (p_ID, p_Name)
  ON DUPLICATE KEY UPDATE Name = p_Name //
CREATE PROCEDURE usp_BalanceSheet_DeleteEntity(p_ID INT)
  DELETE FROM BalanceSheet WHERE ID = p_ID //
-- Gives the line a new number, and its accounts with it; a number already taken fails on the key.
CREATE PROCEDURE usp_BalanceSheet_UpdateID(p_prmID INT, p_prmNewID INT)
BEGIN
  UPDATE BalanceSheet SET ID = p_prmNewID WHERE ID = p_prmID;
  UPDATE BalanceSheetAccount SET ID = p_prmNewID WHERE ID = p_prmID;
END //

CREATE PROCEDURE SP_IncomeStatement_List()
  SELECT ID, Name FROM IncomeStatement ORDER BY ID //
CREATE PROCEDURE SP_IncomeStatement_Get_ByID(p_ID INT)
  SELECT ID, Name FROM IncomeStatement WHERE ID = p_ID //
CREATE PROCEDURE SP_IncomeStatement_Add(p_ID INT, p_Name VARCHAR(255))
  INSERT INTO IncomeStatement (ID, Name) VALUES (p_ID, p_Name) //
CREATE PROCEDURE SP_IncomeStatement_Update(p_ID INT, p_Name VARCHAR(255))
  UPDATE IncomeStatement SET Name = p_Name WHERE ID = p_ID //
CREATE PROCEDURE SP_IncomeStatement_Save(p_ID INT, p_Name VARCHAR(255))
  INSERT INTO IncomeStatement (ID, Name) VALUES (p_ID, p_Name)
  ON DUPLICATE KEY UPDATE Name = p_Name //
CREATE PROCEDURE SP_IncomeStatement_Delete(p_ID INT)
  DELETE FROM IncomeStatement WHERE ID = p_ID //
CREATE PROCEDURE SP_IncomeStatement_UpdateID(p_ID INT, p_newID INT)
BEGIN
  UPDATE IncomeStatement SET ID = p_newID WHERE ID = p_ID;
  UPDATE IncomeStatementAccount SET ID = p_newID WHERE ID = p_ID;
END //

CREATE PROCEDURE pr_Ass_FinancialInterpretation_List()
  SELECT ID, GroupID, Name, IsHeader, IsCommonInfo FROM FinancialInterpretation ORDER BY ID //
CREATE PROCEDURE pr_Ass_FinancialInterpretation_SelectByPK(p_ID INT)
  SELECT ID, GroupID, Name, IsHeader, IsCommonInfo FROM FinancialInterpretation WHERE ID = p_ID //
CREATE PROCEDURE pr_Ass_FinancialInterpretation_Add(p_ID INT, p_GroupID INT, p_Name VARCHAR(255), p_IsHeader TINYINT(1), p_IsCommonInfo TINYINT(1))
  INSERT INTO FinancialInterpretation (ID, GroupID, Name, IsHeader, IsCommonInfo)
  VALUES (p_ID, p_GroupID, p_Name, p_IsHeader, p_IsCommonInfo) //
CREATE PROCEDURE pr_Ass_FinancialInterpretation_Update(p_ID INT, p_GroupID INT, p_Name VARCHAR(255), p_IsHeader TINYINT(1), p_IsCommonInfo TINYINT(1))
  UPDATE FinancialInterpretation
  SET GroupID = p_GroupID, Name = p_Name, IsHeader = p_IsHeader, IsCommonInfo = p_IsCommonInfo
  WHERE ID = p_ID //
CREATE PROCEDURE pr_Ass_FinancialInterpretation_Save(p_ID INT, p_GroupID INT, p_Name VARCHAR(255), p_IsHeader TINYINT(1), p_IsCommonInfo TINYINT(1))
  INSERT INTO FinancialInterpretation (ID, GroupID, Name, IsHeader, IsCommonInfo)
  VALUES (p_ID, p_GroupID, p_Name, p_IsHeader, p_IsCommonInfo)
  ON DUPLICATE KEY UPDATE GroupID = p_GroupID, Name = p_Name, IsHeader = p_IsHeader, IsCommonInfo = p_IsCommonInfo //
CREATE PROCEDURE pr_Ass_FinancialInterpretation_Delete(p_ID INT)
  DELETE FROM FinancialInterpretation WHERE ID = p_ID //
CREATE PROCEDURE pr_Ass_FinancialInterpretation_ForCommonInfo()
  SELECT ID, GroupID, Name, IsHeader, IsCommonInfo FROM FinancialInterpretation
  WHERE IsCommonInfo = 1 ORDER BY ID //
-- Every common-information line with its text of the year, where there is one.
CREATE PROCEDURE pr_Ass_FinancialInterpretation_ForCommonInfo_Year(p_year INT)
  SELECT f.ID, f.GroupID, f.Name, f.IsHeader, b.Content, b.Amount
  FROM FinancialInterpretation f
  LEFT JOIN FinancialInterpretation_balance b ON b.ID = f.ID AND b.Year = p_year
  WHERE f.IsCommonInfo = 1 ORDER BY f.ID //
CREATE PROCEDURE pr_Ass_FinancialInterpretation_SelectByGroup(p_group INT)
  SELECT ID, GroupID, Name, IsHeader, IsCommonInfo FROM FinancialInterpretation
  WHERE GroupID = p_group ORDER BY ID //
CREATE PROCEDURE pr_Ass_FinancialInterpretation_SelectByGroupNoHeader(p_group INT)
  SELECT ID, GroupID, Name, IsHeader, IsCommonInfo FROM FinancialInterpretation
  WHERE GroupID = p_group AND IsHeader = 0 ORDER BY ID //

CREATE PROCEDURE FinancialInterpretation_balance_GetAll()
  SELECT ID, Year, Content, Amount FROM FinancialInterpretation_balance ORDER BY Year, ID //
CREATE PROCEDURE FinancialInterpretation_balance_GetItem(p_ID INT, p_Year INT)
  SELECT ID, Year, Content, Amount FROM FinancialInterpretation_balance WHERE ID = p_ID AND Year = p_Year //
CREATE PROCEDURE FinancialInterpretation_balance_Ins(p_ID INT, p_Year INT, p_Content VARCHAR(4000), p_Amount DOUBLE)
  INSERT INTO FinancialInterpretation_balance (ID, Year, Content, Amount)
  VALUES (p_ID, p_Year, p_Content, p_Amount) //
CREATE PROCEDURE FinancialInterpretation_balance_Upd(p_ID INT, p_Year INT, p_Content VARCHAR(4000), p_Amount DOUBLE)
  UPDATE FinancialInterpretation_balance SET Content = p_Content, Amount = p_Amount
  WHERE ID = p_ID AND Year = p_Year //
CREATE PROCEDURE FinancialInterpretation_balance_Merge(p_ID INT, p_Year INT, p_Content VARCHAR(4000), p_Amount DOUBLE)
  INSERT INTO FinancialInterpretation_balance (ID, Year, Content, Amount)
  VALUES (p_ID, p_Year, p_Content, p_Amount)
  ON DUPLICATE KEY UPDATE Content = p_Content, Amount = p_Amount //
CREATE PROCEDURE FinancialInterpretation_balance_Del(p_ID INT, p_Year INT)
  DELETE FROM FinancialInterpretation_balance WHERE ID = p_ID AND Year = p_Year //
-- The figures of one year for the lines of one group, with the line's name.
CREATE PROCEDURE FinancialInterpretation_balance_GetByGroupYear(p_GroupID INT, p_Year INT)
  SELECT b.ID, f.Name, b.Year, b.Content, b.Amount
  FROM FinancialInterpretation_balance b JOIN FinancialInterpretation f ON f.ID = b.ID
  WHERE f.GroupID = p_GroupID AND b.Year = p_Year ORDER BY b.ID //
DELIMITER ;
