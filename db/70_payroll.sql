-- Payroll, time sheets and bonuses, with the lists they rest on: sections, positions, salary
-- types, seniorities, deductions and the employees. An employee's monthly pay is
-- BasicSalary * days worked / the salary type's standard WorkDays, less the deduction rates (%).
DROP TABLE IF EXISTS Employee;
CREATE TABLE Employee (
  ID VARCHAR(20) NOT NULL PRIMARY KEY,
  Name VARCHAR(255) NULL,
  SectionID VARCHAR(20) NULL,
  PositionID VARCHAR(20) NULL,
  SalaryTypeID INT NULL,
  BasicSalary DOUBLE NOT NULL DEFAULT 0,
  StartDate DATE NULL
);

DROP TABLE IF EXISTS Section;
CREATE TABLE Section (
  ID VARCHAR(20) NOT NULL PRIMARY KEY,
  Name VARCHAR(255) NULL
);

DROP TABLE IF EXISTS SectionDetail;
CREATE TABLE SectionDetail (
  ID INT NOT NULL PRIMARY KEY,
  SectionID VARCHAR(20) NULL,
  Name VARCHAR(255) NULL
);

DROP TABLE IF EXISTS `Position`;
CREATE TABLE `Position` (
  ID VARCHAR(20) NOT NULL PRIMARY KEY,
  Name VARCHAR(255) NULL
);

-- Table_Sys_SalaryType: WorkDays is the standard number of days worked in a month.
DROP TABLE IF EXISTS Table_Sys_SalaryType;
CREATE TABLE Table_Sys_SalaryType (
  ID INT NOT NULL PRIMARY KEY,
  Name VARCHAR(255) NULL,
  WorkDays INT NOT NULL DEFAULT 26
);

-- Years: the least years of service the seniority stands for.
DROP TABLE IF EXISTS Seniorities;
CREATE TABLE Seniorities (
  ID INT NOT NULL PRIMARY KEY,
  Name VARCHAR(255) NULL,
  Years INT NOT NULL DEFAULT 0
);

-- Rate: the percent of the pay that the deduction takes.
DROP TABLE IF EXISTS Deduction;
CREATE TABLE Deduction (
  ID INT NOT NULL PRIMARY KEY,
  Name VARCHAR(255) NULL,
  Rate DOUBLE NOT NULL DEFAULT 0
);

-- The new-year reward by position and seniority; TetBonus takes its amounts from here.
DROP TABLE IF EXISTS NewYearReward;
CREATE TABLE NewYearReward (
  PositionID VARCHAR(20) NOT NULL,
  SeniorityID INT NOT NULL,
  Amount DOUBLE NOT NULL DEFAULT 0,
  PRIMARY KEY (PositionID, SeniorityID)
);

DROP TABLE IF EXISTS TimeSheet;
CREATE TABLE TimeSheet (
  ID INT NOT NULL AUTO_INCREMENT PRIMARY KEY,
  Number VARCHAR(20) NULL,
  `Date` DATE NULL,
  Sign VARCHAR(10) NULL,
  Description VARCHAR(255) NULL,
  Status INT NULL,
  UserID VARCHAR(50) NULL
);

DROP TABLE IF EXISTS TimeSheetDetail;
CREATE TABLE TimeSheetDetail (
  ID INT NOT NULL AUTO_INCREMENT PRIMARY KEY,
  TimeSheetID INT NULL,
  EmployeeID VARCHAR(20) NULL,
  WorkDays DOUBLE NOT NULL DEFAULT 0,
  LeaveDays DOUBLE NOT NULL DEFAULT 0
);

DROP TABLE IF EXISTS Payroll;
CREATE TABLE Payroll (
  ID INT NOT NULL AUTO_INCREMENT PRIMARY KEY,
  EmployeeID VARCHAR(20) NOT NULL,
  Month INT NOT NULL,
  Year INT NOT NULL,
  SalaryTypeID INT NULL,
  BasicSalary DOUBLE NOT NULL DEFAULT 0,
  WorkDays DOUBLE NOT NULL DEFAULT 0,
  Salary DOUBLE NOT NULL DEFAULT 0,
  Deduction DOUBLE NOT NULL DEFAULT 0,
  Amount DOUBLE NOT NULL DEFAULT 0,
  Status INT NOT NULL DEFAULT 0,
  UserID VARCHAR(50) NULL,
  UNIQUE KEY (EmployeeID, Month, Year)
);

DROP TABLE IF EXISTS PayVacation;
CREATE TABLE PayVacation (
  ID INT NOT NULL AUTO_INCREMENT PRIMARY KEY,
  EmployeeID VARCHAR(20) NOT NULL,
  Year INT NOT NULL,
  SalaryTypeID INT NULL,
  Days DOUBLE NOT NULL DEFAULT 0,
  Amount DOUBLE NOT NULL DEFAULT 0,
  Status INT NOT NULL DEFAULT 0,
  UNIQUE KEY (EmployeeID, Year)
);

DROP TABLE IF EXISTS TetBonus;
CREATE TABLE TetBonus (
  ID INT NOT NULL AUTO_INCREMENT PRIMARY KEY,
  EmployeeID VARCHAR(20) NOT NULL,
  Year INT NOT NULL,
  SalaryTypeID INT NULL,
  Amount DOUBLE NOT NULL DEFAULT 0,
  Status INT NOT NULL DEFAULT 0,
  UNIQUE KEY (EmployeeID, Year)
);

