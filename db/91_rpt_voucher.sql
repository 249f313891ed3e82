-- Printouts: the company's header, one voucher with its lines (its header on each line), a
-- receipt or payment with its total, an invoice, the invoice kinds of an issue, the accounts,
-- the Detail1 objects of a group, and the search of cash, bank and general vouchers.
DROP FUNCTION IF EXISTS QueryMatch;
DROP PROCEDURE IF EXISTS SELECT_Report_CompanyInfo;
DROP PROCEDURE IF EXISTS Report_OtherTransTotal;
DROP PROCEDURE IF EXISTS SELECT_Report_OtherTrans;
DROP PROCEDURE IF EXISTS SELECT_Report_Receipt;
DROP PROCEDURE IF EXISTS SELECT_Report_Expense;
DROP PROCEDURE IF EXISTS SELECT_Report_Import;
DROP PROCEDURE IF EXISTS SELECT_Report_Export;
DROP PROCEDURE IF EXISTS SELECT_Report_SaleReturn;
DROP PROCEDURE IF EXISTS SELECT_Report_InnerImExport;
DROP PROCEDURE IF EXISTS SELECT_Report_StockTransfer;
DROP PROCEDURE IF EXISTS SELECT_Report_OtherVoucher;
DROP PROCEDURE IF EXISTS SELECT_Report_Invoice;
DROP PROCEDURE IF EXISTS SELECT_Report_InvoiceIssue;
DROP PROCEDURE IF EXISTS SELECT_Report_Account;
DROP PROCEDURE IF EXISTS SELECT_Report_Detail1;
DROP PROCEDURE IF EXISTS SELECT_Report_ResultQueryData;
DELIMITER //
-- One row: the print date and the period, and each setting of Config as a column of its name.
CREATE PROCEDURE SELECT_Report_CompanyInfo(p_today DATE, p_fromDateHome DATE, p_toDateHome DATE)
BEGIN
  DECLARE cols TEXT;
  SELECT GROUP_CONCAT(CONCAT(', MAX(IF(c.Name = ', QUOTE(Name), ', c.Value, NULL)) AS `', REPLACE(Name, '`', '``'), '`') SEPARATOR '')
    INTO cols FROM Config;
  SET @companyInfo = CONCAT('SELECT ? AS Today, ? AS FromDateHome, ? AS ToDateHome', COALESCE(cols, ''),
                            ' FROM (SELECT 1) x LEFT JOIN Config c ON TRUE');
  PREPARE s FROM @companyInfo;
  EXECUTE s USING p_today, p_fromDateHome, p_toDateHome;
  DEALLOCATE PREPARE s;
END //

-- A cash, bank or general voucher with its type and lines.
CREATE PROCEDURE SELECT_Report_OtherTrans(p_OtherTransID VARCHAR(50))
  SELECT h.ID, h.Number, h.`Date`, h.ObjectID, h.ObjectName, h.Description, t.Name AS TransTypeName,
         d.Description AS LineDescription, d.CurrencyID, d.Amount, d.ConvertedAmount,
         d.DebitAccount, d.DebitDetail1, d.DebitDetail2, d.CreditAccount, d.CreditDetail1, d.CreditDetail2,
         d.TaxAccount, d.TaxAmount, d.TaxConvertedAmount
  FROM OtherTrans h LEFT JOIN OtherTransType t ON t.ID = h.TransTypeID
  LEFT JOIN OtherTransDetail d ON d.OtherTransID = h.ID
  WHERE h.ID = p_OtherTransID ORDER BY d.ID //
