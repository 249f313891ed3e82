-- Reports of the objects and the debts: the detail and summary books of the accounts, their
-- Detail1 objects and the Detail2 objects under those, the debt books, the loan, working capital,
-- payment and VAT monitoring books, the overdue debts. Each reads the opening balances (through
-- ObjectBalance) and what GL_Entry posts, side by side as BookEntry shows it.
-- A currency given: the entries in that currency, amounts in it; none (NULL or ''): all entries,
-- amounts converted. Filters are comma-separated lists (spaces dropped; NULL or '': all): accounts
-- (an account with those under it), keys "Account-Detail1" or "Account-Detail1-Detail2", and
-- Detail1 or Detail2 IDs. Lang is taken but the objects keep one name each.
DROP PROCEDURE IF EXISTS ReportObjects;
DROP PROCEDURE IF EXISTS ReportObjectBook;
DROP PROCEDURE IF EXISTS ReportObjectSummary;
DROP PROCEDURE IF EXISTS SELECT_Report_GeneralBook_Detail1;
DROP PROCEDURE IF EXISTS SELECT_Report_GeneralBook_Detail157_AccDt1;
DROP PROCEDURE IF EXISTS SELECT_Report_GeneralBook_Detail2;
DROP PROCEDURE IF EXISTS SELECT_Report_SummaryBook_Detail2_Detail1_Acc;
DROP PROCEDURE IF EXISTS SELECT_Report_SummaryBook_Detail2_Detail1;
DROP PROCEDURE IF EXISTS SELECT_Report_CreditDebitSummaryBook;
DROP PROCEDURE IF EXISTS SELECT_Report_CreditDebitDetailBook;
DROP PROCEDURE IF EXISTS SELECT_Report_DebtComparing;
DROP PROCEDURE IF EXISTS SELECT_Report_DebtComparing2;
DROP PROCEDURE IF EXISTS SELECT_Report_OtherSummaryBook;
DROP PROCEDURE IF EXISTS SELECT_Report_OverdueDebt;
DROP PROCEDURE IF EXISTS SELECT_Report_LoanDetailBook;
DROP PROCEDURE IF EXISTS SELECT_Report_WorkingCapitalDetailBook;
DROP PROCEDURE IF EXISTS SELECT_Report_PaymentDetailBook;
DROP PROCEDURE IF EXISTS SELECT_Report_VATmonitoringBook;
DELIMITER //
-- Fills the temporary table ReportObject with the keys of level p_level (0 account, 1 its Detail1
-- object, 2 the Detail2 under that) that have an opening balance in p_from's year or a posting
-- from its start to p_to, as the filters pass them; by object (p_byObject) the keys of one
-- Detail1 (level 1) or Detail2 (level 2) object go together over the accounts. Each with its
-- balance at the start of p_from (Opening; OpeningConverted converted) and what it takes on
-- its debit and credit side from p_from to p_to (Debit, Credit).
CREATE PROCEDURE ReportObjects(p_level INT, p_byObject BOOLEAN, p_from DATE, p_to DATE, p_currencyID VARCHAR(10),
    p_accounts TEXT, p_keys TEXT, p_objects TEXT)
