-- PrileRia: default values of the system parameters it reads (t_sysicprop, main database erp;
-- the host loads every row into Env.oDictSysICProp). The defaults keep the plain path: one
-- record per bill/employee/step, completion written at once, no special steps, no extra checks.
INSERT IGNORE INTO t_sysicprop (FKey, FValue) VALUES
-- Shift times "day|night", each "start of segment 1,segment 2,overtime" (H:mm); the ends alike.
('FCJYGDoGXStart', '8:00,13:00,18:00|20:00,0:00,5:00'),
('FCJYGDoGXEnd', '12:00,17:00,20:00|23:30,4:00,7:30'),
-- Pause open steps automatically at the end of each segment (1) or not (0).
('FCJYGGXEndAutoPause', '1|1|1'),
-- The auto-pause count looks at today's records only (0) or at all (1).
('FGXAutoPauseNotOnlyToday', '0'),
-- One bill may run in several sub-groups/sequences/machines (>0).
('FGXTimeOneBillNoToMulti', '0'),
-- Completions wait for a confirmation before the step detail is written (>0).
('FGxTimeCompletedConfirm', '0'),
-- Step codes that open the material requisition / generate the stock-in bill (empty: none).
('FGXSMOpenGXLLSGX', ''),
('FGXSMOpenGXRKSGX', ''),
-- Bill types "[n]" whose generated bill opens in the bill editor instead of the bill list.
('FGenBillShowBillEditList', ''),
-- Show the order-number box that lists a flow card's steps (1).
('FGXSMShowBillNoBindGX', '0'),
-- Hide the pause step (1).
('FGXTimeDisabledPauseStep', '0'),
-- Department number whose sub-departments the employee picker lists (empty: the plain picker).
('FGXZDDepartMentToEmp', ''),
-- A team leader sees the employees of the departments he manages (1).
('FGXScanLeaderShowDeptChilds', '0'),
-- Quantity checks on completion: 0 none, 1 against the fed quantity, 2 against the step plan.
('FMakeFlowQtyMustEqual', '0'),
-- Steps (comma list) whose completion is checked against the step plan quantity.
('FGXScanModalTLToJHQty', ''),
-- The step detail takes its price from the step item's plan price (1).
('FGXPriceFromItem', '0'),
-- Completing the stock-in step leaves the production order line alone (1).
('FGXRKNoUpdateMRP', '0'),
-- The key that unlocks the material check of the placement step (App_SOLNONIX); empty: none does.
('FGXScanUnlockKey', ''),
-- Step code that repaired pieces go back to (repair list).
('FGXFixTargetNumber', ''),
-- Number of the item group that holds the process steps.
('FItemGXGroupNumber', 'GX'),
-- Reports load their data when opened (1), except the ids "[n]" listed in FDefaultNoShowObjList.
('FRptShowDataOpen', '1'),
('FDefaultNoShowObjList', ''),
-- The last list SQL run (F2 shows it); written by the lists.
('FLastExeSql', '');