-- A receipt or payment: the voucher with what its lines and their VAT come to.
CREATE PROCEDURE Report_OtherTransTotal(p_OtherTransID VARCHAR(50))
  SELECT h.ID, h.Number, h.`Date`, h.ObjectID, h.ObjectName, h.Description,
         MIN(d.DebitAccount) AS DebitAccount, MIN(d.CreditAccount) AS CreditAccount, MIN(d.CurrencyID) AS CurrencyID,
         COALESCE(SUM(d.Amount + d.TaxAmount), 0) AS TotalAmount,
         COALESCE(SUM(d.ConvertedAmount + d.TaxConvertedAmount), 0) AS TotalConvertedAmount
  FROM OtherTrans h LEFT JOIN OtherTransDetail d ON d.OtherTransID = h.ID
  WHERE h.ID = p_OtherTransID GROUP BY h.ID //
-- The receipt of a voucher, or ("SelectForReport_ReceiptFromExport") that of a sale, for what
-- its lines and their tax come to.
CREATE PROCEDURE SELECT_Report_Receipt(p_OtherTransID VARCHAR(50), p_ActionOnRecord VARCHAR(50), p_ExportID VARCHAR(50))
BEGIN
  IF p_ActionOnRecord = 'SelectForReport_ReceiptFromExport' THEN
    SELECT h.ID, h.Number, h.`Date`, h.ObjectID, h.ObjectName, h.Description,
           MIN(d.ReceivableAccount) AS DebitAccount, MIN(d.SaleAccount) AS CreditAccount, MIN(d.CurrencyID) AS CurrencyID,
           COALESCE(SUM(d.Amount + d.TaxAmount), 0) AS TotalAmount,
           COALESCE(SUM((d.Amount + d.TaxAmount) * d.ExchangeRate), 0) AS TotalConvertedAmount
    FROM A1_Export h LEFT JOIN ExportDetail d ON d.ExportID = h.ID
    WHERE h.ID = p_ExportID GROUP BY h.ID;
  ELSE
    CALL Report_OtherTransTotal(p_OtherTransID);
  END IF;
END //
-- The payment of a voucher, or ("SELECT_Report_ExpenseFromImport") that of a purchase, for what
-- its lines, its costs and their tax come to.
CREATE PROCEDURE SELECT_Report_Expense(p_OtherTransID VARCHAR(50), p_ActionOnRecord VARCHAR(50), p_ImportID VARCHAR(50))
BEGIN
  IF p_ActionOnRecord = 'SELECT_Report_ExpenseFromImport' THEN
    SELECT h.ID, h.Number, h.`Date`, h.ObjectID, h.ObjectName, h.Description,
           MIN(d.DebitAccount) AS DebitAccount, MIN(d.PayableAccount) AS CreditAccount, MIN(d.CurrencyID) AS CurrencyID,
           COALESCE(SUM(d.Amount + d.TaxAmount), 0) AS TotalAmount,
           COALESCE(SUM((d.Amount + d.TaxAmount) * d.ExchangeRate), 0) AS TotalConvertedAmount
    FROM Import h
    LEFT JOIN (SELECT ImportID, COALESCE(StockAccount, CostAccount) AS DebitAccount, PayableAccount, CurrencyID,
                      Amount, TaxAmount, ExchangeRate FROM ImportDetail
               UNION ALL SELECT ImportID, StockAccount, PayableAccount, CurrencyID, Amount, TaxAmount, ExchangeRate
               FROM ImportCost) d ON d.ImportID = h.ID
    WHERE h.ID = p_ImportID GROUP BY h.ID;
  ELSE
    CALL Report_OtherTransTotal(p_OtherTransID);
  END IF;
END //

-- A purchase with its lines.
CREATE PROCEDURE SELECT_Report_Import(p_ImportID VARCHAR(50))
  SELECT h.ID, h.Number, h.`Date`, h.ObjectID, h.ObjectName, h.Description, d.ProductID, p.Name AS ProductName,
         d.StoreID, d.Quantity, d.Price, d.CurrencyID, d.ExchangeRate, d.Amount, d.TaxAmount,
         d.Amount * d.ExchangeRate AS ConvertedAmount, COALESCE(d.StockAccount, d.CostAccount) AS DebitAccount,
         d.PayableAccount AS CreditAccount
  FROM Import h LEFT JOIN ImportDetail d ON d.ImportID = h.ID LEFT JOIN Product p ON p.ID = d.ProductID
  WHERE h.ID = p_ImportID ORDER BY d.ID //