BEGIN
  SET p_currencyID = NULLIF(p_currencyID, ''), p_accounts = NULLIF(REPLACE(p_accounts, ' ', ''), ''),
      p_keys = NULLIF(REPLACE(p_keys, ' ', ''), ''), p_objects = NULLIF(REPLACE(p_objects, ' ', ''), '');
  DROP TEMPORARY TABLE IF EXISTS ReportObject;
  CREATE TEMPORARY TABLE ReportObject AS
  SELECT IF(p_byObject, NULL, k.AccountID) AS AccountID, IF(p_byObject AND p_level = 2, NULL, k.Detail1ID) AS Detail1ID,
         k.Detail2ID,
         SUM(ObjectBalance(k.AccountID, k.Detail1ID, k.Detail2ID, p_currencyID, p_currencyID IS NULL, YEAR(p_from), p_from)) AS Opening,
         SUM(ObjectBalance(k.AccountID, k.Detail1ID, k.Detail2ID, p_currencyID, TRUE, YEAR(p_from), p_from)) AS OpeningConverted,
         CAST(0 AS DOUBLE) AS Debit, CAST(0 AS DOUBLE) AS Credit
  FROM (SELECT AccountID, NULL AS Detail1ID, NULL AS Detail2ID FROM AccBalance
        WHERE p_level = 0 AND Year = YEAR(p_from) AND (p_currencyID IS NULL OR CurrencyID = p_currencyID)
        UNION
        SELECT AccountID, Detail1ID, NULL FROM AccDt1Balance
        WHERE p_level = 1 AND Year = YEAR(p_from) AND (p_currencyID IS NULL OR CurrencyID = p_currencyID)
        UNION
        SELECT AccountID, Detail1ID, Detail2ID FROM AccDt1Dt2Balance
        WHERE p_level = 2 AND Year = YEAR(p_from) AND (p_currencyID IS NULL OR CurrencyID = p_currencyID)
        UNION
        SELECT AccountID, IF(p_level >= 1, Detail1ID, NULL), IF(p_level = 2, Detail2ID, NULL) FROM BookEntry
        WHERE `Date` >= MAKEDATE(YEAR(p_from), 1) AND `Date` < p_to + INTERVAL 1 DAY
          AND (p_currencyID IS NULL OR CurrencyID = p_currencyID)
          AND (p_level < 1 OR Detail1ID <> '') AND (p_level < 2 OR Detail2ID <> '')) k
  WHERE k.AccountID IS NOT NULL
    AND (p_accounts IS NULL OR k.AccountID REGEXP CONCAT('^(', REPLACE(p_accounts, ',', '|'), ')'))
    AND (p_keys IS NULL OR FIND_IN_SET(CONCAT_WS('-', k.AccountID, k.Detail1ID, k.Detail2ID), p_keys) > 0)
    AND (p_objects IS NULL OR FIND_IN_SET(IF(p_level = 2, k.Detail2ID, k.Detail1ID), p_objects) > 0)
  GROUP BY 1, 2, 3;
  UPDATE ReportObject k SET
    k.Debit = (SELECT COALESCE(SUM(IF(p_currencyID IS NULL, p.Debit, p.DebitAmount)), 0) FROM BookEntry p
               WHERE (k.AccountID IS NULL OR p.AccountID = k.AccountID) AND (k.Detail1ID IS NULL OR p.Detail1ID = k.Detail1ID)
                 AND (k.Detail2ID IS NULL OR p.Detail2ID = k.Detail2ID) AND p.`Date` >= p_from
                 AND p.`Date` < p_to + INTERVAL 1 DAY AND (p_currencyID IS NULL OR p.CurrencyID = p_currencyID)),
    k.Credit = (SELECT COALESCE(SUM(IF(p_currencyID IS NULL, p.Credit, p.CreditAmount)), 0) FROM BookEntry p
               WHERE (k.AccountID IS NULL OR p.AccountID = k.AccountID) AND (k.Detail1ID IS NULL OR p.Detail1ID = k.Detail1ID)
                 AND (k.Detail2ID IS NULL OR p.Detail2ID = k.Detail2ID) AND p.`Date` >= p_from
                 AND p.`Date` < p_to + INTERVAL 1 DAY AND (p_currencyID IS NULL OR p.CurrencyID = p_currencyID));
