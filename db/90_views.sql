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
-- from the line's credit account to its tax account, or on the vouchers that take money in
-- (the receipt and credit note kinds of OtherTransKind) from its tax account to its debit account.
SELECT h.`Date`, h.Number, COALESCE(d.Description, h.Description),
       d.DebitAccount, d.DebitDetail1, d.DebitDetail2, d.CreditAccount, d.CreditDetail1, d.CreditDetail2,
       d.CurrencyID, d.Amount, d.ConvertedAmount
FROM OtherTransDetail d JOIN OtherTrans h ON h.ID = d.OtherTransID WHERE h.Status = 1
UNION ALL
SELECT h.`Date`, h.Number, COALESCE(d.Description, h.Description),
       IF(k.Kind IS NULL, d.TaxAccount, d.DebitAccount), IF(k.Kind IS NULL, d.TaxDetail1, d.DebitDetail1),
       IF(k.Kind IS NULL, d.TaxDetail2, d.DebitDetail2), IF(k.Kind IS NULL, d.CreditAccount, d.TaxAccount),
       IF(k.Kind IS NULL, d.CreditDetail1, d.TaxDetail1), IF(k.Kind IS NULL, d.CreditDetail2, d.TaxDetail2),
       d.CurrencyID, d.TaxAmount, d.TaxConvertedAmount
FROM OtherTransDetail d JOIN OtherTrans h ON h.ID = d.OtherTransID
LEFT JOIN OtherTransKind k ON k.TransTypeID = h.TransTypeID AND k.Kind IN ('Receipt', 'CreditNote')
WHERE h.Status = 1 AND d.TaxAmount <> 0
UNION ALL
-- Purchases post while active: each line into stock (or to a cost) and its tax, both owed to the
-- vendor; each cost into stock and its tax, owed; each import tax as it stands.
SELECT h.`Date`, h.Number, COALESCE(d.Description, h.Description),
       COALESCE(d.StockAccount, d.CostAccount), IF(d.StockAccount IS NULL, d.CostDetail1, d.StockDetail1),
       IF(d.StockAccount IS NULL, d.CostDetail2, d.StockDetail2), d.PayableAccount, d.PayableDetail1, d.PayableDetail2,
       d.CurrencyID, d.Amount, d.Amount * d.ExchangeRate
FROM ImportDetail d JOIN Import h ON h.ID = d.ImportID WHERE h.Status = 1
UNION ALL
SELECT h.`Date`, h.Number, COALESCE(d.Description, h.Description),
       d.TaxAccount, d.TaxDetail1, d.TaxDetail2, d.PayableAccount, d.PayableDetail1, d.PayableDetail2,
       d.CurrencyID, d.TaxAmount, d.TaxAmount * d.ExchangeRate
FROM ImportDetail d JOIN Import h ON h.ID = d.ImportID WHERE h.Status = 1 AND d.TaxAmount <> 0
UNION ALL
SELECT h.`Date`, h.Number, COALESCE(c.Description, h.Description),
       c.StockAccount, c.StockDetail1, c.StockDetail2, c.PayableAccount, c.PayableDetail1, c.PayableDetail2,
       c.CurrencyID, c.Amount, c.Amount * c.ExchangeRate
FROM ImportCost c JOIN Import h ON h.ID = c.ImportID WHERE h.Status = 1
UNION ALL
SELECT h.`Date`, h.Number, COALESCE(c.Description, h.Description),
       c.TaxAccount, c.TaxDetail1, c.TaxDetail2, c.PayableAccount, c.PayableDetail1, c.PayableDetail2,
       c.CurrencyID, c.TaxAmount, c.TaxAmount * c.ExchangeRate
FROM ImportCost c JOIN Import h ON h.ID = c.ImportID WHERE h.Status = 1 AND c.TaxAmount <> 0
UNION ALL
SELECT h.`Date`, h.Number, COALESCE(t.Description, h.Description),
       t.DebitAccount, t.DebitDetail1, t.DebitDetail2, t.CreditAccount, t.CreditDetail1, t.CreditDetail2,
       t.CurrencyID, t.Amount, t.Amount * t.ExchangeRate
