-- Tables of the host's list-layout and filter stand-ins (local database of a plug-in).
-- T_TblListTitle: the column titles of a list (FRepKey = class type id as text, FRepPage 0 = the
-- main list), FRepType an OleDb type code, FRepWid in twips, FDecPlaces the decimals shown (-1:
-- the type's default), FRightKey a right (e.g. AmountView) without which the report hides the column.
CREATE TABLE IF NOT EXISTS T_TblListTitle (
  FRepKey VARCHAR(20) NOT NULL,
  FRepPage INT NOT NULL DEFAULT 0,
  FRepIndex INT NOT NULL DEFAULT 0,
  FRepFld VARCHAR(80) NOT NULL,
  FRepCap NVARCHAR(80) NOT NULL DEFAULT '',
  FRepType INT NOT NULL DEFAULT 200,
  FRepWid INT NOT NULL DEFAULT 1200,
  FRepHide INT NOT NULL DEFAULT 0,
  FRepSum INT NOT NULL DEFAULT 0,
  FRepFormat VARCHAR(40) NULL,
  FDecPlaces INT NOT NULL DEFAULT -1,
  FRightKey VARCHAR(40) NOT NULL DEFAULT '',
  KEY (FRepKey, FRepPage)
);
-- T_TblFilter: the filter items of a report's filter panel (PctFilter): FFld the SQL expression
-- the value is compared with (by FOper: =, like, >=, <=, <>), FType an OleDb code (135 marks the
-- date field the panel's date range applies to), FSelKey a selector (t_selectsql) for the item's
-- "..." button, FDefault the value the item starts with.
CREATE TABLE IF NOT EXISTS T_TblFilter (
  FRepKey VARCHAR(20) NOT NULL,
  FIndex INT NOT NULL DEFAULT 0,
  FFld VARCHAR(120) NOT NULL,
  FCap NVARCHAR(80) NOT NULL DEFAULT '',
  FType INT NOT NULL DEFAULT 200,
  FOper VARCHAR(10) NOT NULL DEFAULT '=',
  FSelKey VARCHAR(80) NULL,
  FDefault NVARCHAR(200) NULL,
  KEY (FRepKey, FIndex)
);
