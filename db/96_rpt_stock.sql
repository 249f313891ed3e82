-- Reports of stock, production cost and off-balance goods.
-- Stock: the opening stock of a store and product on a date is its Inventories row of that
-- year plus what StockMove moves from 1 January up to the day before; amounts are converted.
-- Off-balance goods: an active item line with a debit account takes the goods in, one with a
-- credit account takes them out; they have no opening table, so all earlier items count.
-- The action codes pick the grouping ("InventoryDetail_Store_*" by store, "_Category_*" by the
-- product's category, "_Product_*" by product) and the variant ("*_Some": only the groups in the
-- comma-separated list sent with it). A store and product pair is written "StoreID_ProductID",
-- an account with its Detail1 object "AccountID-Detail1ID", as the other books write it (the account alone where the posting
-- has none). Account books take the opening balances of the year (AccBalance, AccDt1Balance)
-- plus what GL_Entry posts from 1 January; Lang is taken, names are kept one a line.
DROP VIEW IF EXISTS RptStockMove;
DROP VIEW IF EXISTS RptOffBalanceMove;
DROP VIEW IF EXISTS RptPosting;
DROP FUNCTION IF EXISTS RptPicked;
DROP PROCEDURE IF EXISTS RptStockOfPeriod;
DROP PROCEDURE IF EXISTS RptStockSummary;
DROP PROCEDURE IF EXISTS RptStockMoves;
DROP PROCEDURE IF EXISTS RptStockLedger;
DROP PROCEDURE IF EXISTS RptLedgerOfPeriod;
DROP PROCEDURE IF EXISTS RptAccountLedger;
DROP PROCEDURE IF EXISTS SELECT_Report_InventoryDetail;
DROP PROCEDURE IF EXISTS SELECT_Report_InventorySummary;
DROP PROCEDURE IF EXISTS SELECT_Report_InventorySummary_Summary;
DROP PROCEDURE IF EXISTS SELECT_Report_ItemSummaryBook;
DROP PROCEDURE IF EXISTS SELECT_Report_Import_ExportDetail;
DROP PROCEDURE IF EXISTS SELECT_Report_Import_Export;
DROP PROCEDURE IF EXISTS SELECT_Report_ProductDetailBook;
DROP PROCEDURE IF EXISTS SELECT_Report_StockCard;
DROP PROCEDURE IF EXISTS SELECT_Report_ItemDetailBook;
DROP PROCEDURE IF EXISTS SELECT_Report_PrimeCostGeneral;
DROP PROCEDURE IF EXISTS SELECT_Report_PrimeCostDetail;
DROP PROCEDURE IF EXISTS SELECT_Report_ProductionCostBook;
DROP PROCEDURE IF EXISTS SELECT_Report_OffBalanceInventoryDetail;
DROP PROCEDURE IF EXISTS SELECT_Report_OffBalanceInventorySummary;
DROP PROCEDURE IF EXISTS SELECT_Report_OffBalanceDetailBook;
DROP PROCEDURE IF EXISTS SELECT_Report_OffBalanceSummaryBook;

-- StockMove with the number and description of the voucher and the product's name and category.
CREATE VIEW RptStockMove AS
  SELECT m.*, v.Number, v.Description, p.Name AS ProductName, p.CategoryID
  FROM StockMove m
  LEFT JOIN (SELECT 'StockTransfer' AS Kind, ID, Number, Description FROM StockTransfer
             UNION ALL SELECT 'InnerImExport', ID, Number, Description FROM InnerImExport
             UNION ALL SELECT 'Import', ID, Number, Description FROM Import
             UNION ALL SELECT COALESCE(t.StockKind, 'Export'), h.ID, h.Number, h.Description
                       FROM A1_Export h LEFT JOIN ExportType t ON t.ID = h.ExportTypeID
             UNION ALL SELECT 'SaleReturn', ID, Number, Description FROM Table_Sys_SaleReturn) v
    ON v.Kind = m.Kind AND v.ID = m.VoucherID
  LEFT JOIN Product p ON p.ID = m.ProductID;
