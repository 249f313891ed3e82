-- Cash and bank books, journals, ledgers and the trial balance. BookEntry turns each posting of
-- GL_Entry into its two sides: the debit side (Debit, in the currency DebitAmount) and the credit
-- side (Credit, CreditAmount), each with the account on the other side (CorrAccountID). Cash is
-- account 111 and those under it, money in the bank 112 and those under it. A book starts from
-- the balance before its first day (ObjectBalance, db/14: the year's opening balance and what
-- GL_Entry posts before that day) and runs through the postings of the period. The lists of
-- accounts (strAcc) are comma-separated account IDs; those of accounts with objects (strAccDt1)
-- comma-separated AccountID-Detail1ID pairs.
DROP VIEW IF EXISTS BookEntry;
CREATE VIEW BookEntry AS
SELECT `Date`, Number, Description, DebitAccountID AS AccountID, DebitDetail1ID AS Detail1ID,
       DebitDetail2ID AS Detail2ID, CreditAccountID AS CorrAccountID, CreditDetail1ID AS CorrDetail1ID,
       CurrencyID, Amount AS DebitAmount, 0 AS CreditAmount, ConvertedAmount AS Debit, 0 AS Credit
FROM GL_Entry
UNION ALL
SELECT `Date`, Number, Description, CreditAccountID, CreditDetail1ID, CreditDetail2ID, DebitAccountID,
       DebitDetail1ID, CurrencyID, 0, Amount, 0, ConvertedAmount
FROM GL_Entry;

DROP PROCEDURE IF EXISTS Report_Book;
DROP PROCEDURE IF EXISTS SELECT_Report_CashBook;
DROP PROCEDURE IF EXISTS SELECT_Report_CashDetailBook;
DROP PROCEDURE IF EXISTS SELECT_Report_CashInBank;
DROP PROCEDURE IF EXISTS SELECT_Report_CashReceiptJournal;
DROP PROCEDURE IF EXISTS SELECT_Report_CashPaymentsJournal;
DROP PROCEDURE IF EXISTS SELECT_Report_GeneralJournal;
DROP PROCEDURE IF EXISTS SELECT_Report_GeneralJournal_01;
DROP PROCEDURE IF EXISTS SELECT_Report_GeneralLedger;
DROP PROCEDURE IF EXISTS SELECT_Report_AccountDetailBook;
DROP PROCEDURE IF EXISTS SELECT_Report_TrialBalance;
DELIMITER //
-- The books of the accounts under p_prefix (those of the list p_list when one is given), one
-- book an account (p_byDetail1: an account and Detail1 object, BookID AccountID-Detail1ID), or
-- one book of them all (p_whole, BookID p_prefix). Each posting of the period is a row with the
-- book's OpeningBalance, its Debit and Credit, the Balance after it and the book's
-- ClosingBalance; a book with no posting in the period is one row without them. Amounts are
-- converted (p_converted) or in the currency; only postings in p_currencyID when one is given.
CREATE PROCEDURE Report_Book(p_prefix VARCHAR(20), p_list VARCHAR(4000), p_byDetail1 BOOLEAN, p_whole BOOLEAN,
    p_from DATE, p_to DATE, p_currencyID VARCHAR(10), p_converted BOOLEAN)