END //
-- The book of the keys in ReportObject: for each its opening and closing balance on the debit or
-- credit side and its postings from p_from to p_to, each with the balance after it (a key
-- without postings: one row with no entry).
CREATE PROCEDURE ReportObjectBook(p_from DATE, p_to DATE, p_currencyID VARCHAR(10))
BEGIN
  SET p_currencyID = NULLIF(p_currencyID, '');
  SELECT k.AccountID, a.Name AS AccountName, k.Detail1ID, d1.Name AS Detail1Name, k.Detail2ID, d2.Name AS Detail2Name,
         GREATEST(k.Opening, 0) AS OpeningDebit, GREATEST(-k.Opening, 0) AS OpeningCredit,
         GREATEST(k.OpeningConverted, 0) AS OpeningDebitConverted, GREATEST(-k.OpeningConverted, 0) AS OpeningCreditConverted,
         p.`Date`, p.Number, p.Description, p.AccountID AS EntryAccountID, p.CorrAccountID, p.CurrencyID,
         COALESCE(IF(p_currencyID IS NULL, p.Debit, p.DebitAmount), 0) AS Debit,
         COALESCE(IF(p_currencyID IS NULL, p.Credit, p.CreditAmount), 0) AS Credit,
         COALESCE(p.Debit, 0) AS DebitConverted, COALESCE(p.Credit, 0) AS CreditConverted,
         k.Opening + SUM(COALESCE(IF(p_currencyID IS NULL, p.Debit - p.Credit, p.DebitAmount - p.CreditAmount), 0))
           OVER (PARTITION BY k.AccountID, k.Detail1ID, k.Detail2ID ORDER BY p.`Date`, p.Number
                 ROWS UNBOUNDED PRECEDING) AS Balance,
         GREATEST(k.Opening + k.Debit - k.Credit, 0) AS ClosingDebit, GREATEST(k.Credit - k.Debit - k.Opening, 0) AS ClosingCredit
  FROM ReportObject k
  LEFT JOIN BookEntry p ON (k.AccountID IS NULL OR p.AccountID = k.AccountID)
   AND (k.Detail1ID IS NULL OR p.Detail1ID = k.Detail1ID) AND (k.Detail2ID IS NULL OR p.Detail2ID = k.Detail2ID)
   AND p.`Date` >= p_from AND p.`Date` < p_to + INTERVAL 1 DAY AND (p_currencyID IS NULL OR p.CurrencyID = p_currencyID)
  LEFT JOIN Account a ON a.ID = k.AccountID
  LEFT JOIN tbl_Detail1 d1 ON d1.ID = k.Detail1ID
  LEFT JOIN Detail2 d2 ON d2.ID = k.Detail2ID
  ORDER BY k.AccountID, k.Detail1ID, k.Detail2ID, p.`Date`, p.Number;
END //
-- The summary of the keys in ReportObject, one row a key or (p_byAccount) an account: the
-- opening and closing balances of the keys on their debit and credit sides, and the period's
-- debit and credit.
CREATE PROCEDURE ReportObjectSummary(p_byAccount BOOLEAN)
  SELECT k.AccountID, MAX(a.Name) AS AccountName, IF(p_byAccount, NULL, k.Detail1ID) AS Detail1ID,
         MAX(d1.Name) AS Detail1Name, IF(p_byAccount, NULL, k.Detail2ID) AS Detail2ID, MAX(d2.Name) AS Detail2Name,
         SUM(GREATEST(k.Opening, 0)) AS OpeningDebit, SUM(GREATEST(-k.Opening, 0)) AS OpeningCredit,
         SUM(k.Debit) AS Debit, SUM(k.Credit) AS Credit,
         SUM(GREATEST(k.Opening + k.Debit - k.Credit, 0)) AS ClosingDebit,
         SUM(GREATEST(k.Credit - k.Debit - k.Opening, 0)) AS ClosingCredit
  FROM ReportObject k
  LEFT JOIN Account a ON a.ID = k.AccountID
  LEFT JOIN tbl_Detail1 d1 ON d1.ID = k.Detail1ID AND NOT p_byAccount
  LEFT JOIN Detail2 d2 ON d2.ID = k.Detail2ID AND NOT p_byAccount
  GROUP BY k.AccountID, 3, 5
  ORDER BY k.AccountID, 3, 5 //