-- The goods that active off-balance items move, in StockMove's shape, with the item's type.
CREATE VIEW RptOffBalanceMove AS
  SELECT h.OffBalanceTypeID, h.Date, h.StoreID, d.ProductID,
         IF(d.DebitAccount <> '', d.Quantity, 0) AS QtyIn, IF(d.DebitAccount <> '', d.ConvertedAmount, 0) AS AmtIn,
         IF(d.CreditAccount <> '', d.Quantity, 0) AS QtyOut, IF(d.CreditAccount <> '', d.ConvertedAmount, 0) AS AmtOut
  FROM OffBalanceItem h JOIN OffBalanceItemDetail d ON d.OffBalanceItemID = h.ID WHERE h.Status = 1;
-- Each side of a posting (BookEntry, db/92) in the names of these reports: Debit and Credit in the
-- currency, DebitVND and CreditVND converted.
CREATE VIEW RptPosting AS
  SELECT AccountID, COALESCE(Detail1ID, '') AS Detail1ID, `Date`, Number, Description,
         CorrAccountID AS ContraAccountID, COALESCE(CurrencyID, 'VND') AS CurrencyID,
         DebitAmount AS Debit, Debit AS DebitVND, CreditAmount AS Credit, Credit AS CreditVND
  FROM BookEntry WHERE AccountID <> '';

DELIMITER //
-- Whether a key is reported: always, or when p_some, only if the comma-separated p_list holds it.
CREATE FUNCTION RptPicked(p_some BOOLEAN, p_key VARCHAR(200), p_list VARCHAR(4000)) RETURNS BOOLEAN
  DETERMINISTIC
  RETURN NOT p_some OR COALESCE(FIND_IN_SET(p_key, REPLACE(p_list, ' ', '')) > 0, FALSE) //

-- Each store and product with its opening stock at p_from and what came in and went out by the
-- end of p_to, into the temporary table RptStockPeriod: the stock, or with p_type the
-- off-balance goods of the items of that type.
CREATE PROCEDURE RptStockOfPeriod(p_from DATE, p_to DATE, p_type INT)
BEGIN
  DROP TEMPORARY TABLE IF EXISTS RptStockPeriod;
  CREATE TEMPORARY TABLE RptStockPeriod AS
    SELECT q.StoreID, q.ProductID, SUM(q.OpenQty) AS OpenQty, SUM(q.OpenAmt) AS OpenAmt, SUM(q.QtyIn) AS QtyIn,
           SUM(q.AmtIn) AS AmtIn, SUM(q.QtyOut) AS QtyOut, SUM(q.AmtOut) AS AmtOut
    FROM (SELECT StoreID, ProductID, Quantity AS OpenQty, Amount AS OpenAmt, 0e0 AS QtyIn, 0e0 AS AmtIn, 0e0 AS QtyOut, 0e0 AS AmtOut
          FROM Inventories WHERE p_type IS NULL AND Year = YEAR(p_from)
          UNION ALL
          SELECT StoreID, ProductID, IF(Date < p_from, QtyIn - QtyOut, 0), IF(Date < p_from, AmtIn - AmtOut, 0),
                 IF(Date < p_from, 0, QtyIn), IF(Date < p_from, 0, AmtIn), IF(Date < p_from, 0, QtyOut), IF(Date < p_from, 0, AmtOut)
          FROM (SELECT Date, StoreID, ProductID, QtyIn, AmtIn, QtyOut, AmtOut FROM StockMove
                WHERE p_type IS NULL AND Date >= MAKEDATE(YEAR(p_from), 1)
                UNION ALL
                SELECT Date, StoreID, ProductID, QtyIn, AmtIn, QtyOut, AmtOut FROM RptOffBalanceMove
                WHERE OffBalanceTypeID = p_type) m
          WHERE Date < p_to + INTERVAL 1 DAY) q
    GROUP BY q.StoreID, q.ProductID;