BEGIN
  DECLARE y INT DEFAULT YEAR(p_from);
  SET p_currencyID = NULLIF(p_currencyID, ''), p_list = NULLIF(REPLACE(p_list, ' ', ''), ''),
      p_prefix = COALESCE(p_prefix, '');
  DROP TEMPORARY TABLE IF EXISTS BookKey;
  CREATE TEMPORARY TABLE BookKey AS
    SELECT DISTINCT AccountID, Detail1ID,
           IF(p_whole, p_prefix, CONCAT_WS('-', AccountID, NULLIF(Detail1ID, ''))) AS BookID
    FROM (SELECT AccountID, Detail1ID FROM AccDt1Balance
          WHERE p_byDetail1 AND Year = y AND (p_currencyID IS NULL OR CurrencyID = p_currencyID)
          UNION SELECT AccountID, '' FROM AccBalance
          WHERE NOT p_byDetail1 AND Year = y AND (p_currencyID IS NULL OR CurrencyID = p_currencyID)
          UNION SELECT AccountID, IF(p_byDetail1, COALESCE(Detail1ID, ''), '') FROM BookEntry
          WHERE `Date` >= MAKEDATE(y, 1) AND `Date` < p_to + INTERVAL 1 DAY
            AND (p_currencyID IS NULL OR CurrencyID = p_currencyID)) k
    WHERE AccountID LIKE CONCAT(p_prefix, '%') AND (NOT p_byDetail1 OR Detail1ID <> '')
      AND (p_list IS NULL OR FIND_IN_SET(IF(p_byDetail1, CONCAT(AccountID, '-', Detail1ID), AccountID), p_list) > 0);
  DROP TEMPORARY TABLE IF EXISTS BookOpening;
  CREATE TEMPORARY TABLE BookOpening AS
    SELECT BookID, SUM(ObjectBalance(AccountID, Detail1ID, NULL, p_currencyID, p_converted, y, p_from)) AS OpeningBalance
    FROM BookKey GROUP BY BookID;
  SELECT o.BookID, o.OpeningBalance, e.`Date`, e.Number, e.Description, e.AccountID, e.Detail1ID,
         e.CorrAccountID, e.CorrDetail1ID, e.CurrencyID,
         COALESCE(e.Debit, 0) AS Debit, COALESCE(e.Credit, 0) AS Credit,
         o.OpeningBalance + SUM(COALESCE(e.Debit - e.Credit, 0)) OVER (PARTITION BY o.BookID
           ORDER BY e.`Date`, e.Number, e.AccountID, e.CorrAccountID, e.Debit ROWS UNBOUNDED PRECEDING) AS Balance,
         o.OpeningBalance + SUM(COALESCE(e.Debit - e.Credit, 0)) OVER (PARTITION BY o.BookID) AS ClosingBalance
  FROM BookOpening o
  LEFT JOIN (SELECT k.BookID, b.`Date`, b.Number, b.Description, b.AccountID, b.Detail1ID, b.CorrAccountID,
                    b.CorrDetail1ID, b.CurrencyID, IF(p_converted, b.Debit, b.DebitAmount) AS Debit,
                    IF(p_converted, b.Credit, b.CreditAmount) AS Credit
             FROM BookEntry b JOIN BookKey k ON k.AccountID = b.AccountID
               AND k.Detail1ID = IF(p_byDetail1, COALESCE(b.Detail1ID, ''), '')
             WHERE b.`Date` >= p_from AND b.`Date` < p_to + INTERVAL 1 DAY
               AND (p_currencyID IS NULL OR b.CurrencyID = p_currencyID)) e ON e.BookID = o.BookID
  ORDER BY o.BookID, e.`Date`, e.Number, e.AccountID, e.CorrAccountID, e.Debit;
  DROP TEMPORARY TABLE BookKey;
  DROP TEMPORARY TABLE BookOpening;
END //

-- The cash book: all cash in one book; "CashBook_VND" counts converted amounts, any other code
-- the amounts in p_CurrencyID.
CREATE PROCEDURE SELECT_Report_CashBook(p_ActionOnRecord VARCHAR(50), p_FromDateHome DATE, p_ToDateHome DATE,
    p_CurrencyID VARCHAR(10))
  CALL Report_Book('111', NULL, FALSE, TRUE, p_FromDateHome, p_ToDateHome, p_CurrencyID,
                   COALESCE(p_ActionOnRecord = 'CashBook_VND', FALSE)) //
-- The same, one book for each cash account.
CREATE PROCEDURE SELECT_Report_CashDetailBook(p_ActionOnRecord VARCHAR(50), p_FromDateHome DATE, p_ToDateHome DATE,
    p_CurrencyID VARCHAR(10))
  CALL Report_Book('111', NULL, FALSE, FALSE, p_FromDateHome, p_ToDateHome, p_CurrencyID,
                   COALESCE(p_ActionOnRecord = 'CashBook_VND', FALSE)) //
