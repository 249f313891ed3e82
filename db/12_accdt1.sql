-- Which Detail1 objects an account is kept by (AccDt1), and which Detail2 objects under them
-- (AccDt1Dt2). AccDt1Bus runs AccDt1_<action>, AccDt1Dt2Bus AccDt1Dt2_<action>. The searches
-- match part of an ID or name; the "Limit" searches keep the links of the account and/or Detail1.
DROP TABLE IF EXISTS AccDt1;
CREATE TABLE AccDt1 (
  AccountID VARCHAR(20) NOT NULL,
  Detail1ID VARCHAR(50) NOT NULL,
  PRIMARY KEY (AccountID, Detail1ID)
);

DROP TABLE IF EXISTS AccDt1Dt2;
CREATE TABLE AccDt1Dt2 (
  AccountID VARCHAR(20) NOT NULL,
  Detail1ID VARCHAR(50) NOT NULL,
  Detail2ID VARCHAR(50) NOT NULL,
  PRIMARY KEY (AccountID, Detail1ID, Detail2ID)
);

DROP PROCEDURE IF EXISTS AccDt1_Get;
DROP PROCEDURE IF EXISTS AccDt1_GetItemByKey;
DROP PROCEDURE IF EXISTS AccDt1_AddNew;
DROP PROCEDURE IF EXISTS AccDt1_Save;
DROP PROCEDURE IF EXISTS AccDt1_Update;
DROP PROCEDURE IF EXISTS AccDt1_Delete;
DROP PROCEDURE IF EXISTS AccDt1_DeleteByDetail1ID;
DROP PROCEDURE IF EXISTS AccDt1_ListDataByAccountID;
DROP PROCEDURE IF EXISTS AccDt1_ListDataByDetail1ID;
DROP PROCEDURE IF EXISTS AccDt1_SearchByAccountID;
DROP PROCEDURE IF EXISTS AccDt1_SearchByDetail1ID;
DROP PROCEDURE IF EXISTS AccDt1_SearchByDetail1ID_AccountID;
DROP PROCEDURE IF EXISTS AccDt1_SearchByDetail1Name;
DROP PROCEDURE IF EXISTS AccDt1_SearchByDetail1Name_AccountID;
DROP PROCEDURE IF EXISTS AccDt1Dt2_GetList;
DROP PROCEDURE IF EXISTS AccDt1Dt2_GetItemByKey;
DROP PROCEDURE IF EXISTS AccDt1Dt2_AddNew;
DROP PROCEDURE IF EXISTS AccDt1Dt2_Save;
DROP PROCEDURE IF EXISTS AccDt1Dt2_Update;
DROP PROCEDURE IF EXISTS AccDt1Dt2_Delete;
DROP PROCEDURE IF EXISTS AccDt1Dt2_DeleteByAccID;
DROP PROCEDURE IF EXISTS AccDt1Dt2_DeleteByDt1ID;
DROP PROCEDURE IF EXISTS AccDt1Dt2_DeleteByDt2ID;
DROP PROCEDURE IF EXISTS AccDt1Dt2_DeleteByAccID_Dt1;
DROP PROCEDURE IF EXISTS AccDt1Dt2_ListAcc1ByDt2;
DROP PROCEDURE IF EXISTS AccDt1Dt2_ListDataByAccDt1;
DROP PROCEDURE IF EXISTS AccDt1Dt2_ListDataByAcc;
DROP PROCEDURE IF EXISTS AccDt1Dt2_ListTableByDt1;
DROP PROCEDURE IF EXISTS AccDt1Dt2_SearchByDetail2ID;
DROP PROCEDURE IF EXISTS AccDt1Dt2_SearchLimitAccDt1ByDetail2ID;
DROP PROCEDURE IF EXISTS AccDt1Dt2_SearchLimitAccByDetail2ID;
DROP PROCEDURE IF EXISTS AccDt1Dt2_SearchLimitDt1ByDetail2ID;
DROP PROCEDURE IF EXISTS AccDt1Dt2_SearchByDetail2Name;
DROP PROCEDURE IF EXISTS AccDt1Dt2_SearchLimitAccDt1ByDetail2Name;
DROP PROCEDURE IF EXISTS AccDt1Dt2_SearchLimitAccByDetail2Name;
DROP PROCEDURE IF EXISTS AccDt1Dt2_SearchLimitDt1ByDetail2Name;
DELIMITER //
CREATE PROCEDURE AccDt1_Get()
  SELECT * FROM AccDt1 ORDER BY AccountID, Detail1ID //
CREATE PROCEDURE AccDt1_GetItemByKey(p_AccountID VARCHAR(20), p_Detail1ID VARCHAR(50))
  SELECT * FROM AccDt1 WHERE AccountID = p_AccountID AND Detail1ID = p_Detail1ID //