-- A sale with its lines at their price, or ("SELECT_Report_ExportCost") at their cost.
CREATE PROCEDURE SELECT_Report_Export(p_ActionOnRecord VARCHAR(50), p_ExportID VARCHAR(50))
  SELECT h.ID, h.Number, h.`Date`, h.ObjectID, h.ObjectName, h.Description, d.ProductID, p.Name AS ProductName,
         d.StoreID, d.Quantity, d.CurrencyID, d.ExchangeRate,
         IF(c.Cost, d.CostAmount / NULLIF(d.Quantity, 0), d.Price) AS Price,
         IF(c.Cost, d.CostAmount, d.Amount) AS Amount, IF(c.Cost, 0, d.TaxAmount) AS TaxAmount,
         IF(c.Cost, d.CostAmount, d.Amount) * d.ExchangeRate AS ConvertedAmount,
         IF(c.Cost, d.CostAccount, d.ReceivableAccount) AS DebitAccount,
         IF(c.Cost, d.StockAccount, d.SaleAccount) AS CreditAccount
  FROM A1_Export h JOIN (SELECT COALESCE(p_ActionOnRecord = 'SELECT_Report_ExportCost', FALSE) AS Cost) c
  LEFT JOIN ExportDetail d ON d.ExportID = h.ID LEFT JOIN Product p ON p.ID = d.ProductID
  WHERE h.ID = p_ExportID ORDER BY d.ID //
-- A sale return with its lines.
CREATE PROCEDURE SELECT_Report_SaleReturn(p_SaleReturnID VARCHAR(50))
  SELECT h.ID, h.Number, h.`Date`, h.ObjectID, h.ObjectName, h.Description, h.ExportID, d.ProductID,
         p.Name AS ProductName, d.StoreID, d.Quantity, d.Price, d.CurrencyID, d.ExchangeRate, d.Amount, d.TaxAmount,
         d.CostAmount, d.Amount * d.ExchangeRate AS ConvertedAmount, d.SaleReturnAccount AS DebitAccount,
         d.PayableAccount AS CreditAccount
  FROM Table_Sys_SaleReturn h LEFT JOIN SaleReturnDetail d ON d.SaleReturnID = h.ID
  LEFT JOIN Product p ON p.ID = d.ProductID
  WHERE h.ID = p_SaleReturnID ORDER BY d.ID //
-- An inner receipt or issue with its kind and lines.
CREATE PROCEDURE SELECT_Report_InnerImExport(p_InnerImExportID VARCHAR(50))
  SELECT h.ID, h.Number, h.`Date`, h.StoreID, s.Name AS StoreName, h.ObjectID, h.ObjectName, h.Description,
         t.Name AS InnerImExTypeName, t.IsImport, d.ProductID, p.Name AS ProductName, d.Quantity, d.Price,
         d.CurrencyID, d.Amount, d.ConvertedAmount, d.DebitAccount, d.CreditAccount
  FROM InnerImExport h LEFT JOIN InnerImExportType t ON t.ID = h.InnerImExTypeID
  LEFT JOIN Store s ON s.ID = h.StoreID
  LEFT JOIN InnerImExportDetail d ON d.InnerImExportID = h.ID LEFT JOIN Product p ON p.ID = d.ProductID
  WHERE h.ID = p_InnerImExportID ORDER BY d.ID //
-- A stock transfer with its stores and lines.
CREATE PROCEDURE SELECT_Report_StockTransfer(p_StockTransferID VARCHAR(50))
  SELECT h.ID, h.Number, h.`Date`, h.FromStoreID, f.Name AS FromStoreName, h.ToStoreID, t.Name AS ToStoreName,
         h.ObjectName, h.Description, d.ProductID, p.Name AS ProductName, d.Quantity, d.Price, d.CurrencyID,
         d.Amount, d.ConvertedAmount, d.DebitAccount, d.CreditAccount
  FROM StockTransfer h LEFT JOIN Store f ON f.ID = h.FromStoreID LEFT JOIN Store t ON t.ID = h.ToStoreID
  LEFT JOIN StockTransferDetail d ON d.StockTransferID = h.ID LEFT JOIN Product p ON p.ID = d.ProductID
  WHERE h.ID = p_StockTransferID ORDER BY d.ID //
