-- PrileRia: the settings its lists need to open (local database prileria_db).
-- T_TblList: the list name (window title) and the list SQL, in T-SQL as the ERP keeps it (the
-- connection rewrites ISNULL, CONVERT, "alias=expr" for MariaDB). The forms add their filters by
-- replacing the one "1=1" of the SQL ("1=1 and ..."), so each SQL has exactly one; the start/pause/
-- complete grids of 28501 count their rows by swapping the text between the first "select " and
-- the first "from " and cutting at the last "order by", so those stay plain.
-- T_TblListTitle (table of the GUI stand-in, stubs/sql/local_gui.sql): the columns of each list.
-- FRepPage 0 is the grid; 28501 pages 11/12/13 are the edit panels of the start/pause/complete
-- steps (FStartKG on 11 and FQtyJHEnd on 13 are the button columns of those grids); 28503 page 2
-- is the two upper grids. FRepType: 3 int, 5 double, 11 bool, 135 datetime, 200 text;
-- FRepWid in twips.
-- T_TblFilter (table of the filter-panel stand-in, stubs/sql/local_gui.sql): the filter items of
-- the 28502 report; their conditions go in at the SQL's "1=1", the date range on the item of
-- type 135.

DELETE FROM T_TblList WHERE FRepKey IN ('28501', '28502', '28503');
INSERT INTO T_TblList (FRepKey, FRepName, FRepSql) VALUES
('28501', '工序扫码过程表（计时）',
'select FSel=0, FStartKG='''', FQtyJHEnd='''', t1.FID, t1.FBillNo, t1.FEmpCode, FEmpName=tem.FName,
 t1.FGXCode, FGXName=tic.FName, FExplanationGX=tic.FNote, t1.FJTNumber, t1.FSubGroup, t1.FSeqNo,
 t1.FEntryText3, t1.FEntryText4, t1.FEntryText5, t1.FEntryText6, t1.FEntryText7, t1.FEntryText8,
 t1.FEntryNum1, t1.FEntryDate1, t1.FAction, t1.FActionTime, t1.FIsLast, t1.FIDWG, t1.FIDPG, t1.FFPType,
 t1.FQtyJH, t1.FQtyLP, t1.FQtyBLP, t1.JZFQTY, t1.FBLYY, t1.FJSR, t1.FJJR, t1.FHour,
 FMinute=isnull(t1.FHour,0)*60, t1.FPauseYY, t1.FPauseYY1, t1.FXLH, t1.FSeqNoX,
 v1.FInterID, v1.FQtyDD, v1.FQtyTL, v1.FPriority, FNumberCP=ticcp.FNumber, FNameCP=ticcp.FName,
 FModelCP=ticcp.FModel, FNoteCP=ticcp.FNote, FItemID=ticcp.FItemID, FQtyWWC=isnull(mx.FQtyWWC,0),
 FConfirmState=case when t1.FIDWG>0 then ''已确认'' else ''未确认'' end
 from t_gxtime t1
 left join ICMakeFlowEntryMX mx on mx.FID=t1.FIDWG
 left join t_emp tem on tem.FNumber=t1.FEmpCode
 left join t_icitem tic on tic.FNumber=t1.FGXCode
 left join ICMakeFlow v1 on v1.FBillNo=t1.FBillNo
 left join t_icitem ticcp on ticcp.FItemID=v1.FItemID
 where 1=1
 order by t1.FActionTime, t1.FID'),
('28502', '工序日报表',
'select FQY=isnull(tdp.FName,''''), FDate=convert(varchar(10),t1.FActionTime,20), t1.FEmpCode, FEmpName=tem.FName,
 t1.FGXCode, FGXName=tic.FName, t1.FJTNumber, t1.FBillNo, FItemID=ticcp.FItemID, FItemNumber=ticcp.FNumber,
 FItemName=ticcp.FName, FItemModel=ticcp.FModel, mx.FQtyLP, mx.FQtyBLP, mx.FBLYY, mx.FHourSJ, mx.FHourYC,
 mx.FPlanPrice, mx.FPlanAmount, mx.FDateJS, mx.FDateED, t1.FActionTime, t1.FID, t1.FIDWG
 from t_gxtime t1
 inner join ICMakeFlowEntryMX mx on mx.FID=t1.FIDWG
 left join t_emp tem on tem.FNumber=t1.FEmpCode
 left join t_Department tdp on tdp.FItemID=tem.FDepartmentID
 left join t_icitem tic on tic.FNumber=t1.FGXCode
 left join ICMakeFlow v1 on v1.FBillNo=t1.FBillNo
 left join t_icitem ticcp on ticcp.FItemID=v1.FItemID
 where 1=1 and t1.FAction=3 and t1.FIDWG>0
 order by t1.FActionTime, t1.FID'),
('28503', '工序扫码过程表（计件）',
'select t1.FID, FIDWG=t1.FID, FSel=0, v1.FBillNo, v1.FDate, v1.FDateJH, v1.FUPC, v1.FQtyTL,
 FNumberCP=ticcp.FNumber, FNameCP=ticcp.FName, FModelCP=ticcp.FModel, t1.*
 from ICMakeFlowEntryMX t1
 inner join ICMakeFlow v1 on v1.FInterID=t1.FInterID
 left join t_icitem ticcp on ticcp.FItemID=v1.FItemID
 where 1=1
 order by t1.FID');

DELETE FROM T_TblListTitle WHERE FRepKey IN ('28501', '28502', '28503');
INSERT INTO T_TblListTitle (FRepKey, FRepPage, FRepIndex, FRepFld, FRepCap, FRepType, FRepWid, FRepHide, FRepSum, FRepFormat) VALUES
-- 28501: the grids of the three steps
('28501', 0, 1, 'FSel', '选择', 11, 500, 0, 0, NULL),
('28501', 0, 2, 'FBillNo', '流程单号', 200, 1600, 0, 0, NULL),
('28501', 0, 3, 'FNumberCP', '产品代码', 200, 1400, 0, 0, NULL),
('28501', 0, 4, 'FNameCP', '产品名称', 200, 1800, 0, 0, NULL),
('28501', 0, 5, 'FModelCP', '规格型号', 200, 1400, 0, 0, NULL),
('28501', 0, 6, 'FGXCode', '工序代码', 200, 1000, 0, 0, NULL),
('28501', 0, 7, 'FGXName', '工序名称', 200, 1200, 0, 0, NULL),
('28501', 0, 8, 'FEmpCode', '职员代码', 200, 1000, 0, 0, NULL),
('28501', 0, 9, 'FEmpName', '职员姓名', 200, 1000, 0, 0, NULL),
('28501', 0, 10, 'FJTNumber', '机台', 200, 1000, 0, 0, NULL),
('28501', 0, 11, 'FSubGroup', '子分组', 200, 800, 0, 0, NULL),
('28501', 0, 12, 'FSeqNo', '序号', 200, 600, 0, 0, NULL),
('28501', 0, 13, 'FEntryText3', '转移单号', 200, 1200, 0, 0, NULL),
('28501', 0, 14, 'FActionTime', '操作时间', 135, 2000, 0, 0, 'yyyy-MM-dd HH:mm:ss'),
('28501', 0, 15, 'FQtyDD', '订单数量', 5, 1000, 0, 0, NULL),
('28501', 0, 16, 'FQtyJH', '计划数量', 5, 1000, 0, 0, NULL),
('28501', 0, 17, 'FQtyLP', '合格数量', 5, 1000, 0, 0, NULL),
('28501', 0, 18, 'FQtyBLP', '不良数量', 5, 1000, 0, 0, NULL),
('28501', 0, 19, 'FBLYY', '不良原因', 200, 1600, 0, 0, NULL),
('28501', 0, 20, 'FMinute', '工时(分钟)', 5, 1000, 0, 0, NULL),
('28501', 0, 21, 'FPauseYY', '备注', 200, 1600, 0, 0, NULL),
('28501', 0, 22, 'FPauseYY1', '暂停原因', 200, 1600, 0, 0, NULL),
('28501', 0, 23, 'FPriority', '优先级', 200, 800, 0, 0, NULL),
('28501', 0, 24, 'FConfirmState', '确认状态', 200, 1000, 0, 0, NULL),
('28501', 0, 25, 'FQtyWWC', '未完工数量', 5, 1000, 0, 0, NULL),
('28501', 0, 26, 'FHour', '工时(小时)', 5, 1000, 1, 0, NULL),
('28501', 0, 27, 'FID', 'FID', 3, 0, 1, 0, NULL),
('28501', 0, 28, 'FIDWG', 'FIDWG', 3, 0, 1, 0, NULL),
('28501', 0, 29, 'FInterID', '流程单内码', 3, 0, 1, 0, NULL),
('28501', 0, 30, 'FAction', '状态', 3, 0, 1, 0, NULL),
('28501', 0, 31, 'FEntryText4', '烧结层数', 200, 1000, 1, 0, NULL),
('28501', 0, 32, 'FEntryNum1', '烧结层数（之前）', 5, 1000, 1, 0, NULL),
('28501', 0, 33, 'FEntryDate1', '入炉时间', 135, 2000, 1, 0, 'yyyy-MM-dd HH:mm:ss'),
('28501', 0, 34, 'FJJR', '计件人', 200, 1000, 1, 0, NULL),
('28501', 0, 35, 'FNoteCP', '产品图号', 200, 1400, 1, 0, NULL),
('28501', 0, 36, 'FExplanationGX', '工序说明', 200, 1600, 1, 0, NULL),
('28501', 0, 37, 'JZFQTY', '结转数量', 5, 1000, 1, 0, NULL),
('28501', 0, 38, 'FXLH', '序列号', 200, 1400, 1, 0, NULL),
('28501', 0, 39, 'FEntryText5', '变形', 200, 1200, 1, 0, NULL),
('28501', 0, 40, 'FEntryText6', '装配', 200, 1200, 1, 0, NULL),
('28501', 0, 41, 'FEntryText7', '尺寸', 200, 1200, 1, 0, NULL),
('28501', 0, 42, 'FEntryText8', '外观', 200, 1200, 1, 0, NULL),
-- 28501 page 11: the start step's button column and edit panel
('28501', 11, 101, 'FStartKG', '开工', 7, 1000, 0, 0, NULL),
('28501', 11, 102, 'FJTNumber', '机台', 200, 1200, 0, 0, NULL),
('28501', 11, 103, 'FSubGroup', '子分组', 200, 800, 0, 0, NULL),
('28501', 11, 104, 'FEntryText3', '转移单号', 200, 1200, 0, 0, NULL),
('28501', 11, 105, 'FSeqNo', '序号', 200, 600, 0, 0, NULL),
('28501', 11, 106, 'FJJR', '计件人', 200, 1000, 1, 0, NULL),
('28501', 11, 107, 'FEntryDate1', '入炉时间', 135, 1800, 1, 0, 'yyyy-MM-dd HH:mm'),
-- 28501 page 12: the pause step's edit panel
('28501', 12, 201, 'FJTNumber', '机台', 200, 1200, 0, 0, NULL),
('28501', 12, 202, 'FSubGroup', '子分组', 200, 800, 0, 0, NULL),
('28501', 12, 203, 'FEntryText3', '转移单号', 200, 1200, 0, 0, NULL),
('28501', 12, 204, 'FSeqNo', '序号', 200, 600, 0, 0, NULL),
-- 28501 page 13: the complete step's button column and edit panel
('28501', 13, 301, 'FQtyJHEnd', '完工', 200, 1000, 1, 0, NULL),
('28501', 13, 302, 'FJTNumber', '机台', 200, 1200, 0, 0, NULL),
('28501', 13, 303, 'FSubGroup', '子分组', 200, 800, 0, 0, NULL),
('28501', 13, 304, 'FEntryText3', '转移单号', 200, 1200, 0, 0, NULL),
('28501', 13, 305, 'FSeqNo', '序号', 200, 600, 0, 0, NULL),
('28501', 13, 306, 'FEmpCodeA', '接收人', 200, 1000, 1, 0, NULL),
('28501', 13, 307, 'FEntryNum1', '烧结层数（之前）', 5, 1000, 1, 0, NULL),
('28501', 13, 308, 'FEntryText4', '烧结层数', 200, 1000, 1, 0, NULL),
-- 28502: the daily report
('28502', 0, 1, 'FQY', '区域', 200, 1200, 0, 0, NULL),
('28502', 0, 2, 'FDate', '日期', 200, 1200, 0, 0, NULL),
('28502', 0, 3, 'FEmpCode', '职员代码', 200, 1000, 0, 0, NULL),
('28502', 0, 4, 'FEmpName', '职员姓名', 200, 1000, 0, 0, NULL),
('28502', 0, 5, 'FGXCode', '工序代码', 200, 1000, 0, 0, NULL),
('28502', 0, 6, 'FGXName', '工序名称', 200, 1200, 0, 0, NULL),
('28502', 0, 7, 'FJTNumber', '机台', 200, 1000, 0, 0, NULL),
('28502', 0, 8, 'FBillNo', '流程单号', 200, 1600, 0, 0, NULL),
('28502', 0, 9, 'FItemNumber', '产品代码', 200, 1400, 0, 0, NULL),
('28502', 0, 10, 'FItemName', '产品名称', 200, 1800, 0, 0, NULL),
('28502', 0, 11, 'FItemModel', '规格型号', 200, 1400, 0, 0, NULL),
('28502', 0, 12, 'FQtyLP', '合格数量', 5, 1000, 0, 1, NULL),
('28502', 0, 13, 'FQtyBLP', '不良数量', 5, 1000, 0, 1, NULL),
('28502', 0, 14, 'FBLYY', '不良原因', 200, 1600, 0, 0, NULL),
('28502', 0, 15, 'FHourSJ', '实际工时', 5, 1000, 0, 1, NULL),
('28502', 0, 16, 'FHourYC', '加班工时', 5, 1000, 0, 1, NULL),
('28502', 0, 17, 'FPlanPrice', '工价', 5, 1000, 0, 0, NULL),
('28502', 0, 18, 'FPlanAmount', '金额', 5, 1200, 0, 1, NULL),
('28502', 0, 19, 'FDateJS', '开工时间', 135, 2000, 0, 0, 'yyyy-MM-dd HH:mm:ss'),
('28502', 0, 20, 'FDateED', '完工时间', 135, 2000, 0, 0, 'yyyy-MM-dd HH:mm:ss'),
('28502', 0, 21, 'FItemID', '产品内码', 3, 0, 1, 0, NULL),
('28502', 0, 22, 'FID', 'FID', 3, 0, 1, 0, NULL),
('28502', 0, 23, 'FIDWG', 'FIDWG', 3, 0, 1, 0, NULL),
-- 28503 page 2: the two upper grids (steps not started / started)
('28503', 2, 101, 'FBillNo', '流程单号', 200, 1600, 0, 0, NULL),
('28503', 2, 102, 'FDate', '单据日期', 135, 1200, 0, 0, 'yyyy-MM-dd'),
('28503', 2, 103, 'FDateJH', '计划日期', 135, 1200, 0, 0, 'yyyy-MM-dd'),
('28503', 2, 104, 'FNameCP', '产品名称', 200, 1800, 0, 0, NULL),
('28503', 2, 105, 'FModelCP', '规格型号', 200, 1400, 0, 0, NULL),
('28503', 2, 106, 'FItemIDNumber', '工序代码', 200, 1000, 0, 0, NULL),
('28503', 2, 107, 'FItemIDName', '工序名称', 200, 1200, 0, 0, NULL),
('28503', 2, 108, 'FEntryText1', '机台', 200, 1000, 0, 0, NULL),
('28503', 2, 109, 'FEntryText2', '职工姓名', 200, 1000, 0, 0, NULL),
('28503', 2, 110, 'FQtyLP', '合格数量', 5, 1000, 0, 0, NULL),
('28503', 2, 111, 'FQtyBLP', '不良数量', 5, 1000, 0, 0, NULL),
('28503', 2, 112, 'FBLYY', '不良原因', 200, 1600, 0, 0, NULL),
('28503', 2, 113, 'FNote', '备注', 200, 1600, 0, 0, NULL),
('28503', 2, 114, 'FDateSt', '开始时间', 135, 2000, 0, 0, 'yyyy-MM-dd HH:mm:ss'),
('28503', 2, 115, 'FDateEd', '完工时间', 135, 2000, 0, 0, 'yyyy-MM-dd HH:mm:ss'),
('28503', 2, 116, 'FID', 'FID', 3, 0, 1, 0, NULL),
('28503', 2, 117, 'FInterID', '流程单内码', 3, 0, 1, 0, NULL),
-- 28503 page 0: the detail grid of the chosen flow card
('28503', 0, 1, 'FSel', '选择', 11, 500, 0, 0, NULL),
('28503', 0, 2, 'FBillNo', '流程单号', 200, 1600, 0, 0, NULL),
('28503', 0, 3, 'FItemIDNumber', '工序代码', 200, 1000, 0, 0, NULL),
('28503', 0, 4, 'FItemIDName', '工序名称', 200, 1200, 0, 0, NULL),
('28503', 0, 5, 'FEntryText1', '机台', 200, 1000, 0, 0, NULL),
('28503', 0, 6, 'FEntryText2', '职工姓名', 200, 1000, 0, 0, NULL),
('28503', 0, 7, 'FQtyLP', '合格数量', 5, 1000, 0, 1, NULL),
('28503', 0, 8, 'FQtyBLP', '不良数量', 5, 1000, 0, 1, NULL),
('28503', 0, 9, 'FBLYY', '不良原因', 200, 1600, 0, 0, NULL),
('28503', 0, 10, 'FDateSt', '开始时间', 135, 2000, 0, 0, 'yyyy-MM-dd HH:mm:ss'),
('28503', 0, 11, 'FDateEd', '完工时间', 135, 2000, 0, 0, 'yyyy-MM-dd HH:mm:ss'),
('28503', 0, 12, 'FHourSJ', '实际工时', 5, 1000, 0, 1, NULL),
('28503', 0, 13, 'FNote', '备注', 200, 1600, 0, 0, NULL),
('28503', 0, 14, 'FID', 'FID', 3, 0, 1, 0, NULL),
('28503', 0, 15, 'FIDWG', 'FIDWG', 3, 0, 1, 0, NULL),
('28503', 0, 16, 'FInterID', '流程单内码', 3, 0, 1, 0, NULL);

DELETE FROM T_TblFilter WHERE FRepKey = '28502';
INSERT INTO T_TblFilter (FRepKey, FIndex, FFld, FCap, FType, FOper, FSelKey, FDefault) VALUES
('28502', 1, 't1.FActionTime', '日期', 135, '>=', NULL, NULL),
('28502', 2, 't1.FEmpCode', '职员代码', 200, '=', 'SelEmp', NULL),
('28502', 3, 't1.FGXCode', '工序代码', 200, '=', 'SelItem', NULL),
('28502', 4, 't1.FBillNo', '流程单号', 200, 'like', NULL, NULL);

-- T_Select (table of the selector stand-in, stubs/sql/local_tbl.sql): the column of the chosen
-- row that the filter items' selectors write into the item.
DELETE FROM T_Select WHERE FSelKey IN ('SelEmp', 'SelItem');
INSERT INTO T_Select (FSelKey, FSelCodeName) VALUES
('SelEmp', 'FNumber'),
('SelItem', 'FNumber');