DROP PROCEDURE IF EXISTS Section_GetList;
DROP PROCEDURE IF EXISTS Section_GetItemByKey;
DROP PROCEDURE IF EXISTS Section_AddNew;
DROP PROCEDURE IF EXISTS Section_UpdateBy;
DROP PROCEDURE IF EXISTS Section_SaveBy;
DROP PROCEDURE IF EXISTS Section_DeleteBy;
DROP PROCEDURE IF EXISTS Section_SearchByID;
DROP PROCEDURE IF EXISTS Section_SearchByName;
DROP PROCEDURE IF EXISTS SectionDetail_GetList;
DROP PROCEDURE IF EXISTS SectionDetail_GetItemByKey;
DROP PROCEDURE IF EXISTS SectionDetail_AddNew;
DROP PROCEDURE IF EXISTS SectionDetail_UpdateBy;
DROP PROCEDURE IF EXISTS SectionDetail_SaveBy;
DROP PROCEDURE IF EXISTS SectionDetail_DeleteBy;
DROP PROCEDURE IF EXISTS SectionDetail_ListBySectionID;
DROP PROCEDURE IF EXISTS SectionDetail_GetMaxID;
DROP PROCEDURE IF EXISTS Position_GetList;
DROP PROCEDURE IF EXISTS Position_GetByKey;
DROP PROCEDURE IF EXISTS Position_Insert;
DROP PROCEDURE IF EXISTS Position_Update;
DROP PROCEDURE IF EXISTS Position_Save;
DROP PROCEDURE IF EXISTS Position_Delete;
DROP PROCEDURE IF EXISTS Position_SearchByID;
DROP PROCEDURE IF EXISTS Position_SearchByName;
DROP PROCEDURE IF EXISTS SalaryType_RunSql;
DROP PROCEDURE IF EXISTS SalaryTypeGetInformation;
DROP PROCEDURE IF EXISTS SalaryTypeAddNew;
DROP PROCEDURE IF EXISTS SalaryTypeUpdate;
DROP PROCEDURE IF EXISTS SalaryTypeSave;
DROP PROCEDURE IF EXISTS SalaryTypeDelete;
DROP PROCEDURE IF EXISTS SalaryTypeGetMaxID;
DROP PROCEDURE IF EXISTS Seniorities_GetList;
DROP PROCEDURE IF EXISTS Seniorities_GetItemByKey;
DROP PROCEDURE IF EXISTS Seniorities_AddNew;
DROP PROCEDURE IF EXISTS Seniorities_UpdateBy;
DROP PROCEDURE IF EXISTS Seniorities_SaveBy;
DROP PROCEDURE IF EXISTS Seniorities_DeleteBy;
DROP PROCEDURE IF EXISTS Seniorities_SearchByID;
DROP PROCEDURE IF EXISTS Seniorities_SearchByName;
DROP PROCEDURE IF EXISTS Seniorities_GetMaxID;
DROP PROCEDURE IF EXISTS Deduction_SelectAll;
DROP PROCEDURE IF EXISTS Deduction_SelectByKey;
DROP PROCEDURE IF EXISTS Deduction_Insert;
DROP PROCEDURE IF EXISTS Deduction_Update;
DROP PROCEDURE IF EXISTS Deduction_Save;
DROP PROCEDURE IF EXISTS Deduction_Delete;
DROP PROCEDURE IF EXISTS EIP_ListDeductionForEdit;
DROP PROCEDURE IF EXISTS EIP_SearchDeductionByID;
DROP PROCEDURE IF EXISTS EIP_SearchDeductionByName;
DROP PROCEDURE IF EXISTS EIP_GetMaxIDDeduction;
DROP PROCEDURE IF EXISTS NewYearReward_List;
DROP PROCEDURE IF EXISTS NewYearReward_ListForEdit;
DROP PROCEDURE IF EXISTS NewYearReward_GetAction;
DROP PROCEDURE IF EXISTS NewYearReward_AddNew;
DROP PROCEDURE IF EXISTS NewYearReward_Update;
DROP PROCEDURE IF EXISTS NewYearReward_Save;
DROP PROCEDURE IF EXISTS NewYearReward_Delete;
DROP PROCEDURE IF EXISTS GetAction_PositionID;
DROP PROCEDURE IF EXISTS GetAction_SeniorityID;
DROP PROCEDURE IF EXISTS TimeSheetGetAll;
DROP PROCEDURE IF EXISTS LisTimeSheetInTime;
DROP PROCEDURE IF EXISTS TimeSheet_ListByMonthAndYear;
DROP PROCEDURE IF EXISTS TimeSheetGetByKey;
DROP PROCEDURE IF EXISTS TimeSheetCheckNumber;
DROP PROCEDURE IF EXISTS TimeSheetIsExistDate;
DROP PROCEDURE IF EXISTS TimeSheetAddNew;
DROP PROCEDURE IF EXISTS TimeSheetUpdate;
DROP PROCEDURE IF EXISTS TimeSheetSave;
DROP PROCEDURE IF EXISTS TimeSheetDelete;
DROP PROCEDURE IF EXISTS TimeSheet_UpdateStatus;
DROP PROCEDURE IF EXISTS TimeSheet_GetNewNumberBy;
DROP PROCEDURE IF EXISTS TimeSheetSearchByNumber;
DROP PROCEDURE IF EXISTS TimeSheetSearchByDate;
DROP PROCEDURE IF EXISTS TimeSheetSearchAll;
DROP PROCEDURE IF EXISTS TimeSheetListByYear;
DROP PROCEDURE IF EXISTS TimeSheetDetailGetAll;
DROP PROCEDURE IF EXISTS LisTimeSheetDetailInTime;
DROP PROCEDURE IF EXISTS TimeSheetDetail_ListByTimeSheetID;
DROP PROCEDURE IF EXISTS TimeSheetDetailListForNewTimeSheet;
DROP PROCEDURE IF EXISTS TimeSheetDetailGetByKey;
DROP PROCEDURE IF EXISTS TimeSheetDetailAddNew;
DROP PROCEDURE IF EXISTS TimeSheetDetailUpdate;
DROP PROCEDURE IF EXISTS TimeSheetDetailSave;
DROP PROCEDURE IF EXISTS TimeSheetDetailDelete;
DROP PROCEDURE IF EXISTS Payroll_GetList;
DROP PROCEDURE IF EXISTS Payroll_GetByKey;
DROP PROCEDURE IF EXISTS Payroll_AddNew;
DROP PROCEDURE IF EXISTS Payroll_Update;
DROP PROCEDURE IF EXISTS Payroll_Save;
DROP PROCEDURE IF EXISTS Payroll_Delete;
DROP PROCEDURE IF EXISTS Payroll_UpdateStatusByMonth_Year_SalaryTypeID;
DROP PROCEDURE IF EXISTS Payroll_ListByMonth_Year_SalaryTypeID;
DROP PROCEDURE IF EXISTS Payroll_NewListByMonth_Year_SalaryTypeID;
DROP PROCEDURE IF EXISTS Payroll_UpdateFromEmployee;
DROP PROCEDURE IF EXISTS Payroll_GetByEmployeeID_month_year;
DROP PROCEDURE IF EXISTS PayVacation_GetList;
DROP PROCEDURE IF EXISTS PayVacation_GetByKey;
DROP PROCEDURE IF EXISTS PayVacation_Insert;
DROP PROCEDURE IF EXISTS PayVacation_Update;
DROP PROCEDURE IF EXISTS PayVacation_Save;
DROP PROCEDURE IF EXISTS PayVacation_Delete;
DROP PROCEDURE IF EXISTS PayVacation_UpdateStatusByYearSalaryTypeID;
DROP PROCEDURE IF EXISTS PayVacation_ListByYearSalaryTypeID;
DROP PROCEDURE IF EXISTS PayVacation_ListNewPayVacation;
DROP PROCEDURE IF EXISTS PayVacation_UpdateForEmployee;
DROP PROCEDURE IF EXISTS PayVacation_GetByEmployeeIDYear;
DROP PROCEDURE IF EXISTS TetBonus_SelectAll;
DROP PROCEDURE IF EXISTS TetBonus_SelectByPK;
DROP PROCEDURE IF EXISTS TetBonus_Insert;
DROP PROCEDURE IF EXISTS TetBonus_Update;
DROP PROCEDURE IF EXISTS TetBonus_Save;
DROP PROCEDURE IF EXISTS TetBonus_Delete;
DROP PROCEDURE IF EXISTS TetBonus_UpdateStatusByYearSalaryTypeID;
DROP PROCEDURE IF EXISTS TetBonus_ListByYearSalaryTypeID;
DROP PROCEDURE IF EXISTS TetBonus_ListNewTetBonus;
DROP PROCEDURE IF EXISTS TetBonus_UpdateForEmployee;
DROP PROCEDURE IF EXISTS TetBonus_SelectByEmployeeIDYear;
DELIMITER //
-- Sections and their parts.
CREATE PROCEDURE Section_GetList()
  SELECT * FROM Section ORDER BY ID //
