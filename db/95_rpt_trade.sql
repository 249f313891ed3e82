-- Reports of the purchases and sales and the VAT invoice sheets: the purchase and sale journals,
-- the sale detail and summary books by product or by customer, and the sheets of the invoices
-- in (purchase lines and costs, VAT invoices of cash, bank and general vouchers) and out (sale
-- lines). Active vouchers (Status 1) of the period, amounts converted at the line's rate. Lang is
-- taken but the products and objects keep one name each.
DROP VIEW IF EXISTS ReportSaleLine;
-- The sale lines, and the lines of the sale returns taken off them (quantities and amounts less).
CREATE VIEW ReportSaleLine AS
SELECT 'Sale' AS Kind, h.ID AS VoucherID, d.ID AS DetailID, h.`Date`, h.Number, h.ObjectID, h.ObjectName, h.Description, h.InvoiceID,
       d.ProductID, d.StoreID, d.Quantity, d.Price, d.CurrencyID, d.Amount * d.ExchangeRate AS Amount,
       d.TaxAmount * d.ExchangeRate AS TaxAmount, d.CostAmount * d.ExchangeRate AS CostAmount,
       d.ReceivableAccount AS ObjectAccount, d.SaleAccount
FROM ExportDetail d JOIN A1_Export h ON h.ID = d.ExportID WHERE h.Status = 1
UNION ALL
SELECT 'Return', h.ID, d.ID, h.`Date`, h.Number, h.ObjectID, h.ObjectName, h.Description, NULL,
       d.ProductID, d.StoreID, -d.Quantity, d.Price, d.CurrencyID, -d.Amount * d.ExchangeRate,
       -d.TaxAmount * d.ExchangeRate, -d.CostAmount * d.ExchangeRate, d.PayableAccount, d.SaleReturnAccount
FROM SaleReturnDetail d JOIN Table_Sys_SaleReturn h ON h.ID = d.SaleReturnID WHERE h.Status = 1;

DROP PROCEDURE IF EXISTS SELECT_Report_PurchaseJournal;
DROP PROCEDURE IF EXISTS SELECT_Report_SaleJournal;
DROP PROCEDURE IF EXISTS SELECT_Report_SaleDetail;
DROP PROCEDURE IF EXISTS SELECT_Report_SaleSummaryBook_Product;
DROP PROCEDURE IF EXISTS SELECT_Report_VatSheet;
DROP PROCEDURE IF EXISTS SELECT_Report_VatSheet_Excel;
DELIMITER //
-- The purchase lines of the period, each with the account it goes to and the one it is owed on.
CREATE PROCEDURE SELECT_Report_PurchaseJournal(p_ActionOnRecord VARCHAR(50), p_FromDateHome DATE, p_ToDateHome DATE)
  SELECT h.ID AS VoucherID, h.`Date`, h.Number, h.ObjectID, h.ObjectName, COALESCE(d.Description, h.Description) AS Description,
         d.ProductID, p.Name AS ProductName, d.Quantity, d.Price, COALESCE(d.StockAccount, d.CostAccount) AS DebitAccount,
         d.PayableAccount, d.Amount * d.ExchangeRate AS Amount, d.TaxAmount * d.ExchangeRate AS TaxAmount
  FROM ImportDetail d JOIN Import h ON h.ID = d.ImportID LEFT JOIN Product p ON p.ID = d.ProductID
  WHERE h.Status = 1 AND h.`Date` >= p_FromDateHome AND h.`Date` < p_ToDateHome + INTERVAL 1 DAY
  ORDER BY h.`Date`, h.Number, d.ID //
-- The sale lines of the period.
CREATE PROCEDURE SELECT_Report_SaleJournal(p_ActionOnRecord VARCHAR(50), p_FromDateHome DATE, p_ToDateHome DATE)
  SELECT s.VoucherID, s.`Date`, s.Number, s.ObjectID, s.ObjectName, s.Description, s.ProductID, p.Name AS ProductName,
         s.Quantity, s.Price, s.ObjectAccount, s.SaleAccount, s.Amount, s.TaxAmount
  FROM ReportSaleLine s LEFT JOIN Product p ON p.ID = s.ProductID
  WHERE s.Kind = 'Sale' AND s.`Date` >= p_FromDateHome AND s.`Date` < p_ToDateHome + INTERVAL 1 DAY
  ORDER BY s.`Date`, s.Number //
