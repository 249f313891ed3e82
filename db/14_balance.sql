-- Exchange rates by currency, year and month; opening balances of a year by account
-- (AccBalance), by account and Detail1 (AccDt1Balance) and by account, Detail1 and Detail2
-- (AccDt1Dt2Balance), each per currency: debit and credit in the currency and converted (VND).
-- AccBalance holds an account's whole opening balance; the other two break it down by object.
-- Then the balances of GlobalBus, which add to the opening balances what the vouchers post
-- (GL_Entry, db/90_views.sql).
DROP TABLE IF EXISTS ForeignExchange;
CREATE TABLE ForeignExchange (
  CurrencyID VARCHAR(10) NOT NULL,
  Year INT NOT NULL,
  Month INT NOT NULL,
  Rate DECIMAL(19,4) NOT NULL DEFAULT 0,
  PRIMARY KEY (CurrencyID, Year, Month)
);

DROP TABLE IF EXISTS AccBalance;
CREATE TABLE AccBalance (
  AccountID VARCHAR(20) NOT NULL,
  CurrencyID VARCHAR(10) NOT NULL,
  Year INT NOT NULL,
  OpenDebitVND DECIMAL(19,4) NOT NULL DEFAULT 0,
  OpenCreditVND DECIMAL(19,4) NOT NULL DEFAULT 0,
  OpenDebitCurrency DECIMAL(19,4) NOT NULL DEFAULT 0,
  OpenCreditCurrency DECIMAL(19,4) NOT NULL DEFAULT 0,
  PRIMARY KEY (AccountID, CurrencyID, Year)
);

DROP TABLE IF EXISTS AccDt1Balance;
CREATE TABLE AccDt1Balance (
  AccountID VARCHAR(20) NOT NULL,
  Detail1ID VARCHAR(50) NOT NULL,
  CurrencyID VARCHAR(10) NOT NULL,
  Year INT NOT NULL,
  OpenDebitVND DECIMAL(19,4) NOT NULL DEFAULT 0,
  OpenCreditVND DECIMAL(19,4) NOT NULL DEFAULT 0,
  OpenDebitCurrency DECIMAL(19,4) NOT NULL DEFAULT 0,
  OpenCreditCurrency DECIMAL(19,4) NOT NULL DEFAULT 0,
  PRIMARY KEY (AccountID, Detail1ID, CurrencyID, Year)
);

DROP TABLE IF EXISTS AccDt1Dt2Balance;
CREATE TABLE AccDt1Dt2Balance (
  AccountID VARCHAR(20) NOT NULL,
  Detail1ID VARCHAR(50) NOT NULL,
  Detail2ID VARCHAR(50) NOT NULL,
  CurrencyID VARCHAR(10) NOT NULL,
  Year INT NOT NULL,
  OpenDebitVND DECIMAL(19,4) NOT NULL DEFAULT 0,
  OpenCreditVND DECIMAL(19,4) NOT NULL DEFAULT 0,
  OpenDebitCurrency DECIMAL(19,4) NOT NULL DEFAULT 0,
  OpenCreditCurrency DECIMAL(19,4) NOT NULL DEFAULT 0,
  PRIMARY KEY (AccountID, Detail1ID, Detail2ID, CurrencyID, Year)
);