CREATE PROCEDURE Section_GetItemByKey(p_ID VARCHAR(20))
  SELECT * FROM Section WHERE ID = p_ID //
CREATE PROCEDURE Section_AddNew(p_ID VARCHAR(20), p_Name VARCHAR(255))
  INSERT INTO Section (ID, Name) VALUES (p_ID, p_Name) //
CREATE PROCEDURE Section_UpdateBy(p_ID VARCHAR(20), p_Name VARCHAR(255))
  UPDATE Section SET Name = p_Name WHERE ID = p_ID //
CREATE PROCEDURE Section_SaveBy(p_ID VARCHAR(20), p_Name VARCHAR(255))
  INSERT INTO Section (ID, Name) VALUES (p_ID, p_Name) ON DUPLICATE KEY UPDATE Name = p_Name //
CREATE PROCEDURE Section_DeleteBy(p_ID VARCHAR(20))
  DELETE FROM Section WHERE ID = p_ID //
CREATE PROCEDURE Section_SearchByID(p_ID VARCHAR(20))
  SELECT * FROM Section WHERE ID LIKE CONCAT('%', p_ID, '%') ORDER BY ID //
CREATE PROCEDURE Section_SearchByName(p_Name VARCHAR(255))
  SELECT * FROM Section WHERE Name LIKE CONCAT('%', p_Name, '%') ORDER BY ID //

CREATE PROCEDURE SectionDetail_GetList()
  SELECT * FROM SectionDetail ORDER BY ID //
CREATE PROCEDURE SectionDetail_GetItemByKey(p_ID INT)
  SELECT * FROM SectionDetail WHERE ID = p_ID //
CREATE PROCEDURE SectionDetail_AddNew(p_ID INT, p_SectionID VARCHAR(20), p_Name VARCHAR(255))
  INSERT INTO SectionDetail (ID, SectionID, Name) VALUES (p_ID, p_SectionID, p_Name) //
CREATE PROCEDURE SectionDetail_UpdateBy(p_ID INT, p_SectionID VARCHAR(20), p_Name VARCHAR(255))
  UPDATE SectionDetail SET SectionID = p_SectionID, Name = p_Name WHERE ID = p_ID //
CREATE PROCEDURE SectionDetail_SaveBy(p_ID INT, p_SectionID VARCHAR(20), p_Name VARCHAR(255))
  INSERT INTO SectionDetail (ID, SectionID, Name) VALUES (p_ID, p_SectionID, p_Name)
  ON DUPLICATE KEY UPDATE SectionID = p_SectionID, Name = p_Name //
CREATE PROCEDURE SectionDetail_DeleteBy(p_ID INT)
  DELETE FROM SectionDetail WHERE ID = p_ID //
CREATE PROCEDURE SectionDetail_ListBySectionID(p_SectionID VARCHAR(20))
  SELECT * FROM SectionDetail WHERE SectionID = p_SectionID ORDER BY ID //
CREATE PROCEDURE SectionDetail_GetMaxID()
  SELECT COALESCE(MAX(ID), 0) AS MaxID FROM SectionDetail //

-- Positions.
CREATE PROCEDURE Position_GetList()
  SELECT * FROM `Position` ORDER BY ID //
CREATE PROCEDURE Position_GetByKey(p_ID VARCHAR(20))
  SELECT * FROM `Position` WHERE ID = p_ID //
CREATE PROCEDURE Position_Insert(p_ID VARCHAR(20), p_Name VARCHAR(255))
  INSERT INTO `Position` (ID, Name) VALUES (p_ID, p_Name) //
CREATE PROCEDURE Position_Update(p_ID VARCHAR(20), p_Name VARCHAR(255))
  UPDATE `Position` SET Name = p_Name WHERE ID = p_ID //
CREATE PROCEDURE Position_Save(p_ID VARCHAR(20), p_Name VARCHAR(255))
  INSERT INTO `Position` (ID, Name) VALUES (p_ID, p_Name) ON DUPLICATE KEY UPDATE Name = p_Name //
CREATE PROCEDURE Position_Delete(p_ID VARCHAR(20))
  DELETE FROM `Position` WHERE ID = p_ID //
CREATE PROCEDURE Position_SearchByID(p_ID VARCHAR(20))
  SELECT * FROM `Position` WHERE ID LIKE CONCAT('%', p_ID, '%') ORDER BY ID //
CREATE PROCEDURE Position_SearchByName(p_Name VARCHAR(255))
  SELECT * FROM `Position` WHERE Name LIKE CONCAT('%', p_Name, '%') ORDER BY ID //

-- Salary types. SalaryTypeBus hands some of its jobs over as SQL Server text: SalaryType_RunSql
-- runs it with the entity's ID and Name as @ID and @Name, its N'%' + @X + '%' (text joined by +)
-- made CONCAT('%', @X, '%') first.
CREATE PROCEDURE SalaryType_RunSql(p_Sql VARCHAR(1000), p_ID INT, p_Name VARCHAR(255))
BEGIN
  SET @ID = p_ID, @Name = p_Name,
      @SalaryTypeSql = REGEXP_REPLACE(p_Sql, 'N?''%''\\s*\\+\\s*(@\\w+)\\s*\\+\\s*N?''%''', 'CONCAT(''%'', \\1, ''%'')');
  PREPARE stmt FROM @SalaryTypeSql;
  EXECUTE stmt;
  DEALLOCATE PREPARE stmt;