-- Money in the bank, one book for each bank account and bank (Detail1), or for those of
-- p_strAccDt1; converted when no currency is given, else in it.
CREATE PROCEDURE SELECT_Report_CashInBank(p_FromDateHome DATE, p_ToDateHome DATE, p_strAccDt1 VARCHAR(4000),
    p_CurrencyID VARCHAR(10))
  CALL Report_Book('112', p_strAccDt1, TRUE, FALSE, p_FromDateHome, p_ToDateHome, p_CurrencyID,
                   NULLIF(p_CurrencyID, '') IS NULL) //
-- The postings of the period that take money into the cash (receipts) or out of it (payments).
CREATE PROCEDURE SELECT_Report_CashReceiptJournal(p_ActionOnRecord VARCHAR(50), p_FromDateHome DATE, p_ToDateHome DATE)
  SELECT * FROM GL_Entry
  WHERE DebitAccountID LIKE '111%' AND `Date` >= p_FromDateHome AND `Date` < p_ToDateHome + INTERVAL 1 DAY
  ORDER BY `Date`, Number, CreditAccountID //
CREATE PROCEDURE SELECT_Report_CashPaymentsJournal(p_ActionOnRecord VARCHAR(50), p_FromDateHome DATE, p_ToDateHome DATE)
  SELECT * FROM GL_Entry
  WHERE CreditAccountID LIKE '111%' AND `Date` >= p_FromDateHome AND `Date` < p_ToDateHome + INTERVAL 1 DAY
  ORDER BY `Date`, Number, DebitAccountID //
-- The general journal: every posting of the period; the second form adds up a voucher's
-- postings between the same two accounts.
CREATE PROCEDURE SELECT_Report_GeneralJournal(p_ActionOnRecord VARCHAR(50), p_FromDateHome DATE, p_ToDateHome DATE)
  SELECT * FROM GL_Entry
  WHERE `Date` >= p_FromDateHome AND `Date` < p_ToDateHome + INTERVAL 1 DAY
  ORDER BY `Date`, Number, DebitAccountID, CreditAccountID //
CREATE PROCEDURE SELECT_Report_GeneralJournal_01(p_ActionOnRecord VARCHAR(50), p_FromDateHome DATE, p_ToDateHome DATE)
  SELECT DATE(`Date`) AS `Date`, Number, MIN(Description) AS Description, DebitAccountID, CreditAccountID,
         SUM(ConvertedAmount) AS ConvertedAmount
  FROM GL_Entry
  WHERE `Date` >= p_FromDateHome AND `Date` < p_ToDateHome + INTERVAL 1 DAY
  GROUP BY DATE(`Date`), Number, DebitAccountID, CreditAccountID
  ORDER BY `Date`, Number, DebitAccountID, CreditAccountID //
-- The ledger of p_AccountID with the accounts under it in one book, else one book for each
-- account (of p_strAcc when given); converted when no currency is given, else in it.
CREATE PROCEDURE SELECT_Report_GeneralLedger(p_ActionOnRecord VARCHAR(50), p_FromDateHome DATE, p_ToDateHome DATE,
    p_AccountID VARCHAR(20), p_strAcc VARCHAR(4000), p_CurrencyID VARCHAR(10))
  CALL Report_Book(p_AccountID, p_strAcc, FALSE, NULLIF(p_AccountID, '') IS NOT NULL, p_FromDateHome, p_ToDateHome,
                   p_CurrencyID, NULLIF(p_CurrencyID, '') IS NULL) //
-- One book for each account and Detail1 object (those of p_strAccDt1 when given).
CREATE PROCEDURE SELECT_Report_AccountDetailBook(p_FromDateHome DATE, p_ToDateHome DATE, p_strAccDt1 VARCHAR(4000),
    p_CurrencyID VARCHAR(10), p_Lang VARCHAR(10))
  CALL Report_Book('', p_strAccDt1, TRUE, FALSE, p_FromDateHome, p_ToDateHome, p_CurrencyID,
                   NULLIF(p_CurrencyID, '') IS NULL) //

