-- Users, their authorities on menu items, the rights, and the branches they may work in.
DROP TABLE IF EXISTS AppUser;
CREATE TABLE AppUser (
  userID VARCHAR(50) NOT NULL PRIMARY KEY,
  userName VARCHAR(255) NULL,
  passWord VARCHAR(255) NULL
);

DROP TABLE IF EXISTS Authorities;
CREATE TABLE Authorities (
  userID VARCHAR(50) NOT NULL,
  itemID VARCHAR(50) NOT NULL,
  RightValue INT NOT NULL DEFAULT 0,
  PRIMARY KEY (userID, itemID)
);

-- The rights, by value; an authority's RightValue is one of them. RightBus.ListData reads it
-- through the SQL Server stand-in (stubs/SqlServer).
DROP TABLE IF EXISTS Table_Sys_Right;
CREATE TABLE Table_Sys_Right (
  Value INT NOT NULL PRIMARY KEY
);

DROP TABLE IF EXISTS User_Branch;
CREATE TABLE User_Branch (
  UserID VARCHAR(50) NOT NULL,
  BranchID VARCHAR(50) NOT NULL,
  IsPrimary BOOLEAN NOT NULL DEFAULT FALSE,
  PRIMARY KEY (UserID, BranchID)
);

DROP PROCEDURE IF EXISTS AppUser_SelectAll;
DROP PROCEDURE IF EXISTS AppUser_SelectByKey1;
DROP PROCEDURE IF EXISTS AppUser_SelectByKeyPass;
DROP PROCEDURE IF EXISTS AppUser_InsertNew;
DROP PROCEDURE IF EXISTS AppUser_UpdateByKey;
DROP PROCEDURE IF EXISTS AppUser_SaveInsertUpdate;
DROP PROCEDURE IF EXISTS AppUser_DeleteByKey;
DROP PROCEDURE IF EXISTS usp_Authorities_GetAction;
DROP PROCEDURE IF EXISTS usp_Authorities_GetItemByKey;
DROP PROCEDURE IF EXISTS usp_Authorities_ListByUserID;
DROP PROCEDURE IF EXISTS usp_Authorities_InsertEntity;
DROP PROCEDURE IF EXISTS usp_Authorities_UpdateEntity;
DROP PROCEDURE IF EXISTS usp_Authorities_SaveEntity;
DROP PROCEDURE IF EXISTS usp_Authorities_DeleteEntity;
DROP PROCEDURE IF EXISTS usp_Authorities_DeleteListByUserID;
DROP PROCEDURE IF EXISTS User_Branch_SelectAll;
DROP PROCEDURE IF EXISTS User_Branch_SelectByKey;
DROP PROCEDURE IF EXISTS User_Branch_SelectUserPrimary;
DROP PROCEDURE IF EXISTS User_Branch_SelectByUserBranch;
DROP PROCEDURE IF EXISTS User_Branch_SelectByBranch;
DROP PROCEDURE IF EXISTS User_Branch_InsertNew;
DROP PROCEDURE IF EXISTS User_Branch_UpdateByKey;
DROP PROCEDURE IF EXISTS User_Branch_SaveInsertUpdate;
DROP PROCEDURE IF EXISTS User_Branch_DeleteByKey;
DROP PROCEDURE IF EXISTS User_Branch_DeleteByUserBranch;
DELIMITER //
CREATE PROCEDURE AppUser_SelectAll()
  SELECT * FROM AppUser ORDER BY userID //
CREATE PROCEDURE AppUser_SelectByKey1(p_userID VARCHAR(50))
  SELECT * FROM AppUser WHERE userID = p_userID //
-- The user only when the password matches too.
CREATE PROCEDURE AppUser_SelectByKeyPass(p_userID VARCHAR(50), p_passWord VARCHAR(255))
  SELECT * FROM AppUser WHERE userID = p_userID AND passWord = p_passWord //
CREATE PROCEDURE AppUser_InsertNew(p_userID VARCHAR(50), p_userName VARCHAR(255), p_passWord VARCHAR(255))
  INSERT INTO AppUser (userID, userName, passWord) VALUES (p_userID, p_userName, p_passWord) //
CREATE PROCEDURE AppUser_UpdateByKey(p_userID VARCHAR(50), p_userName VARCHAR(255), p_passWord VARCHAR(255))
  UPDATE AppUser SET userName = p_userName, passWord = p_passWord WHERE userID = p_userID //
CREATE PROCEDURE AppUser_SaveInsertUpdate(p_userID VARCHAR(50), p_userName VARCHAR(255), p_passWord VARCHAR(255))
  INSERT INTO AppUser (userID, userName, passWord) VALUES (p_userID, p_userName, p_passWord)
  ON DUPLICATE KEY UPDATE userName = p_userName, passWord = p_passWord //
