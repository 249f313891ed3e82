-- Tax declarations: the lines of the VAT declaration and their amounts by month and year, the
-- declaration items of the invoice types, the lines of the company income tax declaration and
-- their amounts by year. A line's ID is its number on the form; UpdateID renumbers it.
DROP TABLE IF EXISTS TaxDeclareReport;
CREATE TABLE TaxDeclareReport (
  ID INT NOT NULL PRIMARY KEY,
  Name VARCHAR(255) NULL
);
DROP TABLE IF EXISTS TaxDeclareReport_balance;
CREATE TABLE TaxDeclareReport_balance (
  ID INT NOT NULL,
  Month INT NOT NULL,
  Year INT NOT NULL,
  Amount DOUBLE NOT NULL DEFAULT 0,
  PRIMARY KEY (ID, Month, Year)
);
DROP TABLE IF EXISTS DeclareItem;
CREATE TABLE DeclareItem (
  ID INT NOT NULL PRIMARY KEY,
  Name VARCHAR(255) NULL,
  InvoiceTypeID INT NULL
);
DROP TABLE IF EXISTS CompanyIncomeTax;
CREATE TABLE CompanyIncomeTax (
  ID INT NOT NULL PRIMARY KEY,
  Name VARCHAR(255) NULL
);
DROP TABLE IF EXISTS CompanyIncomeTax_balance;
CREATE TABLE CompanyIncomeTax_balance (
  ID INT NOT NULL,
  Year INT NOT NULL,
  Amount DOUBLE NOT NULL DEFAULT 0,
  PRIMARY KEY (ID, Year)
);

DROP PROCEDURE IF EXISTS TaxDeclareReport_SelectAll;
DROP PROCEDURE IF EXISTS TaxDeclareReport_SelectByPK;
DROP PROCEDURE IF EXISTS TaxDeclareReport_Insert;
DROP PROCEDURE IF EXISTS TaxDeclareReport_Update;
DROP PROCEDURE IF EXISTS TaxDeclareReport_Save;
DROP PROCEDURE IF EXISTS TaxDeclareReport_Delete;
DROP PROCEDURE IF EXISTS TaxDeclareReport_UpdateIDByMonthYear;
DROP PROCEDURE IF EXISTS TaxDeclareReport_balance_SelectAll;
DROP PROCEDURE IF EXISTS TaxDeclareReport_balance_SelectByPK;
DROP PROCEDURE IF EXISTS TaxDeclareReport_balance_Insert;
DROP PROCEDURE IF EXISTS TaxDeclareReport_balance_Update;
DROP PROCEDURE IF EXISTS TaxDeclareReport_balance_Save;
DROP PROCEDURE IF EXISTS TaxDeclareReport_balance_Delete;
DROP PROCEDURE IF EXISTS TaxDeclareReport_balance_DeleteByID;
DROP PROCEDURE IF EXISTS TaxDeclareReport_balance_ListByMonthYear;
DROP PROCEDURE IF EXISTS TaxDeclareReport_balance_UpdateIDByMonthYear;
DROP PROCEDURE IF EXISTS DeclareItem_SelectAll;
DROP PROCEDURE IF EXISTS DeclareItem_SelectByKey;
DROP PROCEDURE IF EXISTS DeclareItem_Insert;
DROP PROCEDURE IF EXISTS DeclareItem_Update;
DROP PROCEDURE IF EXISTS DeclareItem_Save;
DROP PROCEDURE IF EXISTS DeclareItem_Delete;
DROP PROCEDURE IF EXISTS EIP_ListDeclareItemByInvoiceType;
DROP PROCEDURE IF EXISTS CompanyIncomeTax_GetAll;
DROP PROCEDURE IF EXISTS CompanyIncomeTax_GetByKey;
DROP PROCEDURE IF EXISTS CompanyIncomeTax_Insert;
DROP PROCEDURE IF EXISTS CompanyIncomeTax_Update;
DROP PROCEDURE IF EXISTS CompanyIncomeTax_Save;
DROP PROCEDURE IF EXISTS CompanyIncomeTax_Delete;
DROP PROCEDURE IF EXISTS CompanyIncomeTax_UpdateID;
DROP PROCEDURE IF EXISTS CompanyIncomeTax_balance_GetAll;
DROP PROCEDURE IF EXISTS CompanyIncomeTax_balance_GetByKey;
DROP PROCEDURE IF EXISTS CompanyIncomeTax_balance_Insert;
DROP PROCEDURE IF EXISTS CompanyIncomeTax_balance_Update;
DROP PROCEDURE IF EXISTS CompanyIncomeTax_balance_Save;
DROP PROCEDURE IF EXISTS CompanyIncomeTax_balance_Delete;
DROP PROCEDURE IF EXISTS CompanyIncomeTax_balance_Get_By_Year;
DROP PROCEDURE IF EXISTS CompanyIncomeTax_balance_UpdateID;
DELIMITER //
CREATE PROCEDURE TaxDeclareReport_SelectAll()
  SELECT ID, Name FROM TaxDeclareReport ORDER BY ID //