DROP PROCEDURE IF EXISTS pr_Ass_ForeignExchange_List;
DROP PROCEDURE IF EXISTS pr_Ass_ForeignExchange_SelectByPK;
DROP PROCEDURE IF EXISTS pr_Ass_ForeignExchange_Add;
DROP PROCEDURE IF EXISTS pr_Ass_ForeignExchange_Update;
DROP PROCEDURE IF EXISTS pr_Ass_ForeignExchange_Save;
DROP PROCEDURE IF EXISTS pr_Ass_ForeignExchange_Delete;
DROP PROCEDURE IF EXISTS AccBalance_GetList;
DROP PROCEDURE IF EXISTS AccBalance_GetItem;
DROP PROCEDURE IF EXISTS AccBalance_Add;
DROP PROCEDURE IF EXISTS AccBalance_Update;
DROP PROCEDURE IF EXISTS AccBalance_Save;
DROP PROCEDURE IF EXISTS AccBalance_Delete;
DROP PROCEDURE IF EXISTS sp_balance_GetSumOpenDebitVND;
DROP PROCEDURE IF EXISTS sp_balance_GetSumOpenCreditVND;
DROP PROCEDURE IF EXISTS sp_balance_GetSumOpenDebitCURRENCY;
DROP PROCEDURE IF EXISTS sp_balance_GetSumOpenCreditCURRENCY;
DROP PROCEDURE IF EXISTS sp_balance_GetSumOpenDebitCurrencyBalance;
DROP PROCEDURE IF EXISTS sp_balance_GetSumOpenCreditCurrencyBalance;
DROP PROCEDURE IF EXISTS AccDt1Balance_GetList;
DROP PROCEDURE IF EXISTS AccDt1Balance_GetItem;
DROP PROCEDURE IF EXISTS AccDt1Balance_Add;
DROP PROCEDURE IF EXISTS AccDt1Balance_Update;
DROP PROCEDURE IF EXISTS AccDt1Balance_Save;
DROP PROCEDURE IF EXISTS AccDt1Balance_Delete;
DROP PROCEDURE IF EXISTS AccDt1Balance_sp_balance_GetSumOpenDebitVND;
DROP PROCEDURE IF EXISTS AccDt1Balance_sp_balance_GetSumOpenCreditVND;
DROP PROCEDURE IF EXISTS AccDt1Balance_sp_balance_GetSumOpenDebitCURRENCY;
DROP PROCEDURE IF EXISTS AccDt1Balance_sp_balance_GetSumOpenCreditCURRENCY;
DROP PROCEDURE IF EXISTS AccDt1Dt2Balance_Get;
DROP PROCEDURE IF EXISTS AccDt1Dt2Balance_GetItemByKey;
DROP PROCEDURE IF EXISTS AccDt1Dt2Balance_AddNew;
DROP PROCEDURE IF EXISTS AccDt1Dt2Balance_Update;
DROP PROCEDURE IF EXISTS AccDt1Dt2Balance_Save;
DROP PROCEDURE IF EXISTS AccDt1Dt2Balance_Delete;
DROP PROCEDURE IF EXISTS AccDt1Dt2Balance_GetOpenDebitVND;
DROP PROCEDURE IF EXISTS AccDt1Dt2Balance_GetOpenCreditVND;
DROP PROCEDURE IF EXISTS AccDt1Dt2Balance_GetOpenDebitCurrency;
DROP PROCEDURE IF EXISTS AccDt1Dt2Balance_GetOpenCreditCurrency;
DROP PROCEDURE IF EXISTS maGetSumAllOpenDebit;
DROP PROCEDURE IF EXISTS maGetSumAllOpenCredit;
DROP PROCEDURE IF EXISTS maGetSumAllOpenDebitCurrency;
DROP PROCEDURE IF EXISTS maGetSumAllOpenCreditCurrency;
DROP FUNCTION IF EXISTS ObjectBalance;
DROP PROCEDURE IF EXISTS maspGetBalanceObjectByString;
DROP PROCEDURE IF EXISTS maspGetTyGia;
DROP PROCEDURE IF EXISTS maspGetTableBalanceObject;
DROP PROCEDURE IF EXISTS maspIsValidEntry;
DROP PROCEDURE IF EXISTS maspIsExistOpenBalance;
DELIMITER //
CREATE PROCEDURE pr_Ass_ForeignExchange_List()
  SELECT * FROM ForeignExchange ORDER BY CurrencyID, Year, Month //
CREATE PROCEDURE pr_Ass_ForeignExchange_SelectByPK(p_CurrencyID VARCHAR(10), p_Year INT, p_Month INT)
  SELECT * FROM ForeignExchange WHERE CurrencyID = p_CurrencyID AND Year = p_Year AND Month = p_Month //
CREATE PROCEDURE pr_Ass_ForeignExchange_Add(p_CurrencyID VARCHAR(10), p_Year INT, p_Month INT, p_Rate DECIMAL(19,4))
  INSERT INTO ForeignExchange (CurrencyID, Year, Month, Rate) VALUES (p_CurrencyID, p_Year, p_Month, p_Rate) //
CREATE PROCEDURE pr_Ass_ForeignExchange_Update(p_CurrencyID VARCHAR(10), p_Year INT, p_Month INT, p_Rate DECIMAL(19,4))
  UPDATE ForeignExchange SET Rate = p_Rate
  WHERE CurrencyID = p_CurrencyID AND Year = p_Year AND Month = p_Month //
CREATE PROCEDURE pr_Ass_ForeignExchange_Save(p_CurrencyID VARCHAR(10), p_Year INT, p_Month INT, p_Rate DECIMAL(19,4))
  INSERT INTO ForeignExchange (CurrencyID, Year, Month, Rate) VALUES (p_CurrencyID, p_Year, p_Month, p_Rate)
  ON DUPLICATE KEY UPDATE Rate = p_Rate //
CREATE PROCEDURE pr_Ass_ForeignExchange_Delete(p_CurrencyID VARCHAR(10), p_Year INT, p_Month INT)
  DELETE FROM ForeignExchange WHERE CurrencyID = p_CurrencyID AND Year = p_Year AND Month = p_Month //

CREATE PROCEDURE AccBalance_GetList()
  SELECT * FROM AccBalance ORDER BY Year, AccountID, CurrencyID //