-- The accounting voucher of a cash, bank or general voucher: each posting its lines make, the
-- line itself and its VAT.
CREATE PROCEDURE SELECT_Report_OtherVoucher(p_ID VARCHAR(50))
  SELECT h.ID, h.Number, h.`Date`, h.ObjectName, h.Description, e.LineDescription, e.DebitAccount, e.DebitDetail1,
         e.CreditAccount, e.CreditDetail1, e.CurrencyID, e.Amount, e.ConvertedAmount
  FROM OtherTrans h
  JOIN (SELECT OtherTransID, ID, 0 AS Tax, Description AS LineDescription, DebitAccount, DebitDetail1, CreditAccount,
               CreditDetail1, CurrencyID, Amount, ConvertedAmount FROM OtherTransDetail
        UNION ALL SELECT OtherTransID, ID, 1, Description, TaxAccount, TaxDetail1, CreditAccount, CreditDetail1,
               CurrencyID, TaxAmount, TaxConvertedAmount FROM OtherTransDetail WHERE TaxAmount <> 0) e ON e.OtherTransID = h.ID
  WHERE h.ID = p_ID ORDER BY e.ID, e.Tax //

-- An invoice with the sale lines it covers; with p_SeriNumber, the sale voucher p_ID printed
-- as the invoice of that serial and number; with "FreeInvoice", the free invoice p_ID.
CREATE PROCEDURE SELECT_Report_Invoice(p_ActionOnRecord VARCHAR(50), p_ID VARCHAR(50), p_SeriNumber VARCHAR(50),
    p_InvoiceNumber VARCHAR(50))
BEGIN
  IF p_SeriNumber IS NOT NULL THEN
    SELECT h.ID, p_SeriNumber AS Serial, p_InvoiceNumber AS InvoiceNumber, h.`Date`, h.ObjectID, h.ObjectName,
           o.Address, o.TaxCode, h.Description, p.Name AS ProductName, d.Quantity, d.Price, d.Amount, d.TaxAmount
    FROM A1_Export h LEFT JOIN tbl_Detail1 o ON o.ID = h.ObjectID
    LEFT JOIN ExportDetail d ON d.ExportID = h.ID LEFT JOIN Product p ON p.ID = d.ProductID
    WHERE h.ID = p_ID ORDER BY d.ID;
  ELSEIF p_ActionOnRecord = 'FreeInvoice' THEN
    SELECT h.ID, h.Serial, h.InvoiceNumber, h.`Date`, h.ObjectID, h.ObjectName, o.Address, h.TaxCode, h.Description,
           d.Description AS ProductName, d.Quantity, d.Price, d.Amount, d.TaxAmount
    FROM FreeInvoice h LEFT JOIN tbl_Detail1 o ON o.ID = h.ObjectID
    LEFT JOIN FreeInvoiceDetail d ON d.FreeInvoiceID = h.ID
    WHERE h.ID = p_ID ORDER BY d.ID;
  ELSE
    SELECT h.ID, h.Serial, h.InvoiceNumber, h.`Date`, h.ObjectID, h.ObjectName, o.Address, h.TaxCode, h.Description,
           p.Name AS ProductName, d.Quantity, d.Price, d.Amount, d.TaxAmount
    FROM Invoice h LEFT JOIN tbl_Detail1 o ON o.ID = h.ObjectID
    LEFT JOIN Invoice_expdt x ON x.InvoiceID = h.ID LEFT JOIN ExportDetail d ON d.ID = x.ExportDetailID
    LEFT JOIN Product p ON p.ID = d.ProductID
    WHERE h.ID = p_ID ORDER BY d.ID;
  END IF;