END //
CREATE PROCEDURE SalaryTypeGetInformation(p_ID INT)
  SELECT * FROM Table_Sys_SalaryType WHERE ID = p_ID //
CREATE PROCEDURE SalaryTypeAddNew(p_ID INT, p_Name VARCHAR(255), p_WorkDays INT)
  INSERT INTO Table_Sys_SalaryType (ID, Name, WorkDays) VALUES (p_ID, p_Name, p_WorkDays) //
CREATE PROCEDURE SalaryTypeUpdate(p_ID INT, p_Name VARCHAR(255), p_WorkDays INT)
  UPDATE Table_Sys_SalaryType SET Name = p_Name, WorkDays = p_WorkDays WHERE ID = p_ID //
CREATE PROCEDURE SalaryTypeSave(p_ID INT, p_Name VARCHAR(255), p_WorkDays INT)
  INSERT INTO Table_Sys_SalaryType (ID, Name, WorkDays) VALUES (p_ID, p_Name, p_WorkDays)
  ON DUPLICATE KEY UPDATE Name = p_Name, WorkDays = p_WorkDays //
CREATE PROCEDURE SalaryTypeDelete(p_ID INT)
  DELETE FROM Table_Sys_SalaryType WHERE ID = p_ID //
CREATE PROCEDURE SalaryTypeGetMaxID()
  SELECT COALESCE(MAX(ID), 0) AS MaxID FROM Table_Sys_SalaryType //

-- Seniorities.
CREATE PROCEDURE Seniorities_GetList()
  SELECT * FROM Seniorities ORDER BY ID //
CREATE PROCEDURE Seniorities_GetItemByKey(p_ID INT)
  SELECT * FROM Seniorities WHERE ID = p_ID //
CREATE PROCEDURE Seniorities_AddNew(p_ID INT, p_Name VARCHAR(255), p_Years INT)
  INSERT INTO Seniorities (ID, Name, Years) VALUES (p_ID, p_Name, p_Years) //
CREATE PROCEDURE Seniorities_UpdateBy(p_ID INT, p_Name VARCHAR(255), p_Years INT)
  UPDATE Seniorities SET Name = p_Name, Years = p_Years WHERE ID = p_ID //
CREATE PROCEDURE Seniorities_SaveBy(p_ID INT, p_Name VARCHAR(255), p_Years INT)
  INSERT INTO Seniorities (ID, Name, Years) VALUES (p_ID, p_Name, p_Years)
  ON DUPLICATE KEY UPDATE Name = p_Name, Years = p_Years //
CREATE PROCEDURE Seniorities_DeleteBy(p_ID INT)
  DELETE FROM Seniorities WHERE ID = p_ID //
CREATE PROCEDURE Seniorities_SearchByID(p_ID INT)
  SELECT * FROM Seniorities WHERE ID LIKE CONCAT('%', p_ID, '%') ORDER BY ID //
CREATE PROCEDURE Seniorities_SearchByName(p_Name VARCHAR(255))
  SELECT * FROM Seniorities WHERE Name LIKE CONCAT('%', p_Name, '%') ORDER BY ID //
CREATE PROCEDURE Seniorities_GetMaxID()
  SELECT COALESCE(MAX(ID), 0) AS MaxID FROM Seniorities //

-- Deductions.
CREATE PROCEDURE Deduction_SelectAll()
  SELECT * FROM Deduction ORDER BY ID //
CREATE PROCEDURE Deduction_SelectByKey(p_ID INT)
  SELECT * FROM Deduction WHERE ID = p_ID //
CREATE PROCEDURE Deduction_Insert(p_ID INT, p_Name VARCHAR(255), p_Rate DOUBLE)
  INSERT INTO Deduction (ID, Name, Rate) VALUES (p_ID, p_Name, p_Rate) //
CREATE PROCEDURE Deduction_Update(p_ID INT, p_Name VARCHAR(255), p_Rate DOUBLE)
  UPDATE Deduction SET Name = p_Name, Rate = p_Rate WHERE ID = p_ID //
CREATE PROCEDURE Deduction_Save(p_ID INT, p_Name VARCHAR(255), p_Rate DOUBLE)
  INSERT INTO Deduction (ID, Name, Rate) VALUES (p_ID, p_Name, p_Rate)
  ON DUPLICATE KEY UPDATE Name = p_Name, Rate = p_Rate //
CREATE PROCEDURE Deduction_Delete(p_ID INT)
  DELETE FROM Deduction WHERE ID = p_ID //
-- The deductions as the edit page shows them.
CREATE PROCEDURE EIP_ListDeductionForEdit()
  SELECT ID, Name, Rate FROM Deduction ORDER BY ID //
CREATE PROCEDURE EIP_SearchDeductionByID(p_ID INT)
  SELECT * FROM Deduction WHERE ID LIKE CONCAT('%', p_ID, '%') ORDER BY ID //
CREATE PROCEDURE EIP_SearchDeductionByName(p_Name VARCHAR(255))
  SELECT * FROM Deduction WHERE Name LIKE CONCAT('%', p_Name, '%') ORDER BY ID //
CREATE PROCEDURE EIP_GetMaxIDDeduction()
  SELECT COALESCE(MAX(ID), 0) AS MaxID FROM Deduction //

-- New-year rewards by position and seniority.
CREATE PROCEDURE NewYearReward_List()
  SELECT * FROM NewYearReward ORDER BY PositionID, SeniorityID //
-- Every position with every seniority, the amount where one is set, for editing in one grid.
CREATE PROCEDURE NewYearReward_ListForEdit()
  SELECT p.ID AS PositionID, p.Name AS PositionName, s.ID AS SeniorityID, s.Name AS SeniorityName,
         r.Amount
  FROM `Position` p CROSS JOIN Seniorities s
  LEFT JOIN NewYearReward r ON r.PositionID = p.ID AND r.SeniorityID = s.ID
  ORDER BY p.ID, s.ID //
CREATE PROCEDURE NewYearReward_GetAction(p_PositionID VARCHAR(20), p_SeniorityID INT)
  SELECT * FROM NewYearReward WHERE PositionID = p_PositionID AND SeniorityID = p_SeniorityID //
CREATE PROCEDURE NewYearReward_AddNew(p_PositionID VARCHAR(20), p_SeniorityID INT, p_Amount DOUBLE)
  INSERT INTO NewYearReward (PositionID, SeniorityID, Amount) VALUES (p_PositionID, p_SeniorityID, p_Amount) //
CREATE PROCEDURE NewYearReward_Update(p_PositionID VARCHAR(20), p_SeniorityID INT, p_Amount DOUBLE)
  UPDATE NewYearReward SET Amount = p_Amount WHERE PositionID = p_PositionID AND SeniorityID = p_SeniorityID //
