-- Table of the host's selector-definition class stand-in (BFO.Tbl.T_Select, local database of a
-- plug-in): for a selector (FSelKey, as in t_selectsql.FKey and T_TblFilter.FSelKey), the column
-- of its chosen row that holds the code written into a filter item.
CREATE TABLE IF NOT EXISTS T_Select (
  FSelKey VARCHAR(80) PRIMARY KEY,
  FSelCodeName VARCHAR(80) NOT NULL DEFAULT 'FNumber'
);
