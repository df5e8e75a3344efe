-- PrileRia: the plug-in's own list settings in the local database (prileria_db, the file
-- PrileRia.db): one row per list, keyed by its class type id as text.
CREATE TABLE IF NOT EXISTS T_TblList (
  FRepKey VARCHAR(20) PRIMARY KEY,
  FRepName VARCHAR(80),
  FRepSql TEXT
);