CREATE PROCEDURE TaxDeclareReport_SelectByPK(p_ID INT)
  SELECT ID, Name FROM TaxDeclareReport WHERE ID = p_ID //
CREATE PROCEDURE TaxDeclareReport_Insert(p_ID INT, p_Name VARCHAR(255))
  INSERT INTO TaxDeclareReport (ID, Name) VALUES (p_ID, p_Name) //
CREATE PROCEDURE TaxDeclareReport_Update(p_ID INT, p_Name VARCHAR(255))
  UPDATE TaxDeclareReport SET Name = p_Name WHERE ID = p_ID //
CREATE PROCEDURE TaxDeclareReport_Save(p_ID INT, p_Name VARCHAR(255))
  INSERT INTO TaxDeclareReport (ID, Name) VALUES (p_ID, p_Name)
  ON DUPLICATE KEY UPDATE Name = p_Name //
CREATE PROCEDURE TaxDeclareReport_Delete(p_ID INT)
  DELETE FROM TaxDeclareReport WHERE ID = p_ID //
-- Gives the line a new number; a number already taken fails on the key.
CREATE PROCEDURE TaxDeclareReport_UpdateIDByMonthYear(p_ID INT, p_NewID INT)
  UPDATE TaxDeclareReport SET ID = p_NewID WHERE ID = p_ID //

CREATE PROCEDURE TaxDeclareReport_balance_SelectAll()
  SELECT ID, Month, Year, Amount FROM TaxDeclareReport_balance ORDER BY Year, Month, ID //
CREATE PROCEDURE TaxDeclareReport_balance_SelectByPK(p_ID INT, p_Month INT, p_Year INT)
  SELECT ID, Month, Year, Amount FROM TaxDeclareReport_balance
  WHERE ID = p_ID AND Month = p_Month AND Year = p_Year //
CREATE PROCEDURE TaxDeclareReport_balance_Insert(p_ID INT, p_Month INT, p_Year INT, p_Amount DOUBLE)
  INSERT INTO TaxDeclareReport_balance (ID, Month, Year, Amount) VALUES (p_ID, p_Month, p_Year, p_Amount) //
CREATE PROCEDURE TaxDeclareReport_balance_Update(p_ID INT, p_Month INT, p_Year INT, p_Amount DOUBLE)
  UPDATE TaxDeclareReport_balance SET Amount = p_Amount
  WHERE ID = p_ID AND Month = p_Month AND Year = p_Year //
CREATE PROCEDURE TaxDeclareReport_balance_Save(p_ID INT, p_Month INT, p_Year INT, p_Amount DOUBLE)
  INSERT INTO TaxDeclareReport_balance (ID, Month, Year, Amount) VALUES (p_ID, p_Month, p_Year, p_Amount)
  ON DUPLICATE KEY UPDATE Amount = p_Amount //
CREATE PROCEDURE TaxDeclareReport_balance_Delete(p_ID INT, p_Month INT, p_Year INT)
  DELETE FROM TaxDeclareReport_balance WHERE ID = p_ID AND Month = p_Month AND Year = p_Year //
-- The line's amounts of every month and year.
CREATE PROCEDURE TaxDeclareReport_balance_DeleteByID(p_ID INT)
  DELETE FROM TaxDeclareReport_balance WHERE ID = p_ID //
-- The amounts of one month, with the name of their line.
CREATE PROCEDURE TaxDeclareReport_balance_ListByMonthYear(p_Month INT, p_Year INT)
  SELECT b.ID, r.Name, b.Month, b.Year, b.Amount
  FROM TaxDeclareReport_balance b LEFT JOIN TaxDeclareReport r ON r.ID = b.ID
  WHERE b.Month = p_Month AND b.Year = p_Year ORDER BY b.ID //
-- Renumbers the line's amount of that month only.
CREATE PROCEDURE TaxDeclareReport_balance_UpdateIDByMonthYear(p_ID INT, p_NewID INT, p_Month INT, p_Year INT)
  UPDATE TaxDeclareReport_balance SET ID = p_NewID
  WHERE ID = p_ID AND Month = p_Month AND Year = p_Year //

CREATE PROCEDURE DeclareItem_SelectAll()
  SELECT ID, Name, InvoiceTypeID FROM DeclareItem ORDER BY ID //
CREATE PROCEDURE DeclareItem_SelectByKey(p_ID INT)
  SELECT ID, Name, InvoiceTypeID FROM DeclareItem WHERE ID = p_ID //
CREATE PROCEDURE DeclareItem_Insert(p_ID INT, p_Name VARCHAR(255), p_InvoiceTypeID INT)
  INSERT INTO DeclareItem (ID, Name, InvoiceTypeID) VALUES (p_ID, p_Name, p_InvoiceTypeID) //