CREATE PROCEDURE AccDt1_AddNew(p_AccountID VARCHAR(20), p_Detail1ID VARCHAR(50))
  INSERT INTO AccDt1 (AccountID, Detail1ID) VALUES (p_AccountID, p_Detail1ID) //
CREATE PROCEDURE AccDt1_Save(p_AccountID VARCHAR(20), p_Detail1ID VARCHAR(50))
  INSERT INTO AccDt1 (AccountID, Detail1ID) VALUES (p_AccountID, p_Detail1ID)
  ON DUPLICATE KEY UPDATE AccountID = p_AccountID //
-- A link holds only its key, so there is nothing to change beyond the key itself.
CREATE PROCEDURE AccDt1_Update(p_AccountID VARCHAR(20), p_Detail1ID VARCHAR(50))
  UPDATE AccDt1 SET AccountID = p_AccountID, Detail1ID = p_Detail1ID
  WHERE AccountID = p_AccountID AND Detail1ID = p_Detail1ID //
CREATE PROCEDURE AccDt1_Delete(p_AccountID VARCHAR(20), p_Detail1ID VARCHAR(50))
  DELETE FROM AccDt1 WHERE AccountID = p_AccountID AND Detail1ID = p_Detail1ID //
CREATE PROCEDURE AccDt1_DeleteByDetail1ID(p_Detail1ID VARCHAR(50))
  DELETE FROM AccDt1 WHERE Detail1ID = p_Detail1ID //
CREATE PROCEDURE AccDt1_ListDataByAccountID(p_AccountID VARCHAR(20))
  SELECT l.AccountID, l.Detail1ID, d.Name AS Detail1Name
  FROM AccDt1 l LEFT JOIN tbl_Detail1 d ON d.ID = l.Detail1ID
  WHERE l.AccountID = p_AccountID ORDER BY l.Detail1ID //
CREATE PROCEDURE AccDt1_ListDataByDetail1ID(p_Detail1ID VARCHAR(50))
  SELECT l.AccountID, l.Detail1ID, d.Name AS Detail1Name
  FROM AccDt1 l LEFT JOIN tbl_Detail1 d ON d.ID = l.Detail1ID
  WHERE l.Detail1ID = p_Detail1ID ORDER BY l.AccountID //
CREATE PROCEDURE AccDt1_SearchByAccountID(p_AccountID VARCHAR(20))
  SELECT l.AccountID, l.Detail1ID, d.Name AS Detail1Name
  FROM AccDt1 l LEFT JOIN tbl_Detail1 d ON d.ID = l.Detail1ID
  WHERE l.AccountID LIKE CONCAT('%', p_AccountID, '%') ORDER BY l.AccountID, l.Detail1ID //
CREATE PROCEDURE AccDt1_SearchByDetail1ID(p_Detail1ID VARCHAR(50))
  SELECT l.AccountID, l.Detail1ID, d.Name AS Detail1Name
  FROM AccDt1 l LEFT JOIN tbl_Detail1 d ON d.ID = l.Detail1ID
  WHERE l.Detail1ID LIKE CONCAT('%', p_Detail1ID, '%') ORDER BY l.AccountID, l.Detail1ID //
CREATE PROCEDURE AccDt1_SearchByDetail1ID_AccountID(p_Detail1ID VARCHAR(50), p_AccountID VARCHAR(20))
  SELECT l.AccountID, l.Detail1ID, d.Name AS Detail1Name
  FROM AccDt1 l LEFT JOIN tbl_Detail1 d ON d.ID = l.Detail1ID
  WHERE l.AccountID = p_AccountID AND l.Detail1ID LIKE CONCAT('%', p_Detail1ID, '%')
  ORDER BY l.Detail1ID //
CREATE PROCEDURE AccDt1_SearchByDetail1Name(p_Detail1Name VARCHAR(255))
  SELECT l.AccountID, l.Detail1ID, d.Name AS Detail1Name
  FROM AccDt1 l JOIN tbl_Detail1 d ON d.ID = l.Detail1ID
  WHERE d.Name LIKE CONCAT('%', p_Detail1Name, '%') ORDER BY l.AccountID, l.Detail1ID //
CREATE PROCEDURE AccDt1_SearchByDetail1Name_AccountID(p_Detail1Name VARCHAR(255), p_AccountID VARCHAR(20))
  SELECT l.AccountID, l.Detail1ID, d.Name AS Detail1Name
  FROM AccDt1 l JOIN tbl_Detail1 d ON d.ID = l.Detail1ID
  WHERE l.AccountID = p_AccountID AND d.Name LIKE CONCAT('%', p_Detail1Name, '%')
  ORDER BY l.Detail1ID //

CREATE PROCEDURE AccDt1Dt2_GetList()
  SELECT * FROM AccDt1Dt2 ORDER BY AccountID, Detail1ID, Detail2ID //