CREATE PROCEDURE AccBalance_GetItem(p_AccountID VARCHAR(20), p_CurrencyID VARCHAR(10), p_Year INT)
  SELECT * FROM AccBalance WHERE AccountID = p_AccountID AND CurrencyID = p_CurrencyID AND Year = p_Year //
CREATE PROCEDURE AccBalance_Add(p_AccountID VARCHAR(20), p_CurrencyID VARCHAR(10), p_Year INT,
    p_OpenDebitVND DECIMAL(19,4), p_OpenCreditVND DECIMAL(19,4),
    p_OpenDebitCurrency DECIMAL(19,4), p_OpenCreditCurrency DECIMAL(19,4))
  INSERT INTO AccBalance (AccountID, CurrencyID, Year, OpenDebitVND, OpenCreditVND, OpenDebitCurrency, OpenCreditCurrency)
  VALUES (p_AccountID, p_CurrencyID, p_Year, p_OpenDebitVND, p_OpenCreditVND, p_OpenDebitCurrency, p_OpenCreditCurrency) //
CREATE PROCEDURE AccBalance_Update(p_AccountID VARCHAR(20), p_CurrencyID VARCHAR(10), p_Year INT,
    p_OpenDebitVND DECIMAL(19,4), p_OpenCreditVND DECIMAL(19,4),
    p_OpenDebitCurrency DECIMAL(19,4), p_OpenCreditCurrency DECIMAL(19,4))
  UPDATE AccBalance SET OpenDebitVND = p_OpenDebitVND, OpenCreditVND = p_OpenCreditVND,
    OpenDebitCurrency = p_OpenDebitCurrency, OpenCreditCurrency = p_OpenCreditCurrency
  WHERE AccountID = p_AccountID AND CurrencyID = p_CurrencyID AND Year = p_Year //
CREATE PROCEDURE AccBalance_Save(p_AccountID VARCHAR(20), p_CurrencyID VARCHAR(10), p_Year INT,
    p_OpenDebitVND DECIMAL(19,4), p_OpenCreditVND DECIMAL(19,4),
    p_OpenDebitCurrency DECIMAL(19,4), p_OpenCreditCurrency DECIMAL(19,4))
  INSERT INTO AccBalance (AccountID, CurrencyID, Year, OpenDebitVND, OpenCreditVND, OpenDebitCurrency, OpenCreditCurrency)
  VALUES (p_AccountID, p_CurrencyID, p_Year, p_OpenDebitVND, p_OpenCreditVND, p_OpenDebitCurrency, p_OpenCreditCurrency)
  ON DUPLICATE KEY UPDATE OpenDebitVND = p_OpenDebitVND, OpenCreditVND = p_OpenCreditVND,
    OpenDebitCurrency = p_OpenDebitCurrency, OpenCreditCurrency = p_OpenCreditCurrency //
CREATE PROCEDURE AccBalance_Delete(p_AccountID VARCHAR(20), p_CurrencyID VARCHAR(10), p_Year INT)
  DELETE FROM AccBalance WHERE AccountID = p_AccountID AND CurrencyID = p_CurrencyID AND Year = p_Year //
-- The account's opening debit or credit of the year: converted, over all its currencies
-- (VND); in one currency (CURRENCY); converted, in one currency (CurrencyBalance).
CREATE PROCEDURE sp_balance_GetSumOpenDebitVND(p_AccountID VARCHAR(20), p_Year INT)
  SELECT COALESCE(SUM(OpenDebitVND), 0) FROM AccBalance WHERE AccountID = p_AccountID AND Year = p_Year //
CREATE PROCEDURE sp_balance_GetSumOpenCreditVND(p_AccountID VARCHAR(20), p_Year INT)
  SELECT COALESCE(SUM(OpenCreditVND), 0) FROM AccBalance WHERE AccountID = p_AccountID AND Year = p_Year //
CREATE PROCEDURE sp_balance_GetSumOpenDebitCURRENCY(p_AccountID VARCHAR(20), p_CurrencyID VARCHAR(10), p_Year INT)
  SELECT COALESCE(SUM(OpenDebitCurrency), 0) FROM AccBalance
  WHERE AccountID = p_AccountID AND CurrencyID = p_CurrencyID AND Year = p_Year //
CREATE PROCEDURE sp_balance_GetSumOpenCreditCURRENCY(p_AccountID VARCHAR(20), p_CurrencyID VARCHAR(10), p_Year INT)
  SELECT COALESCE(SUM(OpenCreditCurrency), 0) FROM AccBalance
  WHERE AccountID = p_AccountID AND CurrencyID = p_CurrencyID AND Year = p_Year //
