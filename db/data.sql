-- Rows the program needs to start: the company of the settings file and the program names
-- (C12_PROGRAM.PG_NM names the report templates FkHb_ListFmt<PG_ID>_<PG_NM>.xlsx).
INSERT INTO M02_KAISYA (KAISYA_CD, KAISYA_NM) VALUES ('01', 'ミテリオ機材株式会社') ON CONFLICT DO NOTHING;
INSERT INTO C12_PROGRAM (KAISYA_CD, PG_ID, PG_NM) VALUES ('01', 'DL13', '引取書') ON CONFLICT DO NOTHING;
INSERT INTO C12_PROGRAM (KAISYA_CD, PG_ID, PG_NM) VALUES ('01', 'DL18', '請求書') ON CONFLICT DO NOTHING;