CREATE PROCEDURE NewYearReward_Save(p_PositionID VARCHAR(20), p_SeniorityID INT, p_Amount DOUBLE)
  INSERT INTO NewYearReward (PositionID, SeniorityID, Amount) VALUES (p_PositionID, p_SeniorityID, p_Amount)
  ON DUPLICATE KEY UPDATE Amount = p_Amount //
CREATE PROCEDURE NewYearReward_Delete(p_PositionID VARCHAR(20), p_SeniorityID INT)
  DELETE FROM NewYearReward WHERE PositionID = p_PositionID AND SeniorityID = p_SeniorityID //
CREATE PROCEDURE GetAction_PositionID(p_PositionID VARCHAR(20))
  SELECT * FROM NewYearReward WHERE PositionID = p_PositionID ORDER BY SeniorityID //
CREATE PROCEDURE GetAction_SeniorityID(p_SeniorityID INT)
  SELECT * FROM NewYearReward WHERE SeniorityID = p_SeniorityID ORDER BY PositionID //

-- Time sheets. Numbers read NNN-MMYY, counted per sign within a month.
CREATE PROCEDURE TimeSheetGetAll()
  SELECT * FROM TimeSheet ORDER BY `Date`, Number //
CREATE PROCEDURE LisTimeSheetInTime(p_FromDate DATE, p_ToDate DATE)
  SELECT * FROM TimeSheet WHERE `Date` BETWEEN p_FromDate AND p_ToDate ORDER BY `Date`, Number //
-- The user is the one who asks: every user sees the month's time sheets.
CREATE PROCEDURE TimeSheet_ListByMonthAndYear(p_Month INT, p_Year INT, p_UserID VARCHAR(50))
  SELECT * FROM TimeSheet WHERE MONTH(`Date`) = p_Month AND YEAR(`Date`) = p_Year
  ORDER BY `Date`, Number //
CREATE PROCEDURE TimeSheetGetByKey(p_ID INT)
  SELECT * FROM TimeSheet WHERE ID = p_ID //
CREATE PROCEDURE TimeSheetCheckNumber(p_Number VARCHAR(20))
  SELECT * FROM TimeSheet WHERE Number = p_Number //
-- Whether another time sheet of the sign is dated that day.
CREATE PROCEDURE TimeSheetIsExistDate(p_ID INT, p_Date DATE, p_Sign VARCHAR(10))
  SELECT IF(EXISTS (SELECT 1 FROM TimeSheet
                    WHERE `Date` = p_Date AND Sign = p_Sign AND (p_ID IS NULL OR ID <> p_ID)),
            'Tồn tại', 'Không tồn tại') AS Result //
CREATE PROCEDURE TimeSheetAddNew(p_Number VARCHAR(20), p_Date DATE, p_Sign VARCHAR(10),
    p_Description VARCHAR(255), p_Status INT, p_UserID VARCHAR(50))
  INSERT INTO TimeSheet (Number, `Date`, Sign, Description, Status, UserID)
  VALUES (p_Number, p_Date, p_Sign, p_Description, p_Status, p_UserID) //
CREATE PROCEDURE TimeSheetUpdate(p_ID INT, p_Number VARCHAR(20), p_Date DATE, p_Sign VARCHAR(10),
    p_Description VARCHAR(255), p_Status INT, p_UserID VARCHAR(50))
  UPDATE TimeSheet SET Number = p_Number, `Date` = p_Date, Sign = p_Sign, Description = p_Description,
         Status = p_Status, UserID = p_UserID
  WHERE ID = p_ID //
CREATE PROCEDURE TimeSheetSave(p_ID INT, p_Number VARCHAR(20), p_Date DATE, p_Sign VARCHAR(10),
    p_Description VARCHAR(255), p_Status INT, p_UserID VARCHAR(50))
  INSERT INTO TimeSheet (ID, Number, `Date`, Sign, Description, Status, UserID)
  VALUES (p_ID, p_Number, p_Date, p_Sign, p_Description, p_Status, p_UserID)
  ON DUPLICATE KEY UPDATE Number = p_Number, `Date` = p_Date, Sign = p_Sign,
         Description = p_Description, Status = p_Status, UserID = p_UserID //
-- A time sheet goes with its lines.
CREATE PROCEDURE TimeSheetDelete(p_ID INT)
BEGIN
  DELETE FROM TimeSheetDetail WHERE TimeSheetID = p_ID;
  DELETE FROM TimeSheet WHERE ID = p_ID;
END //
CREATE PROCEDURE TimeSheet_UpdateStatus(p_ID INT, p_Status INT)
  UPDATE TimeSheet SET Status = p_Status WHERE ID = p_ID //
-- The highest number of the sign in the month; TimeSheetBus counts on from it.
CREATE PROCEDURE TimeSheet_GetNewNumberBy(p_Month INT, p_Year INT, p_Sign VARCHAR(10))
  SELECT MAX(Number) AS Number FROM TimeSheet
  WHERE MONTH(`Date`) = p_Month AND YEAR(`Date`) = p_Year AND Sign = p_Sign //
CREATE PROCEDURE TimeSheetSearchByNumber(p_Month INT, p_Year INT, p_FilterText VARCHAR(255))
  SELECT * FROM TimeSheet
  WHERE MONTH(`Date`) = p_Month AND YEAR(`Date`) = p_Year AND Number LIKE CONCAT('%', p_FilterText, '%')
  ORDER BY `Date`, Number //
CREATE PROCEDURE TimeSheetSearchByDate(p_Month INT, p_Year INT, p_FilterText DATE)
  SELECT * FROM TimeSheet
  WHERE MONTH(`Date`) = p_Month AND YEAR(`Date`) = p_Year AND `Date` = p_FilterText
  ORDER BY `Date`, Number //
CREATE PROCEDURE TimeSheetSearchAll(p_Month INT, p_Year INT, p_FilterText VARCHAR(255))
  SELECT * FROM TimeSheet
  WHERE MONTH(`Date`) = p_Month AND YEAR(`Date`) = p_Year
    AND (Number LIKE CONCAT('%', p_FilterText, '%') OR Description LIKE CONCAT('%', p_FilterText, '%')
         OR DATE_FORMAT(`Date`, '%d/%m/%Y') LIKE CONCAT('%', p_FilterText, '%'))
  ORDER BY `Date`, Number //
CREATE PROCEDURE TimeSheetListByYear(p_Year INT)
  SELECT * FROM TimeSheet WHERE YEAR(`Date`) = p_Year ORDER BY `Date`, Number //

