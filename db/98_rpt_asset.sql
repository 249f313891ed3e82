-- Reports of fixed assets, tools and deferred expenses. Depreciation follows the schedule of
-- FA_depToMonth (db/60); tools and deferred expenses take what their entries apportion, on top of
-- what their balance of the year holds as apportioned before it. A period is a month ("@Month"
-- with p_Month), a quarter ("@Quarter" with p_Quarter) or else the year. A deferred expense is
-- long-term when its own CreditAccountID is 242, short-term when it is 142.
DROP FUNCTION IF EXISTS ReportFirstMonth;
DROP FUNCTION IF EXISTS ReportLastMonth;
DROP PROCEDURE IF EXISTS Report_FADepreciationByMonths;
DROP PROCEDURE IF EXISTS Report_DEByMonths;
DROP PROCEDURE IF EXISTS SELECT_Report_FADepreciation;
DROP PROCEDURE IF EXISTS SELECT_Report_FADepreciation1;
DROP PROCEDURE IF EXISTS SELECT_Report_FACard;
DROP PROCEDURE IF EXISTS SELECT_Report_GeneralOfDEApportion_FADepreciation;
DROP PROCEDURE IF EXISTS SELECT_Report_ToolApportion;
DROP PROCEDURE IF EXISTS SELECT_Report_DEApportion;
DROP PROCEDURE IF EXISTS SELECT_Report_LongTermDE1;
DROP PROCEDURE IF EXISTS SELECT_Report_ShortTermDE1;
DELIMITER //
CREATE FUNCTION ReportFirstMonth(p_action VARCHAR(50), p_month INT, p_quarter INT) RETURNS INT
  DETERMINISTIC
  RETURN CASE p_action WHEN '@Month' THEN p_month WHEN '@Quarter' THEN p_quarter * 3 - 2 ELSE 1 END //
CREATE FUNCTION ReportLastMonth(p_action VARCHAR(50), p_month INT, p_quarter INT) RETURNS INT
  DETERMINISTIC
  RETURN CASE p_action WHEN '@Month' THEN p_month WHEN '@Quarter' THEN p_quarter * 3 ELSE 12 END //

-- Each asset in use by the end of the period (month indexes year * 12 + month - 1): the
-- depreciation before it, in it and by its end, and the value left.
CREATE PROCEDURE Report_FADepreciationByMonths(p_first INT, p_last INT)
  SELECT f.ID, f.Name, f.OrgCost, f.UsedDate, f.LifeMonths,
         FA_depToMonth(f.ID, p_first - 1) AS OpeningDep,
         FA_depToMonth(f.ID, p_last) - FA_depToMonth(f.ID, p_first - 1) AS DepValue,
         FA_depToMonth(f.ID, p_last) AS ClosingDep,
         f.OrgCost - FA_depToMonth(f.ID, p_last) AS RemainValue
  FROM FixedAsset f
  WHERE YEAR(f.UsedDate) * 12 + MONTH(f.UsedDate) - 1 <= p_last
  ORDER BY f.ID //
CREATE PROCEDURE SELECT_Report_FADepreciation(p_ActionOnRecord VARCHAR(50), p_DepDate DATE)
  CALL Report_FADepreciationByMonths(YEAR(p_DepDate) * 12 + MONTH(p_DepDate) - 1,
                                     YEAR(p_DepDate) * 12 + MONTH(p_DepDate) - 1) //
CREATE PROCEDURE SELECT_Report_FADepreciation1(p_ActionOnRecord VARCHAR(50), p_Month INT, p_Quarter INT, p_Year INT)
  CALL Report_FADepreciationByMonths(p_Year * 12 + ReportFirstMonth(p_ActionOnRecord, p_Month, p_Quarter) - 1,
                                     p_Year * 12 + ReportLastMonth(p_ActionOnRecord, p_Month, p_Quarter) - 1) //
-- The card of each asset (of the comma-separated p_FAID, or all) in use in the year: its cost
-- adjustments of the year and its depreciation before, in and by the end of the year.
CREATE PROCEDURE SELECT_Report_FACard(p_FAID VARCHAR(4000), p_Year INT)
  SELECT f.ID, f.Name, f.OrgCost, f.UsedDate, f.LifeMonths, l.LiquidationDate,
         COALESCE((SELECT SUM(a.AmountIncreased - a.AmountDecreased) FROM FACostAdjustment a
                   WHERE a.FAID = f.ID AND YEAR(a.DateAdjustment) = p_Year), 0) AS AdjustedAmount,
         FA_depToMonth(f.ID, p_Year * 12 - 1) AS OpeningDep,
         FA_depToMonth(f.ID, p_Year * 12 + 11) - FA_depToMonth(f.ID, p_Year * 12 - 1) AS DepValue,
         FA_depToMonth(f.ID, p_Year * 12 + 11) AS ClosingDep
  FROM FixedAsset f LEFT JOIN FALiquidation l ON l.FAID = f.ID
  WHERE YEAR(f.UsedDate) <= p_Year AND (NULLIF(p_FAID, '') IS NULL OR FIND_IN_SET(f.ID, p_FAID) > 0)
  ORDER BY f.ID //