END //

-- Opening, in, out and closing quantities and amounts of the period by the action code's group:
-- p_level 'Detail' a row for each store and product of a group, 'Summary' a row for each group,
-- 'SummaryStore' a row for each store group (SummaryStore_Store) and product.
CREATE PROCEDURE RptStockSummary(p_action VARCHAR(50), p_list VARCHAR(4000), p_from DATE, p_to DATE, p_type INT,
    p_level VARCHAR(20))
BEGIN
  DECLARE v_group VARCHAR(20) DEFAULT IF(p_level = 'SummaryStore', 'SummaryStore',
                                          SUBSTRING_INDEX(SUBSTRING_INDEX(p_action, '_', 2), '_', -1));
  CALL RptStockOfPeriod(p_from, p_to, p_type);
  SELECT g.GroupID, MAX(g.GroupName) AS GroupName, IF(p_level = 'Detail', g.StoreID, NULL) AS StoreID,
         IF(p_level = 'Summary', NULL, g.ProductID) AS ProductID, MAX(IF(p_level = 'Summary', NULL, g.ProductName)) AS ProductName,
         SUM(g.OpenQty) AS OpeningQuantity, SUM(g.OpenAmt) AS OpeningAmount, SUM(g.QtyIn) AS InQuantity, SUM(g.AmtIn) AS InAmount,
         SUM(g.QtyOut) AS OutQuantity, SUM(g.AmtOut) AS OutAmount,
         SUM(g.OpenQty + g.QtyIn - g.QtyOut) AS ClosingQuantity, SUM(g.OpenAmt + g.AmtIn - g.AmtOut) AS ClosingAmount
  FROM (SELECT b.*, p.Name AS ProductName,
               CASE v_group WHEN 'Store' THEN b.StoreID WHEN 'Category' THEN p.CategoryID
                            WHEN 'SummaryStore' THEN ss.SummaryStoreID ELSE b.ProductID END AS GroupID,
               CASE v_group WHEN 'Store' THEN s.Name WHEN 'Category' THEN p.CategoryID
                            WHEN 'SummaryStore' THEN sn.Name ELSE p.Name END AS GroupName
        FROM RptStockPeriod b LEFT JOIN Product p ON p.ID = b.ProductID LEFT JOIN Store s ON s.ID = b.StoreID
        LEFT JOIN SummaryStore_Store ss ON v_group = 'SummaryStore' AND ss.StoreID = b.StoreID
        LEFT JOIN SummaryStore sn ON sn.ID = ss.SummaryStoreID) g
  WHERE (v_group <> 'SummaryStore' OR g.GroupID IS NOT NULL) AND RptPicked(p_action LIKE '%\_Some', g.GroupID, p_list)
  GROUP BY g.GroupID, IF(p_level = 'Detail', g.StoreID, NULL), IF(p_level = 'Summary', NULL, g.ProductID)
  ORDER BY 1, 3, 4;
  DROP TEMPORARY TABLE RptStockPeriod;
END //

CREATE PROCEDURE SELECT_Report_InventoryDetail(p_ActionOnRecord VARCHAR(50), p_FromDateHome DATE, p_ToDateHome DATE,
    p_strStore VARCHAR(4000), p_strCategory VARCHAR(4000), p_strProduct VARCHAR(4000))
  CALL RptStockSummary(p_ActionOnRecord, COALESCE(p_strStore, p_strCategory, p_strProduct), p_FromDateHome, p_ToDateHome,
                       NULL, 'Detail') //
CREATE PROCEDURE SELECT_Report_InventorySummary(p_ActionOnRecord VARCHAR(50), p_FromDateHome DATE, p_ToDateHome DATE,
    p_strStore VARCHAR(4000), p_strCategory VARCHAR(4000), p_strProduct VARCHAR(4000))
  CALL RptStockSummary(p_ActionOnRecord, COALESCE(p_strStore, p_strCategory, p_strProduct), p_FromDateHome, p_ToDateHome,
                       NULL, 'Summary') //
