-- PrileRia's pick-lists (host selector stand-in, table t_selectsql of stubs/sql/main_select.sql):
-- every ShowSelect key the plug-in opens. The chosen row's columns are what the forms read
-- (SelEmp: FNumber; SelStock: FItemID; SelItem: FNumber).
DELETE FROM t_selectsql WHERE FKey IN ('SelEmp', 'SelStock', 'SelItem');
INSERT INTO t_selectsql (FKey, FTitle, FSql, FCaps, FWidths) VALUES
('SelEmp', '选择职员',
 'select e.FNumber, e.FName, FDeptName=isnull(d.FName,''''), e.FItemID from t_emp e left join t_Department d on d.FItemID=e.FDepartmentID where 1=1 order by e.FNumber',
 '职员代码,职员姓名,部门,', '1200,1500,1500,0'),
('SelStock', '选择仓库',
 'select s.FNumber, s.FName, s.FItemID from t_stock s where 1=1 order by s.FNumber',
 '仓库代码,仓库名称,', '1200,2000,0'),
('SelItem', '选择物料',
 'select i.FNumber, i.FName, i.FModel, i.FItemID from t_icitem i where 1=1 order by i.FNumber',
 '物料代码,物料名称,规格型号,', '1500,2000,1500,0');
