' Covers the form's start and finish grid buttons, a process picker, fixed-list scans and turning
' a packed box into a production receipt, plus the column split done when AuxCustomSet is built. A
' button in vsContent's FStartKG column does one of two things. When ShowStartMode is 1 it writes
' new t_gxtime start rows, one per chosen machine, copied from the clicked row. Otherwise it
' collects finished quantities in frmWGInput and saves them through stepEnd.ScanSaveOne. Either
' way the step grids are reloaded afterwards. EntryDTToBill2 checks the active completion row and
' has modGenBill build a production receipt from the box count, then CopyLotno99to2 moves that
' box's lot rows onto the receipt and stamps T_GxTime with the receipt's FInterID.
Imports BFO
Imports BFO.Common
Imports T_TblListTitle = BFO.Tbl.T_TblListTitle
Imports System.Runtime.InteropServices

Imports JYPublicBase.TOPERP
Imports PrileRia.Tbl

Partial Friend Class frmBillJXCEntryDTZT
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Holds, for one input, its page row, field name, host panel, label, editor control, action
    ''' state and column setting, all set together by the constructor.
    ''' </summary>
    Private Class LabelTextBox
        Public PageRow As Integer
        Public FRepFld As String
        Public Parent As Panel
        Public Label As Label
        Public TextBox As Control
        Public FAction As EGxState
        Public ColSet As T_TblListTitle
        Public Sub New(ByVal PageRow As Integer, ByVal FRepFld As String, ByVal Parent As Panel, ByVal Label As Label, _
                       ByVal TextBox As Control, ByVal FAction As EGxState)
            Me.PageRow = PageRow : Me.FRepFld = FRepFld : Me.Parent = Parent : Me.Label = Label : Me.TextBox = TextBox : Me.FAction = FAction
        End Sub
    End Class

    Partial Public Class AuxCustomSet
        Public parent As frmBillJXCEntryDTZT
        Private _inputList As List(Of LabelTextBox)
        Public startColSet As List(Of T_TblListTitle)
        Public endColSet As List(Of T_TblListTitle)
        Friend ReadOnly Property FSubGroup_Title As String

        Private link_PrevGx As List(Of String)
        Private saveToMX As Dictionary
        Public Sub New(ByVal parent As frmBillJXCEntryDTZT)
            Me.parent = parent
            Dim prepared As New List(Of T_TblListTitle)
            startColSet = New List(Of T_TblListTitle)
            endColSet = New List(Of T_TblListTitle)
            Dim colSet As T_TblListTitle
            ' Walks the parent's columns backwards so RemoveAt(i) does not shift the items still
            ' to be visited, and Insert(0, ...) keeps the removed columns in their original order.
            For i As Integer = parent.m_ColSet.Count - 1 To 0 Step -1
                colSet = parent.m_ColSet.Item(i)
                ' Every column with FRepPage above 10 is taken out of parent.m_ColSet and kept in
                ' prepared, whether or not it also lands in the start or end set.
                If colSet.FRepPage > 10 Then
                    If colSet.FRepPage = 11 AndAlso colSet.FRepFld = "FStartKG" AndAlso colSet.FRepHide = EHide.e_NoHide Then
                        startColSet.Insert(0, colSet)
                    End If
                    If colSet.FRepPage = 13 AndAlso colSet.FRepFld = "FQtyJHEnd" AndAlso colSet.FRepHide = EHide.e_NoHide Then
                        endColSet.Insert(0, colSet)
                    End If
                    parent.m_ColSet.RemoveAt(i)
                    prepared.Insert(0, colSet)
                End If
            Next
            ' Example: m_ColSet [A p1, B p11 FStartKG, C p13 FQtyJHEnd, D p2] leaves m_ColSet [A,
            ' D], startColSet [B, A, D], endColSet [C, A, D]. With several matches, the rest go in
            ' after the first match.
            If startColSet.Count > 0 Then
                startColSet.InsertRange(1, parent.m_ColSet)
            Else
                ' With no visible FStartKG column, startColSet is the parent's own list object, so
                ' later changes to either list show in both; the same holds for endColSet below.
                startColSet = parent.m_ColSet
            End If
            If endColSet.Count > 0 Then
                endColSet.InsertRange(1, parent.m_ColSet)
            Else
                endColSet = parent.m_ColSet
            End If
            ' Receives only the columns removed from page 11 and above.
            InitForm_Input(prepared)
        End Sub
    End Class

    Private Sub vsContent_ButtonClicked(ByVal sender As Object, ByVal e As AxFPUSpreadADO._DSpreadEvents_ButtonClickedEvent) Handles vsContent.ButtonClicked
        Dim jtFilter As String = "", sqlJT As String = ""
        Dim gxRowData As Dictionary = Nothing, dtGx As ADODB.Recordset = Nothing
        ' Setting Col first makes DataField name the clicked column's field, which selects the
        ' case below; buttons in any other column do nothing.
        vsContent.Col = e.Col
        Try
            Select Case UCase(vsContent.DataField)
                Case "FSTARTKG"
                    vsContent.Row = vsContent.ActiveRow
                    ' Mode 1 starts work on machines, while any other mode records a completion
                    ' for the clicked row.
                    If ShowStartMode = 1 Then
                        gxRowData = DBGridUtil.GetGridRowData(vsContent, vsContent.ActiveRow)
                        ' When the system property FMakeFlowQtyMustEqual is 1, a start is refused
                        ' once the finished quantity (FQtyLP + FQtyBLP + FQtyBLPTZ) of this bill's
                        ' process entry has reached its received quantity FQtyJH. For example, 60
                        ' + 30 + 10 = 100 against FQtyJH 100 blocks it.
                        If MyEnv.oDictSysICProp.Int("FMakeFlowQtyMustEqual") = 1 Then
                            dtGx = MyEnv.oConn.Execute("select (u1.fqtylp+u1.fqtyblp+u1.fqtyblptz) as fqtywg,u1.fqtyjh from icmakeflow v1 inner join icmakeflowentry u1 on v1.finterid=u1.finterid inner join t_icitem tic on tic.fitemid=u1.fitemid where (u1.fqtylp+u1.fqtyblp+u1.fqtyblptz)>=u1.fqtyjh and v1.fbillno='" & _
                                Replace(gxRowData.Txt("FBillNo"), "'", "''") & "' and tic.fnumber='" & Replace(gxRowData.Txt("FGXCode"), "'", "''") & "'")
                            If dtGx.RecordCount > 0 Then
                                MyEnv.MessageBox.Show("当前工单，工序已完工数量 >= 接收数量 （已完工： " & Val(dtGx.Fields("fqtywg").Value) & "，" & _
                                                      "接收：" & Val(dtGx.Fields("fqtyjh").Value) & "）。", MessageBoxIcon.Warning)
                                Exit Sub
                            End If
                        End If
                        ' The employee's FJTNumber holds a comma-separated list of machine codes.
                        ' An empty or missing value ends the handler with an error toast.
                        Dim JTNumbers As String = MyEnv.oConn.ExecuteScalar(String.Format("select FJTNumber from t_emp where FNumber = '{0}'", Replace(vsContent.Txt("FEmpCode"), "'", "''")))
                        If JTNumbers IsNot Nothing AndAlso Not String.IsNullOrEmpty(JTNumbers) Then
                            '显示可用机台，选择机台或者选择多个机台
                            Dim jtList() As String = JTNumbers.Split(","), Filter As New List(Of String)
                            For Each lst1 As String In jtList
                                Filter.Add("'" & Replace(lst1, "'", "''") & "'")
                            Next
                            jtFilter = "fnumber in (" & String.Join(",", Filter) & ")"
                            ' The query lists every machine, and jtFilter narrows the selector to
                            ' the employee's own codes.
                            sqlJT = "select 0 as fsel,fnumber,fname,FDepName from t_gxJTEquipment where 1=1 order by fnumber"
                            Dim jtSel As Vector = g_oSel.ShowSelectStaticMult(MyEnv.oConn, "SelJTFromDTZT", "选择机台", sqlJT,
                                                                              "选择,机台编码,机台名称,关联部门", "1000,1000,1000,1000", True,
                                                                              jtFilter,
                                                                              IReportSelect.ESelectMode.e_SelMult, 0, Nothing)
                            ' Goes on only when the multi-select selector returns a vector whose
                            ' UBound is above 0.
                            If jtSel IsNot Nothing AndAlso jtSel.UBound > 0 Then
                                Dim clickedFID As Integer = vsContent.Int("FID")
                                If clickedFID > 0 Then
                                    Dim tblSchema As DataTable = DBUtil.GetTableSchema(MyEnv.oConn, "t_gxtime")
                                    Dim pkeyFld(1) As String
                                    pkeyFld(0) = "fid"
                                    ' The clicked t_gxtime row is read once and used as the
                                    ' template for every machine. Each pass overwrites the same
                                    ' fields, so each insert differs only in FJTNumber.
                                    Dim newTime As Dictionary = DBUtil.GetFieldValues(MyEnv.oConn, String.Format("select * from t_gxtime where FID = {0}", clickedFID))
                                    ' Taken once before the loop, so all rows written by one click
                                    ' share the same FActionTime.
                                    Dim dtAct As Date = Date.Now
                                    Dim insertSql As String
                                    For Each dict3 As Dictionary In jtSel
                                        newTime.Item("FJTNumber") = dict3.Txt("fnumber")
                                        newTime.Item("FActionTime") = dtAct
                                        ' FIDPG links each new row back to the clicked record.
                                        newTime.Item("FIDPG") = clickedFID
                                        newTime.Item("FIDWG") = 0
                                        newTime.Item("FIsLast") = 1
                                        newTime.Item("FFPType") = 0

                                        ' A machine is skipped, with a warning, when an FAction 1
                                        ' row flagged FIsLast 1 already exists for the same
                                        ' machine, bill, employee and process. The remaining
                                        ' selected machines are still processed.
                                        Dim dtTemp As DataTable = MyEnv.oConn.Execute(String.Format("select 1 from t_gxtime where FAction=1 and FIsLast = 1 and FJTNumber='{0}' and FBillNo='{1}' and FEmpCode='{2}' and FGXCode='{3}'",
                                                                     Replace(newTime.Txt("FJTNumber"), "'", "''"), Replace(newTime.Txt("FBillNo"), "'", "''"), Replace(newTime.Txt("FEmpCode"), "'", "''"), Replace(newTime.Txt("FGXCode"), "'", "''")))
                                        If dtTemp.Rows.Count > 0 Then
                                            MyEnv.MessageBox.Show("当前工单，工序，职员，机台已经启动，不能重复启动。", MessageBoxIcon.Warning)
                                            Continue For
                                        End If
                                        insertSql = DBUtil.GetSql_Insert(newTime, tblSchema, pkeyFld, Nothing, False, True).ToSQL
                                        MyEnv.oConn.ExecuteNonQuery(insertSql)
                                    Next
                                    ' Reloaded once after the loop, so the grid shows every row
                                    ' inserted for this click.
                                    stepStart.LoadData()
                                End If
                            End If
                        Else
                            Toast.ShowError("职员资料未设置机台。", 5000, True)
                            Exit Sub
                        End If
                    Else
                        vsContent.Row = e.Row
                        ' In completion mode the record comes from e.Row, while the frmWGInput
                        ' dialog below is seeded from ActiveRow.
                        Dim gt As New T_GxTime(vsContent)
                        If g_TOPExFunc_SubFunc IsNot Nothing Then
                            ' The sub-function hook can cancel the save by returning False before
                            ' any dialog is shown.
                            If Not g_TOPExFunc_SubFunc.vsContent_ButtonClicked_SaveBefore(vsContent, e, gt) Then
                                Exit Sub
                            End If
                        End If
                        Dim giveType As FrmBatchInput.PresetValue, askResult As Boolean

                        Using selector As New frmWGInput
                            selector.InitData(vsContent.GetRowData(vsContent.ActiveRow))
                            ' Cancelling the dialog leaves gt unsaved and nothing is written.
                            If selector.ShowDialog() <> DialogResult.OK Then
                                Exit Sub
                            End If
                            gt.FQtyJH = selector.pv.FQtyJH
                            gt.FPauseYY = selector.pv.FBLYY
                            ' The good, defective and adjusted-defective quantities and the defect
                            ' reason travel in gt.ToMX. FBLYY also becomes gt.FPauseYY.
                            gt.ToMX = New T_GxTime.ConfirmData
                            gt.ToMX.FQtyLP = selector.pv.FQtyLP
                            gt.ToMX.FQtyBLP = selector.pv.FQtyBLP
                            gt.ToMX.FQtyBLPTZ = selector.pv.FQtyBLPTZ
                            gt.ToMX.FBLYY = selector.pv.FBLYY
                        End Using
                        giveType = Nothing
                        ' The completion is saved through the finish step with the bill number and
                        ' employee taken from gt, and the process name and quantity taken from the
                        ' third-page labels.
                        askResult = stepEnd.ScanSaveOne(Nothing, Nothing, gt.FBillNo, gt.FEmpCode, lbl_FGXName3.Text, lbl_FQtyDD3.Text, Nothing, False, giveType, False, gt)
                        ' Both steps are reloaded, since a completion changes what the start step
                        ' shows as well as the finish step.
                        stepStart.LoadData() : stepEnd.LoadData()
                    End If
            End Select
        Catch ex As Exception
            MessageBox.ShowError(ex)
        End Try
    End Sub

    Private Sub EntryDTToBill2()
        ' Box receipts are only offered when the DORTATIX sub-function is active.
        If Not TypeOf Me.g_TOPExFunc_SubFunc Is App_DORTATIX Then Exit Sub
        Dim gxTime As New T_GxTime
        ' All values come from the active row of vsContent3, the completion step grid.
        gxTime.FID = vsContent3.Int("FID", vsContent3.ActiveRow)
        gxTime.FBillNo = vsContent3.Txt("FBillNo", vsContent3.ActiveRow)
        gxTime.FIDWG = vsContent3.Int("FIDWG", vsContent3.ActiveRow)
        gxTime.FGXCode = vsContent3.Txt("FGXCode", vsContent3.ActiveRow)
        gxTime.ticGx = New T_ICItem(0, gxTime.FGXCode, Nothing, MyEnv.oConn)
        ' The record needs its own FID, a completion link FIDWG and a bill number; any one missing
        ' stops with an error.
        If gxTime.FID = 0 OrElse gxTime.FIDWG = 0 OrElse String.IsNullOrEmpty(gxTime.FBillNo) Then
            MessageBox.Show(String.Format("完工步骤第 {0} 行缺少工序流程单信息。", vsContent3.ActiveRow), MessageBoxIcon.Error) : Exit Sub
        End If

        ' Only a completion whose process item is named 入库 can be received.
        If Not String.Equals(gxTime.ticGx.FName, "入库") Then
            MessageBox.Show(String.Format("完工步骤第 {0} 行不是入库工序。", vsContent3.ActiveRow), MessageBoxIcon.Error) : Exit Sub
        End If

        Dim iMakeBill As New ICMakeFlow(gxTime.FBillNo, MyEnv.oConn)
        ' Adds up the FAuxQty already on open, uncancelled FTranType 2 bills for the flow bill's
        ' item. When that total has reached FQtyTL, the receipt is refused; for example, 500
        ' already received against 500 fed stops here.
        Dim sql As String = String.Format(
           "select sum(u1.FAuxQty) from ICStockBill v1 inner join ICStockBillEntry u1 on v1.FInterID=u1.FInterID and v1.FTranType=2
                               where u1.FItemID={0} and v1.FClosed=0 and v1.FCancellation=0", iMakeBill.FItemID)
        Dim ProduceInStockQty As Double = InputUtil.ToDbl(DBUtil.GetFieldValue(MyEnv.oConn, sql))
        If ProduceInStockQty >= CType(iMakeBill.FQtyTL, Double) Then
            MessageBox.Show(String.Format("工序流程单 {0} 已经入库 {1}，高于投料数量 {2}。", iMakeBill.FBillNo, ProduceInStockQty, iMakeBill.FQtyTL), MessageBoxIcon.Error) : Exit Sub
        End If
        sql = String.Format("select FSeqNoX from T_GxTime where FID={0}", gxTime.FID)
        ' FSeqNoX is the box number; the copy step and the count below both work through it.
        gxTime.FSeqNoX = MyEnv.oConn.ExecuteScalar(sql)
        If String.IsNullOrEmpty(gxTime.FSeqNoX) Then
            MessageBox.Show("当前入库完工记录，箱号不存在。", MessageBoxIcon.Error) : Exit Sub
        End If
        ' The box quantity is the number of records with this box number under the packing
        ' process, one per packed record, and it becomes the receipt quantity.
        sql = String.Format("select count(1) from T_GxTime where FSeqNoX='{0}' and FGXCode='{1}'", Replace(gxTime.FSeqNoX, "'", "''"), T_ICItem.包装.FNumber)
        Dim PackQty As Integer = InputUtil.ToInt(MyEnv.oConn.ExecuteScalar(sql))

        Dim ifInStockQty As New List(Of Item(Of String))
        ifInStockQty.Add(New FrmItem.ItemTextBox("投料数量", iMakeBill.FQtyTL) With {.ReadOnly = True})
        ifInStockQty.Add(New FrmItem.ItemTextBox("已入库数量", ProduceInStockQty) With {.ReadOnly = True})
        ifInStockQty.Add(New FrmItem.ItemTextBox("箱号", gxTime.FSeqNoX) With {.ReadOnly = True})
        ifInStockQty.Add(New FrmItem.ItemTextBox("箱内数量", PackQty) With {.ReadOnly = True})
        ' The dialog only shows the figures for confirmation; every field is read-only, and only
        ' OK continues.
        If DialogResult.OK <> FrmItem.ShowDialog("将产品入库的数量", ifInStockQty, FrmItem.EButtonGroup.OK_Cancel, 0) Then
            Exit Sub
        End If

        Dim ProductInStockBill As New BFO.Tbl.ICStockBill(BillTypes.bt_rkd_生产入库单, 0)
        ' The receipt is generated from the flow bill's FInterID with PackQty and the completion
        ' FID as text. A result of 0 or less means no bill was made, so no lots are copied and
        ' nothing is opened.
        ProductInStockBill.FInterID = modGenBill.GenBillDataBy99(MyEnv, iMakeBill.FInterID, PackQty, Convert.ToString(gxTime.FID),
                                                                ProductInStockBill.FTranType, Nothing, False)
        If ProductInStockBill.FInterID > 0 Then
            CopyLotno99to2(iMakeBill, gxTime, ProductInStockBill)
            modNewBillFunc.ShowBillA(Me, ProductInStockBill.FTranType, ProductInStockBill.FInterID, 0, 0, Nothing, Nothing)
        End If
    End Sub

    ''' <summary>
    ''' Returns the sum of rows changed by its updates, not counting the final insert. It returns 0
    ''' and writes nothing when no matching lot rows are found.
    ''' </summary>
    Private Function CopyLotno99to2(ByVal bill99 As ICMakeFlow, ByVal gt As T_GxTime, ByVal bill2 As BFO.Tbl.ICStockBill) As Integer
        Dim sql As String, retVal As Integer
        Dim itemIDs As New List(Of Integer)
        ' Picks the flow bill's type 99 lot rows whose FTxt2 equals the FXLH of a T_GxTime record
        ' in this box that has no FInterIDRK yet, in FID order.
        sql = String.Format(
            "select t1.FID from icstockbillentrylotno t1 inner join T_GxTime gt on t1.FTxt2=gt.FXLH and gt.FSeqNoX='{0}' " &
            "where t1.ftrantype=99 and t1.finterid={1} and isnull(gt.FInterIDRK,0)=0 order by t1.fid", Replace(gt.FSeqNoX, "'", "''"), bill99.FInterID)
        Using dr As Data.Common.DbDataReader = MyEnv.oConn.ExecuteReader(sql, False)
            Do While dr.Read
                itemIDs.Add(IntD(dr, 0, 0))
            Loop
        End Using
        If itemIDs.Count > 0 Then
            Dim tblTrans As New DBUtil.TemporaryTable(MyEnv.oConn, Nothing)
            Try
                ' The matching rows are copied into a temporary table so they can be retyped and
                ' renumbered there before anything touches the real lot table.
                Dim tableTrans As DBUtil.TemporaryTable.Temporary = tblTrans.CreateTemporaryTable("lotno99to2",
                    String.Format("select * from icstockbillentrylotno u1 where u1.ftrantype=99 and u1.finterid={0} and isnull(FInterIDRK,0)=0 and fid in ({1}) order by u1.fid",
                                  bill99.FInterID, InputUtil.StrJoin(itemIDs, ",", Nothing)))
                Dim tbl1 As String = tableTrans.TableName

                ' Moves every copy onto the receipt (type 2, the new FInterID) and blanks FHeNo so
                ' it can be reassigned below.
                sql = String.Format("update {0} set ftrantype=2,finterid={1},FHeNo='';", tbl1, bill2.FInterID)
                retVal += MyEnv.oConn.ExecuteNonQuery(sql)

                sql = String.Format("select fid from {0} order by fid", tbl1)
                Dim dtTemp As DataTable = MyEnv.oConn.ExecuteTable(sql, True, Nothing)
                Dim n As Integer = 0, sFHeNo As String = Nothing
                For Each row As DataRow In dtTemp.Rows
                    ' A new FHeNo is taken at n = 0, 200, 400, … and written to every row from
                    ' that fid onward, so each later group overwrites the tail. For example, 450
                    ' rows end up as 200, 200 and 50 under three numbers.
                    If n Mod 200 = 0 Then
                        ' The number series key combines both bill types, for example 99 and 2
                        ' give 99 * 100 + 2 = 9902.
                        sFHeNo = GetNextFHeNo(bill99.FTranType * 100 + bill2.FTranType, "FHeNo", "ICStockBillEntryLotNo", bill99.FItemID)
                        sql = String.Format("update {0} set FHeNo='{1}' where fid>={2};", tbl1, sFHeNo, row("fid"))
                        retVal += MyEnv.oConn.ExecuteNonQuery(sql)
                    End If
                    n += 1
                Next
                ' Only the insert into the real table and the FInterIDRK stamp run inside the
                ' transaction, so they commit or roll back together.
                MyEnv.oConn.BeginTrans(Nothing, IsolationLevel.ReadCommitted)
                tblTrans.InsertFromTemporaryTable("ICStockBillEntryLotNo", New DBUtil.AutoIncrement("ICStockBillEntryLotNo", "FID", DBUtil.EIncrementType.Max_Increment))
                ' Stamping every record of the box with the receipt ID keeps the query at the top
                ' from picking these lots again.
                sql = String.Format("update T_GxTime set FInterIDRK={0} where FSeqNoX='{1}'", bill2.FInterID, Replace(gt.FSeqNoX, "'", "''"))
                retVal += MyEnv.oConn.ExecuteNonQuery(sql)
                MyEnv.oConn.CommitTrans()
                tblTrans.DropTemporaryTables()
            Catch ex As Exception
                MyEnv.oConn.RollbackTrans()
                tblTrans.DropTemporaryTables()
                Log.Error(ex, "复制工序流程扫描记录到产品入库异常")
                ' The failure goes on to the menu's error message, so the receipt is not opened as
                ' if its box had been received.
                Throw
            End Try
        End If
        Return retVal
    End Function

    Private Sub rdo_qd_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rdo_qd.CheckedChanged
        ' Skips reloading while stepStart is still Nothing.
        If Me.stepStart Is Nothing Then Exit Sub
        stepStart.LoadData()
    End Sub

    Private Sub cmbgxF7() '重写了多字段F7
        Dim dtGx As Vector = New Vector, lstCols As List(Of T_TblListTitle)
        ' Each combo item becomes a row with Value as FNumber and Label as FName, so the selector
        ' shows process code and name.
        For Each item0 As Object In Me.cmb_gx.Items
            Dim item As Item(Of String) = item0 : Dim dict As Dictionary
            dict = New Dictionary : dict.Item("FNumber") = item.Value : dict.Item("FName") = item.Label : dtGx.Add(dict)
        Next
        lstCols = New List(Of T_TblListTitle) : lstCols.Add(New T_TblListTitle With {.FRepCap = "工序代码", .FRepFld = "FNumber", .FRepWid = 2})
        lstCols.Add(New T_TblListTitle With {.FRepCap = "工序名称", .FRepFld = "FName", .FRepWid = 2})
        Dim GXDict As Dictionary = g_oSel.ShowSelectStaticVect("SelDTZTGX", "选择工序", dtGx, lstCols, Nothing)
        If GXDict IsNot Nothing Then
            ' The combo is matched by the chosen name, then cmbgxChanged applies the new process.
            cmb_gx.Text = GXDict.Txt("FName") : cmbgxChanged()
        End If
    End Sub

    Private Sub cmb_gx_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmb_gx.Click
        ' A second click within 200 ms of the last recorded click counts as a double click and
        ' opens the selector; otherwise the click time is recorded.
        If DateTime.Now - dtCmbLastClick < New TimeSpan(0, 0, 0, 0, 200) Then
            cmbgxF7()
        Else
            dtCmbLastClick = DateTime.Now
        End If
    End Sub

    Private Sub cmb_gx_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles cmb_gx.KeyDown
        ' F7 opens the selector, Enter goes on below, and every other key is ignored.
        Select Case e.KeyCode
            Case Keys.F7 : Call cmbgxF7() : Exit Sub
            Case Keys.Enter
            Case Else : Exit Sub
        End Select
        ' With nothing selected, the typed text is matched against each item's Value, the process
        ' code, not its displayed name. cmbgxChanged runs whether or not a match was found.
        If cmb_gx.SelectedIndex < 0 Then
            If cmb_gx.Items IsNot Nothing AndAlso cmb_gx.Items.Count > 0 Then
                For Each o As Object In cmb_gx.Items
                    Dim item As Item(Of String) = o
                    If item.Value = cmb_gx.Text Then
                        cmb_gx.SelectedItem = o : Exit For
                    End If
                Next
            End If
        End If
        cmbgxChanged()
    End Sub

    Private Sub txt_FNote2_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_FNote2.DoubleClick
        If g_TOPExFunc_SubFunc IsNot Nothing Then
            ' This only hands the double-click to the sub-function hook; the form adds no
            ' behaviour of its own.
            If Not g_TOPExFunc_SubFunc.txt_FNote2_DoubleClick_Before(vsContent2, txt_FNote2, e) Then
                Exit Sub
            End If
        End If
    End Sub
    Private Sub txt_BillNoToGX_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txt_BillNoToGX.KeyDown
        If e.KeyCode = Keys.Enter Then
            Dim itemList As List(Of Item(Of String)) = GetList_BillBindGx()
            ' A Nothing list leaves the existing items in place. Any other list has at least one
            ' item, so SelectedIndex 0 is always valid.
            If itemList IsNot Nothing Then
                cmb_gx.Items.Clear()
                If itemList.Count > 0 Then
                    For Each item As Item(Of String) In itemList
                        cmb_gx.Items.Add(item)
                    Next
                End If
                cmb_gx.SelectedIndex = 0
            End If
        End If
    End Sub
    Private Function GetList_BillBindGx() As List(Of Item(Of String))
        If String.IsNullOrEmpty(txt_BillNoToGX.Text) Then
            Toast.ShowError("未输入流程单号。", 5000, True)
            Return Nothing
        End If
        ' An FInterID below 1 is treated as the bill not existing.
        Dim iMakeFlowId As Integer = MyEnv.oConn.ExecuteScalar(String.Format("select FInterID from ICMakeFlow where FBillNo='{0}'", Replace(txt_BillNoToGX.Text, "'", "''")))
        If iMakeFlowId < 1 Then
            Toast.ShowError("扫描的工序单不存在,请检查", 5000, True)
            Return Nothing
        End If
        Dim dt As DataTable = MyEnv.oConn.Execute(String.Format("select t_icitem.FNumber,t_icitem.FName from ICMakeFlowEntry inner join t_icitem on ICMakeFlowEntry.FItemID=t_icitem.FItemID where ICMakeFlowEntry.FInterID={0}", iMakeFlowId))
        If dt.Rows.Count > 0 Then
            Dim ItemList As New List(Of Item(Of String))
            For Each dr As DataRow In dt.Rows
                Dim iNumber As String = DBModule.TxtD(dr, 0)
                Dim iName As String = DBModule.TxtD(dr, 1)
                ' The item is built with the name as label and the code as value, matching how
                ' cmbgxF7 and the Enter handler read it.
                ItemList.Add(New Item(Of String)(iName, iNumber))
            Next
            Toast.ShowInfo(String.Format("共绑定{0}道工序", dt.Rows.Count), 3000, True)
            Return ItemList
        End If
        Toast.ShowError("扫描的流程单分录没有工序,请检查", 5000, True)
        Return Nothing
    End Function

    Private Sub btnFixList_Click(sender As Object, e As EventArgs) Handles btnFixList.Click
        Dim empCode As String = Me.txtEmpCode.Text
        If String.IsNullOrEmpty(empCode) Then
            Toast.ShowError("请填写职员", 5000, True)
            Exit Sub
        End If
        ' LoadOne must succeed for the employee code, and the dialog is then opened with the
        ' loaded name and number.
        Dim tblEmp As New T_Emp(Nothing, empCode, False)
        If Not tblEmp.LoadOne() Then
            Toast.ShowError("职员不存在", 5000, True)
            Exit Sub
        End If
        Using dlg As New frmFixList(MyEnv, tblEmp.FName, tblEmp.FNumber)
            dlg.InitData()
            If dlg.ShowDialog = DialogResult.OK Then
                Dim listFix As List(Of frmFixList.FixItem) = dlg.GetFixedList
                For Each fix As frmFixList.FixItem In listFix
                    ' Each fixed item is saved as its own start scan with a fresh T_GxTime that
                    ' carries only the process code and its item.
                    Dim gtFix As New T_GxTime
                    gtFix.FGXCode = fix.FGXNumber
                    gtFix.ticGx = New T_ICItem(0, fix.FGXNumber, Nothing, MyEnv.oConn)
                    ' ScanData goes where the completion path passes the bill number. The eighth
                    ' argument is True here, where the completion path passes False.
                    Me.stepStart.ScanSaveOne(fix.FGXName, Nothing, fix.ScanData, Me.txtEmpCode.Text, fix.FGXName, Me.lbl_FQtyDD.Text, Nothing, True, Nothing, False, gtFix)
                    ' Cleared after every item, so each scan is saved on its own.
                    Me.ClearJsTask()
                Next
            End If
        End Using
    End Sub
End Class
