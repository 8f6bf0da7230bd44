-- The tests' rows. User tester keeps the books of sorts A1 (零用金) and T1 (出國); other keeps A2.
INSERT INTO dep VALUES ('D01', '總務處'), ('D02', '會計室');
INSERT INTO userDep VALUES ('tester', 'D01'), ('tester', 'D02');
INSERT INTO cashSort VALUES ('A1', '零用金甲', '0'), ('A2', '零用金乙', '0'), ('T1', '出國甲', '1');
INSERT INTO cashSortUser VALUES ('A1', 'tester'), ('T1', 'tester'), ('A2', 'other');
INSERT INTO cashAccNo VALUES ('0001', '1', '臺灣銀行', '出國專戶'), ('0002', '1', '土地銀行', '備用');
INSERT INTO cashMain1 VALUES (115, 1, '0', 'A1', '2026-12-01', '1', 10000), (115, 2, '0', 'A2', '2026-12-01', '0', 5000),
  (115, 1, '1', 'T1', '2026-12-01', '1', 20000), (115, 1, '3', 'A1', '2026-12-01', '1', 100), (115, 2, '3', 'A2', '2026-12-01', '1', 100);
INSERT INTO cashMain SELECT * FROM cashMain1;
INSERT INTO bgtPlan VALUES (1, 115, 'A01', '行政計畫', 'D01', '2026-01-01', '2026-12-31'),
  (1, 115, 'B01', '研究計畫', 'D02', '2026-01-01', '2026-12-31'), (1, 114, 'C01', '舊計畫', 'D01', '2025-01-01', '2025-12-31');
INSERT INTO bgtOutlay VALUES (1, 115, 'A01', '420020', '專業服務費', '2026-01-01', '2026-12-31'),
  (1, 115, 'A01', '420030', '物品', '2026-01-01', '2026-12-31'), (1, 115, 'A01', '420099', '停用科目', '2025-01-01', '2025-12-31'),
  (1, 115, 'B01', '420040', '國內旅費', '2026-01-01', '2026-12-31');
INSERT INTO actMain VALUES ('115', '0001', '2026-12-03', 'W01', '0', 'A1', 1, 1, 'tester', '0', '0'),
  ('115', '0002', '2026-12-10', 'W02', '0', 'A1', 1, 1, 'tester', '1', '1'),
  ('115', '0003', '2026-12-05', 'W01', '0', 'A2', 2, 2, 'other', '0', '0'),
  ('115', '0004', '2026-12-08', 'W03', '1', 'T1', 1, 1, 'tester', '1', '0');
INSERT INTO actPay VALUES ('115', '0001', '王小明', '文具', 1200, NULL), ('115', '0001', '李大華', '影印', 300, NULL),
  ('115', '0002', '王小明', '郵資', 500, NULL), ('115', '0003', '陳先生', '茶水', 800, NULL),
  ('115', '0004', '張三', '機票', 15000, '0001'), ('115', '0004', '李四', '住宿', 3000, '0002'), ('115', '0004', '趙五', '雜支', 200, NULL);
INSERT INTO actOutlay VALUES ('115', '0001', 115, 'A01', '420020', 'D01', 'D01', 1200), ('115', '0001', 115, 'A01', '420030', 'D01', 'D02', 300),
  ('115', '0002', 115, 'B01', '420040', 'D02', 'D02', 500), ('115', '0003', 115, 'A01', '420020', 'D01', 'D01', 800),
  ('115', '0004', 115, 'B01', '420040', 'D02', 'D02', 18200);
-- Repayments in the month the tests run (the page opens on it) and one in the month before.
INSERT INTO cash (cnPhase, cskKind, csCode) VALUES ('3', '0', 'A1'), ('3', '0', 'A2');
INSERT INTO cashRePay (cnNo, crpUserNo, crpMemo, crpDate, crpExpectReturnDate, crpRPDate, crpMoney, crpRpMoney)
SELECT cn, u, m, date_trunc('month', current_date) + d * interval '1 day', date_trunc('month', current_date) + e * interval '1 day',
  date_trunc('month', current_date) + r * interval '1 day', mo, rp
FROM (VALUES (1, 'U001', '出差借支', 0, 10, 5, 3000, 3000), (1, 'U002', '購買文具', 1, 20, NULL, 2000, NULL),
  (2, 'U003', '茶水', 2, 10, NULL, 1000, 0), (1, 'U001', '上月借支', -3, 10, NULL, 500, 0)) AS t(cn, u, m, d, e, r, mo, rp);
-- Menu rows for the parsing rules: keys in other cases, a repeated key, a piece without "=", RptName, mod flags.
INSERT INTO menu VALUES ('T_CASE', '', 'MOD=5&RptFlag=CASH01&CsmKind=0&POINT=1'), ('T_REPEAT', '', 'rptflag=cash04&csmkind=0&x&rptflag=cash01'),
  ('T_RPT', '', 'rptflag=cash01&csmkind=0&RptName=CASH04'), ('T_MOD2', '', 'mod=2&rptflag=cash04&csmkind=0'),
  ('T_NOCODE', '', 'mod=1&rptflag=cash04&csmkind=3');