-- The Detail1 book: by account and object, or ("Detail1Book_Dt1_All") by object over the accounts.
CREATE PROCEDURE SELECT_Report_GeneralBook_Detail1(p_ActionOnRecord VARCHAR(50), p_FromDateHome DATE, p_ToDateHome DATE,
    p_strAccDt1 TEXT, p_strDt1 TEXT, p_CurrencyID VARCHAR(10), p_Lang VARCHAR(10))
BEGIN
  CALL ReportObjects(1, p_ActionOnRecord = 'Detail1Book_Dt1_All', p_FromDateHome, p_ToDateHome, p_CurrencyID,
                     NULL, p_strAccDt1, p_strDt1);
  CALL ReportObjectBook(p_FromDateHome, p_ToDateHome, p_CurrencyID);
END //
-- The Detail1 book of the goods sent for sale (account 157).
CREATE PROCEDURE SELECT_Report_GeneralBook_Detail157_AccDt1(p_ActionOnRecord VARCHAR(50), p_FromDateHome DATE,
    p_ToDateHome DATE, p_strAccDt1 TEXT, p_CurrencyID VARCHAR(10), p_Lang VARCHAR(10))
BEGIN
  CALL ReportObjects(1, FALSE, p_FromDateHome, p_ToDateHome, p_CurrencyID, '157', p_strAccDt1, NULL);
  CALL ReportObjectBook(p_FromDateHome, p_ToDateHome, p_CurrencyID);
END //
-- The Detail2 book: by account, Detail1 and Detail2, or ("Detail2Book_Dt2_All") by Detail2.
CREATE PROCEDURE SELECT_Report_GeneralBook_Detail2(p_ActionOnRecord VARCHAR(50), p_FromDateHome DATE, p_ToDateHome DATE,
    p_strAccDt12 TEXT, p_strDt2 TEXT, p_CurrencyID VARCHAR(10), p_Lang VARCHAR(10))
BEGIN
  CALL ReportObjects(2, p_ActionOnRecord = 'Detail2Book_Dt2_All', p_FromDateHome, p_ToDateHome, p_CurrencyID,
                     NULL, p_strAccDt12, p_strDt2);
  CALL ReportObjectBook(p_FromDateHome, p_ToDateHome, p_CurrencyID);
END //
-- The objects summed up by account.
CREATE PROCEDURE SELECT_Report_SummaryBook_Detail2_Detail1_Acc(p_ActionOnRecord VARCHAR(50), p_FromDateHome DATE,
    p_ToDateHome DATE, p_strAcc TEXT, p_CurrencyID VARCHAR(10), p_Lang VARCHAR(10))
BEGIN
  CALL ReportObjects(1, FALSE, p_FromDateHome, p_ToDateHome, p_CurrencyID, p_strAcc, NULL, NULL);
  CALL ReportObjectSummary(TRUE);
END //
-- The summary of the objects by account and object, or ("Detail1Book_Dt1_All") by object.
CREATE PROCEDURE SELECT_Report_SummaryBook_Detail2_Detail1(p_ActionOnRecord VARCHAR(50), p_FromDateHome DATE,
    p_ToDateHome DATE, p_strAccDt1 TEXT, p_strDt1 TEXT, p_CurrencyID VARCHAR(10), p_Lang VARCHAR(10))
BEGIN
  CALL ReportObjects(1, p_ActionOnRecord = 'Detail1Book_Dt1_All', p_FromDateHome, p_ToDateHome, p_CurrencyID,
                     NULL, p_strAccDt1, p_strDt1);
  CALL ReportObjectSummary(FALSE);
END //
-- The debts of the objects of the accounts, summed up or entry by entry.
CREATE PROCEDURE SELECT_Report_CreditDebitSummaryBook(p_FromDateHome DATE, p_ToDateHome DATE, p_strAcc TEXT,
    p_CurrencyID VARCHAR(10), p_Lang VARCHAR(10))
