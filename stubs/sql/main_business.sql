-- Stand-in for the host's process-progress record of a production-plan line, written by
-- JYPublicBase.TOPERP.modNewBillFunc.UpdateMrpGXProcess after each start or pause of a flow card:
-- the latest step, action (1 start, 2 pause, 3 complete) and time among the plan line's cards.
CREATE TABLE IF NOT EXISTS t_MrpGXProcess (
  FMOInterID INT NOT NULL,
  FMOEntryID INT NOT NULL,
  FInterID INT NOT NULL DEFAULT 0,
  FGXCode VARCHAR(80),
  FGXName VARCHAR(255),
  FAction INT NOT NULL DEFAULT 0,
  FActionTime DATETIME,
  FEmpCode VARCHAR(80),
  PRIMARY KEY (FMOInterID, FMOEntryID)
);
