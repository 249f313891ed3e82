-- GL_Entry: one row per posting of the vouchers, with the debit and the credit account, the
-- Detail1 and Detail2 objects on each side, the currency, the amount in it and the amount
-- converted, and the voucher's date, number and description. Opening balances are not here:
-- they stay in AccBalance, AccDt1Balance and AccDt1Dt2Balance.
-- Each area whose voucher tables post adds its SELECT with UNION ALL, in the same column order.
DROP VIEW IF EXISTS GL_Entry;
CREATE VIEW GL_Entry AS
-- Depreciation posts on the last day of its month; assets and tools have no Detail1/Detail2.
SELECT LAST_DAY(MAKEDATE(d.Year, 1) + INTERVAL (d.Month - 1) MONTH) AS `Date`, d.Number, d.Description,
       d.DebitAccountID, NULL AS DebitDetail1ID, NULL AS DebitDetail2ID,
       d.CreditAccountID, NULL AS CreditDetail1ID, NULL AS CreditDetail2ID,
       d.CurrencyID, d.Amount, d.ConvertedAmount
FROM FA_depEntries d
UNION ALL
SELECT e.`Date`, e.Number, e.Description, e.DebitAccountID, NULL, NULL, e.CreditAccountID, NULL, NULL,
       e.CurrencyID, e.Amount, e.ConvertedAmount
FROM ToolEntries e
UNION ALL
SELECT e.`Date`, e.Number, e.Description, e.DebitAccountID, NULL, NULL, e.CreditAccountID, NULL, NULL,
       e.CurrencyID, e.Amount, e.ConvertedAmount
FROM DE_depEntries e
UNION ALL
-- Stock transfers and inner receipts and issues post while active (Status 1).
SELECT h.`Date`, h.Number, COALESCE(d.Description, h.Description),
       d.DebitAccount, d.DebitDetail1, d.DebitDetail2, d.CreditAccount, d.CreditDetail1, d.CreditDetail2,
       d.CurrencyID, d.Amount, d.ConvertedAmount
FROM StockTransferDetail d JOIN StockTransfer h ON h.ID = d.StockTransferID WHERE h.Status = 1
UNION ALL
SELECT h.`Date`, h.Number, COALESCE(d.Description, h.Description),
       d.DebitAccount, d.DebitDetail1, d.DebitDetail2, d.CreditAccount, d.CreditDetail1, d.CreditDetail2,
       d.CurrencyID, d.Amount, d.ConvertedAmount
FROM InnerImExportDetail d JOIN InnerImExport h ON h.ID = d.InnerImExportID WHERE h.Status = 1
UNION ALL
-- Cash, bank and general vouchers post while active (Status 1): each line's amount, and its VAT
-- from the line's credit account to its tax account.
SELECT h.`Date`, h.Number, COALESCE(d.Description, h.Description),
       d.DebitAccount, d.DebitDetail1, d.DebitDetail2, d.CreditAccount, d.CreditDetail1, d.CreditDetail2,
       d.CurrencyID, d.Amount, d.ConvertedAmount
FROM OtherTransDetail d JOIN OtherTrans h ON h.ID = d.OtherTransID WHERE h.Status = 1
UNION ALL
SELECT h.`Date`, h.Number, COALESCE(d.Description, h.Description),
       d.TaxAccount, d.TaxDetail1, d.TaxDetail2, d.CreditAccount, d.CreditDetail1, d.CreditDetail2,
       d.CurrencyID, d.TaxAmount, d.TaxConvertedAmount
FROM OtherTransDetail d JOIN OtherTrans h ON h.ID = d.OtherTransID WHERE h.Status = 1 AND d.TaxAmount <> 0;
