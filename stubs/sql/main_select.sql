-- Pick-lists of the host's selector stand-in (Env.oSel.ShowSelect): the query of each selector
-- key, the window title, the column captions and widths (twips), comma-separated in column order
-- (an empty caption or width 0 hides the column). A filter the caller passes is added at "1=1".
CREATE TABLE IF NOT EXISTS t_selectsql (
  FKey VARCHAR(80) PRIMARY KEY,
  FTitle NVARCHAR(80) NOT NULL DEFAULT '',
  FSql TEXT NOT NULL,
  FCaps NVARCHAR(400) NOT NULL DEFAULT '',
  FWidths VARCHAR(200) NOT NULL DEFAULT ''
);