-- Each account (with those under it; only the top accounts unless p_SubAccount) that has a
-- figure: its balance at the start, its debit and credit in the period and its balance at the
-- end, converted, each balance on its side. With p_DebtBalance an account kept by Detail1
-- objects shows on each side the balances of its objects on that side, and what no object holds
-- on its own side. With p_Accumulate the
-- debit and credit from the start of the year to the end of the period come too.
CREATE PROCEDURE SELECT_Report_TrialBalance(p_ActionOnRecord VARCHAR(50), p_FromDateHome DATE, p_ToDateHome DATE,
    p_DebtBalance BOOLEAN, p_Accumulate BOOLEAN, p_SubAccount BOOLEAN)
BEGIN
  DECLARE y INT DEFAULT YEAR(p_FromDateHome);
  DROP TEMPORARY TABLE IF EXISTS TrialObject;
  CREATE TEMPORARY TABLE TrialObject AS
    SELECT AccountID, Detail1ID,
           ObjectBalance(AccountID, Detail1ID, NULL, NULL, TRUE, y, p_FromDateHome) AS Opening,
           ObjectBalance(AccountID, Detail1ID, NULL, NULL, TRUE, y, p_ToDateHome + INTERVAL 1 DAY) AS Closing
    FROM (SELECT AccountID, Detail1ID FROM AccDt1Balance WHERE p_DebtBalance AND Year = y
          UNION SELECT AccountID, Detail1ID FROM BookEntry
          WHERE p_DebtBalance AND Detail1ID <> '' AND `Date` >= MAKEDATE(y, 1) AND `Date` < p_ToDateHome + INTERVAL 1 DAY) k;
  INSERT INTO TrialObject
    SELECT AccountID, '', ObjectBalance(AccountID, NULL, NULL, NULL, TRUE, y, p_FromDateHome) - SUM(Opening),
           ObjectBalance(AccountID, NULL, NULL, NULL, TRUE, y, p_ToDateHome + INTERVAL 1 DAY) - SUM(Closing)
    FROM TrialObject GROUP BY AccountID;
  SELECT * FROM (
    SELECT a.ID AS AccountID, a.Name,
           IF(o.AccountID IS NULL, GREATEST(t.Opening, 0), o.OpeningDebit) AS OpeningDebit,
           IF(o.AccountID IS NULL, GREATEST(-t.Opening, 0), o.OpeningCredit) AS OpeningCredit,
           StatementTurnover(a.ID, '', p_FromDateHome, p_ToDateHome) AS Debit,
           StatementTurnover('', a.ID, p_FromDateHome, p_ToDateHome) AS Credit,
           IF(o.AccountID IS NULL, GREATEST(t.Closing, 0), o.ClosingDebit) AS ClosingDebit,
           IF(o.AccountID IS NULL, GREATEST(-t.Closing, 0), o.ClosingCredit) AS ClosingCredit,
           IF(p_Accumulate, StatementTurnover(a.ID, '', MAKEDATE(YEAR(p_ToDateHome), 1), p_ToDateHome), NULL) AS AccumulatedDebit,
           IF(p_Accumulate, StatementTurnover('', a.ID, MAKEDATE(YEAR(p_ToDateHome), 1), p_ToDateHome), NULL) AS AccumulatedCredit
    FROM Account a
    JOIN (SELECT ID, StatementBalance(ID, y, p_FromDateHome) AS Opening,
                 StatementBalance(ID, YEAR(p_ToDateHome), p_ToDateHome + INTERVAL 1 DAY) AS Closing FROM Account) t ON t.ID = a.ID
    LEFT JOIN (SELECT b.ID AS AccountID, SUM(GREATEST(j.Opening, 0)) AS OpeningDebit, SUM(GREATEST(-j.Opening, 0)) AS OpeningCredit,
                      SUM(GREATEST(j.Closing, 0)) AS ClosingDebit, SUM(GREATEST(-j.Closing, 0)) AS ClosingCredit
               FROM Account b JOIN TrialObject j ON j.AccountID LIKE CONCAT(b.ID, '%') GROUP BY b.ID) o ON o.AccountID = a.ID
    WHERE p_SubAccount OR NULLIF(a.ParentID, '') IS NULL) r
  WHERE OpeningDebit <> 0 OR OpeningCredit <> 0 OR Debit <> 0 OR Credit <> 0 OR ClosingDebit <> 0 OR ClosingCredit <> 0
  ORDER BY AccountID;
  DROP TEMPORARY TABLE TrialObject;
END //
DELIMITER ;