-- Time sheet lines: the days each employee worked and took as leave.
CREATE PROCEDURE TimeSheetDetailGetAll()
  SELECT * FROM TimeSheetDetail ORDER BY ID //
CREATE PROCEDURE LisTimeSheetDetailInTime(p_FromDate DATE, p_ToDate DATE)
  SELECT d.*, t.Number, t.`Date` FROM TimeSheetDetail d JOIN TimeSheet t ON t.ID = d.TimeSheetID
  WHERE t.`Date` BETWEEN p_FromDate AND p_ToDate ORDER BY t.`Date`, t.Number, d.ID //
CREATE PROCEDURE TimeSheetDetail_ListByTimeSheetID(p_TimeSheetID INT)
  SELECT d.*, e.Name AS EmployeeName FROM TimeSheetDetail d LEFT JOIN Employee e ON e.ID = d.EmployeeID
  WHERE d.TimeSheetID = p_TimeSheetID ORDER BY d.ID //
-- The lines a new time sheet starts with: one for each employee, no days yet.
CREATE PROCEDURE TimeSheetDetailListForNewTimeSheet(p_UserID VARCHAR(50))
  SELECT NULL AS ID, NULL AS TimeSheetID, e.ID AS EmployeeID, e.Name AS EmployeeName,
         0 AS WorkDays, 0 AS LeaveDays
  FROM Employee e ORDER BY e.ID //
CREATE PROCEDURE TimeSheetDetailGetByKey(p_ID INT)
  SELECT * FROM TimeSheetDetail WHERE ID = p_ID //
CREATE PROCEDURE TimeSheetDetailAddNew(p_TimeSheetID INT, p_EmployeeID VARCHAR(20), p_WorkDays DOUBLE, p_LeaveDays DOUBLE)
  INSERT INTO TimeSheetDetail (TimeSheetID, EmployeeID, WorkDays, LeaveDays)
  VALUES (p_TimeSheetID, p_EmployeeID, p_WorkDays, p_LeaveDays) //
CREATE PROCEDURE TimeSheetDetailUpdate(p_ID INT, p_TimeSheetID INT, p_EmployeeID VARCHAR(20), p_WorkDays DOUBLE, p_LeaveDays DOUBLE)
  UPDATE TimeSheetDetail SET TimeSheetID = p_TimeSheetID, EmployeeID = p_EmployeeID,
         WorkDays = p_WorkDays, LeaveDays = p_LeaveDays
  WHERE ID = p_ID //
CREATE PROCEDURE TimeSheetDetailSave(p_ID INT, p_TimeSheetID INT, p_EmployeeID VARCHAR(20), p_WorkDays DOUBLE, p_LeaveDays DOUBLE)
  INSERT INTO TimeSheetDetail (ID, TimeSheetID, EmployeeID, WorkDays, LeaveDays)
  VALUES (p_ID, p_TimeSheetID, p_EmployeeID, p_WorkDays, p_LeaveDays)
  ON DUPLICATE KEY UPDATE TimeSheetID = p_TimeSheetID, EmployeeID = p_EmployeeID,
         WorkDays = p_WorkDays, LeaveDays = p_LeaveDays //
CREATE PROCEDURE TimeSheetDetailDelete(p_ID INT)
  DELETE FROM TimeSheetDetail WHERE ID = p_ID //

-- Payroll: one row an employee and month.
CREATE PROCEDURE Payroll_GetList()
  SELECT * FROM Payroll ORDER BY Year, Month, EmployeeID //
CREATE PROCEDURE Payroll_GetByKey(p_ID INT)
  SELECT * FROM Payroll WHERE ID = p_ID //
CREATE PROCEDURE Payroll_AddNew(p_EmployeeID VARCHAR(20), p_Month INT, p_Year INT, p_SalaryTypeID INT,
    p_BasicSalary DOUBLE, p_WorkDays DOUBLE, p_Salary DOUBLE, p_Deduction DOUBLE, p_Amount DOUBLE,
    p_Status INT, p_UserID VARCHAR(50))
  INSERT INTO Payroll (EmployeeID, Month, Year, SalaryTypeID, BasicSalary, WorkDays, Salary, Deduction,
         Amount, Status, UserID)
  VALUES (p_EmployeeID, p_Month, p_Year, p_SalaryTypeID, p_BasicSalary, p_WorkDays, p_Salary, p_Deduction,
         p_Amount, p_Status, p_UserID) //
CREATE PROCEDURE Payroll_Update(p_ID INT, p_EmployeeID VARCHAR(20), p_Month INT, p_Year INT, p_SalaryTypeID INT,
    p_BasicSalary DOUBLE, p_WorkDays DOUBLE, p_Salary DOUBLE, p_Deduction DOUBLE, p_Amount DOUBLE,
    p_Status INT, p_UserID VARCHAR(50))
  UPDATE Payroll SET EmployeeID = p_EmployeeID, Month = p_Month, Year = p_Year, SalaryTypeID = p_SalaryTypeID,
         BasicSalary = p_BasicSalary, WorkDays = p_WorkDays, Salary = p_Salary, Deduction = p_Deduction,
         Amount = p_Amount, Status = p_Status, UserID = p_UserID
  WHERE ID = p_ID //
CREATE PROCEDURE Payroll_Save(p_ID INT, p_EmployeeID VARCHAR(20), p_Month INT, p_Year INT, p_SalaryTypeID INT,
    p_BasicSalary DOUBLE, p_WorkDays DOUBLE, p_Salary DOUBLE, p_Deduction DOUBLE, p_Amount DOUBLE,
    p_Status INT, p_UserID VARCHAR(50))
  INSERT INTO Payroll (ID, EmployeeID, Month, Year, SalaryTypeID, BasicSalary, WorkDays, Salary, Deduction,
         Amount, Status, UserID)
  VALUES (p_ID, p_EmployeeID, p_Month, p_Year, p_SalaryTypeID, p_BasicSalary, p_WorkDays, p_Salary, p_Deduction,
         p_Amount, p_Status, p_UserID)
  ON DUPLICATE KEY UPDATE SalaryTypeID = p_SalaryTypeID, BasicSalary = p_BasicSalary, WorkDays = p_WorkDays,
         Salary = p_Salary, Deduction = p_Deduction, Amount = p_Amount, Status = p_Status, UserID = p_UserID //
CREATE PROCEDURE Payroll_Delete(p_ID INT)
  DELETE FROM Payroll WHERE ID = p_ID //
