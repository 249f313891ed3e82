-- Reports of the financial statements and the tax declarations. A balance sheet line adds the
-- balances (debit less credit, converted) of the accounts that BalanceSheetAccount gives it,
-- each account with the accounts under it (an ID that starts with it), times Sign. An income
-- statement line adds, times Sign, what GL_Entry posts from its debit account to its credit
-- account in the period (an empty or NULL account: any); the cash flow statement's lines carry
-- their accounts themselves. The notes and the tax declarations show the amounts stored for their
-- lines. Lang is taken but the set-ups keep one name a line.
DROP TABLE IF EXISTS BalanceSheetAccount;
CREATE TABLE BalanceSheetAccount (
  ID INT NOT NULL,
  AccountID VARCHAR(20) NOT NULL,
  Sign INT NOT NULL DEFAULT 1,
  PRIMARY KEY (ID, AccountID)
);
DROP TABLE IF EXISTS IncomeStatementAccount;
CREATE TABLE IncomeStatementAccount (
  ID INT NOT NULL,
  DebitAccountID VARCHAR(20) NULL,
  CreditAccountID VARCHAR(20) NULL,
  Sign INT NOT NULL DEFAULT 1
);
DROP TABLE IF EXISTS CashFlowStatement;
CREATE TABLE CashFlowStatement (
  ID INT NOT NULL PRIMARY KEY,
  Name VARCHAR(255) NULL,
  DebitAccountID VARCHAR(20) NULL,
  CreditAccountID VARCHAR(20) NULL,
  Sign INT NOT NULL DEFAULT 1
);

DROP FUNCTION IF EXISTS StatementBalance;
DROP FUNCTION IF EXISTS StatementTurnover;
DROP FUNCTION IF EXISTS StatementMonths;
DROP PROCEDURE IF EXISTS SELECT_Report_BalanceSheet;
DROP PROCEDURE IF EXISTS SELECT_Report_IncomeStatement;
DROP PROCEDURE IF EXISTS SELECT_Report_CashFlowStatement;
DROP PROCEDURE IF EXISTS SELECT_Report_FinancialInterpretation;
DROP PROCEDURE IF EXISTS SELECT_Report_CompanyIncomeTax;
DROP PROCEDURE IF EXISTS SELECT_Report_TaxDeclareReport;
DELIMITER //
-- The balance of an account and those under it before p_before: the opening balance of p_year
-- plus what GL_Entry posts from 1 January of p_year up to the day before p_before.
CREATE FUNCTION StatementBalance(p_accountID VARCHAR(20), p_year INT, p_before DATE) RETURNS DOUBLE
  READS SQL DATA
  RETURN COALESCE((SELECT SUM(OpenDebitVND - OpenCreditVND) FROM AccBalance
                   WHERE Year = p_year AND AccountID LIKE CONCAT(p_accountID, '%')), 0)
       + COALESCE((SELECT SUM(ConvertedAmount * ((COALESCE(DebitAccountID, '') LIKE CONCAT(p_accountID, '%'))
                                               - (COALESCE(CreditAccountID, '') LIKE CONCAT(p_accountID, '%'))))
                   FROM GL_Entry WHERE `Date` >= MAKEDATE(p_year, 1) AND `Date` < p_before), 0) //
-- What GL_Entry posts from the debit to the credit account (each with those under it) from
-- p_from to p_to, converted.
CREATE FUNCTION StatementTurnover(p_debitID VARCHAR(20), p_creditID VARCHAR(20), p_from DATE, p_to DATE) RETURNS DOUBLE
  READS SQL DATA
  RETURN COALESCE((SELECT SUM(ConvertedAmount) FROM GL_Entry
                   WHERE COALESCE(DebitAccountID, '') LIKE CONCAT(COALESCE(p_debitID, ''), '%')
                     AND COALESCE(CreditAccountID, '') LIKE CONCAT(COALESCE(p_creditID, ''), '%')
                     AND `Date` >= p_from AND `Date` < p_to + INTERVAL 1 DAY), 0) //
-- The months of the period that an action code names: "@Month" 1, "@Quarter" 3, else a year.
CREATE FUNCTION StatementMonths(p_action VARCHAR(50)) RETURNS INT
  DETERMINISTIC
  RETURN CASE p_action WHEN '@Month' THEN 1 WHEN '@Quarter' THEN 3 ELSE 12 END //