-- p_strStore lists store groups.
CREATE PROCEDURE SELECT_Report_InventorySummary_Summary(p_ActionOnRecord VARCHAR(50), p_FromDateHome DATE, p_ToDateHome DATE,
    p_strStore VARCHAR(4000))
  CALL RptStockSummary(p_ActionOnRecord, p_strStore, p_FromDateHome, p_ToDateHome, NULL, 'SummaryStore') //
-- Every product, all stores together.
CREATE PROCEDURE SELECT_Report_ItemSummaryBook(p_FromDateHome DATE, p_ToDateHome DATE)
  CALL RptStockSummary('InventoryDetail_Product_All', NULL, p_FromDateHome, p_ToDateHome, NULL, 'Summary') //
CREATE PROCEDURE SELECT_Report_OffBalanceInventoryDetail(p_ActionOnRecord VARCHAR(50), p_FromDateHome DATE, p_ToDateHome DATE,
    p_strStore VARCHAR(4000), p_strCategory VARCHAR(4000), p_strProduct VARCHAR(4000), p_type INT)
  CALL RptStockSummary(p_ActionOnRecord, COALESCE(p_strStore, p_strCategory, p_strProduct), p_FromDateHome, p_ToDateHome,
                       p_type, 'Detail') //
CREATE PROCEDURE SELECT_Report_OffBalanceInventorySummary(p_ActionOnRecord VARCHAR(50), p_FromDateHome DATE, p_ToDateHome DATE,
    p_strStore VARCHAR(4000), p_strCategory VARCHAR(4000), p_strProduct VARCHAR(4000), p_type INT)
  CALL RptStockSummary(p_ActionOnRecord, COALESCE(p_strStore, p_strCategory, p_strProduct), p_FromDateHome, p_ToDateHome,
                       p_type, 'Summary') //

-- The receipts (p_in) or the issues of the period, one row a voucher line and store, under the
-- action code's group.
CREATE PROCEDURE RptStockMoves(p_action VARCHAR(50), p_list VARCHAR(4000), p_from DATE, p_to DATE, p_in BOOLEAN)
  SELECT m.GroupID, m.Date, m.Kind, m.VoucherID, m.Number, m.Description, m.StoreID, m.ProductID, m.ProductName,
         IF(p_in, m.QtyIn, m.QtyOut) AS Quantity, IF(p_in, m.AmtIn, m.AmtOut) AS Amount
  FROM (SELECT v.*, CASE SUBSTRING_INDEX(SUBSTRING_INDEX(p_action, '_', 2), '_', -1) WHEN 'Store' THEN v.StoreID
                         WHEN 'Category' THEN v.CategoryID ELSE v.ProductID END AS GroupID
        FROM RptStockMove v WHERE v.Date >= p_from AND v.Date < p_to + INTERVAL 1 DAY) m
  WHERE IF(p_in, m.QtyIn <> 0 OR m.AmtIn <> 0, m.QtyOut <> 0 OR m.AmtOut <> 0)
    AND RptPicked(p_action LIKE '%\_Some', m.GroupID, p_list)
  ORDER BY m.GroupID, m.Date, m.Number, m.StoreID, m.ProductID //
CREATE PROCEDURE SELECT_Report_Import_ExportDetail(p_ActionOnRecord VARCHAR(50), p_FromDateHome DATE, p_ToDateHome DATE,
    p_strStore VARCHAR(4000), p_strCategory VARCHAR(4000), p_strProduct VARCHAR(4000))
  CALL RptStockMoves(p_ActionOnRecord, COALESCE(p_strStore, p_strCategory, p_strProduct), p_FromDateHome, p_ToDateHome, TRUE) //