-- The sale and return lines of the period by product ("ProductDetailBook", products
-- p_strProductID) or by customer ("AccDt1DetailBook_Detail1", customers p_strDt1): GroupID.
CREATE PROCEDURE SELECT_Report_SaleDetail(p_ActionOnRecord VARCHAR(50), p_FromDateHome DATE, p_ToDateHome DATE,
    p_strProductID TEXT, p_strDt1 TEXT, p_Lang VARCHAR(10))
BEGIN
  SET p_strProductID = NULLIF(REPLACE(p_strProductID, ' ', ''), ''), p_strDt1 = NULLIF(REPLACE(p_strDt1, ' ', ''), '');
  SELECT IF(p_ActionOnRecord = 'AccDt1DetailBook_Detail1', s.ObjectID, s.ProductID) AS GroupID,
         IF(p_ActionOnRecord = 'AccDt1DetailBook_Detail1', COALESCE(o.Name, s.ObjectName), p.Name) AS GroupName,
         s.Kind, s.VoucherID, s.`Date`, s.Number, s.Description, s.ObjectID, COALESCE(o.Name, s.ObjectName) AS ObjectName,
         s.ProductID, p.Name AS ProductName, s.Quantity, s.Price, s.Amount, s.TaxAmount, s.CostAmount
  FROM ReportSaleLine s LEFT JOIN Product p ON p.ID = s.ProductID LEFT JOIN tbl_Detail1 o ON o.ID = s.ObjectID
  WHERE s.`Date` >= p_FromDateHome AND s.`Date` < p_ToDateHome + INTERVAL 1 DAY
    AND (p_strProductID IS NULL OR FIND_IN_SET(s.ProductID, p_strProductID) > 0)
    AND (p_strDt1 IS NULL OR FIND_IN_SET(s.ObjectID, p_strDt1) > 0)
  ORDER BY GroupID, s.`Date`, s.Number;
END //
-- The sales of the period summed up by product ("ProductDetailBook") or by customer
-- ("AccDt1DetailBook_Detail1"): quantity, sales, returns, revenue (sales less returns), tax,
-- cost of sales and gross profit.
CREATE PROCEDURE SELECT_Report_SaleSummaryBook_Product(p_ActionOnRecord VARCHAR(50), p_FromDateHome DATE,
    p_ToDateHome DATE, p_Lang VARCHAR(10))
  SELECT IF(p_ActionOnRecord = 'AccDt1DetailBook_Detail1', s.ObjectID, s.ProductID) AS GroupID,
         MAX(IF(p_ActionOnRecord = 'AccDt1DetailBook_Detail1', COALESCE(o.Name, s.ObjectName), p.Name)) AS GroupName,
         SUM(s.Quantity) AS Quantity, SUM(IF(s.Kind = 'Sale', s.Amount, 0)) AS SaleAmount,
         -SUM(IF(s.Kind = 'Return', s.Amount, 0)) AS ReturnAmount, SUM(s.Amount) AS Revenue,
         SUM(s.TaxAmount) AS TaxAmount, SUM(s.CostAmount) AS CostAmount, SUM(s.Amount - s.CostAmount) AS Profit
  FROM ReportSaleLine s LEFT JOIN Product p ON p.ID = s.ProductID LEFT JOIN tbl_Detail1 o ON o.ID = s.ObjectID
  WHERE s.`Date` >= p_FromDateHome AND s.`Date` < p_ToDateHome + INTERVAL 1 DAY
  GROUP BY 1 ORDER BY 1 //
