-- Tables that only the host stand-in uses (main database): users and system strings.
CREATE TABLE IF NOT EXISTS t_user (
  FUserID INT AUTO_INCREMENT PRIMARY KEY,
  FName NVARCHAR(80) NOT NULL,
  FSystem INT NOT NULL DEFAULT 0
);
CREATE TABLE IF NOT EXISTS t_sysstring (
  FKey NVARCHAR(80) PRIMARY KEY,
  FValue NVARCHAR(255)
);
INSERT INTO t_user (FUserID, FName, FSystem) VALUES (16394, 'administrator', 1);
INSERT INTO t_sysstring (FKey, FValue) VALUES ('SYSName', 'ERP'), ('VerName', 'V1');
CREATE TABLE IF NOT EXISTS t_sysicprop (
  FKey VARCHAR(80) PRIMARY KEY,
  FValue TEXT
);
