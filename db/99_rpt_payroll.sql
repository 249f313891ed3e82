-- Reports of the payroll, the holiday pay and the Tet bonus: the stored rows of the month or
-- year and salary type, with the employee's name and section. Every user sees them (UserID is
-- taken as in Payroll_ListByMonth_Year_SalaryTypeID).
DROP PROCEDURE IF EXISTS SELECT_Report_Payroll;
DROP PROCEDURE IF EXISTS SELECT_Report_PayVacation;
DROP PROCEDURE IF EXISTS SELECT_Report_TetBonus;
DELIMITER //
CREATE PROCEDURE SELECT_Report_Payroll(p_Month INT, p_Year INT, p_SalaryTypeID INT, p_UserID VARCHAR(50))
  SELECT p.ID, p.EmployeeID, e.Name AS EmployeeName, e.SectionID, s.Name AS SectionName, p.Month, p.Year,
         p.SalaryTypeID, p.BasicSalary, p.WorkDays, p.Salary, p.Deduction, p.Amount
  FROM Payroll p LEFT JOIN Employee e ON e.ID = p.EmployeeID LEFT JOIN Section s ON s.ID = e.SectionID
  WHERE p.Month = p_Month AND p.Year = p_Year AND p.SalaryTypeID = p_SalaryTypeID
  ORDER BY e.SectionID, p.EmployeeID //
CREATE PROCEDURE SELECT_Report_PayVacation(p_Year INT, p_SalaryTypeID INT)
  SELECT v.ID, v.EmployeeID, e.Name AS EmployeeName, e.SectionID, s.Name AS SectionName, v.Year,
         v.SalaryTypeID, v.Days, v.Amount
  FROM PayVacation v LEFT JOIN Employee e ON e.ID = v.EmployeeID LEFT JOIN Section s ON s.ID = e.SectionID
  WHERE v.Year = p_Year AND v.SalaryTypeID = p_SalaryTypeID
  ORDER BY e.SectionID, v.EmployeeID //
CREATE PROCEDURE SELECT_Report_TetBonus(p_Year INT, p_SalaryTypeID INT)
  SELECT b.ID, b.EmployeeID, e.Name AS EmployeeName, e.SectionID, s.Name AS SectionName, b.Year,
         b.SalaryTypeID, b.Amount
  FROM TetBonus b LEFT JOIN Employee e ON e.ID = b.EmployeeID LEFT JOIN Section s ON s.ID = e.SectionID
  WHERE b.Year = p_Year AND b.SalaryTypeID = p_SalaryTypeID
  ORDER BY e.SectionID, b.EmployeeID //
DELIMITER ;