FROM ImportTax t JOIN Import h ON h.ID = t.ImportID WHERE h.Status = 1
UNION ALL
-- Sales post while active: the sale and its tax receivable, the cost of sales out of stock.
SELECT h.`Date`, h.Number, COALESCE(d.Description, h.Description),
       d.ReceivableAccount, d.ReceivableDetail1, d.ReceivableDetail2, d.SaleAccount, d.SaleDetail1, d.SaleDetail2,
       d.CurrencyID, d.Amount, d.Amount * d.ExchangeRate
FROM ExportDetail d JOIN A1_Export h ON h.ID = d.ExportID WHERE h.Status = 1
UNION ALL
SELECT h.`Date`, h.Number, COALESCE(d.Description, h.Description),
       d.ReceivableAccount, d.ReceivableDetail1, d.ReceivableDetail2, d.TaxAccount, d.TaxDetail1, d.TaxDetail2,
       d.CurrencyID, d.TaxAmount, d.TaxAmount * d.ExchangeRate
FROM ExportDetail d JOIN A1_Export h ON h.ID = d.ExportID WHERE h.Status = 1 AND d.TaxAmount <> 0
UNION ALL
SELECT h.`Date`, h.Number, COALESCE(d.Description, h.Description),
       d.CostAccount, d.CostDetail1, d.CostDetail2, d.StockAccount, d.StockDetail1, d.StockDetail2,
       d.CurrencyID, d.CostAmount, d.CostAmount * d.ExchangeRate
FROM ExportDetail d JOIN A1_Export h ON h.ID = d.ExportID WHERE h.Status = 1 AND d.CostAmount <> 0
UNION ALL
-- Sale returns post while active: the return and its tax owed to the customer, the cost back
-- into stock.
SELECT h.`Date`, h.Number, COALESCE(d.Description, h.Description),
       d.SaleReturnAccount, d.SaleReturnDetail1, d.SaleReturnDetail2, d.PayableAccount, d.PayableDetail1, d.PayableDetail2,
       d.CurrencyID, d.Amount, d.Amount * d.ExchangeRate
FROM SaleReturnDetail d JOIN Table_Sys_SaleReturn h ON h.ID = d.SaleReturnID WHERE h.Status = 1
UNION ALL
SELECT h.`Date`, h.Number, COALESCE(d.Description, h.Description),
       d.TaxAccount, d.TaxDetail1, d.TaxDetail2, d.PayableAccount, d.PayableDetail1, d.PayableDetail2,
       d.CurrencyID, d.TaxAmount, d.TaxAmount * d.ExchangeRate
FROM SaleReturnDetail d JOIN Table_Sys_SaleReturn h ON h.ID = d.SaleReturnID WHERE h.Status = 1 AND d.TaxAmount <> 0
UNION ALL
SELECT h.`Date`, h.Number, COALESCE(d.Description, h.Description),
       d.StockAccount, d.StockDetail1, d.StockDetail2, d.CostAccount, d.CostDetail1, d.CostDetail2,
       d.CurrencyID, d.CostAmount, d.CostAmount * d.ExchangeRate
FROM SaleReturnDetail d JOIN Table_Sys_SaleReturn h ON h.ID = d.SaleReturnID WHERE h.Status = 1 AND d.CostAmount <> 0
UNION ALL
-- Off-balance items post their lines to the off-balance accounts.
SELECT h.`Date`, h.Number, COALESCE(d.Description, h.Description),
       d.DebitAccount, d.DebitDetail1, d.DebitDetail2, d.CreditAccount, d.CreditDetail1, d.CreditDetail2,
       d.CurrencyID, d.Amount, d.ConvertedAmount
FROM OffBalanceItemDetail d JOIN OffBalanceItem h ON h.ID = d.OffBalanceItemID WHERE h.Status = 1
UNION ALL
-- Closing entries post while active (Status 1), on the last day of their month.
SELECT LAST_DAY(MAKEDATE(a.Year, 1) + INTERVAL (a.Month - 1) MONTH), a.ID, a.Description,
       a.DebitAccount, a.DebitDetail1, a.DebitDetail2, a.CreditAccount, a.CreditDetail1, a.CreditDetail2,
       a.Source, a.Amount, a.Amount2
FROM AutoCloseEntries a WHERE a.Status = 1;
