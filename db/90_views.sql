-- GL_Entry: one row per posting of the vouchers, with the debit and the credit account, the
-- Detail1 and Detail2 objects on each side, the currency, the amount in it and the amount
-- converted, and the voucher's date, number and description. Opening balances are not here:
-- they stay in AccBalance, AccDt1Balance and AccDt1Dt2Balance.
-- The first SELECT only gives the columns their names and types and yields no row; each area
-- whose voucher tables post adds its SELECT below it with UNION ALL, in the same column order.
DROP VIEW IF EXISTS GL_Entry;
CREATE VIEW GL_Entry AS
SELECT * FROM (
  SELECT CAST(NULL AS DATE) AS `Date`,
         CAST(NULL AS CHAR(30)) AS Number,
         CAST(NULL AS CHAR(255)) AS Description,
         CAST(NULL AS CHAR(20)) AS DebitAccountID,
         CAST(NULL AS CHAR(50)) AS DebitDetail1ID,
         CAST(NULL AS CHAR(50)) AS DebitDetail2ID,
         CAST(NULL AS CHAR(20)) AS CreditAccountID,
         CAST(NULL AS CHAR(50)) AS CreditDetail1ID,
         CAST(NULL AS CHAR(50)) AS CreditDetail2ID,
         CAST(NULL AS CHAR(10)) AS CurrencyID,
         CAST(NULL AS DECIMAL(19,4)) AS Amount,
         CAST(NULL AS DECIMAL(19,4)) AS ConvertedAmount
) AS NoPosting WHERE FALSE;
