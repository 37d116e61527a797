-- Tables and procedures the report print designer reads and writes (MariaDB; the server runs with
-- lower_case_table_names=1, so the code's mixed-case names find these lower-case tables).
-- Re-runnable: drops and recreates everything (saved settings are lost).

DROP TABLE IF EXISTS reportssettings, reportaction, reportoptions,
  reportssprintsettings, reportssprintsettingscustomized, reportsprintdesign, reportsprintdesigncustomized,
  reportprintinfo, reportprintinfocustomized, optionparameters, organisation,
  ccheques, fachequedetail, bankchallanprintinfo, bankchallanprintlog;

CREATE TABLE reportssettings (Reportid INT PRIMARY KEY, ReportTitle VARCHAR(100));

-- ProcName: the report's data procedure; PrintId: its DOS layouts in reportprintinfo;
-- SummaryRowsVisible: non-empty when the report has subtotals; PrintCountTable: the table whose
-- PrintCount the preview's print command increments.
CREATE TABLE reportaction (Reportid INT, Selectmode VARCHAR(20), ProcName VARCHAR(100), PrintId INT,
  SummaryRowsVisible VARCHAR(255), PrintCountTable VARCHAR(64), PRIMARY KEY (Reportid, Selectmode));

-- Header/footer lines of the DOS layouts, ordered by Id. TypeId 1: organisation lines (row i shows
-- OrganizationInfo column i+2), 4: the title, 7: footer (page number, user, date). Alignment
-- 0 left/1 centre/2 right; Style 0 regular/else bold; PrintAllPages 0 report header or footer,
-- 1 page header or footer. Reportid 0 holds the defaults used by reports without rows of their own.
CREATE TABLE reportoptions (Id INT PRIMARY KEY, Reportid INT, TypeId INT, Caption VARCHAR(100),
  Alignment INT DEFAULT 0, Style INT DEFAULT 0, PrintAllPages INT DEFAULT 0);
INSERT INTO reportoptions VALUES
  (1, 0, 1, 'Organisation Name', 1, 1, 0),
  (2, 0, 1, 'Address Line 1', 1, 0, 0),
  (3, 0, 1, 'Address Line 2', 1, 0, 0),
  (4, 0, 4, 'Report Title', 1, 1, 0),
  (5, 0, 7, 'Page Number', 0, 0, 1),
  (6, 0, 7, 'User Name', 0, 0, 1),
  (7, 0, 7, 'Print Date', 0, 0, 1);

-- Saved settings (layouts): standard and customized, keyed by report, select mode and number.
CREATE TABLE reportssprintsettings (Reportid INT, Selectmode VARCHAR(20), SettingNo INT, SettingName VARCHAR(100),
  HeaderMessage1 VARCHAR(255), HeaderMessage2 VARCHAR(255), HeaderMessage3 VARCHAR(255),
  FooterMessage1 VARCHAR(255), FooterMessage2 VARCHAR(255), FooterMessage3 VARCHAR(255),
  IsDefault TINYINT DEFAULT 0, PRIMARY KEY (Reportid, Selectmode, SettingNo));
CREATE TABLE reportssprintsettingscustomized LIKE reportssprintsettings;
CREATE TABLE reportsprintdesign (Reportid INT, Selectmode VARCHAR(20), SettingNo INT, Design LONGTEXT,
  PRIMARY KEY (Reportid, Selectmode, SettingNo));
CREATE TABLE reportsprintdesigncustomized LIKE reportsprintdesign;

-- DOS (text) layouts: pipe-separated lists, one entry per column.
CREATE TABLE reportprintinfo (Reportid INT, PrintId INT, PrintName VARCHAR(100), reportheadername VARCHAR(1000),
  printcolumnname VARCHAR(1000), columnlength VARCHAR(500), columndatatype VARCHAR(500),
  PrintLastTotal VARCHAR(500), GroupedColumn VARCHAR(500), PRIMARY KEY (Reportid, PrintId, PrintName));
CREATE TABLE reportprintinfocustomized LIKE reportprintinfo;

-- Options read by Util.GetOptionParameter(group, name); OptionGroup 1 = OPTIONGROUP.APPLICATIONS.
CREATE TABLE optionparameters (OptionGroup INT, OptionName VARCHAR(100), OptionValue VARCHAR(255),
  PRIMARY KEY (OptionGroup, OptionName));
INSERT INTO optionparameters VALUES
  (1, 'Allow To Delete Print Settings', '1'),
  (4, 'Update Cheque Presented Date', '0'),
  (4, 'SSRptMonthFormat', '0'),
  (9, 'Live Statistics Updation In FacPack', '0');

-- The organisation read by Secure.GetOrgInformation and CalcUtil.GetOrganizationDetails.
CREATE TABLE organisation (OrgId INT PRIMARY KEY, OrganizationName VARCHAR(100), AddressLine1 VARCHAR(100),
  AddressLine2 VARCHAR(100), AddressLine3 VARCHAR(100), LicenseNo VARCHAR(30), PackageId INT,
  PrintCompanyInfo TINYINT DEFAULT 0);

-- Report 32 (bank challan): cheques whose presented date it records.
CREATE TABLE ccheques (TransNo VARCHAR(30), Receiptdate DATETIME, ChequeDate DATETIME, CollectingBankCode VARCHAR(20),
  TransactionValidity TINYINT DEFAULT 0, collectionstatus CHAR(1) DEFAULT 'U', ChequePresentedDate DATETIME NULL);
CREATE TABLE fachequedetail (VoucherId INT, VoucherDate DATETIME, VoucherNumber INT, ChequePresentedDate DATETIME NULL);
CREATE TABLE bankchallanprintinfo (ChequePresentedDate VARCHAR(20));
CREATE TABLE bankchallanprintlog (Criteria TEXT, PrintDate DATETIME, Source INT, VoucherNo VARCHAR(50),
  VoucherDate DATETIME, LoggedAt TIMESTAMP DEFAULT CURRENT_TIMESTAMP);

-- A report's settings for one select mode: printname, SettingNo, setasdefault ('1' or '0').
CREATE OR REPLACE PROCEDURE dsp_ReportwindowsPrintFormat(ReportId INT, Procmode VARCHAR(50))
  SELECT s.SettingName AS printname, s.SettingNo, CAST(COALESCE(s.IsDefault, 0) AS CHAR) AS setasdefault
    FROM reportssprintsettings s WHERE s.Reportid = ReportId AND s.Selectmode = Procmode
  UNION
  SELECT c.SettingName, c.SettingNo, CAST(COALESCE(c.IsDefault, 0) AS CHAR)
    FROM reportssprintsettingscustomized c WHERE c.Reportid = ReportId AND c.Selectmode = Procmode
  ORDER BY SettingNo;

-- Report 32's statistics hook: records the call.
CREATE OR REPLACE PROCEDURE dsp_FaBankChallanPrintAll(Criteria TEXT, PrintDate DATETIME, Source INT,
  VoucherNo VARCHAR(50), VoucherDate DATETIME)
  INSERT INTO bankchallanprintlog (Criteria, PrintDate, Source, VoucherNo, VoucherDate)
    VALUES (Criteria, PrintDate, Source, VoucherNo, VoucherDate);