-- Each line with its balance at the start of p_FromDateHome and at the end of p_ToDateHome.
CREATE PROCEDURE SELECT_Report_BalanceSheet(p_ActionOnRecord VARCHAR(50), p_FromDateHome DATE,
    p_ToDateHome DATE, p_Lang VARCHAR(10))
  SELECT s.ID, s.Name,
         COALESCE(SUM(a.Sign * StatementBalance(a.AccountID, YEAR(p_FromDateHome), p_FromDateHome)), 0) AS OpeningAmount,
         COALESCE(SUM(a.Sign * StatementBalance(a.AccountID, YEAR(p_ToDateHome), p_ToDateHome + INTERVAL 1 DAY)), 0) AS ClosingAmount
  FROM BalanceSheet s LEFT JOIN BalanceSheetAccount a ON a.ID = s.ID
  GROUP BY s.ID, s.Name ORDER BY s.ID //
-- Each line with its amount in the period and in the period of the same grain before it.
CREATE PROCEDURE SELECT_Report_IncomeStatement(p_ActionOnRecord VARCHAR(50), p_FromDateHome DATE,
    p_ToDateHome DATE, p_Lang VARCHAR(10))
  SELECT s.ID, s.Name,
         COALESCE(SUM(a.Sign * StatementTurnover(a.DebitAccountID, a.CreditAccountID, p_FromDateHome, p_ToDateHome)), 0) AS Amount,
         COALESCE(SUM(a.Sign * StatementTurnover(a.DebitAccountID, a.CreditAccountID,
                  p_FromDateHome - INTERVAL StatementMonths(p_ActionOnRecord) MONTH, p_FromDateHome - INTERVAL 1 DAY)), 0) AS PreviousAmount
  FROM IncomeStatement s LEFT JOIN IncomeStatementAccount a ON a.ID = s.ID
  GROUP BY s.ID, s.Name ORDER BY s.ID //
CREATE PROCEDURE SELECT_Report_CashFlowStatement(p_ActionOnRecord VARCHAR(50), p_FromDateHome DATE,
    p_ToDateHome DATE, p_Lang VARCHAR(10))
  SELECT ID, Name,
         Sign * StatementTurnover(DebitAccountID, CreditAccountID, p_FromDateHome, p_ToDateHome) AS Amount,
         Sign * StatementTurnover(DebitAccountID, CreditAccountID,
                p_FromDateHome - INTERVAL StatementMonths(p_ActionOnRecord) MONTH, p_FromDateHome - INTERVAL 1 DAY) AS PreviousAmount
  FROM CashFlowStatement ORDER BY ID //
-- The notes with their text and amount of the year and the amount of the year before.
CREATE PROCEDURE SELECT_Report_FinancialInterpretation(p_Year INT)
  SELECT f.ID, f.GroupID, f.Name, f.IsHeader, f.IsCommonInfo, b.Content,
         COALESCE(b.Amount, 0) AS Amount, COALESCE(p.Amount, 0) AS PreviousAmount
  FROM FinancialInterpretation f
  LEFT JOIN FinancialInterpretation_balance b ON b.ID = f.ID AND b.Year = p_Year
  LEFT JOIN FinancialInterpretation_balance p ON p.ID = f.ID AND p.Year = p_Year - 1
  ORDER BY f.ID //
CREATE PROCEDURE SELECT_Report_CompanyIncomeTax(p_Year INT)
  SELECT c.ID, c.Name, COALESCE(b.Amount, 0) AS Amount
  FROM CompanyIncomeTax c LEFT JOIN CompanyIncomeTax_balance b ON b.ID = c.ID AND b.Year = p_Year
  ORDER BY c.ID //
CREATE PROCEDURE SELECT_Report_TaxDeclareReport(p_ActionOnRecord VARCHAR(50), p_Month INT, p_Year INT)
  SELECT t.ID, t.Name, COALESCE(b.Amount, 0) AS Amount
  FROM TaxDeclareReport t
  LEFT JOIN TaxDeclareReport_balance b ON b.ID = t.ID AND b.Month = p_Month AND b.Year = p_Year
  ORDER BY t.ID //
DELIMITER ;