CREATE PROCEDURE sp_balance_GetSumOpenDebitCurrencyBalance(p_AccountID VARCHAR(20), p_CurrencyID VARCHAR(10), p_Year INT)
  SELECT COALESCE(SUM(OpenDebitVND), 0) FROM AccBalance
  WHERE AccountID = p_AccountID AND CurrencyID = p_CurrencyID AND Year = p_Year //
CREATE PROCEDURE sp_balance_GetSumOpenCreditCurrencyBalance(p_AccountID VARCHAR(20), p_CurrencyID VARCHAR(10), p_Year INT)
  SELECT COALESCE(SUM(OpenCreditVND), 0) FROM AccBalance
  WHERE AccountID = p_AccountID AND CurrencyID = p_CurrencyID AND Year = p_Year //

CREATE PROCEDURE AccDt1Balance_GetList()
  SELECT * FROM AccDt1Balance ORDER BY Year, AccountID, Detail1ID, CurrencyID //
CREATE PROCEDURE AccDt1Balance_GetItem(p_AccountID VARCHAR(20), p_Detail1ID VARCHAR(50), p_CurrencyID VARCHAR(10), p_Year INT)
  SELECT * FROM AccDt1Balance
  WHERE AccountID = p_AccountID AND Detail1ID = p_Detail1ID AND CurrencyID = p_CurrencyID AND Year = p_Year //
CREATE PROCEDURE AccDt1Balance_Add(p_AccountID VARCHAR(20), p_Detail1ID VARCHAR(50), p_CurrencyID VARCHAR(10), p_Year INT,
    p_OpenDebitVND DECIMAL(19,4), p_OpenCreditVND DECIMAL(19,4),
    p_OpenDebitCurrency DECIMAL(19,4), p_OpenCreditCurrency DECIMAL(19,4))
  INSERT INTO AccDt1Balance (AccountID, Detail1ID, CurrencyID, Year, OpenDebitVND, OpenCreditVND, OpenDebitCurrency, OpenCreditCurrency)
  VALUES (p_AccountID, p_Detail1ID, p_CurrencyID, p_Year, p_OpenDebitVND, p_OpenCreditVND, p_OpenDebitCurrency, p_OpenCreditCurrency) //
CREATE PROCEDURE AccDt1Balance_Update(p_AccountID VARCHAR(20), p_Detail1ID VARCHAR(50), p_CurrencyID VARCHAR(10), p_Year INT,
    p_OpenDebitVND DECIMAL(19,4), p_OpenCreditVND DECIMAL(19,4),
    p_OpenDebitCurrency DECIMAL(19,4), p_OpenCreditCurrency DECIMAL(19,4))
  UPDATE AccDt1Balance SET OpenDebitVND = p_OpenDebitVND, OpenCreditVND = p_OpenCreditVND,
    OpenDebitCurrency = p_OpenDebitCurrency, OpenCreditCurrency = p_OpenCreditCurrency
  WHERE AccountID = p_AccountID AND Detail1ID = p_Detail1ID AND CurrencyID = p_CurrencyID AND Year = p_Year //
CREATE PROCEDURE AccDt1Balance_Save(p_AccountID VARCHAR(20), p_Detail1ID VARCHAR(50), p_CurrencyID VARCHAR(10), p_Year INT,
    p_OpenDebitVND DECIMAL(19,4), p_OpenCreditVND DECIMAL(19,4),
    p_OpenDebitCurrency DECIMAL(19,4), p_OpenCreditCurrency DECIMAL(19,4))
  INSERT INTO AccDt1Balance (AccountID, Detail1ID, CurrencyID, Year, OpenDebitVND, OpenCreditVND, OpenDebitCurrency, OpenCreditCurrency)
  VALUES (p_AccountID, p_Detail1ID, p_CurrencyID, p_Year, p_OpenDebitVND, p_OpenCreditVND, p_OpenDebitCurrency, p_OpenCreditCurrency)
  ON DUPLICATE KEY UPDATE OpenDebitVND = p_OpenDebitVND, OpenCreditVND = p_OpenCreditVND,
    OpenDebitCurrency = p_OpenDebitCurrency, OpenCreditCurrency = p_OpenCreditCurrency //
CREATE PROCEDURE AccDt1Balance_Delete(p_AccountID VARCHAR(20), p_Detail1ID VARCHAR(50), p_CurrencyID VARCHAR(10), p_Year INT)
  DELETE FROM AccDt1Balance
  WHERE AccountID = p_AccountID AND Detail1ID = p_Detail1ID AND CurrencyID = p_CurrencyID AND Year = p_Year //
-- The object's opening debit or credit of the year: converted, over all currencies (VND), or
-- in one currency (CURRENCY).
CREATE PROCEDURE AccDt1Balance_sp_balance_GetSumOpenDebitVND(p_AccountID VARCHAR(20), p_Detail1ID VARCHAR(50), p_Year INT)
  SELECT COALESCE(SUM(OpenDebitVND), 0) FROM AccDt1Balance
  WHERE AccountID = p_AccountID AND Detail1ID = p_Detail1ID AND Year = p_Year //