CREATE PROCEDURE Payroll_UpdateStatusByMonth_Year_SalaryTypeID(p_Month INT, p_Year INT, p_SalaryTypeID INT,
    p_Status INT, p_userID VARCHAR(50))
  UPDATE Payroll SET Status = p_Status, UserID = p_userID
  WHERE Month = p_Month AND Year = p_Year AND SalaryTypeID = p_SalaryTypeID //
-- The user is the one who asks: every user sees the month's payroll.
CREATE PROCEDURE Payroll_ListByMonth_Year_SalaryTypeID(p_Month INT, p_Year INT, p_SalaryTypeID INT,
    p_userID VARCHAR(50))
  SELECT p.*, e.Name AS EmployeeName FROM Payroll p LEFT JOIN Employee e ON e.ID = p.EmployeeID
  WHERE p.Month = p_Month AND p.Year = p_Year AND p.SalaryTypeID = p_SalaryTypeID
  ORDER BY p.EmployeeID //
-- The rows a new payroll adds: each employee of the salary type who has none for the month, the
-- days worked from the month's time sheets, the pay for them and the deductions from it. The
-- rows are not stored; the user made them for (UserID) saves them with AddNew.
CREATE PROCEDURE Payroll_NewListByMonth_Year_SalaryTypeID(p_Month INT, p_Year INT, p_SalaryTypeID INT,
    p_userID VARCHAR(50))
  SELECT NULL AS ID, n.EmployeeID, n.EmployeeName, p_Month AS Month, p_Year AS Year,
         p_SalaryTypeID AS SalaryTypeID, n.BasicSalary, n.WorkDays, n.Salary,
         ROUND(n.Salary * n.Rate / 100) AS Deduction, n.Salary - ROUND(n.Salary * n.Rate / 100) AS Amount,
         0 AS Status, p_userID AS UserID
  FROM (SELECT e.ID AS EmployeeID, e.Name AS EmployeeName, e.BasicSalary, w.WorkDays,
               ROUND(e.BasicSalary * w.WorkDays / st.WorkDays) AS Salary,
               (SELECT COALESCE(SUM(Rate), 0) FROM Deduction) AS Rate
        FROM Employee e
        JOIN Table_Sys_SalaryType st ON st.ID = e.SalaryTypeID
        JOIN (SELECT e2.ID, COALESCE(SUM(d.WorkDays), 0) AS WorkDays
              FROM Employee e2
              LEFT JOIN (TimeSheetDetail d JOIN TimeSheet t ON t.ID = d.TimeSheetID
                         AND MONTH(t.`Date`) = p_Month AND YEAR(t.`Date`) = p_Year)
                ON d.EmployeeID = e2.ID
              GROUP BY e2.ID) w ON w.ID = e.ID
        WHERE e.SalaryTypeID = p_SalaryTypeID
          AND NOT EXISTS (SELECT 1 FROM Payroll p
                          WHERE p.EmployeeID = e.ID AND p.Month = p_Month AND p.Year = p_Year)) n
  ORDER BY n.EmployeeID //
-- Updates the employee's row of the month, found by employee, month and year.
CREATE PROCEDURE Payroll_UpdateFromEmployee(p_EmployeeID VARCHAR(20), p_Month INT, p_Year INT,
    p_SalaryTypeID INT, p_BasicSalary DOUBLE, p_WorkDays DOUBLE, p_Salary DOUBLE, p_Deduction DOUBLE,
    p_Amount DOUBLE, p_Status INT, p_UserID VARCHAR(50))
  UPDATE Payroll SET SalaryTypeID = p_SalaryTypeID, BasicSalary = p_BasicSalary, WorkDays = p_WorkDays,
         Salary = p_Salary, Deduction = p_Deduction, Amount = p_Amount, Status = p_Status, UserID = p_UserID
  WHERE EmployeeID = p_EmployeeID AND Month = p_Month AND Year = p_Year //
CREATE PROCEDURE Payroll_GetByEmployeeID_month_year(p_EmployeeID VARCHAR(20), p_Month INT, p_Year INT)
  SELECT * FROM Payroll WHERE EmployeeID = p_EmployeeID AND Month = p_Month AND Year = p_Year //

-- Holiday pay: one row an employee and year.
CREATE PROCEDURE PayVacation_GetList()
  SELECT * FROM PayVacation ORDER BY Year, EmployeeID //
CREATE PROCEDURE PayVacation_GetByKey(p_ID INT)
  SELECT * FROM PayVacation WHERE ID = p_ID //
CREATE PROCEDURE PayVacation_Insert(p_EmployeeID VARCHAR(20), p_Year INT, p_SalaryTypeID INT, p_Days DOUBLE,
    p_Amount DOUBLE, p_Status INT)
  INSERT INTO PayVacation (EmployeeID, Year, SalaryTypeID, Days, Amount, Status)
  VALUES (p_EmployeeID, p_Year, p_SalaryTypeID, p_Days, p_Amount, p_Status) //
CREATE PROCEDURE PayVacation_Update(p_ID INT, p_EmployeeID VARCHAR(20), p_Year INT, p_SalaryTypeID INT,
    p_Days DOUBLE, p_Amount DOUBLE, p_Status INT)
  UPDATE PayVacation SET EmployeeID = p_EmployeeID, Year = p_Year, SalaryTypeID = p_SalaryTypeID,
         Days = p_Days, Amount = p_Amount, Status = p_Status
  WHERE ID = p_ID //
CREATE PROCEDURE PayVacation_Save(p_ID INT, p_EmployeeID VARCHAR(20), p_Year INT, p_SalaryTypeID INT,
    p_Days DOUBLE, p_Amount DOUBLE, p_Status INT)
  INSERT INTO PayVacation (ID, EmployeeID, Year, SalaryTypeID, Days, Amount, Status)
  VALUES (p_ID, p_EmployeeID, p_Year, p_SalaryTypeID, p_Days, p_Amount, p_Status)
  ON DUPLICATE KEY UPDATE SalaryTypeID = p_SalaryTypeID, Days = p_Days, Amount = p_Amount, Status = p_Status //
CREATE PROCEDURE PayVacation_Delete(p_ID INT)
  DELETE FROM PayVacation WHERE ID = p_ID //
CREATE PROCEDURE PayVacation_UpdateStatusByYearSalaryTypeID(p_Year INT, p_SalaryTypeID INT, p_Status INT)
  UPDATE PayVacation SET Status = p_Status WHERE Year = p_Year AND SalaryTypeID = p_SalaryTypeID //
CREATE PROCEDURE PayVacation_ListByYearSalaryTypeID(p_Year INT, p_SalaryTypeID INT)
  SELECT v.*, e.Name AS EmployeeName FROM PayVacation v LEFT JOIN Employee e ON e.ID = v.EmployeeID
  WHERE v.Year = p_Year AND v.SalaryTypeID = p_SalaryTypeID ORDER BY v.EmployeeID //