-- The sheet of the invoices in ("VatSheet_Input": purchase lines and costs, the VAT invoices of
-- cash, bank and general vouchers) or out ("VatSheet_Output": sale lines) of the period, one row
-- a line: the invoice (the line's, else the voucher's), the object and its tax code, the amount, the rate
-- and the tax; the voucher's date and number unless p_HideVoucherInfo.
CREATE PROCEDURE SELECT_Report_VatSheet(p_ActionOnRecord VARCHAR(50), p_FromDateHome DATE, p_ToDateHome DATE,
    p_HideVoucherInfo BOOLEAN)
  SELECT v.Serial, v.InvoiceNumber, v.InvoiceDate, v.ObjectName, v.TaxCode, v.Description, v.Amount,
         IF(v.Amount = 0, 0, ROUND(v.TaxAmount * 100 / v.Amount)) AS TaxRate, v.TaxAmount,
         IF(p_HideVoucherInfo, NULL, v.VoucherDate) AS VoucherDate, IF(p_HideVoucherInfo, NULL, v.VoucherNumber) AS VoucherNumber
  FROM (SELECT i.Serial, i.InvoiceNumber, i.`Date` AS InvoiceDate, COALESCE(i.ObjectName, h.ObjectName) AS ObjectName,
               COALESCE(i.TaxCode, o.TaxCode) AS TaxCode, COALESCE(d.Description, h.Description) AS Description,
               d.Amount * d.ExchangeRate AS Amount, d.TaxAmount * d.ExchangeRate AS TaxAmount,
               h.`Date` AS VoucherDate, h.Number AS VoucherNumber
        FROM ImportDetail d JOIN Import h ON h.ID = d.ImportID LEFT JOIN Invoice_impdt l ON l.ImportDetailID = d.ID
        LEFT JOIN Invoice i ON i.ID = COALESCE(l.InvoiceID, h.InvoiceID) LEFT JOIN tbl_Detail1 o ON o.ID = h.ObjectID
        WHERE p_ActionOnRecord = 'VatSheet_Input' AND h.Status = 1
        UNION ALL
        SELECT i.Serial, i.InvoiceNumber, i.`Date`, COALESCE(i.ObjectName, h.ObjectName), COALESCE(i.TaxCode, o.TaxCode),
               COALESCE(c.Description, h.Description), c.Amount * c.ExchangeRate, c.TaxAmount * c.ExchangeRate, h.`Date`, h.Number
        FROM ImportCost c JOIN Import h ON h.ID = c.ImportID LEFT JOIN Invoice_impCost l ON l.ImportCostID = c.ID
        LEFT JOIN Invoice i ON i.ID = COALESCE(l.InvoiceID, h.InvoiceID) LEFT JOIN tbl_Detail1 o ON o.ID = h.ObjectID
        WHERE p_ActionOnRecord = 'VatSheet_Input' AND h.Status = 1
        UNION ALL
        SELECT v.Serial, v.InvoiceNumber, v.InvoiceDate, v.ObjectName, v.TaxCode, COALESCE(v.Description, h.Description),
               v.Amount, v.TaxAmount, h.`Date`, h.Number
        FROM OtherTransVatInvoice v JOIN OtherTrans h ON h.ID = v.OtherTransID
        WHERE p_ActionOnRecord = 'VatSheet_Input' AND h.Status = 1
        UNION ALL
        SELECT i.Serial, i.InvoiceNumber, i.`Date`, COALESCE(i.ObjectName, s.ObjectName), COALESCE(i.TaxCode, o.TaxCode),
               s.Description, s.Amount, s.TaxAmount, s.`Date`, s.Number
        FROM ReportSaleLine s LEFT JOIN Invoice_expdt l ON l.ExportDetailID = s.DetailID
        LEFT JOIN Invoice i ON i.ID = COALESCE(l.InvoiceID, s.InvoiceID) LEFT JOIN tbl_Detail1 o ON o.ID = s.ObjectID
        WHERE p_ActionOnRecord = 'VatSheet_Output' AND s.Kind = 'Sale') v
  WHERE v.VoucherDate >= p_FromDateHome AND v.VoucherDate < p_ToDateHome + INTERVAL 1 DAY
  ORDER BY v.VoucherDate, v.VoucherNumber, v.InvoiceNumber //
-- The same sheet for a spreadsheet, with the voucher's date and number.
CREATE PROCEDURE SELECT_Report_VatSheet_Excel(p_ActionOnRecord VARCHAR(50), p_FromDateHome DATE, p_ToDateHome DATE)
  CALL SELECT_Report_VatSheet(p_ActionOnRecord, p_FromDateHome, p_ToDateHome, FALSE) //
DELIMITER ;