CREATE PROCEDURE AccDt1Balance_sp_balance_GetSumOpenCreditVND(p_AccountID VARCHAR(20), p_Detail1ID VARCHAR(50), p_Year INT)
  SELECT COALESCE(SUM(OpenCreditVND), 0) FROM AccDt1Balance
  WHERE AccountID = p_AccountID AND Detail1ID = p_Detail1ID AND Year = p_Year //
CREATE PROCEDURE AccDt1Balance_sp_balance_GetSumOpenDebitCURRENCY(p_AccountID VARCHAR(20), p_Detail1ID VARCHAR(50), p_CurrencyID VARCHAR(10), p_Year INT)
  SELECT COALESCE(SUM(OpenDebitCurrency), 0) FROM AccDt1Balance
  WHERE AccountID = p_AccountID AND Detail1ID = p_Detail1ID AND CurrencyID = p_CurrencyID AND Year = p_Year //
CREATE PROCEDURE AccDt1Balance_sp_balance_GetSumOpenCreditCURRENCY(p_AccountID VARCHAR(20), p_Detail1ID VARCHAR(50), p_CurrencyID VARCHAR(10), p_Year INT)
  SELECT COALESCE(SUM(OpenCreditCurrency), 0) FROM AccDt1Balance
  WHERE AccountID = p_AccountID AND Detail1ID = p_Detail1ID AND CurrencyID = p_CurrencyID AND Year = p_Year //

CREATE PROCEDURE AccDt1Dt2Balance_Get()
  SELECT * FROM AccDt1Dt2Balance ORDER BY Year, AccountID, Detail1ID, Detail2ID, CurrencyID //
CREATE PROCEDURE AccDt1Dt2Balance_GetItemByKey(p_AccountID VARCHAR(20), p_Detail1ID VARCHAR(50), p_Detail2ID VARCHAR(50), p_CurrencyID VARCHAR(10), p_Year INT)
  SELECT * FROM AccDt1Dt2Balance
  WHERE AccountID = p_AccountID AND Detail1ID = p_Detail1ID AND Detail2ID = p_Detail2ID
    AND CurrencyID = p_CurrencyID AND Year = p_Year //
CREATE PROCEDURE AccDt1Dt2Balance_AddNew(p_AccountID VARCHAR(20), p_Detail1ID VARCHAR(50), p_Detail2ID VARCHAR(50), p_CurrencyID VARCHAR(10), p_Year INT,
    p_OpenDebitVND DECIMAL(19,4), p_OpenCreditVND DECIMAL(19,4),
    p_OpenDebitCurrency DECIMAL(19,4), p_OpenCreditCurrency DECIMAL(19,4))
  INSERT INTO AccDt1Dt2Balance (AccountID, Detail1ID, Detail2ID, CurrencyID, Year, OpenDebitVND, OpenCreditVND, OpenDebitCurrency, OpenCreditCurrency)
  VALUES (p_AccountID, p_Detail1ID, p_Detail2ID, p_CurrencyID, p_Year, p_OpenDebitVND, p_OpenCreditVND, p_OpenDebitCurrency, p_OpenCreditCurrency) //
CREATE PROCEDURE AccDt1Dt2Balance_Update(p_AccountID VARCHAR(20), p_Detail1ID VARCHAR(50), p_Detail2ID VARCHAR(50), p_CurrencyID VARCHAR(10), p_Year INT,
    p_OpenDebitVND DECIMAL(19,4), p_OpenCreditVND DECIMAL(19,4),
    p_OpenDebitCurrency DECIMAL(19,4), p_OpenCreditCurrency DECIMAL(19,4))
  UPDATE AccDt1Dt2Balance SET OpenDebitVND = p_OpenDebitVND, OpenCreditVND = p_OpenCreditVND,
    OpenDebitCurrency = p_OpenDebitCurrency, OpenCreditCurrency = p_OpenCreditCurrency
  WHERE AccountID = p_AccountID AND Detail1ID = p_Detail1ID AND Detail2ID = p_Detail2ID
    AND CurrencyID = p_CurrencyID AND Year = p_Year //