CREATE PROCEDURE SELECT_Report_Import_Export(p_ActionOnRecord VARCHAR(50), p_FromDateHome DATE, p_ToDateHome DATE,
    p_strStore VARCHAR(4000), p_strCategory VARCHAR(4000), p_strProduct VARCHAR(4000))
  CALL RptStockMoves(p_ActionOnRecord, COALESCE(p_strStore, p_strCategory, p_strProduct), p_FromDateHome, p_ToDateHome, FALSE) //

-- The stock book of each store and product (or, without p_byStore, of each product in all
-- stores): an opening row dated p_from, then each movement of the period (within a voucher what
-- comes in before what goes out), each row with the quantity and amount on hand after it. With
-- p_some only the pairs in p_list.
CREATE PROCEDURE RptStockLedger(p_some BOOLEAN, p_list VARCHAR(4000), p_from DATE, p_to DATE, p_byStore BOOLEAN)
BEGIN
  CALL RptStockOfPeriod(p_from, p_to, NULL);
  SELECT r.StoreID, r.ProductID, p.Name AS ProductName, r.Date, r.Kind, r.VoucherID, r.Number, r.Description,
         r.QtyIn AS InQuantity, r.AmtIn AS InAmount, r.QtyOut AS OutQuantity, r.AmtOut AS OutAmount,
         SUM(r.OpenQty + r.QtyIn - r.QtyOut) OVER w AS Quantity, SUM(r.OpenAmt + r.AmtIn - r.AmtOut) OVER w AS Amount
  FROM (SELECT IF(p_byStore, StoreID, NULL) AS StoreID, ProductID, 0 AS Seq, CAST(p_from AS DATETIME) AS Date,
               CAST(NULL AS CHAR(20)) AS Kind, CAST(NULL AS CHAR(50)) AS VoucherID, CAST(NULL AS CHAR(50)) AS Number,
               CAST(NULL AS CHAR(500)) AS Description, SUM(OpenQty) AS OpenQty, SUM(OpenAmt) AS OpenAmt,
               0e0 AS QtyIn, 0e0 AS AmtIn, 0e0 AS QtyOut, 0e0 AS AmtOut
        FROM RptStockPeriod GROUP BY IF(p_byStore, StoreID, NULL), ProductID
        UNION ALL
        SELECT IF(p_byStore, StoreID, NULL), ProductID, 1, Date, Kind, VoucherID, Number, Description, 0, 0,
               QtyIn, AmtIn, QtyOut, AmtOut
        FROM RptStockMove WHERE Date >= p_from AND Date < p_to + INTERVAL 1 DAY) r
  LEFT JOIN Product p ON p.ID = r.ProductID
  WHERE RptPicked(p_some, CONCAT_WS('_', r.StoreID, r.ProductID), p_list)
  WINDOW w AS (PARTITION BY r.StoreID, r.ProductID ORDER BY r.Seq, r.Date, r.Number, r.VoucherID, r.QtyOut ROWS UNBOUNDED PRECEDING)
  ORDER BY r.StoreID, r.ProductID, r.Seq, r.Date, r.Number, r.VoucherID, r.QtyOut;
  DROP TEMPORARY TABLE RptStockPeriod;
END //
CREATE PROCEDURE SELECT_Report_ProductDetailBook(p_ActionOnRecord VARCHAR(50), p_FromDateHome DATE, p_ToDateHome DATE,
    p_strStoreID_ProductID VARCHAR(4000), p_Lang VARCHAR(10))
  CALL RptStockLedger(p_ActionOnRecord LIKE '%\_Some', p_strStoreID_ProductID, p_FromDateHome, p_ToDateHome, TRUE) //
-- The stock card is the same book, read for its quantities.
CREATE PROCEDURE SELECT_Report_StockCard(p_ActionOnRecord VARCHAR(50), p_FromDateHome DATE, p_ToDateHome DATE,
    p_strStoreID_ProductID VARCHAR(4000), p_Lang VARCHAR(10))
  CALL RptStockLedger(p_ActionOnRecord LIKE '%\_Some', p_strStoreID_ProductID, p_FromDateHome, p_ToDateHome, TRUE) //