CREATE PROCEDURE AppUser_DeleteByKey(p_userID VARCHAR(50))
  DELETE FROM AppUser WHERE userID = p_userID //

CREATE PROCEDURE usp_Authorities_GetAction()
  SELECT * FROM Authorities ORDER BY userID, itemID //
CREATE PROCEDURE usp_Authorities_GetItemByKey(p_userID VARCHAR(50), p_itemID VARCHAR(50))
  SELECT * FROM Authorities WHERE userID = p_userID AND itemID = p_itemID //
CREATE PROCEDURE usp_Authorities_ListByUserID(p_userID VARCHAR(50))
  SELECT * FROM Authorities WHERE userID = p_userID ORDER BY itemID //
CREATE PROCEDURE usp_Authorities_InsertEntity(p_userID VARCHAR(50), p_itemID VARCHAR(50), p_RightValue INT)
  INSERT INTO Authorities (userID, itemID, RightValue) VALUES (p_userID, p_itemID, p_RightValue) //
CREATE PROCEDURE usp_Authorities_UpdateEntity(p_userID VARCHAR(50), p_itemID VARCHAR(50), p_RightValue INT)
  UPDATE Authorities SET RightValue = p_RightValue WHERE userID = p_userID AND itemID = p_itemID //
CREATE PROCEDURE usp_Authorities_SaveEntity(p_userID VARCHAR(50), p_itemID VARCHAR(50), p_RightValue INT)
  INSERT INTO Authorities (userID, itemID, RightValue) VALUES (p_userID, p_itemID, p_RightValue)
  ON DUPLICATE KEY UPDATE RightValue = p_RightValue //
CREATE PROCEDURE usp_Authorities_DeleteEntity(p_userID VARCHAR(50), p_itemID VARCHAR(50))
  DELETE FROM Authorities WHERE userID = p_userID AND itemID = p_itemID //
CREATE PROCEDURE usp_Authorities_DeleteListByUserID(p_userID VARCHAR(50))
  DELETE FROM Authorities WHERE userID = p_userID //

CREATE PROCEDURE User_Branch_SelectAll()
  SELECT * FROM User_Branch ORDER BY UserID, BranchID //
CREATE PROCEDURE User_Branch_SelectByKey(p_UserID VARCHAR(50), p_BranchID VARCHAR(50))
  SELECT * FROM User_Branch WHERE UserID = p_UserID AND BranchID = p_BranchID //
CREATE PROCEDURE User_Branch_SelectUserPrimary(p_UserID VARCHAR(50), p_IsPrimary BOOLEAN)
  SELECT * FROM User_Branch WHERE UserID = p_UserID AND IsPrimary = p_IsPrimary ORDER BY BranchID //
CREATE PROCEDURE User_Branch_SelectByUserBranch(p_UserID VARCHAR(50))
  SELECT * FROM User_Branch WHERE UserID = p_UserID ORDER BY BranchID //
CREATE PROCEDURE User_Branch_SelectByBranch(p_BranchID VARCHAR(50))
  SELECT * FROM User_Branch WHERE BranchID = p_BranchID ORDER BY UserID //
CREATE PROCEDURE User_Branch_InsertNew(p_UserID VARCHAR(50), p_BranchID VARCHAR(50), p_IsPrimary BOOLEAN)
  INSERT INTO User_Branch (UserID, BranchID, IsPrimary) VALUES (p_UserID, p_BranchID, p_IsPrimary) //
CREATE PROCEDURE User_Branch_UpdateByKey(p_UserID VARCHAR(50), p_BranchID VARCHAR(50), p_IsPrimary BOOLEAN)
  UPDATE User_Branch SET IsPrimary = p_IsPrimary WHERE UserID = p_UserID AND BranchID = p_BranchID //
CREATE PROCEDURE User_Branch_SaveInsertUpdate(p_UserID VARCHAR(50), p_BranchID VARCHAR(50), p_IsPrimary BOOLEAN)
  INSERT INTO User_Branch (UserID, BranchID, IsPrimary) VALUES (p_UserID, p_BranchID, p_IsPrimary)
  ON DUPLICATE KEY UPDATE IsPrimary = p_IsPrimary //
CREATE PROCEDURE User_Branch_DeleteByKey(p_UserID VARCHAR(50), p_BranchID VARCHAR(50))
  DELETE FROM User_Branch WHERE UserID = p_UserID AND BranchID = p_BranchID //
CREATE PROCEDURE User_Branch_DeleteByUserBranch(p_UserID VARCHAR(50))
  DELETE FROM User_Branch WHERE UserID = p_UserID //
DELIMITER ;
