CREATE TABLE SchoolInformation (sch_id TEXT, sch_name TEXT, sch_AMPHUR TEXT, sch_PROVINCE TEXT, ActivateKey_51 TEXT, sch_EngName TEXT, sch_EngPROVINCE TEXT);
CREATE TABLE SemesterSetting (Created DATETIME, xEDBE TEXT, xTerm TEXT, RecStatus9 INTEGER);
CREATE TABLE student (ID TEXT COLLATE NOCASE, NAMEX TEXT, xYearth TEXT, xROOM TEXT, xORDINAL TEXT, BIRTHDAY TEXT COLLATE NOCASE);
INSERT INTO SchoolInformation VALUES ('1050000001', 'บ้านสวนวิทยา', 'เมืองเชียงใหม่', 'เชียงใหม่', '', 'Bansuan Wittaya', 'Chiang Mai');
INSERT INTO SemesterSetting VALUES ('2026-11-02', '2569', '2', 0);
