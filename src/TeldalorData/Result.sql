-- The schema of TeldalorData\Result.teldalor and the rows the program reads. The database stand-in
-- (stubs/OleDb) runs this file when the database does not exist yet. Dates and times are text
-- 'yyyy-MM-dd HH:mm:ss'. REAL stands for Jet's Single, and text compares without regard to case, as in Jet.
CREATE TABLE UserProfile (
  UP_AutoID INTEGER PRIMARY KEY AUTOINCREMENT, UP_UserID TEXT COLLATE NOCASE, UP_Name TEXT COLLATE NOCASE, UP_Birthdat DATETIME, UP_Sex INT,
  UP_Height REAL, UP_Height1 REAL, UP_Height2 REAL, UP_Weight REAL,
  UP_TargetU INT, UP_TargetU1 REAL, UP_TargetL INT, UP_TargetL1 REAL,
  UP_Time1 DATETIME, UP_Time2 DATETIME, UP_Time3 DATETIME, UP_Time4 DATETIME, UP_Time5 DATETIME, UP_Time6 DATETIME, UP_Time7 DATETIME,
  UP_Sys_TargetU INT, UP_Sys_TargetL INT, UP_Dia_TargetU INT, UP_Dia_TargetL INT,
  UP_Sys_TargetU1 REAL, UP_Sys_TargetL1 REAL, UP_Dia_TargetU1 REAL, UP_Dia_TargetL1 REAL,
  UP_ThermoTargetU REAL, UP_ThermoTargetL REAL, UP_ThermoTargetU1 REAL, UP_ThermoTargetL1 REAL);
CREATE TABLE UserSystemSet (
  US_AutoID INTEGER PRIMARY KEY AUTOINCREMENT, US_UserID TEXT COLLATE NOCASE, US_Lang INT, US_BGUnit INT, US_Meter INT, US_UserNo INT,
  US_COM TEXT COLLATE NOCASE, US_BPUnit INT, US_HeightUnit INT, US_WeightUnit INT, US_ThermoUnit INT);
CREATE TABLE MResult (
  MR_AutoID INTEGER PRIMARY KEY AUTOINCREMENT, MR_UserID TEXT COLLATE NOCASE, MR_Date DATETIME, MR_Time DATETIME, MR_Slot INT, MR_Type INT,
  MR_Value1 REAL, MR_Value2 REAL, MR_Value3 INT, MR_BGType TEXT COLLATE NOCASE DEFAULT '00', MR_Note TEXT COLLATE NOCASE, MR_UploadDate TEXT COLLATE NOCASE,
  MR_MProjCode TEXT COLLATE NOCASE);
CREATE TABLE MeterInfo (
  MI_AutoID INTEGER PRIMARY KEY AUTOINCREMENT, MeterName TEXT COLLATE NOCASE, MeterID TEXT COLLATE NOCASE, OrderNo INT, Visible TEXT COLLATE NOCASE, IsHID BOOLEAN, UserNo INT);
CREATE TABLE LanguageItem (
  LI_AutoID INTEGER PRIMARY KEY AUTOINCREMENT, LI_Type TEXT COLLATE NOCASE, LI_Language TEXT COLLATE NOCASE, LI_Cde INT, LI_Context TEXT COLLATE NOCASE);
CREATE TABLE LanguageName (
  LN_AutoID INTEGER PRIMARY KEY AUTOINCREMENT, LanguageName TEXT COLLATE NOCASE, LI_Cde INT, Visible TEXT COLLATE NOCASE, OrderNo INT);
CREATE TABLE LiveUpdate (
  UP_AutoID INTEGER PRIMARY KEY AUTOINCREMENT, UP_RemotePath TEXT COLLATE NOCASE);

INSERT INTO LanguageName (LanguageName, LI_Cde, Visible, OrderNo) VALUES ('English', 1, '1', 1);
INSERT INTO LiveUpdate (UP_RemotePath) VALUES ('http://localhost/Teldalor/LiveUpdate/');
INSERT INTO MeterInfo (MeterName, MeterID, OrderNo, Visible, IsHID, UserNo) VALUES
  ('TD-3018', 'TD3018', 1, '1', 0, 1), ('TD-4222B', 'TD4222B', 2, '1', 0, 1), ('TD-4209A', 'TD4209A', 3, '1', 0, 1),
  ('TD-3232', 'TD3232', 4, '1', 1, 5), ('TD-3252', 'TD3252', 5, '1', 1, 5), ('TD-3261', 'TD3261', 6, '1', 1, 5);
INSERT INTO LanguageItem (LI_Type, LI_Language, LI_Cde, LI_Context) VALUES
  ('Language', 'en', 1, 'en'),
  ('slot', 'en', 0, 'All'), ('slot', 'en', 1, 'Before breakfast'), ('slot', 'en', 2, 'After breakfast'),
  ('slot', 'en', 3, 'Before lunch'), ('slot', 'en', 4, 'After lunch'), ('slot', 'en', 5, 'Before dinner'),
  ('slot', 'en', 6, 'After dinner'), ('slot', 'en', 7, 'Bedtime'), ('slot', 'en', 8, 'Night'),
  ('chartgroup', 'en', 1, 'Date'), ('chartgroup', 'en', 2, 'Time'), ('chartgroup', 'en', 3, 'Week'), ('chartgroup', 'en', 4, 'Slot'),
  ('BPChartGroup', 'en', 1, 'Date'), ('BPChartGroup', 'en', 2, 'Time'), ('BPChartGroup', 'en', 3, 'Week'),
  ('WeekDayName', 'en', 1, 'Sunday'), ('WeekDayName', 'en', 2, 'Monday'), ('WeekDayName', 'en', 3, 'Tuesday'),
  ('WeekDayName', 'en', 4, 'Wednesday'), ('WeekDayName', 'en', 5, 'Thursday'), ('WeekDayName', 'en', 6, 'Friday'),
  ('WeekDayName', 'en', 7, 'Saturday'),
  ('BGUnit', 'en', 1, 'mg/dL'), ('BGUnit', 'en', 2, 'mmol/L'), ('BPUnit', 'en', 1, 'mmHg'), ('BPUnit', 'en', 2, 'kPa'),
  ('HeightUnit', 'en', 1, 'cm'), ('HeightUnit', 'en', 2, 'ft/in'), ('WeightUnit', 'en', 1, 'kg'), ('WeightUnit', 'en', 2, 'lb'),
  ('ThermoUnit', 'en', 1, '°C'), ('ThermoUnit', 'en', 2, '°F'),
  ('BGReportName', 'en', 1, 'Blood Glucose Report'), ('BPReportName', 'en', 1, 'Blood Pressure Report'),
  ('DateRange', 'en', 1, 'Last 7 days'), ('DateRange', 'en', 2, 'Last 30 days'), ('DateRange', 'en', 3, 'Last 60 days'),
  ('DateRange', 'en', 4, 'Last 90 days'), ('DateRange', 'en', 5, 'All'),
  ('TimeRange', 'en', 0, 'All day'), ('TimeRange', 'en', 1, '00:00-05:59'), ('TimeRange', 'en', 2, '06:00-11:59'),
  ('TimeRange', 'en', 3, '12:00-17:59'), ('TimeRange', 'en', 4, '18:00-23:59'),
  ('ShowType', 'en', 1, 'Meter');