CREATE PROCEDURE SELECT_Report_ItemDetailBook(p_FromDateHome DATE, p_ToDateHome DATE)
  CALL RptStockLedger(FALSE, NULL, p_FromDateHome, p_ToDateHome, FALSE) //

-- Production cost of the month on the work in progress (accounts 154...): the balance at the
-- start, what goes in from materials (621), labour (622), overhead (627) and other accounts,
-- what goes out as finished output, and the balance at the end; converted amounts.
CREATE PROCEDURE SELECT_Report_PrimeCostGeneral(p_Month INT, p_Year INT)
BEGIN
  DECLARE v_start DATE DEFAULT MAKEDATE(p_Year, 1) + INTERVAL (p_Month - 1) MONTH;
  SELECT COALESCE(SUM(Opening), 0) AS OpeningAmount, COALESCE(SUM(Material), 0) AS MaterialAmount,
         COALESCE(SUM(Labour), 0) AS LabourAmount, COALESCE(SUM(Overhead), 0) AS OverheadAmount,
         COALESCE(SUM(Other), 0) AS OtherAmount, COALESCE(SUM(Output), 0) AS OutputAmount,
         COALESCE(SUM(Opening + Material + Labour + Overhead + Other - Output), 0) AS ClosingAmount
  FROM (SELECT OpenDebitVND - OpenCreditVND AS Opening, 0e0 AS Material, 0e0 AS Labour, 0e0 AS Overhead, 0e0 AS Other, 0e0 AS Output
        FROM AccBalance WHERE Year = p_Year AND AccountID LIKE '154%'
        UNION ALL
        SELECT IF(Date < v_start, DebitVND - CreditVND, 0),
               IF(Date >= v_start AND DebitVND <> 0 AND ContraAccountID LIKE '621%', DebitVND, 0),
               IF(Date >= v_start AND DebitVND <> 0 AND ContraAccountID LIKE '622%', DebitVND, 0),
               IF(Date >= v_start AND DebitVND <> 0 AND ContraAccountID LIKE '627%', DebitVND, 0),
               IF(Date >= v_start AND DebitVND <> 0 AND COALESCE(ContraAccountID NOT REGEXP '^62[127]', TRUE), DebitVND, 0),
               IF(Date >= v_start, CreditVND, 0)
        FROM RptPosting WHERE AccountID LIKE '154%' AND Date >= MAKEDATE(p_Year, 1) AND Date < v_start + INTERVAL 1 MONTH) q;
END //
-- Each product (of the comma-separated p_strProductID, or all) finished in the month or in
-- progress: work in progress at the end of the month before and of the month (Wip), what the
-- active inner receipts of the month take in from production (lines crediting 154...), the cost
-- of the month (finished + closing - opening work in progress) and the unit cost.
CREATE PROCEDURE SELECT_Report_PrimeCostDetail(p_strProductID VARCHAR(4000), p_Month INT, p_Year INT)
  SELECT q.ProductID, p.Name AS ProductName, SUM(q.OpenWip) AS OpeningWip, SUM(q.Quantity) AS Quantity,
         SUM(q.Amount) AS Amount, SUM(q.CloseWip) AS ClosingWip, SUM(q.Amount + q.CloseWip - q.OpenWip) AS CostAmount,
         SUM(q.Amount) / NULLIF(SUM(q.Quantity), 0) AS UnitCost
  FROM (SELECT ProductID, IF(Month = p_Month, 0, Amount) AS OpenWip, 0e0 AS Quantity, 0e0 AS Amount,
               IF(Month = p_Month, Amount, 0) AS CloseWip
        FROM Wip WHERE Year * 12 + Month IN (p_Year * 12 + p_Month - 1, p_Year * 12 + p_Month)
        UNION ALL
        SELECT d.ProductID, 0, d.Quantity, d.Amount, 0
        FROM InnerImExportDetail d JOIN InnerImExport h ON h.ID = d.InnerImExportID
        JOIN InnerImExportType t ON t.ID = h.InnerImExTypeID
        WHERE h.Status = 1 AND t.IsImport AND d.CreditAccount LIKE '154%' AND YEAR(h.Date) = p_Year AND MONTH(h.Date) = p_Month) q
  LEFT JOIN Product p ON p.ID = q.ProductID
  WHERE RptPicked(p_strProductID IS NOT NULL, q.ProductID, p_strProductID)
  GROUP BY q.ProductID, p.Name ORDER BY q.ProductID //