CREATE PROCEDURE AccDt1Dt2Balance_Save(p_AccountID VARCHAR(20), p_Detail1ID VARCHAR(50), p_Detail2ID VARCHAR(50), p_CurrencyID VARCHAR(10), p_Year INT,
    p_OpenDebitVND DECIMAL(19,4), p_OpenCreditVND DECIMAL(19,4),
    p_OpenDebitCurrency DECIMAL(19,4), p_OpenCreditCurrency DECIMAL(19,4))
  INSERT INTO AccDt1Dt2Balance (AccountID, Detail1ID, Detail2ID, CurrencyID, Year, OpenDebitVND, OpenCreditVND, OpenDebitCurrency, OpenCreditCurrency)
  VALUES (p_AccountID, p_Detail1ID, p_Detail2ID, p_CurrencyID, p_Year, p_OpenDebitVND, p_OpenCreditVND, p_OpenDebitCurrency, p_OpenCreditCurrency)
  ON DUPLICATE KEY UPDATE OpenDebitVND = p_OpenDebitVND, OpenCreditVND = p_OpenCreditVND,
    OpenDebitCurrency = p_OpenDebitCurrency, OpenCreditCurrency = p_OpenCreditCurrency //
CREATE PROCEDURE AccDt1Dt2Balance_Delete(p_AccountID VARCHAR(20), p_Detail1ID VARCHAR(50), p_Detail2ID VARCHAR(50), p_CurrencyID VARCHAR(10), p_Year INT)
  DELETE FROM AccDt1Dt2Balance
  WHERE AccountID = p_AccountID AND Detail1ID = p_Detail1ID AND Detail2ID = p_Detail2ID
    AND CurrencyID = p_CurrencyID AND Year = p_Year //
-- The object's opening debit or credit of the year: converted, over all currencies (VND), or
-- in one currency (Currency).
CREATE PROCEDURE AccDt1Dt2Balance_GetOpenDebitVND(p_AccountID VARCHAR(20), p_Detail1ID VARCHAR(50), p_Detail2ID VARCHAR(50), p_Year INT)
  SELECT COALESCE(SUM(OpenDebitVND), 0) FROM AccDt1Dt2Balance
  WHERE AccountID = p_AccountID AND Detail1ID = p_Detail1ID AND Detail2ID = p_Detail2ID AND Year = p_Year //
CREATE PROCEDURE AccDt1Dt2Balance_GetOpenCreditVND(p_AccountID VARCHAR(20), p_Detail1ID VARCHAR(50), p_Detail2ID VARCHAR(50), p_Year INT)
  SELECT COALESCE(SUM(OpenCreditVND), 0) FROM AccDt1Dt2Balance
  WHERE AccountID = p_AccountID AND Detail1ID = p_Detail1ID AND Detail2ID = p_Detail2ID AND Year = p_Year //
CREATE PROCEDURE AccDt1Dt2Balance_GetOpenDebitCurrency(p_AccountID VARCHAR(20), p_Detail1ID VARCHAR(50), p_Detail2ID VARCHAR(50), p_CurrencyID VARCHAR(10), p_Year INT)
  SELECT COALESCE(SUM(OpenDebitCurrency), 0) FROM AccDt1Dt2Balance
  WHERE AccountID = p_AccountID AND Detail1ID = p_Detail1ID AND Detail2ID = p_Detail2ID
    AND CurrencyID = p_CurrencyID AND Year = p_Year //
CREATE PROCEDURE AccDt1Dt2Balance_GetOpenCreditCurrency(p_AccountID VARCHAR(20), p_Detail1ID VARCHAR(50), p_Detail2ID VARCHAR(50), p_CurrencyID VARCHAR(10), p_Year INT)
  SELECT COALESCE(SUM(OpenCreditCurrency), 0) FROM AccDt1Dt2Balance
  WHERE AccountID = p_AccountID AND Detail1ID = p_Detail1ID AND Detail2ID = p_Detail2ID
    AND CurrencyID = p_CurrencyID AND Year = p_Year //

-- The opening debit or credit of all accounts in the year: converted, or in one currency.
CREATE PROCEDURE maGetSumAllOpenDebit(p_year INT)
  SELECT COALESCE(SUM(OpenDebitVND), 0) FROM AccBalance WHERE Year = p_year //
CREATE PROCEDURE maGetSumAllOpenCredit(p_year INT)
  SELECT COALESCE(SUM(OpenCreditVND), 0) FROM AccBalance WHERE Year = p_year //
CREATE PROCEDURE maGetSumAllOpenDebitCurrency(p_year INT, p_currencyID VARCHAR(10))
  SELECT COALESCE(SUM(OpenDebitCurrency), 0) FROM AccBalance WHERE Year = p_year AND CurrencyID = p_currencyID //
CREATE PROCEDURE maGetSumAllOpenCreditCurrency(p_year INT, p_currencyID VARCHAR(10))
  SELECT COALESCE(SUM(OpenCreditCurrency), 0) FROM AccBalance WHERE Year = p_year AND CurrencyID = p_currencyID //

