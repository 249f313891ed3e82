-- Configuration values by name, control texts by control name, message texts by message ID.
DROP TABLE IF EXISTS Config;
CREATE TABLE Config (
  Name VARCHAR(100) NOT NULL PRIMARY KEY,
  Value VARCHAR(255) NULL
);

DROP TABLE IF EXISTS ControlText;
CREATE TABLE ControlText (
  Name VARCHAR(100) NOT NULL PRIMARY KEY,
  Text VARCHAR(255) NULL
);

DROP TABLE IF EXISTS MessageTextDB;
CREATE TABLE MessageTextDB (
  MessageID VARCHAR(50) NOT NULL PRIMARY KEY,
  Text VARCHAR(1000) NULL
);

DROP PROCEDURE IF EXISTS Config_GetAll;
DROP PROCEDURE IF EXISTS Config_GetByKey;
DROP PROCEDURE IF EXISTS Config_Insert;
DROP PROCEDURE IF EXISTS Config_Update;
DROP PROCEDURE IF EXISTS Config_Save;
DROP PROCEDURE IF EXISTS Config_Delete;
DROP PROCEDURE IF EXISTS ControlText_GetAll;
DROP PROCEDURE IF EXISTS ControlText_GetByKey;
DROP PROCEDURE IF EXISTS ControlText_Insert;
DROP PROCEDURE IF EXISTS ControlText_Update;
DROP PROCEDURE IF EXISTS ControlText_Save;
DROP PROCEDURE IF EXISTS ControlText_Delete;
DROP PROCEDURE IF EXISTS MessageTextDB_List;
DELIMITER //
CREATE PROCEDURE Config_GetAll()
  SELECT * FROM Config ORDER BY Name //
CREATE PROCEDURE Config_GetByKey(p_Name VARCHAR(100))
  SELECT * FROM Config WHERE Name = p_Name //
CREATE PROCEDURE Config_Insert(p_Name VARCHAR(100), p_Value VARCHAR(255))
  INSERT INTO Config (Name, Value) VALUES (p_Name, p_Value) //
CREATE PROCEDURE Config_Update(p_Name VARCHAR(100), p_Value VARCHAR(255))
  UPDATE Config SET Value = p_Value WHERE Name = p_Name //
CREATE PROCEDURE Config_Save(p_Name VARCHAR(100), p_Value VARCHAR(255))
  INSERT INTO Config (Name, Value) VALUES (p_Name, p_Value)
  ON DUPLICATE KEY UPDATE Value = p_Value //
CREATE PROCEDURE Config_Delete(p_Name VARCHAR(100))
  DELETE FROM Config WHERE Name = p_Name //

CREATE PROCEDURE ControlText_GetAll()
  SELECT * FROM ControlText ORDER BY Name //
CREATE PROCEDURE ControlText_GetByKey(p_Name VARCHAR(100))
  SELECT * FROM ControlText WHERE Name = p_Name //
CREATE PROCEDURE ControlText_Insert(p_Name VARCHAR(100), p_Text VARCHAR(255))
  INSERT INTO ControlText (Name, Text) VALUES (p_Name, p_Text) //
CREATE PROCEDURE ControlText_Update(p_Name VARCHAR(100), p_Text VARCHAR(255))
  UPDATE ControlText SET Text = p_Text WHERE Name = p_Name //
CREATE PROCEDURE ControlText_Save(p_Name VARCHAR(100), p_Text VARCHAR(255))
  INSERT INTO ControlText (Name, Text) VALUES (p_Name, p_Text)
  ON DUPLICATE KEY UPDATE Text = p_Text //
CREATE PROCEDURE ControlText_Delete(p_Name VARCHAR(100))
  DELETE FROM ControlText WHERE Name = p_Name //

CREATE PROCEDURE MessageTextDB_List()
  SELECT * FROM MessageTextDB ORDER BY MessageID //
DELIMITER ;