END //
-- The invoice kinds (issue lines) of the comma-separated p_InvoiceToolID, with their issue and
-- how many numbers each holds.
CREATE PROCEDURE SELECT_Report_InvoiceIssue(p_InvoiceToolID VARCHAR(4000))
  SELECT d.ID, d.Name, d.FormNo, d.Serial, d.FromNumber, d.ToNumber, d.ToNumber - d.FromNumber + 1 AS Quantity,
         i.ID AS InvoiceIssueID, i.Number, i.`Date`, i.Description
  FROM InvoiceIssueDetail d LEFT JOIN InvoiceIssue i ON i.ID = d.InvoiceIssueID
  WHERE FIND_IN_SET(d.ID, REPLACE(p_InvoiceToolID, ' ', '')) > 0 ORDER BY d.ID //
CREATE PROCEDURE SELECT_Report_Account()
  SELECT ID, Name, ParentID FROM Account ORDER BY ID //
CREATE PROCEDURE SELECT_Report_Detail1(p_ObjectGroupID INT)
  SELECT d.ID, d.Name, d.Address, d.Tel, d.TaxCode, d.ObjectGroupID, g.Name AS ObjectGroupName
  FROM tbl_Detail1 d LEFT JOIN ObjectGroup g ON g.ID = d.ObjectGroupID
  WHERE d.ObjectGroupID = p_ObjectGroupID ORDER BY d.ID //

-- Whether p_left stands to p_right as the operator says (=, <>, >, >=, <, <=, LIKE: contains),
-- compared as numbers when p_number, a missing p_left as ''; NULL when no operator is given (no
-- criterion).
CREATE FUNCTION QueryMatch(p_op VARCHAR(20), p_left VARCHAR(500), p_right VARCHAR(500), p_number BOOLEAN) RETURNS BOOLEAN
  DETERMINISTIC
BEGIN
  SET p_left = COALESCE(p_left, '');
  RETURN CASE UPPER(TRIM(p_op))
    WHEN '=' THEN IF(p_number, CAST(p_left AS DOUBLE) = CAST(p_right AS DOUBLE), p_left = p_right)
    WHEN '<>' THEN IF(p_number, CAST(p_left AS DOUBLE) <> CAST(p_right AS DOUBLE), p_left <> p_right)
    WHEN '>' THEN IF(p_number, CAST(p_left AS DOUBLE) > CAST(p_right AS DOUBLE), p_left > p_right)
    WHEN '>=' THEN IF(p_number, CAST(p_left AS DOUBLE) >= CAST(p_right AS DOUBLE), p_left >= p_right)
    WHEN '<' THEN IF(p_number, CAST(p_left AS DOUBLE) < CAST(p_right AS DOUBLE), p_left < p_right)
    WHEN '<=' THEN IF(p_number, CAST(p_left AS DOUBLE) <= CAST(p_right AS DOUBLE), p_left <= p_right)
    WHEN 'LIKE' THEN p_left LIKE CONCAT('%', p_right, '%')
    ELSE NULL END;
