-- The tables that the site reads (PostgreSQL; stubs/tsql.sql is loaded first), and the menu.
CREATE TABLE menu (PK_MnuNo varchar(20) PRIMARY KEY, mnuName varchar(50), mnuMode varchar(200));
CREATE TABLE dep (depNo varchar(10) PRIMARY KEY, depName varchar(50));
-- The units that a user may see.
CREATE TABLE userDep (udUser varchar(20), depNo varchar(10), PRIMARY KEY (udUser, depNo));
-- Cash sorts of a kind (0 零用金, 1 出國, 3 公費) and the users who keep their books.
CREATE TABLE cashSort (csCode varchar(10) PRIMARY KEY, csName varchar(50), cskKind char(1));
CREATE TABLE cashSortUser (csCode varchar(10), csuUser varchar(20), PRIMARY KEY (csCode, csuUser));
CREATE TABLE cashAccNo (accNo varchar(20) PRIMARY KEY, cskKind char(1), bankName varchar(50), accName varchar(50));
-- Piles (分堆) and periods (期別) of a sort's cash, with the amount received.
CREATE TABLE cashMain1 (csmYear int, csmNo int, cskKind char(1), csCode varchar(10), csmSDate date,
  csmInStatus char(1), csmMoney numeric(12), PRIMARY KEY (csmYear, cskKind, csmNo));
CREATE TABLE cashMain (LIKE cashMain1 INCLUDING ALL);
-- Plans and their outlay items, each in force from its B date to its E date.
CREATE TABLE bgtPlan (codCodeVer int, plnYear int, plnCode varchar(10), plnName varchar(50), depNo varchar(10),
  plnBDate date, plnEDate date, PRIMARY KEY (codCodeVer, plnYear, plnCode));
CREATE TABLE bgtOutlay (codCodeVer int, plnYear int, plnCode varchar(10), oulOutlayCode varchar(10),
  oulOutlayName varchar(50), oulBDate date, oulEDate date, PRIMARY KEY (codCodeVer, plnYear, plnCode, oulOutlayCode));
-- Payment vouchers: their pile (csmNo1) and period (csmNo), ledger (acmRptType 0 領用, 1 撥還) and
-- status (acmStatus 1 once repaid), with their payees (accNo: paid electronically from that
-- account) and outlay lines.
CREATE TABLE actMain (acmYear int, acmWordNum varchar(20), acmDate date, acmWorkUserNo varchar(20), cskKind char(1),
  csCode varchar(10), csmNo1 int, csmNo int, acmCreateUser varchar(20), acmRptType char(1), acmStatus char(1),
  PRIMARY KEY (acmYear, acmWordNum));
CREATE TABLE actPay (acmYear int, acmWordNum varchar(20), PayName varchar(50), acpSubMemo varchar(100),
  acpMoney numeric(12), accNo varchar(20));
CREATE TABLE actOutlay (acmYear int, acmWordNum varchar(20), acvOutlayYear int, acvPlanCode varchar(10),
  acvOutlayCode varchar(10), acvBgtDep varchar(10), acvWorkDep varchar(10), acvMoney numeric(12));
-- Cash records (O) and their repayments (RP).
CREATE TABLE cash (cnNo serial PRIMARY KEY, cnPhase char(1), cskKind char(1), csCode varchar(10));
CREATE TABLE cashRePay (crpNo serial PRIMARY KEY, cnNo int REFERENCES cash, crpUserNo varchar(20), crpMemo varchar(100),
  crpDate date, crpExpectReturnDate date, crpRPDate date, crpMoney numeric(12), crpRpMoney numeric(12));

-- FrmPrint.aspx?MenuID=… : one menu row per report flag and kind.
INSERT INTO menu VALUES
  ('CASH01', '現金記帳查詢', 'mod=1&rptflag=cash01&csmkind=0'),
  ('CASH01P', '現金記帳查詢(經辦)', 'mod=1&rptflag=cash01&csmkind=0&point=1'),
  ('CASH01T', '出國現金記帳查詢', 'mod=2&rptflag=cash01&csmkind=1'),
  ('CASH02', '零用金清單', 'mod=5&rptflag=cash02&csmkind=0'),
  ('CASH02T', '差旅整批清單', 'mod=2&rptflag=cash02&csmkind=3'),
  ('CASH04', '支付清單', 'mod=1&rptflag=cash04&csmkind=0'),
  ('CASH05', '電子支付清單', 'mod=2&rptflag=cash05&csmkind=1');