-- The balance (debit less credit) of an account, or of its Detail1 object, or of the Detail2
-- under that, in the year p_year before the date p_before: the opening balance of the year at
-- that level plus what GL_Entry posts from 1 January up to the day before p_before. In the
-- currency p_currencyID (all currencies when NULL), counted converted or in the currency.
CREATE FUNCTION ObjectBalance(p_accountID VARCHAR(20), p_detail1ID VARCHAR(50), p_detail2ID VARCHAR(50),
    p_currencyID VARCHAR(10), p_converted BOOLEAN, p_year INT, p_before DATE) RETURNS DECIMAL(19,4)
  READS SQL DATA
BEGIN
  DECLARE opening DECIMAL(19,4);
  SET p_detail1ID = NULLIF(p_detail1ID, ''), p_detail2ID = NULLIF(p_detail2ID, '');
  IF p_detail2ID IS NOT NULL THEN
    SELECT SUM(IF(p_converted, OpenDebitVND - OpenCreditVND, OpenDebitCurrency - OpenCreditCurrency)) INTO opening
    FROM AccDt1Dt2Balance
    WHERE AccountID = p_accountID AND Detail1ID = p_detail1ID AND Detail2ID = p_detail2ID
      AND Year = p_year AND (p_currencyID IS NULL OR CurrencyID = p_currencyID);
  ELSEIF p_detail1ID IS NOT NULL THEN
    SELECT SUM(IF(p_converted, OpenDebitVND - OpenCreditVND, OpenDebitCurrency - OpenCreditCurrency)) INTO opening
    FROM AccDt1Balance
    WHERE AccountID = p_accountID AND Detail1ID = p_detail1ID
      AND Year = p_year AND (p_currencyID IS NULL OR CurrencyID = p_currencyID);
  ELSE
    SELECT SUM(IF(p_converted, OpenDebitVND - OpenCreditVND, OpenDebitCurrency - OpenCreditCurrency)) INTO opening
    FROM AccBalance
    WHERE AccountID = p_accountID AND Year = p_year AND (p_currencyID IS NULL OR CurrencyID = p_currencyID);
  END IF;
  RETURN COALESCE(opening, 0) + (
    SELECT COALESCE(SUM(IF(p_converted, ConvertedAmount, Amount) * (
             (DebitAccountID <=> p_accountID
              AND (p_detail1ID IS NULL OR DebitDetail1ID <=> p_detail1ID)
              AND (p_detail2ID IS NULL OR DebitDetail2ID <=> p_detail2ID))
           - (CreditAccountID <=> p_accountID
              AND (p_detail1ID IS NULL OR CreditDetail1ID <=> p_detail1ID)
              AND (p_detail2ID IS NULL OR CreditDetail2ID <=> p_detail2ID)))), 0)
    FROM GL_Entry
    WHERE `Date` >= MAKEDATE(p_year, 1) AND `Date` < p_before
      AND (p_currencyID IS NULL OR CurrencyID = p_currencyID));
END //

-- The object's balance at the end of p_toDate, with the amounts of the entry being made
-- (p_debitAmount, p_creditAmount), as text: debit positive, credit negative. Converted
-- amounts when no currency is given.
CREATE PROCEDURE maspGetBalanceObjectByString(p_accountID VARCHAR(20), p_detail1ID VARCHAR(50),
    p_detail2ID VARCHAR(50), p_currencyID VARCHAR(10), p_toDate DATE,
    p_debitAmount DECIMAL(19,4), p_creditAmount DECIMAL(19,4))
  SELECT CAST(CAST(ObjectBalance(p_accountID, p_detail1ID, p_detail2ID, p_currencyID, p_currencyID IS NULL,
                                 YEAR(p_toDate), p_toDate + INTERVAL 1 DAY)
                   + p_debitAmount - p_creditAmount AS DECIMAL(19,2)) AS CHAR) AS Balance //

-- The object's balance in the currency, from the opening of p_fromDate's year to the end of
-- p_toDate, in the currency and converted, on the debit or on the credit side. GlobalBus
-- divides the converted by the currency amount for the average rate.
CREATE PROCEDURE maspGetTyGia(p_accountID VARCHAR(20), p_detail1ID VARCHAR(50), p_detail2ID VARCHAR(50),
    p_currencyID VARCHAR(10), p_fromDate DATE, p_toDate DATE)
  SELECT GREATEST(b.InCurrency, 0) AS maXoaSoDuSau_DuNoNguyenTe,
         GREATEST(b.Converted, 0) AS maXoaSoDuSau_DuNoQuyVeVND,
         GREATEST(-b.InCurrency, 0) AS maXoaSoDuSau_DuCoNguyenTe,
         GREATEST(-b.Converted, 0) AS maXoaSoDuSau_DuCoQuyVeVND
  FROM (SELECT ObjectBalance(p_accountID, p_detail1ID, p_detail2ID, p_currencyID, FALSE,
                             YEAR(p_fromDate), p_toDate + INTERVAL 1 DAY) AS InCurrency,
               ObjectBalance(p_accountID, p_detail1ID, p_detail2ID, p_currencyID, TRUE,
                             YEAR(p_fromDate), p_toDate + INTERVAL 1 DAY) AS Converted) b //

