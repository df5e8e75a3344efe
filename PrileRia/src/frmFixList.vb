' Shows defective process-flow detail rows (FQtyBLP above zero, entry still short of plan,
' FEntryText2 matching the current user's name or number), lets the user tick rows and filter
' them, then turns the ticked rows into FixItem records aimed at the process named by the
' FGXFixTargetNumber setting. The constructor builds the grid columns, InitData or Enter in txtss
' loads rows through ReGetData, and SearchStrColumn filters them in memory. GetFixedList reads the
' ticks, checks the setting against t_icitem, builds the list and writes FBLYY back for each
' returned item.
Imports System.Text
Imports BFO.Ctl
Imports BFO.DBUtil
Imports BFO.Tbl

Public Class frmFixList
    ''' <summary>
    ''' Immutable result record; ScanData holds the serial number when present, else the bill
    ''' number, and FGXNumber/FGXName always carry the configured target process, not the row's own
    ''' process.
    ''' </summary>
    Public Class FixItem
        Public ReadOnly FID As Integer, ScanData As String, FGXNumber As String, FGXName As String, FBLYY As String
        Public Sub New(FID As Integer, ScanData As String, FGXNumber As String, FGXName As String, FBLYY As String)
            Me.FID = FID
            Me.ScanData = ScanData
            Me.FGXNumber = FGXNumber
            Me.FGXName = FGXName
            Me.FBLYY = FBLYY
        End Sub
    End Class
    ''' <summary>
    ''' Kept from construction; UserName and UserNumber scope the query to rows whose FEntryText2
    ''' matches either value.
    ''' </summary>
    Private ReadOnly env As BFO.Env
    Private ReadOnly UserName As String
    Private ReadOnly UserNumber As String
    Public Sub New(ByVal env As BFO.Env, ByVal UserName As String, ByVal UserNumber As String)
        InitializeComponent()
        Me.env = env
        Me.UserName = UserName
        Me.UserNumber = UserNumber
        ' Column layout handed to both PopGridColsInit and SetGridColsInit; later code finds
        ' columns by field name, so FRepIndex order can change without breaking lookups.
        Dim bs = New List(Of BFO.Tbl.T_TblListTitle)
        Dim SetCol = Sub(FRepIndex As Integer, FRepFld As String, FRepCap As String, FRepWid As Integer, FRepType As Integer, FRepHide As Integer)
                         Dim b As New T_TblListTitle
                         b.FRepIndex = FRepIndex
                         b.FRepFld = FRepFld
                         b.FRepCap = FRepCap
                         b.FRepWid = FRepWid
                         b.FRepType = FRepType
                         b.FRepHide = FRepHide
                         bs.Add(b)
                     End Sub
        ' FID and HasTargetNumber are passed a hide flag of 1: GetFixedList still reads them from
        ' the grid, so they must stay defined.
        SetCol.Invoke(1, "FID", "FID", 0, 3, 1)
        SetCol.Invoke(2, "HasTargetNumber", "存在目标代码", 0, 3, 1)
        ' FSel is the tick column; GetFixedList treats a cell value of 1 as selected.
        SetCol.Invoke(3, "FSel", "选择", 1, 11, 0)
        SetCol.Invoke(4, "FBillNo", "工序单号", 2, 200, 0)
        SetCol.Invoke(5, "FXLH", "序列号", 2, 200, 0)
        SetCol.Invoke(10, "FItemNumber", "物料代码", 2, 200, 0)
        SetCol.Invoke(20, "FItemName", "物料名称", 2, 200, 0)
        SetCol.Invoke(30, "FGXNumber", "工序代码", 2, 200, 0)
        SetCol.Invoke(40, "FGXName", "工序名称", 2, 200, 0)
        SetCol.Invoke(50, "FQtyBLP", "不良数量", 1, 131, 0)
        SetCol.Invoke(60, "FBLYY", "不良原因", 2, 200, 0)

        Dim inf As New BFO.Ctl.PopGridColsInit(vsContent, bs, Nothing, True)

        
        ''初始化FPS基础设置
        vsContent.OperationMode = FPUSpreadADO.OperationModeConstants.OperationModeNormal
        vsContent.EditModePermanent = True
        ''初始化行高
        BFO.DBGridUtil.SetGridRowsHeigh(vsContent, env.oDictSysICProp, True)
        ''初始化列显示方案
        BFO.DBGridUtil.SetGridColsInit(vsContent, bs, False)

    End Sub
    ''' <summary>
    ''' Loads every matching row with no keyword; the constructor does not load data, so this must
    ''' be called before the list shows rows.
    ''' </summary>
    Friend Sub InitData()
        ReGetData("")
    End Sub
    Private Sub ReGetData(Optional ByVal keyword As String = "")
        ' Cleared first so a reload or new search replaces rows instead of appending to them.
        vsContent.ClearRows()
        Dim FID As Integer = vsContent.GetColOrder("FID")
        Dim FInterID As Integer = vsContent.GetColOrder("FInterID")
        Dim FBillNo As Integer = vsContent.GetColOrder("FBillNo")
        Dim FXLH As Integer = vsContent.GetColOrder("FXLH")
        Dim FItemNumber As Integer = vsContent.GetColOrder("FItemNumber")
        Dim FItemName As Integer = vsContent.GetColOrder("FItemName")
        Dim FGXNumber As Integer = vsContent.GetColOrder("FGXNumber")
        Dim FGXName As Integer = vsContent.GetColOrder("FGXName")
        Dim FQtyBLP As Integer = vsContent.GetColOrder("FQtyBLP")
        Dim HasTargetNumber As Integer = vsContent.GetColOrder("HasTargetNumber")
        Dim FBLYY As Integer = vsContent.GetColOrder("FBLYY")
        ' HasTargetNumber is 1 when any entry of the same flow uses the target item number, else
        ' isnull turns the missing row into 0. All three parameters have single quotes doubled
        ' before being placed in the SQL.
        Dim dt = env.oConn.Execute(String.Format(
("select mx.FID,icm.FBillNo,(select max(FXLH) from t_gxtime where mx.FID = FIDWG group by FIDWG) as FXLH,tic.FNumber as FItemNumber,tic.FName as FItemName,ticgx.FNumber as FGXNumber,ticgx.FName as FGXName,mx.FQtyBLP,
isnull((select 1 from icmakeflowentry ice1 inner join t_icitem tic1 on tic1.FItemID=ice1.FItemID and tic1.FNumber='{0}' where ice1.FInterID=mx.FInterID),0) as HasTargetNumber,
mx.FBLYY
from ICMakeFlowEntryMX mx
inner join ICMakeFlow icm on icm.FInterID = mx.FInterID
inner join ICMakeFlowEntry icme on icme.FInterID = icm.FInterID and icme.FEntryID = mx.FEntryID and icme.FQtyJH>icme.FQtyLP
inner join t_icitem tic on tic.FItemID = icm.FItemID
inner join t_icitem ticgx on ticgx.FItemID = icme.FItemID
where mx.FQtyBLP>0 and (mx.FEntryText2 = '{1}' or mx.FEntryText2 = '{2}')"), Replace(env.oDictSysICProp.Txt("FGXFixTargetNumber"), "'", "''"), Replace(UserName, "'", "''"), Replace(UserNumber, "'", "''")))
        ' The keyword filter runs client-side on the already fetched table, so the database query
        ' is the same for every search.
        Dim dt2 = SearchStrColumn(dt, keyword)
        For Each dr As DataRow In dt2.Rows
            Dim r = vsContent.AddDataRow
            vsContent.Row = r
            ' Values are read by position 0 to 9, so this block depends on the exact column order
            ' of the select list above.
            vsContent.Int(FID) = BFO.DBModule.IntD(dr, 0)
            vsContent.Txt(FBillNo) = BFO.DBModule.TxtD(dr, 1)
            vsContent.Txt(FXLH) = BFO.DBModule.TxtD(dr, 2)
            vsContent.Txt(FItemNumber) = BFO.DBModule.TxtD(dr, 3)
            vsContent.Txt(FItemName) = BFO.DBModule.TxtD(dr, 4)
            vsContent.Txt(FGXNumber) = BFO.DBModule.TxtD(dr, 5)
            vsContent.Txt(FGXName) = BFO.DBModule.TxtD(dr, 6)
            vsContent.Dec(FQtyBLP) = BFO.DBModule.DecD(dr, 7)
            vsContent.Int(HasTargetNumber) = BFO.DBModule.IntD(dr, 8)
            vsContent.Txt(FBLYY) = BFO.DBModule.TxtD(dr, 9)
        Next
    End Sub
    ''' <summary>
    ''' Builds one OR expression with a LIKE test for each string-typed column; for keyword A and
    ''' string columns X and Y the filter is "X like '%A%' or Y like '%A%'". An empty keyword, or a
    ''' table with no string columns, returns the same table object unfiltered.
    ''' </summary>
    Private Function SearchStrColumn(ByVal fromTable As DataTable, keyword As String) As DataTable
        If Not String.IsNullOrEmpty(keyword) Then
            Dim sbSel As New StringBuilder
            Dim tpStr = GetType(String)
            For Each col As DataColumn In fromTable.Columns
                If col.DataType = tpStr Then
                    If sbSel.Length > 0 Then sbSel.Append(" or ")
                    sbSel.Append(String.Format("{0} like '%{1}%'", col.ColumnName, ADODB.Recordset.ValidLike(keyword)))
                End If
            Next
            If sbSel.Length > 0 Then
                Dim drs = fromTable.Select(sbSel.ToString)
                ' Clone copies only the schema, so matching rows are imported one by one into a
                ' new table and the source stays untouched.
                Dim dt = fromTable.Clone
                For Each dr As DataRow In drs
                    dt.ImportRow(dr)
                Next
                Return dt
            Else
                Return fromTable
            End If
        Else
            Return fromTable
        End If
    End Function
    ''' <summary>
    ''' Setting DialogResult closes a form shown modally and reports OK to the caller.
    ''' </summary>
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        Me.DialogResult = DialogResult.OK
    End Sub
    ''' <summary>
    ''' Returns an empty list, after an error toast, when the target setting is blank or names no
    ''' item in t_icitem.
    ''' </summary>
    Public Function GetFixedList() As List(Of FixItem)
        Dim r As New List(Of FixItem)
        Dim FSel As Integer = vsContent.GetColOrder("FSel")
        Dim FID As Integer = vsContent.GetColOrder("FID")
        Dim FXLH As Integer = vsContent.GetColOrder("FXLH")
        Dim FBillNo As Integer = vsContent.GetColOrder("FBillNo")
        Dim FBLYY As Integer = vsContent.GetColOrder("FBLYY")
        Dim HasTargetNumber As Integer = vsContent.GetColOrder("HasTargetNumber")
        Dim targetNumber = env.oDictSysICProp.Txt("FGXFixTargetNumber")
        If String.IsNullOrEmpty(targetNumber) Then
            BFO.Toast.ShowError("请指定目标工序代码，参数：FGXFixTargetNumber", 5000, True)
            Return r
        End If
        ' The name is looked up once and reused as FGXName for every returned item.
        Dim targetName As String = env.oConn.ExecuteScalar(String.Format("select FName from t_icitem where FNumber='{0}'", Replace(targetNumber, "'", "''")))
        If String.IsNullOrEmpty(targetName) Then
            BFO.Toast.ShowError("请指定目标工序名称，请确认是否有此工序", 5000, True)
            Return r
        End If
        ' Grid rows are 1-based, and vsContent.Row must be set before each Int/Txt read because
        ' they act on the current row.
        For R1 As Integer = 1 To vsContent.MaxRows
            vsContent.Row = R1
            Dim FSel1 = vsContent.Int(FSel)
            If FSel1 = 1 Then ''表示选中，则将数据返回给调用方
                Dim FID1 = vsContent.Int(FID)
                Dim HasTargetNumber1 = vsContent.Int(HasTargetNumber)
                Dim FBillNo1 = vsContent.Txt(FBillNo)
                Dim FXLH1 = vsContent.Txt(FXLH)
                Dim FBLYY1 = vsContent.Txt(FBLYY)
                ' Prefers the serial number as scan data; e.g. bill B1 with serial S9 gives S9,
                ' and bill B1 with no serial gives B1.
                Dim scanData1 = FBillNo1
                If Not String.IsNullOrEmpty(FXLH1) Then scanData1 = FXLH1
                If String.IsNullOrEmpty(targetNumber) OrElse String.IsNullOrEmpty(targetName) Then
                    BFO.Toast.ShowWarning(String.Format("第{0}行没有指定工序代码或工序名称,将跳过", R1), 4000, True)
                    Continue For
                End If
                ' A ticked row whose flow lacks the target process is skipped with a per-row
                ' warning rather than stopping the whole list.
                If HasTargetNumber1 < 1 Then
                    BFO.Toast.ShowWarning(String.Format("第{0}行没有设定指定的工序({1}),将跳过", R1, targetName), 4000, True)
                    Continue For
                End If
                r.Add(New FixItem(FID1, scanData1, targetNumber, targetName, FBLYY1))
            End If
        Next
        ' One statement per returned item, keyed by its FID, carrying the item's FBLYY; skipped
        ' rows produce none.
        Dim ups As New List(Of String)
        For Each r3 In r
            With New BFO.DBUtil.UpdateBuilder("ICMakeFlowEntryMX", Nothing, CType(-1, ADODB.Connection.EDBType))
                .Set.Txt("FBLYY", r3.FBLYY, False)
                .Where.AndM(String.Format("fid={0}", r3.FID))
                ups.Add(.Where.ToSQL)
            End With
        Next
        ' All statements go to the database in one newline-joined batch, and only when at least
        ' one item was accepted.
        If ups.Count > 0 Then
            env.oConn.ExecuteNonQuery(String.Join(Environment.NewLine, ups))
        End If
        Return r
    End Function
    ''' <summary>
    ''' Enter re-runs the query and filters by the box text; an empty box shows every row again.
    ''' </summary>
    Private Sub txtss_KeyDown(sender As Object, e As KeyEventArgs) Handles txtss.KeyDown
        If e.KeyCode = Keys.Enter Then
            ReGetData(txtss.Text)
        End If
    End Sub
End Class