BEGIN
  CALL ReportObjects(1, FALSE, p_FromDateHome, p_ToDateHome, p_CurrencyID, p_strAcc, NULL, NULL);
  CALL ReportObjectSummary(FALSE);
END //
CREATE PROCEDURE SELECT_Report_CreditDebitDetailBook(p_FromDateHome DATE, p_ToDateHome DATE, p_strAcc TEXT,
    p_CurrencyID VARCHAR(10), p_Lang VARCHAR(10))
BEGIN
  CALL ReportObjects(1, FALSE, p_FromDateHome, p_ToDateHome, p_CurrencyID, p_strAcc, NULL, NULL);
  CALL ReportObjectBook(p_FromDateHome, p_ToDateHome, p_CurrencyID);
END //
-- The debt of an object, or of a Detail2 under it, entry by entry, to compare with its own books.
CREATE PROCEDURE SELECT_Report_DebtComparing(p_FromDateHome DATE, p_ToDateHome DATE, p_strAccDt1 TEXT,
    p_CurrencyID VARCHAR(10), p_Lang VARCHAR(10))
BEGIN
  CALL ReportObjects(1, FALSE, p_FromDateHome, p_ToDateHome, p_CurrencyID, NULL, p_strAccDt1, NULL);
  CALL ReportObjectBook(p_FromDateHome, p_ToDateHome, p_CurrencyID);
END //
CREATE PROCEDURE SELECT_Report_DebtComparing2(p_FromDateHome DATE, p_ToDateHome DATE, p_strAccDt12 TEXT,
    p_CurrencyID VARCHAR(10), p_Lang VARCHAR(10))
BEGIN
  CALL ReportObjects(2, FALSE, p_FromDateHome, p_ToDateHome, p_CurrencyID, NULL, p_strAccDt12, NULL);
  CALL ReportObjectBook(p_FromDateHome, p_ToDateHome, p_CurrencyID);
END //
-- The accounts summed up.
CREATE PROCEDURE SELECT_Report_OtherSummaryBook(p_FromDateHome DATE, p_ToDateHome DATE, p_strAcc TEXT, p_CurrencyID VARCHAR(10))
BEGIN
  CALL ReportObjects(0, FALSE, p_FromDateHome, p_ToDateHome, p_CurrencyID, p_strAcc, NULL, NULL);
  CALL ReportObjectSummary(FALSE);
END //
-- The debts owed at the end of p_ToDateHome by the objects of the accounts, by the entries that
-- raised them: the object's debit balance is laid on its opening balance of the year and its
-- debit entries, the latest first; each with what of it is still owed and its age in days.
CREATE PROCEDURE SELECT_Report_OverdueDebt(p_ActionOnRecord VARCHAR(50), p_ToDateHome DATE, p_strAcc TEXT,
    p_CurrencyID VARCHAR(10))
