-- The chart of accounts. A child account's ID starts with its parent's ID.
DROP TABLE IF EXISTS Account;
CREATE TABLE Account (
  ID VARCHAR(20) NOT NULL PRIMARY KEY,
  Name VARCHAR(255) NULL,
  ParentID VARCHAR(20) NULL,
  UpdateTime DATETIME NULL
);

DROP PROCEDURE IF EXISTS Account_GetList;
DROP PROCEDURE IF EXISTS Account_GetItemByID;
DROP PROCEDURE IF EXISTS Account_GetListByParentID;
DROP PROCEDURE IF EXISTS Account_AddNew;
DROP PROCEDURE IF EXISTS Account_Update;
DROP PROCEDURE IF EXISTS Account_Save;
DROP PROCEDURE IF EXISTS Account_Delete;
DROP PROCEDURE IF EXISTS Account_ListDataIsChild;
DROP PROCEDURE IF EXISTS Account_ListDataByAccCodeString;
DROP PROCEDURE IF EXISTS Account_ListDataByAccCodeStringLeft4Char;
DROP PROCEDURE IF EXISTS Account_SearchByID;
DROP PROCEDURE IF EXISTS Account_SearchByName;
DROP PROCEDURE IF EXISTS Account_SearchByPrefix;
DROP PROCEDURE IF EXISTS Account_ListDataNotDt1ID;
DROP PROCEDURE IF EXISTS Account_ListDataInDt1ID;
DROP PROCEDURE IF EXISTS Account_ListDataByOffBalanceItem;
DELIMITER //
CREATE PROCEDURE Account_GetList()
  SELECT * FROM Account ORDER BY ID //
CREATE PROCEDURE Account_GetItemByID(p_ID VARCHAR(20))
  SELECT * FROM Account WHERE ID = p_ID //
CREATE PROCEDURE Account_GetListByParentID(p_ParentID VARCHAR(20))
  SELECT * FROM Account WHERE ParentID = p_ParentID ORDER BY ID //
CREATE PROCEDURE Account_AddNew(p_ID VARCHAR(20), p_Name VARCHAR(255), p_ParentID VARCHAR(20))
  INSERT INTO Account (ID, Name, ParentID, UpdateTime) VALUES (p_ID, p_Name, p_ParentID, NOW()) //
CREATE PROCEDURE Account_Update(p_ID VARCHAR(20), p_Name VARCHAR(255), p_ParentID VARCHAR(20))
  UPDATE Account SET Name = p_Name, ParentID = p_ParentID, UpdateTime = NOW() WHERE ID = p_ID //
CREATE PROCEDURE Account_Save(p_ID VARCHAR(20), p_Name VARCHAR(255), p_ParentID VARCHAR(20))
  INSERT INTO Account (ID, Name, ParentID, UpdateTime) VALUES (p_ID, p_Name, p_ParentID, NOW())
  ON DUPLICATE KEY UPDATE Name = p_Name, ParentID = p_ParentID, UpdateTime = NOW() //
CREATE PROCEDURE Account_Delete(p_ID VARCHAR(20))
  DELETE FROM Account WHERE ID = p_ID //
-- The accounts that have no child account.
CREATE PROCEDURE Account_ListDataIsChild()
  SELECT a.* FROM Account a
  WHERE NOT EXISTS (SELECT 1 FROM Account c WHERE c.ParentID = a.ID)
  ORDER BY a.ID //
-- The accounts whose first three characters stand in the comma-separated code string.
CREATE PROCEDURE Account_ListDataByAccCodeString(p_AccCodeString VARCHAR(4000))
  SELECT * FROM Account
  WHERE FIND_IN_SET(LEFT(ID, 3), REPLACE(p_AccCodeString, ' ', '')) > 0
  ORDER BY ID //
-- The same with the first four characters.
CREATE PROCEDURE Account_ListDataByAccCodeStringLeft4Char(p_AccCodeString VARCHAR(4000))
  SELECT * FROM Account
  WHERE FIND_IN_SET(LEFT(ID, 4), REPLACE(p_AccCodeString, ' ', '')) > 0
  ORDER BY ID //
CREATE PROCEDURE Account_SearchByID(p_strSearch VARCHAR(255))
  SELECT * FROM Account WHERE ID LIKE CONCAT('%', p_strSearch, '%') ORDER BY ID //
CREATE PROCEDURE Account_SearchByName(p_strSearch VARCHAR(255))
  SELECT * FROM Account WHERE Name LIKE CONCAT('%', p_strSearch, '%') ORDER BY ID //
CREATE PROCEDURE Account_SearchByPrefix(p_strSearch VARCHAR(255))
  SELECT * FROM Account WHERE ID LIKE CONCAT(p_strSearch, '%') ORDER BY ID //
-- The accounts not kept by the Detail1 object, and those kept by it (AccDt1).
CREATE PROCEDURE Account_ListDataNotDt1ID(p_Detail1ID VARCHAR(50))
  SELECT * FROM Account a
  WHERE NOT EXISTS (SELECT 1 FROM AccDt1 d WHERE d.AccountID = a.ID AND d.Detail1ID = p_Detail1ID)
  ORDER BY a.ID //
CREATE PROCEDURE Account_ListDataInDt1ID(p_Detail1ID VARCHAR(50))
  SELECT a.* FROM Account a
  WHERE EXISTS (SELECT 1 FROM AccDt1 d WHERE d.AccountID = a.ID AND d.Detail1ID = p_Detail1ID)
  ORDER BY a.ID //
-- Off-balance-sheet accounts: their codes start with 0.
CREATE PROCEDURE Account_ListDataByOffBalanceItem()
  SELECT * FROM Account WHERE ID LIKE '0%' ORDER BY ID //
DELIMITER ;