CREATE PROCEDURE AccDt1Dt2_GetItemByKey(p_AccountID VARCHAR(20), p_Detail1ID VARCHAR(50), p_Detail2ID VARCHAR(50))
  SELECT * FROM AccDt1Dt2
  WHERE AccountID = p_AccountID AND Detail1ID = p_Detail1ID AND Detail2ID = p_Detail2ID //
CREATE PROCEDURE AccDt1Dt2_AddNew(p_AccountID VARCHAR(20), p_Detail1ID VARCHAR(50), p_Detail2ID VARCHAR(50))
  INSERT INTO AccDt1Dt2 (AccountID, Detail1ID, Detail2ID) VALUES (p_AccountID, p_Detail1ID, p_Detail2ID) //
CREATE PROCEDURE AccDt1Dt2_Save(p_AccountID VARCHAR(20), p_Detail1ID VARCHAR(50), p_Detail2ID VARCHAR(50))
  INSERT INTO AccDt1Dt2 (AccountID, Detail1ID, Detail2ID) VALUES (p_AccountID, p_Detail1ID, p_Detail2ID)
  ON DUPLICATE KEY UPDATE AccountID = p_AccountID //
-- A link holds only its key, so there is nothing to change beyond the key itself.
CREATE PROCEDURE AccDt1Dt2_Update(p_AccountID VARCHAR(20), p_Detail1ID VARCHAR(50), p_Detail2ID VARCHAR(50))
  UPDATE AccDt1Dt2 SET AccountID = p_AccountID, Detail1ID = p_Detail1ID, Detail2ID = p_Detail2ID
  WHERE AccountID = p_AccountID AND Detail1ID = p_Detail1ID AND Detail2ID = p_Detail2ID //
CREATE PROCEDURE AccDt1Dt2_Delete(p_AccountID VARCHAR(20), p_Detail1ID VARCHAR(50), p_Detail2ID VARCHAR(50))
  DELETE FROM AccDt1Dt2
  WHERE AccountID = p_AccountID AND Detail1ID = p_Detail1ID AND Detail2ID = p_Detail2ID //
CREATE PROCEDURE AccDt1Dt2_DeleteByAccID(p_AccountID VARCHAR(20))
  DELETE FROM AccDt1Dt2 WHERE AccountID = p_AccountID //
CREATE PROCEDURE AccDt1Dt2_DeleteByDt1ID(p_Detail1ID VARCHAR(50))
  DELETE FROM AccDt1Dt2 WHERE Detail1ID = p_Detail1ID //
CREATE PROCEDURE AccDt1Dt2_DeleteByDt2ID(p_Detail2ID VARCHAR(50))
  DELETE FROM AccDt1Dt2 WHERE Detail2ID = p_Detail2ID //
CREATE PROCEDURE AccDt1Dt2_DeleteByAccID_Dt1(p_AccountID VARCHAR(20), p_Detail1ID VARCHAR(50))
  DELETE FROM AccDt1Dt2 WHERE AccountID = p_AccountID AND Detail1ID = p_Detail1ID //
-- The account and Detail1 pairs that keep the Detail2 object.
CREATE PROCEDURE AccDt1Dt2_ListAcc1ByDt2(p_Detail2ID VARCHAR(50))
  SELECT DISTINCT AccountID, Detail1ID FROM AccDt1Dt2 WHERE Detail2ID = p_Detail2ID
  ORDER BY AccountID, Detail1ID //
CREATE PROCEDURE AccDt1Dt2_ListDataByAccDt1(p_AccountID VARCHAR(20), p_Detail1ID VARCHAR(50))
  SELECT l.AccountID, l.Detail1ID, l.Detail2ID, d.Name AS Detail2Name
  FROM AccDt1Dt2 l LEFT JOIN Detail2 d ON d.ID = l.Detail2ID
  WHERE l.AccountID = p_AccountID AND l.Detail1ID = p_Detail1ID ORDER BY l.Detail2ID //
CREATE PROCEDURE AccDt1Dt2_ListDataByAcc(p_AccountID VARCHAR(20))
  SELECT l.AccountID, l.Detail1ID, l.Detail2ID, d.Name AS Detail2Name
  FROM AccDt1Dt2 l LEFT JOIN Detail2 d ON d.ID = l.Detail2ID
  WHERE l.AccountID = p_AccountID ORDER BY l.Detail1ID, l.Detail2ID //
CREATE PROCEDURE AccDt1Dt2_ListTableByDt1(p_Detail1ID VARCHAR(50))
  SELECT l.AccountID, l.Detail1ID, l.Detail2ID, d.Name AS Detail2Name
  FROM AccDt1Dt2 l LEFT JOIN Detail2 d ON d.ID = l.Detail2ID
  WHERE l.Detail1ID = p_Detail1ID ORDER BY l.AccountID, l.Detail2ID //