-- The accounts matching p_accounts (a regular expression), per account (and Detail1 object with
-- p_byDetail1), in the currency p_currency (NULL: all, read converted): the opening balance at
-- p_from, debit and credit of the period, into the temporary table RptLedgerPeriod. AccBalance
-- holds an account's whole balance; the rows of AccDt1Balance move their part to their object.
CREATE PROCEDURE RptLedgerOfPeriod(p_accounts VARCHAR(100), p_from DATE, p_to DATE, p_currency VARCHAR(10), p_byDetail1 BOOLEAN)
BEGIN
  DROP TEMPORARY TABLE IF EXISTS RptLedgerPeriod;
  CREATE TEMPORARY TABLE RptLedgerPeriod AS
    SELECT AccountID, IF(p_byDetail1, Detail1ID, '') AS Detail1ID, SUM(Opening) AS Opening, SUM(OpeningVND) AS OpeningVND,
           SUM(Debit) AS Debit, SUM(DebitVND) AS DebitVND, SUM(Credit) AS Credit, SUM(CreditVND) AS CreditVND
    FROM (SELECT AccountID, '' AS Detail1ID, CurrencyID, OpenDebitCurrency - OpenCreditCurrency AS Opening,
                 OpenDebitVND - OpenCreditVND AS OpeningVND, 0e0 AS Debit, 0e0 AS DebitVND, 0e0 AS Credit, 0e0 AS CreditVND
          FROM AccBalance WHERE Year = YEAR(p_from)
          UNION ALL
          SELECT AccountID, Detail1ID, CurrencyID, OpenDebitCurrency - OpenCreditCurrency, OpenDebitVND - OpenCreditVND, 0, 0, 0, 0
          FROM AccDt1Balance WHERE Year = YEAR(p_from)
          UNION ALL
          SELECT AccountID, '', CurrencyID, OpenCreditCurrency - OpenDebitCurrency, OpenCreditVND - OpenDebitVND, 0, 0, 0, 0
          FROM AccDt1Balance WHERE Year = YEAR(p_from)
          UNION ALL
          SELECT AccountID, Detail1ID, CurrencyID, IF(Date < p_from, Debit - Credit, 0), IF(Date < p_from, DebitVND - CreditVND, 0),
                 IF(Date < p_from, 0, Debit), IF(Date < p_from, 0, DebitVND), IF(Date < p_from, 0, Credit), IF(Date < p_from, 0, CreditVND)
          FROM RptPosting WHERE Date >= MAKEDATE(YEAR(p_from), 1) AND Date < p_to + INTERVAL 1 DAY) q
    WHERE AccountID REGEXP p_accounts AND (p_currency IS NULL OR CurrencyID = p_currency)
    GROUP BY AccountID, IF(p_byDetail1, Detail1ID, '');
END //
-- The book of each account (and object): an opening row dated p_from, then each posting of the
-- period, each row with the balance after it. With p_list only the accounts (or account and
-- object pairs) in it.
CREATE PROCEDURE RptAccountLedger(p_accounts VARCHAR(100), p_from DATE, p_to DATE, p_currency VARCHAR(10), p_byDetail1 BOOLEAN,
    p_list VARCHAR(4000))