BEGIN
  SET p_CurrencyID = NULLIF(p_CurrencyID, '');
  CALL ReportObjects(1, FALSE, MAKEDATE(YEAR(p_ToDateHome), 1), p_ToDateHome, p_CurrencyID, p_strAcc, NULL, NULL);
  SELECT x.AccountID, x.Detail1ID, d1.Name AS Detail1Name, x.`Date`, x.Number, x.Description, x.Amount,
         LEAST(x.Amount, x.Owed - x.Later) AS Outstanding, DATEDIFF(p_ToDateHome, x.`Date`) AS Days
  FROM (SELECT k.AccountID, k.Detail1ID, k.Opening + k.Debit - k.Credit AS Owed,
               IF(e.IsOpening, MAKEDATE(YEAR(p_ToDateHome), 1), e.`Date`) AS `Date`, e.Number, e.Description,
               IF(e.IsOpening, GREATEST(k.Opening, 0), e.Amount) AS Amount,
               COALESCE(SUM(IF(e.IsOpening, GREATEST(k.Opening, 0), e.Amount)) OVER (PARTITION BY k.AccountID, k.Detail1ID
                 ORDER BY e.IsOpening, e.`Date` DESC, e.Number DESC ROWS BETWEEN UNBOUNDED PRECEDING AND 1 PRECEDING), 0) AS Later
        FROM ReportObject k
        JOIN (SELECT TRUE AS IsOpening, NULL AS AccountID, NULL AS Detail1ID, NULL AS `Date`, NULL AS Number,
                     NULL AS Description, NULL AS Amount
              UNION ALL
              SELECT FALSE, AccountID, Detail1ID, `Date`, Number, Description, IF(p_CurrencyID IS NULL, Debit, DebitAmount)
              FROM BookEntry
              WHERE (Debit <> 0 OR DebitAmount <> 0) AND `Date` >= MAKEDATE(YEAR(p_ToDateHome), 1) AND `Date` < p_ToDateHome + INTERVAL 1 DAY
                AND (p_CurrencyID IS NULL OR CurrencyID = p_CurrencyID)) e
          ON e.IsOpening OR (e.AccountID = k.AccountID AND e.Detail1ID = k.Detail1ID)) x
  LEFT JOIN tbl_Detail1 d1 ON d1.ID = x.Detail1ID
  WHERE x.Owed - x.Later > 0 AND x.Amount > 0
  ORDER BY x.AccountID, x.Detail1ID, x.`Date`, x.Number;
END //
-- The loans (accounts 311 and 341) by lender and loan.
CREATE PROCEDURE SELECT_Report_LoanDetailBook(p_FromDateHome DATE, p_ToDateHome DATE, p_strAccDt12 TEXT,
    p_CurrencyID VARCHAR(10), p_Lang VARCHAR(10))
BEGIN
  CALL ReportObjects(2, FALSE, p_FromDateHome, p_ToDateHome, p_CurrencyID, '311,341', p_strAccDt12, NULL);
  CALL ReportObjectBook(p_FromDateHome, p_ToDateHome, p_CurrencyID);
END //
-- The owner's capital (account 411).
CREATE PROCEDURE SELECT_Report_WorkingCapitalDetailBook(p_FromDateHome DATE, p_ToDateHome DATE)
BEGIN
  CALL ReportObjects(0, FALSE, p_FromDateHome, p_ToDateHome, NULL, '411', NULL, NULL);
  CALL ReportObjectBook(p_FromDateHome, p_ToDateHome, NULL);
END //
-- The payments with buyers and sellers (accounts 131 and 331) by object: converted over all
-- currencies, or ("PaymentCurrencyBook") in the currency given, with the amounts converted.
CREATE PROCEDURE SELECT_Report_PaymentDetailBook(p_ActionOnRecord VARCHAR(50), p_FromDateHome DATE, p_ToDateHome DATE,
    p_strAccDt1 TEXT, p_CurrencyID VARCHAR(10), p_Lang VARCHAR(10))
BEGIN
  SET p_CurrencyID = IF(p_ActionOnRecord = 'PaymentCurrencyBook', p_CurrencyID, NULL);
  CALL ReportObjects(1, FALSE, p_FromDateHome, p_ToDateHome, p_CurrencyID, '131,331', p_strAccDt1, NULL);
  CALL ReportObjectBook(p_FromDateHome, p_ToDateHome, p_CurrencyID);
END //
-- The VAT to deduct (133) and to pay (3331), entry by entry.
CREATE PROCEDURE SELECT_Report_VATmonitoringBook(p_FromDateHome DATE, p_ToDateHome DATE)
BEGIN
  CALL ReportObjects(0, FALSE, p_FromDateHome, p_ToDateHome, NULL, '133,3331', NULL, NULL);
  CALL ReportObjectBook(p_FromDateHome, p_ToDateHome, NULL);
END //
DELIMITER ;