-- The balances of the Detail1 objects in the currency over the period: opening at p_fromDate,
-- debit and credit posted from p_fromDate to p_toDate, closing; each on its debit or credit
-- side. Objects with an opening balance in the year or a posting up to p_toDate.
CREATE PROCEDURE maspGetTableBalanceObject(p_currencyID VARCHAR(10), p_fromDate DATE, p_toDate DATE)
  SELECT o.AccountID, o.Detail1ID,
         GREATEST(o.Opening, 0) AS OpenDebit, GREATEST(-o.Opening, 0) AS OpenCredit,
         o.Debit, o.Credit,
         GREATEST(o.Opening + o.Debit - o.Credit, 0) AS CloseDebit,
         GREATEST(o.Credit - o.Debit - o.Opening, 0) AS CloseCredit
  FROM (
    SELECT k.AccountID, k.Detail1ID,
           ObjectBalance(k.AccountID, k.Detail1ID, NULL, p_currencyID, FALSE, YEAR(p_fromDate), p_fromDate) AS Opening,
           (SELECT COALESCE(SUM(g.Amount), 0) FROM GL_Entry g
            WHERE g.DebitAccountID = k.AccountID AND g.DebitDetail1ID = k.Detail1ID AND g.CurrencyID = p_currencyID
              AND g.`Date` >= p_fromDate AND g.`Date` < p_toDate + INTERVAL 1 DAY) AS Debit,
           (SELECT COALESCE(SUM(g.Amount), 0) FROM GL_Entry g
            WHERE g.CreditAccountID = k.AccountID AND g.CreditDetail1ID = k.Detail1ID AND g.CurrencyID = p_currencyID
              AND g.`Date` >= p_fromDate AND g.`Date` < p_toDate + INTERVAL 1 DAY) AS Credit
    FROM (SELECT AccountID, Detail1ID FROM AccDt1Balance WHERE Year = YEAR(p_fromDate) AND CurrencyID = p_currencyID
          UNION
          SELECT DebitAccountID, DebitDetail1ID FROM GL_Entry
          WHERE DebitDetail1ID IS NOT NULL AND CurrencyID = p_currencyID
            AND `Date` >= MAKEDATE(YEAR(p_fromDate), 1) AND `Date` < p_toDate + INTERVAL 1 DAY
          UNION
          SELECT CreditAccountID, CreditDetail1ID FROM GL_Entry
          WHERE CreditDetail1ID IS NOT NULL AND CurrencyID = p_currencyID
            AND `Date` >= MAKEDATE(YEAR(p_fromDate), 1) AND `Date` < p_toDate + INTERVAL 1 DAY) k
  ) o
  ORDER BY o.AccountID, o.Detail1ID //

-- A row when the account, Detail1 and Detail2 of an entry go together: the account exists; it
-- keeps Detail1 objects and the entry names one of them, or it keeps none and the entry names
-- none; the same for the Detail2 objects kept under the account and Detail1.
CREATE PROCEDURE maspIsValidEntry(p_accountID VARCHAR(20), p_detail1ID VARCHAR(50), p_detail2ID VARCHAR(50))
BEGIN
  SET p_detail1ID = NULLIF(p_detail1ID, ''), p_detail2ID = NULLIF(p_detail2ID, '');
  SELECT a.ID FROM Account a
  WHERE a.ID = p_accountID
    AND IF(EXISTS (SELECT 1 FROM AccDt1 WHERE AccountID = p_accountID),
           EXISTS (SELECT 1 FROM AccDt1 WHERE AccountID = p_accountID AND Detail1ID = p_detail1ID),
           p_detail1ID IS NULL)
    AND IF(EXISTS (SELECT 1 FROM AccDt1Dt2 WHERE AccountID = p_accountID AND Detail1ID = p_detail1ID),
           EXISTS (SELECT 1 FROM AccDt1Dt2
                   WHERE AccountID = p_accountID AND Detail1ID = p_detail1ID AND Detail2ID = p_detail2ID),
           p_detail2ID IS NULL);
END //

-- 1 when the account (no Detail1 given) or the account's Detail1 object has an opening
-- balance in any year, else 0.
CREATE PROCEDURE maspIsExistOpenBalance(p_accountID VARCHAR(20), p_detail1ID VARCHAR(50))
  SELECT IF(NULLIF(p_detail1ID, '') IS NULL,
            EXISTS (SELECT 1 FROM AccBalance WHERE AccountID = p_accountID),
            EXISTS (SELECT 1 FROM AccDt1Balance WHERE AccountID = p_accountID AND Detail1ID = p_detail1ID)) AS IsExist //
DELIMITER ;