CREATE PROCEDURE DeclareItem_Update(p_ID INT, p_Name VARCHAR(255), p_InvoiceTypeID INT)
  UPDATE DeclareItem SET Name = p_Name, InvoiceTypeID = p_InvoiceTypeID WHERE ID = p_ID //
CREATE PROCEDURE DeclareItem_Save(p_ID INT, p_Name VARCHAR(255), p_InvoiceTypeID INT)
  INSERT INTO DeclareItem (ID, Name, InvoiceTypeID) VALUES (p_ID, p_Name, p_InvoiceTypeID)
  ON DUPLICATE KEY UPDATE Name = p_Name, InvoiceTypeID = p_InvoiceTypeID //
CREATE PROCEDURE DeclareItem_Delete(p_ID INT)
  DELETE FROM DeclareItem WHERE ID = p_ID //
CREATE PROCEDURE EIP_ListDeclareItemByInvoiceType(p_InvoiceTypeID INT)
  SELECT ID, Name, InvoiceTypeID FROM DeclareItem WHERE InvoiceTypeID = p_InvoiceTypeID ORDER BY ID //

CREATE PROCEDURE CompanyIncomeTax_GetAll()
  SELECT ID, Name FROM CompanyIncomeTax ORDER BY ID //
CREATE PROCEDURE CompanyIncomeTax_GetByKey(p_ID INT)
  SELECT ID, Name FROM CompanyIncomeTax WHERE ID = p_ID //
CREATE PROCEDURE CompanyIncomeTax_Insert(p_ID INT, p_Name VARCHAR(255))
  INSERT INTO CompanyIncomeTax (ID, Name) VALUES (p_ID, p_Name) //
CREATE PROCEDURE CompanyIncomeTax_Update(p_ID INT, p_Name VARCHAR(255))
  UPDATE CompanyIncomeTax SET Name = p_Name WHERE ID = p_ID //
CREATE PROCEDURE CompanyIncomeTax_Save(p_ID INT, p_Name VARCHAR(255))
  INSERT INTO CompanyIncomeTax (ID, Name) VALUES (p_ID, p_Name)
  ON DUPLICATE KEY UPDATE Name = p_Name //
CREATE PROCEDURE CompanyIncomeTax_Delete(p_ID INT)
  DELETE FROM CompanyIncomeTax WHERE ID = p_ID //
CREATE PROCEDURE CompanyIncomeTax_UpdateID(p_ID INT, p_newID INT)
  UPDATE CompanyIncomeTax SET ID = p_newID WHERE ID = p_ID //

CREATE PROCEDURE CompanyIncomeTax_balance_GetAll()
  SELECT ID, Year, Amount FROM CompanyIncomeTax_balance ORDER BY Year, ID //
CREATE PROCEDURE CompanyIncomeTax_balance_GetByKey(p_ID INT, p_Year INT)
  SELECT ID, Year, Amount FROM CompanyIncomeTax_balance WHERE ID = p_ID AND Year = p_Year //
CREATE PROCEDURE CompanyIncomeTax_balance_Insert(p_ID INT, p_Year INT, p_Amount DOUBLE)
  INSERT INTO CompanyIncomeTax_balance (ID, Year, Amount) VALUES (p_ID, p_Year, p_Amount) //
CREATE PROCEDURE CompanyIncomeTax_balance_Update(p_ID INT, p_Year INT, p_Amount DOUBLE)
  UPDATE CompanyIncomeTax_balance SET Amount = p_Amount WHERE ID = p_ID AND Year = p_Year //
CREATE PROCEDURE CompanyIncomeTax_balance_Save(p_ID INT, p_Year INT, p_Amount DOUBLE)
  INSERT INTO CompanyIncomeTax_balance (ID, Year, Amount) VALUES (p_ID, p_Year, p_Amount)
  ON DUPLICATE KEY UPDATE Amount = p_Amount //
CREATE PROCEDURE CompanyIncomeTax_balance_Delete(p_ID INT, p_Year INT)
  DELETE FROM CompanyIncomeTax_balance WHERE ID = p_ID AND Year = p_Year //
-- The amounts of one year, with the name of their line.
CREATE PROCEDURE CompanyIncomeTax_balance_Get_By_Year(p_year INT)
  SELECT b.ID, c.Name, b.Year, b.Amount
  FROM CompanyIncomeTax_balance b LEFT JOIN CompanyIncomeTax c ON c.ID = b.ID
  WHERE b.Year = p_year ORDER BY b.ID //
-- Renumbers the line's amount of that year only.
CREATE PROCEDURE CompanyIncomeTax_balance_UpdateID(p_ID INT, p_newID INT, p_year INT)
  UPDATE CompanyIncomeTax_balance SET ID = p_newID WHERE ID = p_ID AND Year = p_year //
DELIMITER ;