-- Each employee of the salary type who has no holiday pay for the year: the leave days of the
-- year's time sheets, paid at the day rate of the basic salary. Not stored.
CREATE PROCEDURE PayVacation_ListNewPayVacation(p_Year INT, p_SalaryTypeID INT)
  SELECT NULL AS ID, e.ID AS EmployeeID, e.Name AS EmployeeName, p_Year AS Year,
         p_SalaryTypeID AS SalaryTypeID, COALESCE(SUM(d.LeaveDays), 0) AS Days,
         ROUND(e.BasicSalary * COALESCE(SUM(d.LeaveDays), 0) / st.WorkDays) AS Amount, 0 AS Status
  FROM Employee e
  JOIN Table_Sys_SalaryType st ON st.ID = e.SalaryTypeID
  LEFT JOIN (TimeSheetDetail d JOIN TimeSheet t ON t.ID = d.TimeSheetID AND YEAR(t.`Date`) = p_Year)
    ON d.EmployeeID = e.ID
  WHERE e.SalaryTypeID = p_SalaryTypeID
    AND NOT EXISTS (SELECT 1 FROM PayVacation v WHERE v.EmployeeID = e.ID AND v.Year = p_Year)
  GROUP BY e.ID, e.Name, e.BasicSalary, st.WorkDays
  ORDER BY e.ID //
CREATE PROCEDURE PayVacation_UpdateForEmployee(p_EmployeeID VARCHAR(20), p_Year INT, p_SalaryTypeID INT,
    p_Days DOUBLE, p_Amount DOUBLE, p_Status INT)
  UPDATE PayVacation SET SalaryTypeID = p_SalaryTypeID, Days = p_Days, Amount = p_Amount, Status = p_Status
  WHERE EmployeeID = p_EmployeeID AND Year = p_Year //
CREATE PROCEDURE PayVacation_GetByEmployeeIDYear(p_EmployeeID VARCHAR(20), p_Year INT)
  SELECT * FROM PayVacation WHERE EmployeeID = p_EmployeeID AND Year = p_Year //

-- Tet bonus: one row an employee and year.
CREATE PROCEDURE TetBonus_SelectAll()
  SELECT * FROM TetBonus ORDER BY Year, EmployeeID //
CREATE PROCEDURE TetBonus_SelectByPK(p_ID INT)
  SELECT * FROM TetBonus WHERE ID = p_ID //
CREATE PROCEDURE TetBonus_Insert(p_EmployeeID VARCHAR(20), p_Year INT, p_SalaryTypeID INT, p_Amount DOUBLE,
    p_Status INT)
  INSERT INTO TetBonus (EmployeeID, Year, SalaryTypeID, Amount, Status)
  VALUES (p_EmployeeID, p_Year, p_SalaryTypeID, p_Amount, p_Status) //
CREATE PROCEDURE TetBonus_Update(p_ID INT, p_EmployeeID VARCHAR(20), p_Year INT, p_SalaryTypeID INT,
    p_Amount DOUBLE, p_Status INT)
  UPDATE TetBonus SET EmployeeID = p_EmployeeID, Year = p_Year, SalaryTypeID = p_SalaryTypeID,
         Amount = p_Amount, Status = p_Status
  WHERE ID = p_ID //
CREATE PROCEDURE TetBonus_Save(p_ID INT, p_EmployeeID VARCHAR(20), p_Year INT, p_SalaryTypeID INT,
    p_Amount DOUBLE, p_Status INT)
  INSERT INTO TetBonus (ID, EmployeeID, Year, SalaryTypeID, Amount, Status)
  VALUES (p_ID, p_EmployeeID, p_Year, p_SalaryTypeID, p_Amount, p_Status)
  ON DUPLICATE KEY UPDATE SalaryTypeID = p_SalaryTypeID, Amount = p_Amount, Status = p_Status //
CREATE PROCEDURE TetBonus_Delete(p_ID INT)
  DELETE FROM TetBonus WHERE ID = p_ID //
CREATE PROCEDURE TetBonus_UpdateStatusByYearSalaryTypeID(p_Year INT, p_SalaryTypeID INT, p_Status INT)
  UPDATE TetBonus SET Status = p_Status WHERE Year = p_Year AND SalaryTypeID = p_SalaryTypeID //
CREATE PROCEDURE TetBonus_ListByYearSalaryTypeID(p_Year INT, p_SalaryTypeID INT)
  SELECT b.*, e.Name AS EmployeeName FROM TetBonus b LEFT JOIN Employee e ON e.ID = b.EmployeeID
  WHERE b.Year = p_Year AND b.SalaryTypeID = p_SalaryTypeID ORDER BY b.EmployeeID //
-- Each employee of the salary type who has no bonus for the year of the date: the new-year
-- reward of the employee's position and of the highest seniority that the years of service up to
-- the date reach. Not stored.
CREATE PROCEDURE TetBonus_ListNewTetBonus(p_ToDate DATE, p_SalaryTypeID INT)
  SELECT NULL AS ID, e.ID AS EmployeeID, e.Name AS EmployeeName, YEAR(p_ToDate) AS Year,
         p_SalaryTypeID AS SalaryTypeID,
         COALESCE((SELECT r.Amount FROM NewYearReward r JOIN Seniorities s ON s.ID = r.SeniorityID
                   WHERE r.PositionID = e.PositionID AND s.Years <= TIMESTAMPDIFF(YEAR, e.StartDate, p_ToDate)
                   ORDER BY s.Years DESC LIMIT 1), 0) AS Amount,
         0 AS Status
  FROM Employee e
  WHERE e.SalaryTypeID = p_SalaryTypeID
    AND NOT EXISTS (SELECT 1 FROM TetBonus b WHERE b.EmployeeID = e.ID AND b.Year = YEAR(p_ToDate))
  ORDER BY e.ID //
CREATE PROCEDURE TetBonus_UpdateForEmployee(p_EmployeeID VARCHAR(20), p_Year INT, p_SalaryTypeID INT,
    p_Amount DOUBLE, p_Status INT)
  UPDATE TetBonus SET SalaryTypeID = p_SalaryTypeID, Amount = p_Amount, Status = p_Status
  WHERE EmployeeID = p_EmployeeID AND Year = p_Year //
CREATE PROCEDURE TetBonus_SelectByEmployeeIDYear(p_EmployeeID VARCHAR(20), p_Year INT)
  SELECT * FROM TetBonus WHERE EmployeeID = p_EmployeeID AND Year = p_Year //
DELIMITER ;