-- What depreciation, tool and deferred expense entries charge each expense account in the period.
CREATE PROCEDURE SELECT_Report_GeneralOfDEApportion_FADepreciation(p_ActionOnRecord VARCHAR(50), p_Month INT,
    p_Quarter INT, p_Year INT)
  SELECT e.DebitAccountID,
         SUM(IF(e.Source = 'FA', e.ConvertedAmount, 0)) AS FADepreciation,
         SUM(IF(e.Source = 'Tool', e.ConvertedAmount, 0)) AS ToolApportion,
         SUM(IF(e.Source = 'DE', e.ConvertedAmount, 0)) AS DEApportion,
         SUM(e.ConvertedAmount) AS Total
  FROM (SELECT 'FA' AS Source, Month, Year, DebitAccountID, ConvertedAmount FROM FA_depEntries
        UNION ALL SELECT 'Tool', Month, Year, DebitAccountID, ConvertedAmount FROM ToolEntries
        UNION ALL SELECT 'DE', Month, Year, DebitAccountID, ConvertedAmount FROM DE_depEntries) e
  WHERE e.Year = p_Year AND e.Month BETWEEN ReportFirstMonth(p_ActionOnRecord, p_Month, p_Quarter)
                                         AND ReportLastMonth(p_ActionOnRecord, p_Month, p_Quarter)
  GROUP BY e.DebitAccountID ORDER BY e.DebitAccountID //
-- Each tool started by the end of the month of p_DepDate: what is apportioned in the month, by
-- its end, and what is left.
CREATE PROCEDURE SELECT_Report_ToolApportion(p_ActionOnRecord VARCHAR(50), p_DepDate DATE)
  SELECT t.ID, t.Name, t.StartDate, t.Amount, t.Months, t.AppValue, t.ProgAppValue,
         t.Amount - t.ProgAppValue AS RemainValue
  FROM (SELECT Tool.*,
               COALESCE((SELECT SUM(e.Amount) FROM ToolEntries e WHERE e.ID = Tool.ID
                         AND e.Year = YEAR(p_DepDate) AND e.Month = MONTH(p_DepDate)), 0) AS AppValue,
               COALESCE((SELECT b.ProgAppValue FROM Tool_balance b WHERE b.ProductID = Tool.ID AND b.Year = YEAR(p_DepDate)), 0)
             + COALESCE((SELECT SUM(e.Amount) FROM ToolEntries e WHERE e.ID = Tool.ID
                         AND e.Year = YEAR(p_DepDate) AND e.Month <= MONTH(p_DepDate)), 0) AS ProgAppValue
        FROM Tool WHERE StartDate <= LAST_DAY(p_DepDate)) t
  ORDER BY t.ID //
-- Each deferred expense of the year p_Year whose own CreditAccountID starts with p_accountID
-- (any when empty), over the months p_first to p_last: apportioned
-- before, in and by the end of the period, and what is left.
CREATE PROCEDURE Report_DEByMonths(p_accountID VARCHAR(20), p_first INT, p_last INT, p_Year INT)
  SELECT d.DEID, d.Name, d.Amount,
         d.ProgAppValue + COALESCE(SUM(IF(e.Month < p_first, e.Amount, 0)), 0) AS OpeningValue,
         COALESCE(SUM(IF(e.Month BETWEEN p_first AND p_last, e.Amount, 0)), 0) AS AppValue,
         d.ProgAppValue + COALESCE(SUM(IF(e.Month <= p_last, e.Amount, 0)), 0) AS ProgAppValue,
         d.Amount - d.ProgAppValue - COALESCE(SUM(IF(e.Month <= p_last, e.Amount, 0)), 0) AS RemainValue
  FROM DE_balance d LEFT JOIN DE_depEntries e ON e.ID = d.DEID AND e.Year = d.Year
  WHERE d.Year = p_Year
    AND (p_accountID = '' OR d.CreditAccountID LIKE CONCAT(p_accountID, '%'))
  GROUP BY d.DEID, d.Name, d.Amount, d.ProgAppValue ORDER BY d.DEID //
CREATE PROCEDURE SELECT_Report_DEApportion(p_ActionOnRecord VARCHAR(50), p_AppDate DATE)
  CALL Report_DEByMonths('', MONTH(p_AppDate), MONTH(p_AppDate), YEAR(p_AppDate)) //
CREATE PROCEDURE SELECT_Report_LongTermDE1(p_ActionOnRecord VARCHAR(50), p_Month INT, p_Quarter INT, p_Year INT)
  CALL Report_DEByMonths('242', ReportFirstMonth(p_ActionOnRecord, p_Month, p_Quarter),
                         ReportLastMonth(p_ActionOnRecord, p_Month, p_Quarter), p_Year) //
CREATE PROCEDURE SELECT_Report_ShortTermDE1(p_ActionOnRecord VARCHAR(50), p_Month INT, p_Quarter INT, p_Year INT)
  CALL Report_DEByMonths('142', ReportFirstMonth(p_ActionOnRecord, p_Month, p_Quarter),
                         ReportLastMonth(p_ActionOnRecord, p_Month, p_Quarter), p_Year) //
DELIMITER ;
