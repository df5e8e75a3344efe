' Lets the user review and adjust the icbackentry rows that match the FMOInterID and FMOEntryID
' passed to the constructor, joined to t_icitem for material number and name, in one of four modes
' chosen by ModeE. The constructor builds the grid columns for the mode and locks the reference
' columns. InitData then loads the rows through ReGetData and SearchStrColumn. The OK handler
' validates every row, rewrites the quantity columns of ICBackEntry and appends t_ZTQLBLLog rows
' with action type 1, 2 or 3 and GX as the action name. In WL mode the accepted rows stay in
' wlList so GetWLStr can summarise them after the dialog closes.
Imports JYPublicBase
''' <summary>
''' 补料欠料异常系统二
''' </summary>
Public Class frmApp_BelneNorSC2

    ''' <summary>
    ''' Supplies the connection used for every query and update, and the system properties used for
    ''' the grid row heights.
    ''' </summary>
    Private ReadOnly env As BFO.Env
    ''' <summary>
    ''' Together with FMOEntryID, this is the filter applied to every icbackentry query in
    ''' ReGetData.
    ''' </summary>
    Private ReadOnly FMOInterID As Integer
    Private ReadOnly FMOEntryID As Integer
    ''' <summary>
    ''' Written into FActionName of each log row. Nothing becomes an empty string, and single quotes
    ''' are doubled before the value is placed in the SQL literal.
    ''' </summary>
    Private ReadOnly GX As String
    ''' <summary>
    ''' Fixed at construction. Every method branches on it, so the columns built in the constructor
    ''' always match the loader and save path used later.
    ''' </summary>
    Private ReadOnly mode As ModeE


    ''' <summary>
    ''' The field names registered here are the keys later passed to GetColOrder in ReGetData,
    ''' okbtn_Click and txtss_KeyDown, so renaming a field in one place means renaming it in all of
    ''' them.
    ''' </summary>
    Public Sub New(env As BFO.Env,
                   FMOInterID As Integer, FMOEntryID As Integer,
                   GX As String, mode As ModeE)

        ' 此调用是设计器所必需的。
        InitializeComponent()

        ' 在 InitializeComponent() 调用之后添加任何初始化。
        Me.env = env
        Me.FMOInterID = FMOInterID
        Me.FMOEntryID = FMOEntryID
        Me.GX = GX
        Me.mode = mode

        Dim ColSet As New List(Of BFO.Tbl.T_TblListTitle)
        ' Appends one column description to ColSet. The arguments map in order to FRepIndex,
        ' FRepFld, FRepCap, FRepWid, FRepType and FRepHide, so the fourth and fifth values of each
        ' call land in FRepWid and FRepType respectively.
        Dim Addcol = Sub(FRepIndex As Integer, FRepFld As String, FRepCap As String, FRepWid As Integer,
                         FRepType As Integer, FRepHide As Integer)

                         Dim oCol = New BFO.Tbl.T_TblListTitle()
                         oCol.FRepIndex = FRepIndex '序号不能跟原来一样
                         oCol.FRepFld = FRepFld '要在这个表中存在的字段		

                         oCol.FRepCap = FRepCap '名称
                         oCol.FRepWid = FRepWid 'WideX
                         oCol.FRepType = FRepType '显示类型
                         oCol.FRepHide = FRepHide
                         ColSet.Add(oCol)
                     End Sub
        '1为文本，2为千分符，3为日期
        '欠料
        Select Case mode
            ' Shortage entry: FEntryNum2 is the blank input column, while FQLQty is filled with
            ' the stored shortage and is locked below.
            Case ModeE.QL
                ' 补料 异常 欠料 暂估
                Me.Text = "录入欠料信息"
                Addcol(1, "FInterID", "单据内码", 0, 3, 1)
                Addcol(10, "FEntryID", "单据分录", 0, 3, 1)

                Addcol(10, "FNumber", "物料代码", 2, 200, 0) '显示物料代码 200
                Addcol(20, "FName", "物料名称", 2, 200, 0) '显示物料名称 200
                Addcol(30, "FEntryNum2", "输入欠料数量", 1, 131, 0) '显示欠料数量 131
                Addcol(31, "FQLQty", "欠料数量", 0, 131, 0) '显示欠料数量 131
                Addcol(32, "FEntryNum1", "应领数量", 1, 131, 0) '显示应领数量 131
                Addcol(33, "FAuxQty", "已领数量", 1, 131, 0) '显示已领数量 131


            ' Supplement entry: FBLQty is the blank input column. Here FEntryNum2 shows the stored
            ' shortage, unlike QL, where it is the input.
            Case ModeE.BL
                '补料
                Addcol(1, "FInterID", "单据内码", 0, 3, 1)
                Addcol(10, "FEntryID", "单据分录", 0, 3, 1)

                Addcol(10, "FNumber", "物料代码", 2, 200, 0) '显示物料代码 200
                Addcol(20, "FName", "物料名称", 2, 200, 0) '显示物料名称 200
                Addcol(30, "FBLQty", "输入补料数量", 1, 131, 0) '显示补料数量 131
                Addcol(31, "FEntryNum2", "欠料数量", 1, 131, 0) '显示欠料数量 131
                Addcol(32, "FAuxQty", "已领数量", 1, 131, 0) '显示已领数量 131
                Addcol(33, "FEntryNum1", "应领数量", 1, 131, 0) '显示应领数量 131
            ' Exception entry: FYCQty and FYCNote are the inputs, and both start empty because
            ' ReGetData never writes them.
            Case ModeE.WL
                ' 补料 异常 欠料 暂估
                Me.Text = "录入异常信息"
                Addcol(1, "FInterID", "单据内码", 0, 3, 1)
                Addcol(2, "FEntryID", "单据分录", 0, 3, 1)

                Addcol(10, "FNumber", "物料代码", 2, 200, 0) '显示物料代码 200
                Addcol(20, "FName", "物料名称", 2, 200, 0) '显示物料名称 200
                Addcol(30, "FYCQty", "异常数量", 1, 131, 0)
                Addcol(40, "FYCNote", "异常原因", 2, 200, 0)
                Addcol(41, "FQLQty", "欠料数量", 0, 131, 0) '显示欠料数量 131
                Addcol(50, "FAuxQty", "已领数量", 1, 131, 0) '显示已领数量 131
                Addcol(60, "FEntryNum1", "应领数量", 1, 131, 0) '显示应领数量 131
            ' Direct edit: the plain FQLQty, FAuxQty and FEntryNum1 columns get FRepHide 1 and
            ' keep the loaded values, while the N copies are shown and edited. okbtn_Click
            ' compares the two sets to find the changed rows.
            Case ModeE.TC
                ' 补料 异常 欠料 暂估
                Me.Text = "录入信息"
                Addcol(1, "FInterID", "单据内码", 0, 3, 1)
                Addcol(2, "FEntryID", "单据分录", 0, 3, 1)
                Addcol(10, "FNumber", "物料代码", 2, 200, 0) '显示物料代码 200
                Addcol(20, "FName", "物料名称", 2, 200, 0) '显示物料名称 200
                Addcol(41, "FQLQty", "欠料数量", 0, 131, 1) '显示欠料数量 131
                Addcol(50, "FAuxQty", "已领数量", 0, 131, 1) '显示已领数量 131
                Addcol(60, "FEntryNum1", "应领数量", 0, 131, 1) '显示应领数量 131
                Addcol(41, "FQLQtyN", "欠料数量", 1, 131, 0) '显示欠料数量 131
                Addcol(50, "FAuxQtyN", "已领数量", 1, 131, 0) '显示已领数量 131
                Addcol(60, "FEntryNum1N", "应领数量", 1, 131, 0) '显示应领数量 131
        End Select

        Dim oCtlPopGridColsInit As New BFO.Ctl.PopGridColsInit(Me.vsContent, ColSet, Nothing, True)

        vsContent.OperationMode = FPUSpreadADO.OperationModeConstants.OperationModeNormal
        vsContent.EditModePermanent = True

        BFO.DBGridUtil.SetGridRowsHeigh(vsContent, env.oDictSysICProp, True)
        BFO.DBGridUtil.SetGridColsInit(Of BFO.Tbl.T_TblListTitle)(Me.vsContent, ColSet, False)
        Me.m_ColSet = ColSet


        ' Locks the columns whose loaded values okbtn_Click uses as the base of its arithmetic,
        ' leaving each mode's input columns open for typing.
        Select Case mode
            Case ModeE.QL
                '锁住列               
                vsContent.LockColumn(vsContent.GetColOrder("FEntryNum1"), True)
                vsContent.LockColumn(vsContent.GetColOrder("FAuxQty"), True)
                vsContent.LockColumn(vsContent.GetColOrder("FQLQty"), True)
            Case ModeE.BL
                '锁住列
                vsContent.LockColumn(vsContent.GetColOrder("FEntryNum2"), True)
                vsContent.LockColumn(vsContent.GetColOrder("FAuxQty"), True)
                vsContent.LockColumn(vsContent.GetColOrder("FEntryNum1"), True)
            Case ModeE.WL
                '锁住列
                vsContent.LockColumn(vsContent.GetColOrder("FQLQty"), True)
                vsContent.LockColumn(vsContent.GetColOrder("FAuxQty"), True)
                vsContent.LockColumn(vsContent.GetColOrder("FEntryNum1"), True)
            Case ModeE.TC
                '锁住列
                vsContent.LockColumn(vsContent.GetColOrder("FQLQty"), True)
                vsContent.LockColumn(vsContent.GetColOrder("FAuxQty"), True)
                vsContent.LockColumn(vsContent.GetColOrder("FEntryNum1"), True)
        End Select
    End Sub

    ''' <summary>
    ''' Call this after construction to fill the grid; with no keyword, every matching row is
    ''' loaded.
    ''' </summary>
    Friend Sub InitData()
        ReGetData()
    End Sub

    ''' <summary>
    ''' Returns fromTable itself when keyword is empty or the table has no String columns. Otherwise
    ''' it returns a new table with the same schema, holding only rows where any String column
    ''' contains keyword. Example: keyword A1 with String columns FNumber and FName builds the
    ''' filter FNumber like '%A1%' or FName like '%A1%'.
    ''' </summary>
    Private Function SearchStrColumn(fromTable As DataTable, keyword As String) As DataTable
        If String.IsNullOrEmpty(keyword) = False Then
            Dim sql As New System.Text.StringBuilder
            Dim stringType As Type = GetType(String)
            ' Only String columns enter the filter, so numeric and ID columns are never matched.
            For Each col As DataColumn In fromTable.Columns
                If col.DataType = stringType Then
                    If sql.Length > 0 Then sql.Append(" or ")
                    ' The keyword passes through ValidLike before it is placed between the %
                    ' wildcards of the DataTable.Select expression.
                    sql.Append(String.Format("{0} like '%{1}%'", col.ColumnName, ADODB.Recordset.ValidLike(keyword)))
                End If
            Next
            If sql.Length > 0 Then
                Dim ors As DataRow() = fromTable.Select(sql.ToString)
                ' Clone copies the schema without rows, and ImportRow then adds each match, so the
                ' returned table holds only the filtered rows.
                Dim t As DataTable = fromTable.Clone()
                For Each row As DataRow In ors
                    t.ImportRow(row)
                Next
                Return t
            End If
        End If
        Return fromTable
    End Function

    ''' <summary>
    ''' Clears the grid and reloads it for the current mode. Each branch resolves column positions
    ''' by field name, runs the same filtered join and writes values by their position in the SELECT
    ''' list, so the select order and the IntD/TxtD/DblD indexes must change together.
    ''' </summary>
    Private Sub ReGetData(Optional keyword As String = "")
        vsContent.ClearRows()
        Select Case mode
            Case ModeE.QL
                Dim Col_FInterID = vsContent.GetColOrder("FInterID")
                Dim Col_FEntryID = vsContent.GetColOrder("FEntryID")
                Dim Col_FNumber = vsContent.GetColOrder("FNumber")
                Dim Col_FName = vsContent.GetColOrder("FName")
                ' In QL the stored a.FEntryNum2, at SELECT index 4, goes into the locked FQLQty
                ' column, leaving the FEntryNum2 input column empty.
                Dim Col_FQLQty = vsContent.GetColOrder("FQLQty")
                Dim Col_FEntryNum1 = vsContent.GetColOrder("FEntryNum1")
                Dim Col_FAuxQty = vsContent.GetColOrder("FAuxQty")

                Dim FTable = env.oConn.Execute(String.Format("select a.FInterID,a.FEntryID,tic.FNumber,tic.FName,a.FEntryNum2,a.FEntryNum1,a.FAuxQty from icbackentry a inner join t_icitem tic on tic.FItemID=a.FItemID where a.FMOInterID = {0} and a.FMOEntryID = {1}", FMOInterID, FMOEntryID))
                Dim needTable As DataTable = SearchStrColumn(FTable, keyword)


                For Each FRow As DataRow In needTable.Rows()

                    ' Each row is appended and made current before its cells are written. Every
                    ' cell access in this form sets vsContent.Row first and then passes -1 as the
                    ' row argument.
                    Dim row = vsContent.AddDataRow()
                    vsContent.Row = row

                    vsContent.Int(Col_FInterID, -1) = IntD(FRow, 0)
                    vsContent.Int(Col_FEntryID, -1) = IntD(FRow, 1)
                    vsContent.Txt(Col_FNumber, -1) = TxtD(FRow, 2)
                    vsContent.Txt(Col_FName, -1) = TxtD(FRow, 3)

                    vsContent.Dbl(Col_FQLQty, -1) = DblD(FRow, 4)

                    vsContent.Dbl(Col_FEntryNum1, -1) = DblD(FRow, 5)
                    vsContent.Dbl(Col_FAuxQty, -1) = DblD(FRow, 6)

                Next
            Case ModeE.BL
                Dim Col_FInterID = vsContent.GetColOrder("FInterID")
                Dim Col_FEntryID = vsContent.GetColOrder("FEntryID")
                Dim Col_FNumber = vsContent.GetColOrder("FNumber")
                Dim Col_FName = vsContent.GetColOrder("FName")
                ' In BL the stored shortage goes into the FEntryNum2 column, which is the locked
                ' display column in this mode; FBLQty stays empty for input.
                Dim Col_FQLQty = vsContent.GetColOrder("FEntryNum2")
                Dim Col_FEntryNum1 = vsContent.GetColOrder("FEntryNum1")
                Dim Col_FAuxQty = vsContent.GetColOrder("FAuxQty")

                Dim FTable = env.oConn.Execute(String.Format("select a.FInterID,a.FEntryID,tic.FNumber,tic.FName,a.FEntryNum2,a.FEntryNum1,a.FAuxQty from icbackentry a inner join t_icitem tic on tic.FItemID=a.FItemID where a.FMOInterID = {0} and a.FMOEntryID = {1}", FMOInterID, FMOEntryID))
                Dim needTable As DataTable = SearchStrColumn(FTable, keyword)


                For Each FRow As DataRow In needTable.Rows()

                    Dim row = vsContent.AddDataRow()
                    vsContent.Row = row

                    vsContent.Int(Col_FInterID, -1) = IntD(FRow, 0)
                    vsContent.Int(Col_FEntryID, -1) = IntD(FRow, 1)
                    vsContent.Txt(Col_FNumber, -1) = TxtD(FRow, 2)
                    vsContent.Txt(Col_FName, -1) = TxtD(FRow, 3)

                    vsContent.Dbl(Col_FQLQty, -1) = DblD(FRow, 4)

                    vsContent.Dbl(Col_FEntryNum1, -1) = DblD(FRow, 5)
                    vsContent.Dbl(Col_FAuxQty, -1) = DblD(FRow, 6)

                Next
            Case ModeE.WL
                Dim Col_FNumber = vsContent.GetColOrder("FNumber")
                Dim Col_FName = vsContent.GetColOrder("FName")
                Dim Col_FQLQty = vsContent.GetColOrder("FQLQty")
                Dim Col_FEntryNum1 = vsContent.GetColOrder("FEntryNum1")
                Dim Col_FAuxQty = vsContent.GetColOrder("FAuxQty")

                Dim Col_FInterID = vsContent.GetColOrder("FInterID")
                Dim Col_FEntryID = vsContent.GetColOrder("FEntryID")
                ' This SELECT lists its columns in a different order from QL and BL, so the
                ' indexes below run from 0 for FNumber to 6 for FEntryID.
                Dim FTable = env.oConn.Execute(String.Format("select tic.FNumber,tic.FName,a.FEntryNum1,a.FAuxQty,a.FEntryNum2,a.FInterID,a.FEntryID from icbackentry a inner join t_icitem tic on tic.FItemID=a.FItemID where a.FMOInterID = {0} and a.FMOEntryID = {1}", FMOInterID, FMOEntryID))
                Dim needTable As DataTable = SearchStrColumn(FTable, keyword)

                For Each FRow As DataRow In needTable.Rows()

                    Dim row = vsContent.AddDataRow()
                    vsContent.Row = row
                    vsContent.Txt(Col_FNumber, -1) = TxtD(FRow, 0)
                    vsContent.Txt(Col_FName, -1) = TxtD(FRow, 1)

                    vsContent.Dbl(Col_FEntryNum1, -1) = DblD(FRow, 2)
                    vsContent.Dbl(Col_FAuxQty, -1) = DblD(FRow, 3)

                    vsContent.Dbl(Col_FQLQty, -1) = DblD(FRow, 4)

                    vsContent.Int(Col_FInterID, -1) = IntD(FRow, 5)
                    vsContent.Int(Col_FEntryID, -1) = IntD(FRow, 6)
                Next
            Case ModeE.TC
                Dim Col_FNumber = vsContent.GetColOrder("FNumber")
                Dim Col_FName = vsContent.GetColOrder("FName")
                Dim Col_FQLQty = vsContent.GetColOrder("FQLQty")
                Dim Col_FEntryNum1 = vsContent.GetColOrder("FEntryNum1")
                Dim Col_FAuxQty = vsContent.GetColOrder("FAuxQty")

                Dim Col_FQLQtyN = vsContent.GetColOrder("FQLQtyN")
                Dim Col_FEntryNum1N = vsContent.GetColOrder("FEntryNum1N")
                Dim Col_FAuxQtyN = vsContent.GetColOrder("FAuxQtyN")

                Dim Col_FInterID = vsContent.GetColOrder("FInterID")
                Dim Col_FEntryID = vsContent.GetColOrder("FEntryID")

                Dim FTable = env.oConn.Execute(String.Format("select tic.FNumber,tic.FName,a.FEntryNum1,a.FAuxQty,a.FEntryNum2,a.FInterID,a.FEntryID from icbackentry a inner join t_icitem tic on tic.FItemID=a.FItemID where a.FMOInterID = {0} and a.FMOEntryID = {1}", FMOInterID, FMOEntryID))
                Dim needTable As DataTable = SearchStrColumn(FTable, keyword)

                For Each FRow As DataRow In needTable.Rows()

                    Dim row = vsContent.AddDataRow()
                    vsContent.Row = row
                    vsContent.Txt(Col_FNumber, -1) = TxtD(FRow, 0)
                    vsContent.Txt(Col_FName, -1) = TxtD(FRow, 1)

                    ' Each loaded value is written twice, once into the hidden original column and
                    ' once into its visible N copy, so an untouched row compares equal in
                    ' okbtn_Click.
                    Dim FEntryNum1 = DblD(FRow, 2)
                    Dim FAuxQty = DblD(FRow, 3)
                    Dim FQLQty = DblD(FRow, 4)
                    vsContent.Dbl(Col_FEntryNum1, -1) = FEntryNum1 '应领数量
                    vsContent.Dbl(Col_FAuxQty, -1) = FAuxQty '已领数量
                    vsContent.Dbl(Col_FQLQty, -1) = FQLQty '欠料数量

                    vsContent.Dbl(Col_FEntryNum1N, -1) = FEntryNum1 '应领数量
                    vsContent.Dbl(Col_FAuxQtyN, -1) = FAuxQty '已领数量
                    vsContent.Dbl(Col_FQLQtyN, -1) = FQLQty '欠料数量

                    vsContent.Int(Col_FInterID, -1) = IntD(FRow, 5)
                    vsContent.Int(Col_FEntryID, -1) = IntD(FRow, 6)
                Next
        End Select
    End Sub

    ''' <summary>
    ''' Validates all grid rows for the current mode, collects the rows that carry a change, then
    ''' writes them. A validation exception stops the click before the first SQL statement, makes
    ''' the offending cell active and leaves the dialog open.
    ''' </summary>
    Private Sub okbtn_Click(sender As Object, e As EventArgs) Handles okbtn.Click
        Select Case mode
            Case ModeE.QL
                Dim Col_FInterID = vsContent.GetColOrder("FInterID")
                Dim Col_FEntryID = vsContent.GetColOrder("FEntryID")
                Dim Col_FNumber = vsContent.GetColOrder("FNumber")
                Dim Col_FName = vsContent.GetColOrder("FName")
                ' Col_FQLQty reads the FEntryNum2 input column, and Col_FYLQty reads the locked
                ' FQLQty column that holds the stored shortage.
                Dim Col_FQLQty = vsContent.GetColOrder("FEntryNum2")
                Dim Col_FYLQty = vsContent.GetColOrder("FQLQty")
                Dim Col_FEntryNum1 = vsContent.GetColOrder("FEntryNum1")
                Dim Col_FAuxQty = vsContent.GetColOrder("FAuxQty")
                Try
                    Dim needTable As New List(Of QL)
                    ' Rows are read by number from 1 to DataRowCnt, and the same row number is
                    ' shown in each error message.
                    For Row = 1 To vsContent.DataRowCnt
                        vsContent.Row = Row

                        Dim FQLQty = vsContent.Dbl(Col_FQLQty, -1)
                        Dim FYLQty = vsContent.Dbl(Col_FYLQty, -1)
                        Dim FEntryNum1 = vsContent.Dbl(Col_FEntryNum1, -1)
                        Dim FAuxQty = vsContent.Dbl(Col_FAuxQty, -1)
                        ' The entered amount plus the stored shortage may not exceed the required
                        ' quantity. Example: with FEntryNum1 100 and a stored shortage of 10,
                        ' entering 95 gives 105 and the row is rejected, while entering 5 passes.
                        If FQLQty + FYLQty > FEntryNum1 Then
                            vsContent.SetActiveCell(Col_FQLQty, Row)
                            Throw New BFO.Ex.CustomerException($"行号:{Row} 操作数量 + 欠料数量 > 应领数量", False)
                        End If
                        ' The new shortage is the stored shortage plus the entry, and the new
                        ' issued quantity is what remains of the required quantity. Example: 100
                        ' required, 10 stored and 5 entered gives FEntryNum2 15 and FAuxQty 85,
                        ' whatever FAuxQty the grid shows.
                        Dim newFEntryNum2 = FYLQty + FQLQty
                        Dim newFYLQty = FEntryNum1 - newFEntryNum2

                        Dim FInterID = vsContent.Int(Col_FInterID, -1)
                        Dim FEntryID = vsContent.Int(Col_FEntryID, -1)

                        ' The negative check runs after the total check, so a negative entry that
                        ' passes the total test is still rejected here.
                        If FQLQty < 0 Then
                            vsContent.SetActiveCell(Col_FQLQty, Row)
                            Throw New BFO.Ex.CustomerException($"行号:{Row} 操作数量不能小于0", False)
                        End If
                        ' The QL arguments are in the order new shortage (FEntryNum2), entered
                        ' amount (FActionQty), new issued quantity (FYLQty). Swapping them writes
                        ' the wrong columns. Rows with no amount entered are neither updated nor
                        ' logged.
                        If FQLQty <> 0 Then
                            needTable.Add(New QL(FInterID, FEntryID, newFEntryNum2, FQLQty, newFYLQty))
                        End If
                    Next
                    ' At least one row must carry a nonzero amount; otherwise nothing is written
                    ' and the dialog stays open.
                    If needTable.Count = 0 Then
                        Throw New BFO.Ex.CustomerException("操作数量都为0,无需录入欠料", False)
                    End If
                    '录入
                    Dim FNow As DateTime = DateTime.Now
                    ' All updates and log rows of one click share the single FNow timestamp taken
                    ' above.
                    For Each qlItem As QL In needTable
                        env.oConn.ExecuteNonQuery(String.Format("update ICBackEntry set FEntryNum2={0},FAuxQty={1} where FInterID={2} and FEntryID={3}", qlItem.FEntryNum2, qlItem.FYLQty, qlItem.FInterID, qlItem.FEntryID))
                        If qlItem.FActionQty <> 0 Then
                            ' FActionType 1 marks a shortage entry. The log's FQLQty receives the
                            ' new total shortage, while the entered amount goes to FActionQty.
                            env.oConn.ExecuteNonQuery(String.Format("insert into t_ZTQLBLLog (FInterID,FEntryID,FActionQty,FQLQty,FCreateTime,FActionType,FActionName) values ({0},{1},{2},{3},'{4}',1,'{5}')", qlItem.FInterID, qlItem.FEntryID, qlItem.FActionQty, qlItem.FEntryNum2, FNow, If(GX, "").Replace("'", "''")))
                        End If
                    Next

                    ' Set only after the write loop finishes. On any exception the result is left
                    ' unchanged.
                    Me.DialogResult = DialogResult.OK

                Catch ex As Exception

                    ' Validation errors and database errors both end here, so the dialog stays
                    ' open with its grid contents for correction.
                    BFO.MessageBox.ShowError(ex, Nothing, 0)
                End Try
            Case ModeE.BL
                Dim Col_FInterID = vsContent.GetColOrder("FInterID")
                Dim Col_FEntryID = vsContent.GetColOrder("FEntryID")
                Dim Col_FNumber = vsContent.GetColOrder("FNumber")
                Dim Col_FName = vsContent.GetColOrder("FName")
                Dim Col_FBLQty = vsContent.GetColOrder("FBLQty")
                ' Col_FQLQty reads the locked FEntryNum2 column holding the stored shortage, and
                ' Col_FBLQty reads the input.
                Dim Col_FQLQty = vsContent.GetColOrder("FEntryNum2")
                Dim Col_FAuxQty = vsContent.GetColOrder("FAuxQty")
                Try
                    Dim needTable As New List(Of BL)
                    For Row = 1 To vsContent.DataRowCnt
                        vsContent.Row = Row

                        Dim FQLQty = vsContent.Dbl(Col_FQLQty, -1)
                        Dim FBLQty = vsContent.Dbl(Col_FBLQty, -1)
                        Dim FAuxQty = vsContent.Dbl(Col_FAuxQty, -1)
                        ' A supplement cannot exceed the stored shortage. Example: with a shortage
                        ' of 15, entering 20 is rejected, while entering 15 clears it.
                        If FBLQty > FQLQty Then
                            vsContent.SetActiveCell(Col_FBLQty, Row)
                            Throw New BFO.Ex.CustomerException($"行号:{Row} 操作数量 > 已欠料数量", False)
                        End If
                        If FBLQty < 0 Then
                            vsContent.SetActiveCell(Col_FBLQty, Row)
                            Throw New BFO.Ex.CustomerException($"行号:{Row} 操作数量不能小于0", False)
                        End If
                        Dim FInterID = vsContent.Int(Col_FInterID, -1)
                        Dim FEntryID = vsContent.Int(Col_FEntryID, -1)

                        ' Moves the supplement from shortage to issued. Example: shortage 15,
                        ' issued 85 and supplement 5 gives shortage 10 and issued 90, so their sum
                        ' stays 100.
                        Dim newNowFQty = FAuxQty + FBLQty '现在新的已领数量
                        Dim newNowFQLQty = FQLQty - FBLQty '现在新的欠料数量

                        If FBLQty <> 0 Then
                            ' The BL constructor takes the new shortage, the new issued quantity
                            ' and then the entered amount, an order different from QL's
                            ' constructor.
                            needTable.Add(New BL(FInterID, FEntryID, newNowFQLQty, newNowFQty, FBLQty))
                        End If
                    Next

                    If needTable.Count = 0 Then
                        Throw New BFO.Ex.CustomerException("操作数量都为0,无需进行补料", False)
                    End If

                    '录入
                    Dim FNow As DateTime = DateTime.Now
                    For Each blItem As BL In needTable

                        env.oConn.ExecuteNonQuery(String.Format("update ICBackEntry set FEntryNum2={0},FAuxQty={1} where FInterID={2} and FEntryID={3}", blItem.FEntryNum2, blItem.FAuxQty, blItem.FInterID, blItem.FEntryID))
                        ' FActionType 2 marks a supplement. Every queued row is logged, because
                        ' zero rows were dropped above.
                        env.oConn.ExecuteNonQuery(String.Format("insert into t_ZTQLBLLog (FInterID,FEntryID,FActionQty,FQLQty,FCreateTime,FActionType,FActionName) values ({0},{1},{2},{3},'{4}',2,'{5}')", blItem.FInterID, blItem.FEntryID, blItem.FActionQty, blItem.FEntryNum2, FNow, If(GX, "").Replace("'", "''")))
                    Next

                    Me.DialogResult = DialogResult.OK

                Catch ex As Exception

                    BFO.MessageBox.ShowError(ex, Nothing, 0)
                End Try
            Case ModeE.WL
                Dim Col_FNumber = vsContent.GetColOrder("FNumber")
                Dim Col_FName = vsContent.GetColOrder("FName")
                Dim Col_FYCQty = vsContent.GetColOrder("FYCQty")
                Dim Col_FYCNote = vsContent.GetColOrder("FYCNote")
                Dim Col_FAuxQty = vsContent.GetColOrder("FAuxQty")
                Dim Col_FEntryNum1 = vsContent.GetColOrder("FEntryNum1")
                Dim Col_FQLQty = vsContent.GetColOrder("FQLQty")
                Dim Col_FInterID = vsContent.GetColOrder("FInterID")
                Dim Col_FEntryID = vsContent.GetColOrder("FEntryID")
                Try
                    ' Assigned to the field rather than a local, so GetWLStr can read the accepted
                    ' rows after the dialog closes; each click starts a fresh list.
                    wlList = New List(Of WL)
                    For Row = 1 To vsContent.DataRowCnt
                        vsContent.Row = Row
                        Dim FNumber = vsContent.Txt(Col_FNumber, -1)
                        Dim FName = vsContent.Txt(Col_FName, -1)
                        Dim FYCQty = vsContent.Dbl(Col_FYCQty, -1)
                        Dim FYCNote = vsContent.Txt(Col_FYCNote, -1)
                        Dim FAuxQty = vsContent.Dbl(Col_FAuxQty, -1)
                        Dim FEntryNum1 = vsContent.Dbl(Col_FEntryNum1, -1)
                        Dim FQLQty = vsContent.Dbl(Col_FQLQty, -1)
                        ' Same ceiling as QL: the exception quantity plus the stored shortage may
                        ' not exceed the required quantity.
                        If FYCQty + FQLQty > FEntryNum1 Then
                            vsContent.SetActiveCell(Col_FYCQty, Row)
                            Throw New BFO.Ex.CustomerException($"行号:{Row} 异常数量 + 欠料数量 > 应领数量", False)
                        End If
                        ' The exception quantity is added to the shortage, and the issued quantity
                        ' is recomputed from the required quantity, as in QL. Example: required
                        ' 50, shortage 5 and exception 3 gives FEntryNum2 8 and FYLQty 42.
                        Dim newFEntryNum2 = FQLQty + FYCQty
                        Dim newFYLQty = FEntryNum1 - newFEntryNum2
                        Dim FInterID = vsContent.Int(Col_FInterID, -1)
                        Dim FEntryID = vsContent.Int(Col_FEntryID, -1)

                        If FYCQty < 0 Then
                            vsContent.SetActiveCell(Col_FYCQty, Row)
                            Throw New BFO.Ex.CustomerException($"行号:{Row} 操作数量不能小于0", False)
                        End If
                        ' A row with a note but zero quantity is still kept. Its update writes the
                        ' shortage unchanged and FAuxQty as FEntryNum1 minus the shortage, and it
                        ' gets no log row because of the check below.
                        If FYCQty > 0 OrElse String.IsNullOrEmpty(FYCNote) = False Then '如果他数量都为0,且原因都为空,则不让他录入,
                            wlList.Add(New WL(FNumber, FName, FYCQty, FYCNote, FInterID, FEntryID, newFEntryNum2, newFYLQty))
                        End If

                    Next
                    If wlList.Count = 0 Then
                        Throw New BFO.Ex.CustomerException("异常数量都为0或者异常原因都为空,无法录入", False)
                    End If
                    '录入
                    Dim FNow As DateTime = DateTime.Now
                    For Each wlItem As WL In wlList
                        env.oConn.ExecuteNonQuery(String.Format("update ICBackEntry set FEntryNum2={0},FAuxQty={1} where FInterID={2} and FEntryID={3}", wlItem.FEntryNum2, wlItem.FYLQty, wlItem.FInterID, wlItem.FEntryID))
                        ' Logged with FActionType 1, the same type as a QL entry, using the
                        ' exception quantity as FActionQty.
                        If wlItem.FYCQty <> 0 Then
                            env.oConn.ExecuteNonQuery(String.Format("insert into t_ZTQLBLLog (FInterID,FEntryID,FActionQty,FQLQty,FCreateTime,FActionType,FActionName) values ({0},{1},{2},{3},'{4}',1,'{5}')", wlItem.FInterID, wlItem.FEntryID, wlItem.FYCQty, wlItem.FEntryNum2, FNow, If(GX, "").Replace("'", "''")))
                        End If
                    Next

                    Me.DialogResult = DialogResult.OK

                Catch ex As Exception

                    BFO.MessageBox.ShowError(ex, Nothing, 0)
                End Try
            Case ModeE.TC
                Dim Col_FNumber = vsContent.GetColOrder("FNumber")
                Dim Col_FName = vsContent.GetColOrder("FName")
                Dim Col_FAuxQty = vsContent.GetColOrder("FAuxQty")
                Dim Col_FEntryNum1 = vsContent.GetColOrder("FEntryNum1")
                Dim Col_FQLQty = vsContent.GetColOrder("FQLQty")

                Dim Col_FAuxQtyN = vsContent.GetColOrder("FAuxQtyN")
                Dim Col_FEntryNum1N = vsContent.GetColOrder("FEntryNum1N")
                Dim Col_FQLQtyN = vsContent.GetColOrder("FQLQtyN")

                Dim Col_FInterID = vsContent.GetColOrder("FInterID")
                Dim Col_FEntryID = vsContent.GetColOrder("FEntryID")
                Try
                    Dim tcList As New List(Of TC)
                    For Row = 1 To vsContent.DataRowCnt
                        vsContent.Row = Row

                        Dim FNumber = vsContent.Txt(Col_FNumber, -1)
                        Dim FName = vsContent.Txt(Col_FName, -1)

                        Dim FAuxQty = vsContent.Dbl(Col_FAuxQty, -1)
                        Dim FEntryNum1 = vsContent.Dbl(Col_FEntryNum1, -1)
                        Dim FQLQty = vsContent.Dbl(Col_FQLQty, -1)

                        Dim FAuxQtyN = vsContent.Dbl(Col_FAuxQtyN, -1)
                        Dim FEntryNum1N = vsContent.Dbl(Col_FEntryNum1N, -1)
                        Dim FQLQtyN = vsContent.Dbl(Col_FQLQtyN, -1)

                        Dim FInterID = vsContent.Int(Col_FInterID, -1)
                        Dim FEntryID = vsContent.Int(Col_FEntryID, -1)


                        ' Exact Double comparison of each hidden original with its edited copy; a
                        ' row counts as changed if any one of the three values differs.
                        If FQLQty = FQLQtyN AndAlso
                        FAuxQty = FAuxQtyN AndAlso
                        FEntryNum1 = FEntryNum1N Then
                            Continue For
                        End If
                        ' TC receives the edited shortage, issued and required quantities plus the
                        ' original shortage, from which FActionQty is derived.
                        tcList.Add(New TC(FNumber, FName, FInterID, FEntryID, FQLQtyN, FAuxQtyN, FEntryNum1N, FQLQty))


                    Next
                    ' This mode has no empty-list check: when no row changed, nothing is written
                    ' and the dialog still returns OK.
                    Dim FNow As DateTime = DateTime.Now
                    For Each tcItem As TC In tcList
                        ' Unlike the other modes, this also rewrites the required quantity
                        ' FEntryNum1, and the edited values are stored as typed, with no range
                        ' check.
                        env.oConn.ExecuteNonQuery(String.Format("update ICBackEntry set FEntryNum2={0},FEntryNum1={1},FAuxQty={2} where FInterID={3} and FEntryID={4}", tcItem.FEntryNum2N, tcItem.FEntryNum1N, tcItem.FAuxQtyN, tcItem.FInterID, tcItem.FEntryID))
                        ' FActionType 3 marks a direct edit. FActionQty is the change in shortage,
                        ' which can be negative.
                        env.oConn.ExecuteNonQuery(String.Format("insert into t_ZTQLBLLog (FInterID,FEntryID,FActionQty,FQLQty,FCreateTime,FActionType,FActionName) values ({0},{1},{2},{3},'{4}',3,'{5}')", tcItem.FInterID, tcItem.FEntryID, tcItem.FActionQty, tcItem.FEntryNum2N, FNow, If(GX, "").Replace("'", "''")))
                    Next
                    Me.DialogResult = DialogResult.OK
                Catch ex As Exception
                    BFO.MessageBox.ShowError(ex, Nothing, 0)
                End Try
        End Select
    End Sub

    ''' <summary>
    ''' 返回异常记录
    ''' </summary>
    ''' <returns></returns>
    Friend Function GetWLStr() As String
        ' Builds one code, name, quantity and reason entry for each WL row accepted on the last OK
        ' click and joins them with semicolons; an empty list yields an empty string. wlList is
        ' assigned only in the WL branch of okbtn_Click, so that click must have run first.
        Dim wlstr As New List(Of String)
        For Each wlItem In wlList
            wlstr.Add($"物料代码:{wlItem.FNumber},物料名称:{wlItem.FName},异常数量:{wlItem.FYCQty},异常原因:{wlItem.FYCNote}")
        Next
        Return String.Join(";", wlstr)
    End Function

    ''' <summary>
    ''' Closes without writing anything; DialogResult is not set to OK here.
    ''' </summary>
    Private Sub cancelbtn_Click(sender As Object, e As EventArgs) Handles cancelbtn.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Pressing Enter jumps to the first row whose material number or name equals the text exactly;
    ''' on each row the number is tested before the name.
    ''' </summary>
    Private Sub txtss_KeyDown(sender As Object, e As KeyEventArgs) Handles txtss.KeyDown
        If e.KeyCode = Keys.Enter Then
            Dim Col_FNumber = vsContent.GetColOrder("FNumber")
            Dim Col_FName = vsContent.GetColOrder("FName")
            For row = 1 To vsContent.MaxRows
                vsContent.Row = row
                ' This is a whole-value comparison, not the substring filter of SearchStrColumn,
                ' so partial text matches nothing.
                If vsContent.Txt(Col_FNumber, -1) = txtss.Text Then
                    vsContent.SetActiveCell(Col_FNumber, row)
                    Exit Sub
                ElseIf vsContent.Txt(Col_FName, -1) = txtss.Text Then
                    vsContent.SetActiveCell(Col_FName, row)
                    Exit Sub
                End If

            Next
            ' Reached only when no row matched; the message stays for 3000 milliseconds.
            BFO.Toast.ShowInfo("未找到匹配项", 3000, True)
        End If
    End Sub

    ''' <summary>
    ''' Keeps the column descriptions that the constructor passed to the grid setup.
    ''' </summary>
    Private ReadOnly m_ColSet As List(Of BFO.Tbl.T_TblListTitle)

    ''' <summary>
    ''' Holds one QL row's write: FEntryNum2 and FYLQty go into the ICBackEntry update, and
    ''' FActionQty goes into the log.
    ''' </summary>
    Private Class QL
        Friend Sub New(FInterID As Integer, FEntryID As Integer, FEntryNum2 As Double, FActionQty As Double, FYLQty As Double)
            Me.FInterID = FInterID
            Me.FEntryID = FEntryID
            Me.FEntryNum2 = FEntryNum2
            Me.FActionQty = FActionQty
            Me.FYLQty = FYLQty
        End Sub
        Friend ReadOnly FInterID As Integer
        Friend ReadOnly FEntryID As Integer
        Friend ReadOnly FEntryNum2 As Double
        Friend ReadOnly FActionQty As Double
        Friend ReadOnly FYLQty As Double
    End Class
    ''' <summary>
    ''' Holds one BL row's write. FAuxQty here is already the new issued quantity, not the value
    ''' loaded from the table.
    ''' </summary>
    Private Class BL
        Friend Sub New(FInterID As Integer, FEntryID As Integer, FEntryNum2 As Double, FAuxQty As Double, FActionQty As Double)
            Me.FInterID = FInterID
            Me.FEntryID = FEntryID
            Me.FEntryNum2 = FEntryNum2
            Me.FAuxQty = FAuxQty
            Me.FActionQty = FActionQty
        End Sub
        Friend ReadOnly FInterID As Integer
        Friend ReadOnly FEntryID As Integer
        Friend ReadOnly FEntryNum2 As Double
        Friend ReadOnly FAuxQty As Double
        Friend ReadOnly FActionQty As Double
    End Class
    ''' <summary>
    ''' Carries both the display text used by GetWLStr and the values written to ICBackEntry for one
    ''' accepted exception row.
    ''' </summary>
    Private Class WL

        Friend Sub New(FNumber As String, FName As String, FYCQty As Double, FYCNote As String, FInterID As Integer, FEntryID As Integer, FEntryNum2 As Double, FYLQty As Double)
            Me.FNumber = FNumber
            Me.FName = FName
            Me.FYCQty = FYCQty
            Me.FYCNote = FYCNote
            Me.FInterID = FInterID
            Me.FEntryID = FEntryID
            Me.FEntryNum2 = FEntryNum2
            Me.FYLQty = FYLQty
        End Sub

        Friend ReadOnly FNumber As String
        Friend ReadOnly FName As String
        Friend ReadOnly FYCQty As Double
        Friend ReadOnly FYCNote As String
        Friend ReadOnly FInterID As Integer
        Friend ReadOnly FEntryID As Integer

        ''' <summary>
        ''' 欠料数量
        ''' </summary>
        Friend ReadOnly FEntryNum2 As Double '欠料数量

        ''' <summary>
        ''' 已领数量
        ''' </summary>
        Friend ReadOnly FYLQty As Double '已领数量
    End Class
    ''' <summary>
    ''' Holds one edited row. The N fields are the values to store, and FEntryNum2 keeps the loaded
    ''' shortage so FActionQty can report the difference.
    ''' </summary>
    Private Class TC
        Friend Sub New(FNumber As String, FName As String, FInterID As Integer, FEntryID As Integer, FEntryNum2N As Double, FAuxQtyN As Double, FEntryNum1N As Double, FEntryNum2 As Double)
            Me.FNumber = FNumber
            Me.FName = FName
            Me.FInterID = FInterID
            Me.FEntryID = FEntryID
            Me.FEntryNum2N = FEntryNum2N
            Me.FAuxQtyN = FAuxQtyN
            Me.FEntryNum1N = FEntryNum1N
            Me.FEntryNum2 = FEntryNum2
        End Sub
        Friend ReadOnly FNumber As String
        Friend ReadOnly FName As String
        Friend ReadOnly FInterID As Integer
        Friend ReadOnly FEntryID As Integer

        Friend ReadOnly FEntryNum2N As Double
        Friend ReadOnly FAuxQtyN As Double
        Friend ReadOnly FEntryNum1N As Double

        Friend ReadOnly FEntryNum2 As Double
        ''' <summary>
        ''' The change in shortage made by the edit. Example: loaded 10 and edited 12 gives 2, while
        ''' edited 7 gives -3.
        ''' </summary>
        Friend ReadOnly Property FActionQty As Double
            Get
                Return FEntryNum2N - FEntryNum2
            End Get
        End Property
    End Class
    ''' <summary>
    ''' Filled only by the WL branch of okbtn_Click and read by GetWLStr; it stays Nothing in the
    ''' other modes.
    ''' </summary>
    Private wlList As List(Of WL)

    ''' <summary>
    ''' Chooses the column layout in the constructor, the loader branch in ReGetData and the save
    ''' path in okbtn_Click. QL adds to the shortage, BL moves shortage to issued, WL records an
    ''' exception quantity and note, and TC stores edited values directly.
    ''' </summary>
    Public Enum ModeE
        QL
        BL
        WL
        TC
    End Enum

End Class