END //
-- The lines of the cash, bank and general vouchers of the period (of the type p_voucherType when
-- given) that meet all the criteria given an operator, or with p_strAND_OR "OR" any of them.
-- p_strAmountType names the amount compared: ConvertedAmount, TaxAmount, else Amount.
CREATE PROCEDURE SELECT_Report_ResultQueryData(p_strAmountType VARCHAR(50), p_strOperator VARCHAR(20), p_amount DOUBLE,
    p_operatorDebitAccount VARCHAR(20), p_debitAccount VARCHAR(20),
    p_OperatorDebitDetail1 VARCHAR(20), p_DebitDetail1 VARCHAR(50),
    p_operatorDebitDetail2 VARCHAR(20), p_DebitDetail2 VARCHAR(50),
    p_OperatorCreditAccount VARCHAR(20), p_CreditAccount VARCHAR(20),
    p_operatorCreditDetail1 VARCHAR(20), p_CreditDetail1 VARCHAR(50),
    p_operatorCreditDetail2 VARCHAR(20), p_CreditDetail2 VARCHAR(50),
    p_operatorObjectName VARCHAR(20), p_objectName VARCHAR(255),
    p_operatorContent VARCHAR(20), p_Content VARCHAR(500),
    p_voucherType VARCHAR(20), p_operatorVoucherNumber VARCHAR(20), p_voucherNumber VARCHAR(50), p_Date DATE,
    p_strAND_OR VARCHAR(10), p_FromDateHome DATE, p_ToDateHome DATE)
  SELECT ID, Number, `Date`, TransTypeID, ObjectName, Description, CurrencyID, Amount, ConvertedAmount, TaxAmount,
         DebitAccount, DebitDetail1, DebitDetail2, CreditAccount, CreditDetail1, CreditDetail2
  FROM (SELECT h.ID, h.Number, h.`Date`, h.TransTypeID, h.ObjectName, COALESCE(d.Description, h.Description) AS Description,
               d.CurrencyID, d.Amount, d.ConvertedAmount, d.TaxAmount, d.DebitAccount, d.DebitDetail1, d.DebitDetail2,
               d.CreditAccount, d.CreditDetail1, d.CreditDetail2, d.ID AS LineID,
               QueryMatch(p_strOperator, CASE p_strAmountType WHEN 'ConvertedAmount' THEN d.ConvertedAmount
                          WHEN 'TaxAmount' THEN d.TaxAmount ELSE d.Amount END, p_amount, TRUE) AS c1,
               QueryMatch(p_operatorDebitAccount, d.DebitAccount, p_debitAccount, FALSE) AS c2,
               QueryMatch(p_OperatorDebitDetail1, d.DebitDetail1, p_DebitDetail1, FALSE) AS c3,
               QueryMatch(p_operatorDebitDetail2, d.DebitDetail2, p_DebitDetail2, FALSE) AS c4,
               QueryMatch(p_OperatorCreditAccount, d.CreditAccount, p_CreditAccount, FALSE) AS c5,
               QueryMatch(p_operatorCreditDetail1, d.CreditDetail1, p_CreditDetail1, FALSE) AS c6,
               QueryMatch(p_operatorCreditDetail2, d.CreditDetail2, p_CreditDetail2, FALSE) AS c7,
               QueryMatch(p_operatorObjectName, h.ObjectName, p_objectName, FALSE) AS c8,
               QueryMatch(p_operatorContent, COALESCE(d.Description, h.Description), p_Content, FALSE) AS c9,
               QueryMatch(p_operatorVoucherNumber, h.Number, p_voucherNumber, FALSE) AS c10
        FROM OtherTrans h JOIN OtherTransDetail d ON d.OtherTransID = h.ID
        WHERE h.`Date` >= p_FromDateHome AND h.`Date` < p_ToDateHome + INTERVAL 1 DAY
          AND (NULLIF(p_voucherType, '') IS NULL OR h.TransTypeID = p_voucherType)) q
  WHERE IF(UPPER(TRIM(p_strAND_OR)) = 'OR',
           COALESCE(c1 OR c2 OR c3 OR c4 OR c5 OR c6 OR c7 OR c8 OR c9 OR c10, FALSE)
           OR COALESCE(c1, c2, c3, c4, c5, c6, c7, c8, c9, c10) IS NULL,
           COALESCE(c1, TRUE) AND COALESCE(c2, TRUE) AND COALESCE(c3, TRUE) AND COALESCE(c4, TRUE) AND COALESCE(c5, TRUE)
           AND COALESCE(c6, TRUE) AND COALESCE(c7, TRUE) AND COALESCE(c8, TRUE) AND COALESCE(c9, TRUE) AND COALESCE(c10, TRUE))
  ORDER BY `Date`, Number, LineID //
DELIMITER ;