CREATE PROCEDURE AccDt1Dt2_SearchByDetail2ID(p_Detail2ID VARCHAR(50))
  SELECT l.AccountID, l.Detail1ID, l.Detail2ID, d.Name AS Detail2Name
  FROM AccDt1Dt2 l LEFT JOIN Detail2 d ON d.ID = l.Detail2ID
  WHERE l.Detail2ID LIKE CONCAT('%', p_Detail2ID, '%') ORDER BY l.AccountID, l.Detail1ID, l.Detail2ID //
CREATE PROCEDURE AccDt1Dt2_SearchLimitAccDt1ByDetail2ID(p_AccountID VARCHAR(20), p_Detail1ID VARCHAR(50), p_Detail2ID VARCHAR(50))
  SELECT l.AccountID, l.Detail1ID, l.Detail2ID, d.Name AS Detail2Name
  FROM AccDt1Dt2 l LEFT JOIN Detail2 d ON d.ID = l.Detail2ID
  WHERE l.AccountID = p_AccountID AND l.Detail1ID = p_Detail1ID
    AND l.Detail2ID LIKE CONCAT('%', p_Detail2ID, '%') ORDER BY l.Detail2ID //
CREATE PROCEDURE AccDt1Dt2_SearchLimitAccByDetail2ID(p_AccountID VARCHAR(20), p_Detail2ID VARCHAR(50))
  SELECT l.AccountID, l.Detail1ID, l.Detail2ID, d.Name AS Detail2Name
  FROM AccDt1Dt2 l LEFT JOIN Detail2 d ON d.ID = l.Detail2ID
  WHERE l.AccountID = p_AccountID AND l.Detail2ID LIKE CONCAT('%', p_Detail2ID, '%')
  ORDER BY l.Detail1ID, l.Detail2ID //
CREATE PROCEDURE AccDt1Dt2_SearchLimitDt1ByDetail2ID(p_Detail1ID VARCHAR(50), p_Detail2ID VARCHAR(50))
  SELECT l.AccountID, l.Detail1ID, l.Detail2ID, d.Name AS Detail2Name
  FROM AccDt1Dt2 l LEFT JOIN Detail2 d ON d.ID = l.Detail2ID
  WHERE l.Detail1ID = p_Detail1ID AND l.Detail2ID LIKE CONCAT('%', p_Detail2ID, '%')
  ORDER BY l.AccountID, l.Detail2ID //
CREATE PROCEDURE AccDt1Dt2_SearchByDetail2Name(p_Detail2Name VARCHAR(255))
  SELECT l.AccountID, l.Detail1ID, l.Detail2ID, d.Name AS Detail2Name
  FROM AccDt1Dt2 l JOIN Detail2 d ON d.ID = l.Detail2ID
  WHERE d.Name LIKE CONCAT('%', p_Detail2Name, '%') ORDER BY l.AccountID, l.Detail1ID, l.Detail2ID //
CREATE PROCEDURE AccDt1Dt2_SearchLimitAccDt1ByDetail2Name(p_AccountID VARCHAR(20), p_Detail1ID VARCHAR(50), p_Detail2Name VARCHAR(255))
  SELECT l.AccountID, l.Detail1ID, l.Detail2ID, d.Name AS Detail2Name
  FROM AccDt1Dt2 l JOIN Detail2 d ON d.ID = l.Detail2ID
  WHERE l.AccountID = p_AccountID AND l.Detail1ID = p_Detail1ID
    AND d.Name LIKE CONCAT('%', p_Detail2Name, '%') ORDER BY l.Detail2ID //
CREATE PROCEDURE AccDt1Dt2_SearchLimitAccByDetail2Name(p_AccountID VARCHAR(20), p_Detail2Name VARCHAR(255))
  SELECT l.AccountID, l.Detail1ID, l.Detail2ID, d.Name AS Detail2Name
  FROM AccDt1Dt2 l JOIN Detail2 d ON d.ID = l.Detail2ID
  WHERE l.AccountID = p_AccountID AND d.Name LIKE CONCAT('%', p_Detail2Name, '%')
  ORDER BY l.Detail1ID, l.Detail2ID //
CREATE PROCEDURE AccDt1Dt2_SearchLimitDt1ByDetail2Name(p_Detail1ID VARCHAR(50), p_Detail2Name VARCHAR(255))
  SELECT l.AccountID, l.Detail1ID, l.Detail2ID, d.Name AS Detail2Name
  FROM AccDt1Dt2 l JOIN Detail2 d ON d.ID = l.Detail2ID
  WHERE l.Detail1ID = p_Detail1ID AND d.Name LIKE CONCAT('%', p_Detail2Name, '%')
  ORDER BY l.AccountID, l.Detail2ID //
DELIMITER ;
