-- Rights of the host's rights-check stand-in (T_AccessControl): one row per right a (non-system)
-- user holds: application, form (class type id or name) and function, e.g. SYERP / 28501 / Export.
CREATE TABLE IF NOT EXISTS t_accesscontrol (
  FUserID INT NOT NULL,
  FApp VARCHAR(40) NOT NULL,
  FFrm VARCHAR(40) NOT NULL,
  FFunc VARCHAR(40) NOT NULL,
  PRIMARY KEY (FUserID, FApp, FFrm, FFunc)
);