BEGIN
  CALL RptLedgerOfPeriod(p_accounts, p_from, p_to, p_currency, p_byDetail1);
  SELECT r.AccountID, a.Name AS AccountName, r.Detail1ID, r.Date, r.Number, r.Description, r.ContraAccountID,
         r.Debit, r.DebitVND, r.Credit, r.CreditVND,
         SUM(r.Opening + r.Debit - r.Credit) OVER w AS Balance, SUM(r.OpeningVND + r.DebitVND - r.CreditVND) OVER w AS BalanceVND
  FROM (SELECT AccountID, Detail1ID, 0 AS Seq, CAST(p_from AS DATETIME) AS Date, CAST(NULL AS CHAR(50)) AS Number,
               CAST(NULL AS CHAR(500)) AS Description, CAST(NULL AS CHAR(20)) AS ContraAccountID, Opening, OpeningVND,
               0e0 AS Debit, 0e0 AS DebitVND, 0e0 AS Credit, 0e0 AS CreditVND
        FROM RptLedgerPeriod
        UNION ALL
        SELECT AccountID, IF(p_byDetail1, Detail1ID, ''), 1, Date, Number, Description, ContraAccountID, 0, 0,
               Debit, DebitVND, Credit, CreditVND
        FROM RptPosting WHERE AccountID REGEXP p_accounts AND (p_currency IS NULL OR CurrencyID = p_currency)
          AND Date >= p_from AND Date < p_to + INTERVAL 1 DAY) r
  LEFT JOIN Account a ON a.ID = r.AccountID
  WHERE RptPicked(p_list IS NOT NULL, CONCAT_WS('-', r.AccountID, NULLIF(r.Detail1ID, '')), p_list)
  WINDOW w AS (PARTITION BY r.AccountID, r.Detail1ID ORDER BY r.Seq, r.Date, r.Number, r.DebitVND, r.CreditVND ROWS UNBOUNDED PRECEDING)
  ORDER BY r.AccountID, r.Detail1ID, r.Seq, r.Date, r.Number, r.DebitVND, r.CreditVND;
  DROP TEMPORARY TABLE RptLedgerPeriod;
END //
-- The production cost accounts: work in progress (154), materials (621), labour (622) and
-- overhead (627), in all currencies.
CREATE PROCEDURE SELECT_Report_ProductionCostBook(p_FromDateHome DATE, p_ToDateHome DATE)
  CALL RptAccountLedger('^(154|621|622|627)', p_FromDateHome, p_ToDateHome, NULL, FALSE, NULL) //
-- Off-balance accounts start with 0.
CREATE PROCEDURE SELECT_Report_OffBalanceDetailBook(p_FromDateHome DATE, p_ToDateHome DATE, p_strAccDt1 VARCHAR(4000),
    p_CurrencyID VARCHAR(10), p_Lang VARCHAR(10))
  CALL RptAccountLedger('^0', p_FromDateHome, p_ToDateHome, p_CurrencyID, TRUE, p_strAccDt1) //
CREATE PROCEDURE SELECT_Report_OffBalanceSummaryBook(p_FromDateHome DATE, p_ToDateHome DATE, p_strAcc VARCHAR(4000),
    p_CurrencyID VARCHAR(10), p_Lang VARCHAR(10))
BEGIN
  CALL RptLedgerOfPeriod('^0', p_FromDateHome, p_ToDateHome, p_CurrencyID, FALSE);
  SELECT l.AccountID, a.Name AS AccountName, l.Opening, l.OpeningVND, l.Debit, l.DebitVND, l.Credit, l.CreditVND,
         l.Opening + l.Debit - l.Credit AS Closing, l.OpeningVND + l.DebitVND - l.CreditVND AS ClosingVND
  FROM RptLedgerPeriod l LEFT JOIN Account a ON a.ID = l.AccountID
  WHERE RptPicked(p_strAcc IS NOT NULL, l.AccountID, p_strAcc)
  ORDER BY l.AccountID;
  DROP TEMPORARY TABLE RptLedgerPeriod;
END //
DELIMITER ;
