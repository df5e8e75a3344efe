' Adapts a shop-floor step-timing scan form to flow bills that carry lot values, by overriding
' hooks of SubFunc. When a scan arrives, ScanSaveOne_LoadGxTime_Before resolves the value as a
' lot, a stored FSeqNoX or an ICMakeFlow bill number, fills the T_GxTime item, and refuses the
' scan unless the previous step has finished with good quantity.
' ScanSaveOne_PrevUncompleted_SaveBefore then runs the bill check, saves the record and, on
' Complete, confirms it. SaveOne_SaveAfter_UpdateBefore writes an ICMakeFlowEntryMX detail row and
' recomputes the ICMakeFlowEntry and ICMakeFlow totals, giving packing records box sequence
' numbers through Complete_AppendSeqNoIX and GetNextFHeNo. The WHERE builders first look the value
' up with SelXLHiSNull and return Nothing when it is not a known lot value; all queries share
' MyEnv.oConn or GetDBConn and the parent form.
Imports System.Data.Common
Imports BFO
Imports BFO.DBUtil

Class App_DORTATIX
    Inherits SubFunc
    ''' <summary>
    ''' An item-group item that exposes the step code and step name as FGXCode and FGXName, which
    ''' are aliases over the inherited FNumber and FName.
    ''' </summary>
    Public Class T_Item
        Inherits BFO.Tbl.T_Item

        Sub New()
            ' Builds a blank item-group item with ID 0 and no code; callers fill FItemID
            ' afterwards, as Get_GxRootItem does.
            MyBase.New(BFO.Tbl.EItemClass.ItemGroup, 0, Nothing)
        End Sub

        ''' <summary>
        ''' Reads and writes FNumber directly, so setting FGXCode also changes FNumber; no separate
        ''' storage exists.
        ''' </summary>
        Friend Property FGXCode As String
            Get
                Return Me.FNumber
            End Get
            Set(value As String)
                Me.FNumber = value
            End Set
        End Property
        Friend Property FGXName As String
            Get
                Return Me.FName
            End Get
            Set(value As String)
                Me.FName = value
            End Set
        End Property

        ''' <summary>
        ''' Loads the step-class category whose code is "GX". On success only its FItemID is copied
        ''' into a fresh T_Item, so every other field keeps its constructor default; if the category
        ''' is not found, the result is Nothing.
        ''' </summary>
        Shared Function Get_GxRootItem() As T_Item
            Dim ticRoot As New BFO.Tbl.T_Item(BFO.Tbl.EItemClass.工序, 0, "GX")
            If ticRoot.LoadCategory(GetDBConn) Then
                Dim ti1 As New T_Item
                ti1.FItemID = ticRoot.FItemID
                Return ti1
            End If
            Return Nothing
        End Function
    End Class

    ''' <summary>
    ''' Runs for each new instance of the form helper: it sets the date filter to the last month and
    ''' then makes sure the extra schema exists before any query below depends on it.
    ''' </summary>
    Friend Sub New(parent As frmBillJXCEntryDTZT)
        MyBase.New(parent)
        With parent
            ' DateAdd by one month keeps the day of month and clamps it at month end, so the range
            ' starts one calendar month before the current moment.
            .FDate1.Value = DateAdd(DateInterval.Month, -1, Now)
            .FDate2.Value = Now
        End With
        InitField962()
    End Sub

    ''' <summary>
    ''' Doubles every single quote so the value can sit inside a quoted SQL literal, for example a'b
    ''' becomes a''b. Nothing is passed through unchanged, and String.Format writes it as an empty
    ''' string, so a missing value ends up as '' in the SQL.
    ''' </summary>
    Private Shared Function SqlText(value As String) As String
        If value Is Nothing Then
            Return Nothing
        End If
        Return value.Replace("'", "''")
    End Function

    ''' <summary>
    ''' Adds FSeqNoI, FSeqNoX and FInterIDRK to T_GxTime; Complete_AppendSeqNoIX and
    ''' IsICStockBillEntryLotNoXLH query these columns. The ALTER on T_CommonNextID.FCodeMinor runs
    ''' on every construction, not only the first.
    ''' </summary>
    Private Sub InitField962()
        Dim dt As New BFO.DBUtil.AlterTable(MyEnv.oConn, Nothing)
        dt.TryAddOneCloumn("T_GxTime", "FSeqNoI", GetType(Integer), -1, True, False)
        dt.TryAddOneCloumn("T_GxTime", "FSeqNoX", GetType(String), 200, True, False)
        dt.TryAddOneCloumn("T_GxTime", NameOf(Tbl.T_GxTime.FInterIDRK), GetType(Integer), -1, True, False)
        MyEnv.oConn.ExecuteNonQuery("ALTER TABLE T_CommonNextID ALTER COLUMN FCodeMinor varchar(50);")
    End Sub

    ''' <summary>
    ''' Reads the system property on every access, so a changed setting takes effect without a
    ''' restart. Any value above zero turns on the extra FJTNumber, FSubGroup and FSeqNo filters in
    ''' the WHERE builders; zero or a negative value turns them off.
    ''' </summary>
    Friend Shared ReadOnly Property IsMulti_By_FSubGroup_FSeqNo As Boolean
        Get
            Dim mode As Integer = gDictSysICProp.[Int]("FGXTimeOneBillNoToMulti")
            Return mode > 0
        End Get
    End Property

    ''' <summary>
    ''' Joins ICMakeFlow to its lot rows and returns at most one row whose FTxt2 equals the given
    ''' value. Callers use only the row count: zero rows means the value is not a known lot value,
    ''' and they then return Nothing.
    ''' </summary>
    Private Function SelXLHiSNull(ByVal fxlh As String) As System.Data.DataTable
        Dim strSql As String = "Select top 1 a.FInterID,a.FQtyDD, a.FMOInterID, a.FMOEntryID,a.FBillNo " &
            "from ICMakeFlow  as  a inner join   ICStockBillEntryLotNo b on a.FInterID=b.FInterID " &
            " where  b.FTxt2 ='" & SqlText(fxlh) & "'"
        Return BFO.DBUtil.GetDataTable(GetDBConn, strSql)
    End Function
    ''' <summary>
    ''' Builds the filter that finds T_GxTime rows for the record being saved, but only when
    ''' t.FBillNo is a known lot value. A positive FIDWG narrows the filter to that link alone;
    ''' otherwise it matches bill, employee and uncompleted rows (FIDWG &lt;= 0), plus optional
    ''' extra columns.
    ''' </summary>
    Public Overrides Function T_GxTime_GetWhere(t As Tbl.T_GxTime,
                                                FIDWG As Integer,
                                                FID_Current As Integer,
                                                Optional changing_FGXCode_FSubGroup_FSeqNo As Boolean = False,
                                                Optional ignoreFGXCode As Boolean = False) As String
        Dim where As String = Nothing
        Dim dt As System.Data.DataTable = SelXLHiSNull(t.FBillNo)
        If dt.Rows.Count >= 1 Then
            If FIDWG > 0 Then
                where = String.Format(" FIDWG = {0} ", FIDWG)
            Else
                ' FEntryText3 is compared with FBillNo here because ScanSaveOne_LoadGxTime_Before
                ' stores the flow bill number in FEntryText3 and the scanned lot value in FBillNo.
                where = String.Format(" FBillNo ='{0}' And FEmpCode ='{1}' and FIDWG <= 0 ", SqlText(t.FEntryText3), SqlText(t.FEmpCode))
                ' When code, sub-group or sequence number is being changed, only the bill and
                ' employee filter is kept, so rows still holding the old values are matched too.
                If changing_FGXCode_FSubGroup_FSeqNo = False Then
                    If ignoreFGXCode = False Then
                        where &= String.Format(" and FGXCode = '{0}'", SqlText(t.FGXCode))
                    End If
                    ' For example, with the mode on, FJTNumber empty, FSubGroup "A" and FSeqNo
                    ' empty, only " and FSubGroup = 'A'" is appended.
                    If IsMulti_By_FSubGroup_FSeqNo Then
                        If String.IsNullOrEmpty(t.FJTNumber) = False Then
                            where &= String.Format(" and FJTNumber = '{0}'", SqlText(t.FJTNumber))
                        End If
                        If String.IsNullOrEmpty(t.FSubGroup) = False Then
                            where &= String.Format(" and FSubGroup = '{0}'", SqlText(t.FSubGroup))
                        End If
                        If String.IsNullOrEmpty(t.FSeqNo) = False Then
                            where &= String.Format(" and FSeqNo = '{0}'", SqlText(t.FSeqNo))
                        End If
                    End If
                End If
            End If
        End If
        Return where
    End Function

    ''' <summary>
    ''' Returns a filter for the employee's last uncompleted records of this lot (fxlh equal to
    ''' FBillNo, FIDWG &lt;= 0, FIsLast = 1), or Nothing when FBillNo is not a known lot value.
    ''' </summary>
    Public Overrides Function T_GxTime_GetUnCompletedTable_FID_FAction_FGXCode_FJTNumber_FSubGroup_FEntryText3(ByVal FJTNumber As String, ByVal FBillNo As String, ByVal FEmpCode As String, ByVal FSubGroup As String, ByVal FSeqNo As String) As String
        Dim where As String = Nothing
        Dim dt As System.Data.DataTable = SelXLHiSNull(FBillNo)
        If dt.Rows.Count >= 1 Then
            where = String.Format(" fxlh ='{0}' And FEmpCode ='{1}' and FIDWG <= 0 and FIsLast = 1", SqlText(FBillNo), SqlText(FEmpCode))
        End If

        Return where
    End Function
    ''' <summary>
    ''' Seven-argument overload, called by ConfirmCompleted_GetWhere: it matches FXLH against the
    ''' FBillNo argument together with employee and step code. FIDCur is excluded in both branches.
    ''' </summary>
    Private Function GetWhere_By_FBillNo_FEmpCode_FGXCode_FSubGroup(ByVal FBillNo As String, ByVal FEmpCode As String,
                                                                   ByVal FGXCode As String, ByVal FSubGroup As String, ByVal FSeqNo As String,
                                                                   ByVal FIDWG As Integer, ByVal FIDCur As Integer) As String
        Dim where As String
        If FIDWG > 0 Then
            where = String.Format(" FIDWG = {0} ", FIDWG)
        Else
            where = String.Format(" FXLH ='{0}' And FEmpCode ='{1}' and FGXCode = '{2}' and FIDWG <= 0 ", SqlText(FBillNo), SqlText(FEmpCode), SqlText(FGXCode))
            If IsMulti_By_FSubGroup_FSeqNo Then
                If String.IsNullOrEmpty(FSubGroup) = False Then
                    where &= String.Format(" and FSubGroup = '{0}'", SqlText(FSubGroup))
                End If
                If String.IsNullOrEmpty(FSeqNo) = False Then
                    where &= String.Format(" and FSeqNo = '{0}'", SqlText(FSeqNo))
                End If
            End If
        End If
        ' A positive FIDCur keeps the current row out of the result; for example, 57 appends " and
        ' FID <> 57" even after the FIDWG-only filter.
        If FIDCur > 0 Then
            where &= String.Format(" and FID <> {0}", FIDCur)
        End If
        Return where
    End Function
    ''' <summary>
    ''' Eight-argument overload, called by SaveOne_LoadUpdateWhere: the lot value comes in as FXLH,
    ''' and the filter is built from employee, step code and FXLH.
    ''' </summary>
    Private Function GetWhere_By_FBillNo_FEmpCode_FGXCode_FSubGroup(ByVal FXLH As String, ByVal FBillNo As String, ByVal FEmpCode As String,
                                                                   ByVal FGXCode As String, ByVal FSubGroup As String, ByVal FSeqNo As String,
                                                                   ByVal FIDWG As Integer, ByVal FIDCur As Integer) As String
        Dim where As String
        If FIDWG > 0 Then
            where = String.Format(" FIDWG = {0} ", FIDWG)

        Else
            where = String.Format(" FEmpCode ='{1}' and FGXCode = '{2}' and FIDWG <= 0 and FXLH='{3}'", SqlText(FBillNo), SqlText(FEmpCode), SqlText(FGXCode), SqlText(FXLH))
            If IsMulti_By_FSubGroup_FSeqNo Then
                If String.IsNullOrEmpty(FSubGroup) = False Then
                    where &= String.Format(" and FSubGroup = '{0}'", SqlText(FSubGroup))
                End If
                If String.IsNullOrEmpty(FSeqNo) = False Then
                    where &= String.Format(" and FSeqNo = '{0}'", SqlText(FSeqNo))
                End If
            End If
        End If
        ' Excludes the given FID, which SaveOne_LoadUpdateWhere passes as maxFID, from the match.
        If FIDCur > 0 Then
            where &= String.Format(" and FID <> {0}", FIDCur)
        End If
        Return where
    End Function

    ''' <summary>
    ''' Decides whether a scan may continue. If the selected step is 品检 or 入库 and the value is
    ''' already stored as some T_GxTime.FSeqNoX, it is accepted at once. Otherwise, outside 品检, a
    ''' value that is an ICMakeFlow bill number with lot rows is refused with a message, because
    ''' that bill must be scanned by its lot values.
    ''' </summary>
    Private Function IsICStockBillEntryLotNoXLH(fbillno As String, cmb_gx As String, gx As String) As Boolean
        If cmb_gx = Tbl.T_ICItem.品检.FName OrElse cmb_gx = Tbl.T_ICItem.入库.FName Then
            Dim strSql As String = String.Format("select FBillNo from T_GxTime where FSeqNoX='{0}'", SqlText(fbillno))
            If DBUtil.HasFieldValue(MyEnv.oConn, strSql) Then
                Return True
            End If
        End If
        If cmb_gx <> Tbl.T_ICItem.品检.FName AndAlso gx <> Tbl.T_ICItem.品检.FName Then
            Dim strSql As String = String.Format("select 1 from ICMakeFlow as v1 " &
                                            "inner join ICStockBillEntryLotNo as lot on v1.FInterID=lot.FInterID and v1.FBillNo='{0}' ", SqlText(fbillno))
            If DBUtil.HasFieldValue(MyEnv.oConn, strSql) Then
                BFO.MessageBox.Show("该工序流程单有序列号，请使用序列号扫码。", MessageBoxIcon.Error)
                Return False
            End If
        End If
        Return True
    End Function

    ''' <summary>
    ''' Returns False to refuse the scan and sets hasLoad once timeItem has been filled. The value
    ''' is tried first as a lot value, then as a stored FSeqNoX, then as a flow bill number.
    ''' </summary>
    Public Overrides Function ScanSaveOne_LoadGxTime_Before(timeItem As Tbl.T_GxTime, txtscanzj As String, cmb_gx As String, gx As String, FEmpCode As String, ByRef hasLoad As Boolean, pStepAction As Integer) As Boolean
        If IsICStockBillEntryLotNoXLH(txtscanzj, cmb_gx, gx) = False Then
            Return False
        End If


        ' An empty step name falls back to the text of the form's step combo.
        Dim lgx As String = cmb_gx
        If String.IsNullOrEmpty(lgx) Then
            lgx = parent.cmb_gx.Text
        End If
        ' The step item is looked up by name; ticGx is replaced only when the lookup succeeds.
        Dim ticGx As New Tbl.T_ICItem(0, Nothing, lgx, Nothing)
        If ticGx.LoadOne(MyEnv.oConn) Then
            timeItem.ticGx = ticGx
        End If

        ' Lot path: the scan matched an ICStockBillEntryLotNo row, and the flow bill comes from
        ' that lot.
        Dim xlh As New Tbl.ICStockBillEntryLotNo(txtscanzj, Nothing)

        If xlh.LoadOne(MyEnv.oConn) Then
            timeItem.SetLotNo(xlh)
            Dim bill99 As Tbl.ICMakeFlow = xlh.Bill99
            Dim FEntryID As Integer
            Dim bllEnty99 As Tbl.ICMakeFlowEntry
            ' FEntryID stays 0 when no step is resolved or the step is not on this flow, and the
            ' previous-step check below is then skipped.
            If timeItem.ticGx.FItemID > 0 Then
                Dim bllEntry As New Tbl.ICMakeFlowEntry(bill99.FInterID, 0, timeItem.ticGx.FItemID, MyEnv.oConn)
                If bllEntry.FEntryID > 0 Then
                    timeItem.billEntry99 = bllEntry
                End If
                FEntryID = bllEntry.FEntryID
            End If
            ' Entry 1 is the first step of the flow and has no predecessor, so only later entries
            ' are checked.
            If FEntryID > 1 Then
                bllEnty99 = timeItem.billEntry99.GetPrevOne()
                Dim prevGXcode As String = If(bllEnty99 Is Nothing, String.Empty, bllEnty99.Gx.FNumber)
                ' Sums FQtyLP over the previous step's final completed rows for this bill and lot.
                ' For example, rows of 0 and 2 give 2 and the scan goes on; all zeros refuse it as
                ' having no good quantity; no rows at all refuse it as unfinished.
                Dim strSql = String.Format("Select FQtyLP from t_gxtime where FGXCode='{0}' and FBillNo='{1}' and FAction=3 and FFPType=0 and FIsLast=1 and FXLH='{2}'", SqlText(prevGXcode), SqlText(bill99.FBillNo), SqlText(txtscanzj))
                Dim dt As System.Data.DataTable = MyEnv.oConn.Execute(strSql)
                If dt.Rows.Count > 0 Then
                    Dim dLpSum As Decimal = 0
                    For Each dRow As System.Data.DataRow In dt.Rows
                        dLpSum += DecD(dRow, 0)
                    Next
                    If dLpSum <= 0 Then
                        Toast.ShowError("上一道工序没有良品,不能启动", 5000, True)
                        Return False
                    End If
                Else
                    Toast.ShowError("上一道工序未完成。", 5000, True)
                    Return False
                End If
            End If
            ' Stores the lot value in FBillNo and the flow bill number in FEntryText3;
            ' T_GxTime_GetWhere relies on this pairing.
            timeItem.FBillNo = txtscanzj
            timeItem.FEntryText3 = bill99.FBillNo
            timeItem.FEmpCode = FEmpCode
            ' Reloads the step item with a connection, replacing whatever was assigned above.
            timeItem.ticGx = New Tbl.T_ICItem(0, Nothing, lgx, MyEnv.oConn)
            hasLoad = True
        Else
            ' Non-lot path: the scan is first tried as a stored box number (FSeqNoX). On a match
            ' the record takes that row's bill number, and txtscanzj is switched to it so the
            ' flow-bill lookup below runs on the bill. txtscanzj is ByVal, so the caller's value
            ' is unchanged.
            Dim strSql As String = String.Format("select FBillNo from T_GxTime where FSeqNoX='{0}'",
                                                 SqlText(txtscanzj))
            Using dbd As DbDataReader = MyEnv.oConn.ExecuteReader(strSql, True)
                If dbd.Read Then
                    timeItem.FBillNo = TxtD(dbd, 0, Nothing)
                    timeItem.SetSeqNoX(txtscanzj)
                    timeItem.FEmpCode = FEmpCode
                    timeItem.bill99 = New Tbl.ICMakeFlow(timeItem.FBillNo, MyEnv.oConn)

                    txtscanzj = timeItem.FBillNo
                    hasLoad = True
                End If
            End Using
            ' Treats the value, either the original scan or the bill found through FSeqNoX, as an
            ' ICMakeFlow bill number.
            Dim bill99 As New Tbl.ICMakeFlow(txtscanzj, Nothing)
            If bill99.LoadOne(MyEnv.oConn) Then
                timeItem.bill99 = bill99
                timeItem.FBillNo = bill99.FBillNo
                If timeItem.ticGx.FItemID > 0 Then
                    Dim bllEntry As New Tbl.ICMakeFlowEntry(bill99.FInterID, 0, timeItem.ticGx.FItemID, MyEnv.oConn)
                    If bllEntry.FEntryID > 0 Then
                        timeItem.billEntry99 = bllEntry
                    End If
                End If
                If timeItem.billEntry99 IsNot Nothing Then
                    ' Quantity still available = received (FQtyJH) minus good (FQtyLP). For
                    ' example, 10 − 4 = 6 lets the scan go on, while 10 − 10 = 0 refuses it with
                    ' both numbers rounded to two places.
                    If (timeItem.billEntry99.FQtyJH - timeItem.billEntry99.FQtyLP) <= 0 Then
                        Toast.ShowError(String.Format("本道工序可生产数量为0,不能启动,请检查:接收数量({0})-良品({1})", Math.Round(timeItem.billEntry99.FQtyJH, 2), Math.Round(timeItem.billEntry99.FQtyLP, 2)), 5000, True)
                        Return False
                    End If
                    If timeItem.billEntry99.FEntryID > 1 Then
                        Dim billEnty99 As Tbl.ICMakeFlowEntry = timeItem.billEntry99.GetPrevOne()
                        If billEnty99 IsNot Nothing Then
                            Dim prevGXcode As String = billEnty99.Gx.FNumber
                            ' Here only the existence of a final completed row of the previous
                            ' step is checked, without a lot filter; the good quantity is taken
                            ' from the previous entry's FQtyLP rather than summed from rows.
                            Dim strSqlPrev = String.Format("Select 1 from t_gxtime where FGXCode='{0}' and FBillNo='{1}' and FAction=3 and FFPType=0 and FIsLast=1 ", SqlText(prevGXcode), SqlText(txtscanzj))
                            Dim dt As System.Data.DataTable = MyEnv.oConn.Execute(strSqlPrev)
                            If dt.Rows.Count > 0 Then
                                Dim dLpSum As Decimal = New Decimal(billEnty99.FQtyLP)
                                If dLpSum <= 0 Then
                                    Toast.ShowError("上一道工序没有良品,不能启动", 5000, True)
                                    Return False
                                End If
                            Else
                                Toast.ShowError("上一道工序未完成。", 5000, True)
                                Return False
                            End If
                        End If
                    End If
                End If
            End If

        End If

        Return True
    End Function
    Public Overrides Function ScanSaveOne_PrevUncompleted_SaveBefore(pStep As frmBillJXCEntryDTZT.EntryStep, timeItem As Tbl.T_GxTime, vecUncompleted As Vector,
                                                                     ByRef txtscanzj As String, IsBatchAuto As Boolean,
                                                                     ByRef lblGXName As String, ByRef lbl_FQtyDD As String,
                                                                     refreshStartPause As Boolean,
                                                                     presetValue As FrmBatchInput.PresetValue,
                                                                     ByRef ScanRes As Boolean) As Boolean
        ' The function always returns False. The scan outcome is
        ' reported through ScanRes and txtscanzj.
        If timeItem.FGXCode IsNot Nothing Then
            ' The step entry's action decides the branches below: Complete triggers confirmation,
            ' Start restarts the office-work timer.
            Dim nAction As Integer = pStep.FAction
            Dim strXLH As String

            ' A blank scan falls back to the form's third scan box for the lot value sent to
            ' _SaveOne.
            If txtscanzj.Trim = "" Then
                strXLH = parent.txtscan3.Text.Trim
            Else
                strXLH = txtscanzj.Trim
            End If

            Dim bill99 As New Tbl.ICMakeFlow(timeItem.FBillNo, MyEnv.oConn)

            ' When FBillNo is a lot value, bill99 is re-pointed to the lot's FInterID, so the
            ' entry lookup below searches the flow that owns the lot.
            Dim xlh As New Tbl.ICStockBillEntryLotNo(timeItem.FBillNo, Nothing)
            If xlh.LoadOne(MyEnv.oConn) = False Then


            Else
                bill99.FBillNo = txtscanzj.Trim
                bill99.FInterID = xlh.FInterID

            End If
            ' The check dictionary carries the scan and the step code; with nothing selected in
            ' the combo, the step label text goes under FGXCode1 and FGXCode is Nothing.
            Dim fDict As New Dictionary
            fDict("txtscanzj") = txtscanzj
            Dim gxitem As BFO.Item(Of String) = parent.cmb_gx.SelectedItem

            If gxitem Is Nothing Then
                fDict("FGXCode1") = parent.lbl_FGXName.Text
                fDict("FGXCode") = Nothing
            Else
                fDict("FGXCode") = gxitem.Value
            End If
            Dim checkOK As Boolean
            checkOK = g_TOPExFunc.BillCheck_SaveBefore(parent.m_FClassTypeID, 0, BFO.Common.ITOPExFunc.ECheckGroup.Unknown, BFO.Common.ITOPExFunc.ECheckStatus.Unknown, fDict)

            If checkOK Then

                ' Finds the flow entry for this step. If there is none, the scan is rejected with
                ' a sound, a toast in batch mode or a dialog otherwise, and the scan text is
                ' cleared.
                Dim entry99 As Tbl.ICMakeFlowEntry = Tbl.ICMakeFlowEntry.Get_FEntryID_GX_FQtyJH_FQtyLP(bill99.FInterID, timeItem.FGXCode)       '扫描入口
                If entry99 Is Nothing Then
                    PlayWavSound(PlayWavTag.撤销)
                    Dim msg = String.Format("当前流程单 {0} 无 {1} 工序", timeItem.FBillNo, timeItem.FGXCode)
                    If IsBatchAuto Then
                        Toast.ShowError(msg, 5000, True)
                    Else
                        FrmRlt.ShowDialog(msg, False, MessageBoxIcon.None)
                    End If
                    txtscanzj = String.Empty
                    Return False
                End If
                Dim FID_Current As Integer = -1
                If (pStep._CheckPrevUncompleted(txtscanzj.Trim, timeItem, entry99.Gx.FGXName, timeItem.FJTNumber, FID_Current, 0, IsBatchAuto)) Then
                    lblGXName = entry99.Gx.FGXName
                    lbl_FQtyDD = bill99.FQtyDD

                    Dim FDate As Date = Now()
                    Dim IX As Integer = 0

                    ' The employee's FJTNumber is used only when the record has none, and the
                    ' result is then passed through Check_Emp_Next_FJTNumber for this action.
                    Dim emp As New Tbl.T_Emp(0, timeItem.FEmpCode, True)
                    If timeItem.FJTNumber Is Nothing Then
                        timeItem.FJTNumber = emp.FJTNumber
                    End If
                    timeItem.FJTNumber = pStep.Check_Emp_Next_FJTNumber(timeItem.FEmpCode, timeItem.FJTNumber, nAction)

                    If nAction = EGxState.Complete Then
                        ' On Complete, a record whose actual hours count as zero gets a warning
                        ' that its time will not be counted; the save still goes ahead.
                        Dim isZeroHour As Boolean = timeItem.IsZeroHour_GxHour_FHourSJ(Now())
                        If isZeroHour Then
                            Toast.ShowWarning("实际工时低于36秒将不统计工时", 4000, True)

                        End If
                    End If
                    Dim FQtyTL As Double = 0.0
                    Dim timeItemPrev As Tbl.T_GxTime = timeItem.GetPrevGxCompleteItem()
                    ' Quantity passed to _SaveOne is received minus good, floored at zero; for
                    ' example, 8 − 10 gives 0.
                    FQtyTL = Math.Max(entry99.FQtyJH - entry99.FQtyLP, 0)
                    Dim fDictScan As New Dictionary
                    fDictScan("XLH") = strXLH
                    Dim dictSaveOne As Dictionary = pStep._SaveOne(pStep.vsContent, fDictScan, EntryAction3.AutoNext, Nothing,
                                  timeItem, emp, entry99.Gx.FGXName, timeItem.FBillNo, timeItem.FBillNo, FQtyTL, FDate, IX,
                                  presetValue)
                    ScanRes = True

                    If nAction = EGxState.Complete Then
                        ' When completion needs no separate confirmation, it is confirmed right
                        ' away. The returned detail row's FID and FQtyLP are written into the
                        ' saved grid row IX; a Nothing result marks the scan as failed.
                        If Tbl.T_GxTime.FGxTimeCompletedConfirm = False Then

                            Dim mxLast As Tbl.ICMakeFlowEntryMX = pStep.ConfirmCompleted(entry99, timeItem, timeItem.FJTNumber, timeItem.FEntryText3, FDate, presetValue, -1)
                            If mxLast IsNot Nothing Then
                                PlayWavSound(PlayWavTag.红包)
                                dictSaveOne("FIDWG") = mxLast.FID
                                dictSaveOne("FQtyLP") = mxLast.FQtyLP
                                DBGridUtil.SetGridRowData(pStep.vsContent, IX, dictSaveOne)
                                If refreshStartPause Then
                                    parent.RefreshData(EGxState.None)
                                End If
                            Else
                                ScanRes = False
                            End If
                        End If
                    Else
                        ' For Start or Pause, the form is refreshed first and then refreshed again
                        ' to the action of the employee's previous uncompleted record, if one
                        ' exists.
                        If refreshStartPause Then
                            parent.RefreshData(EGxState.None)

                            Dim timeStartLast As Tbl.T_GxTime = timeItem.GetPrevLast_Uncompleted(dictSaveOne.[Int]("FID"))
                            If timeStartLast IsNot Nothing Then
                                parent.RefreshData(timeStartLast.FAction)
                            End If
                        End If
                        If nAction = EGxState.Start Then
                            parent.ReStartTimer_OfficeWork(True)
                        End If
                        PlayWavSound(PlayWavTag.铃)
                    End If

                End If
                ' The scan is cleared whenever the bill check passed, whether or not
                ' _CheckPrevUncompleted did.
                txtscanzj = String.Empty
            End If
        End If
        Return False
    End Function

    ''' <summary>
    ''' The "where" argument holds the scanned value here, not SQL, and getItem is always set True.
    ''' With a positive FIDCur it delegates to the previous uncompleted record; a value that is not
    ''' a lot falls back to the generic last uncompleted record.
    ''' </summary>
    Public Overrides Function CheckPrevUncompleted_LoadLastOne(where As String, timeItem As Tbl.T_GxTime, FIDCur As Integer, ByRef getItem As Boolean) As Tbl.T_GxTime
        getItem = True
        If FIDCur > 0 Then
            Return timeItem.GetPrevLast_Uncompleted(FIDCur)
        Else
            If SelXLHiSNull(where).Rows.Count < 1 Then
                Return timeItem.GetLast_Uncompleted()
            End If
            ' Joins the lot's flow to T_GxTime through FTxt2 = fxlh and keeps the employee's
            ' uncompleted rows for the current step.
            Dim strSql As String = String.Format("select gx.FID, gx.FAction, gx.FGXCode,gx.FJTNumber,gx.FBillNo from ICMakeFlow  as  a inner join   ICStockBillEntryLotNo b on a.FInterID=b.FInterID
            inner join t_gxtime gx on b.FTxt2=gx.fxlh
             and b.FTxt2='{0}' and FEmpCode = '{1}' and FIDWG <= 0 and FGXCode ='{2}' ",
                                                 SqlText(where), SqlText(timeItem.FEmpCode), SqlText(timeItem.FGXCode))
            Using dbd As DbDataReader = BFO.DBUtil.GetDataReader(GetDBConn, strSql, False)
                If dbd.Read Then
                    ' Only FID, FAction, FGXCode and FJTNumber are filled from the first row read;
                    ' the other fields keep their defaults.
                    Dim item As New Tbl.T_GxTime
                    item.FID = IntD(dbd, 0, 0)
                    item.FAction = IntD(dbd, 1, 0)
                    item.FGXCode = TxtD(dbd, 2, Nothing)
                    item.FJTNumber = TxtD(dbd, 3, Nothing)
                    Return item
                End If
            End Using
            Return Nothing
        End If
    End Function

    ''' <summary>
    ''' Supplies the column values later copied into the T_GxTime insert. The lowercase "fbillno"
    ''' key matches the TxtM call in SaveOne_SaveAfter_UpdateBefore. Only the FXLH scan key sets
    ''' fid1 to the flow's FInterID.
    ''' </summary>
    Public Overrides Function SaveOne_LoadBefore(timeItem As Tbl.T_GxTime, dict As Dictionary, ByRef fid1 As Integer) As Dictionary
        Dim oDict As New Dictionary
        If timeItem.ScanKey = Tbl.T_GxTime.EScanKey.FXLH Then
            oDict("fbillno") = timeItem.bill99.FBillNo
            oDict("FXLH") = timeItem.FXLH
            fid1 = timeItem.bill99.FInterID
            oDict("FName") = timeItem.bill99.tic.FName
            oDict("FModel") = timeItem.bill99.tic.FModel
        Else
            oDict("FBillNo") = timeItem.bill99.FBillNo

            oDict("FName") = timeItem.bill99.tic.FName
            oDict("FModel") = timeItem.bill99.tic.FModel
            oDict("Fitemid") = timeItem.bill99.FItemID
        End If

        Return oDict
    End Function
    ''' <summary>
    ''' 顺序号取值范围 厂家+日期+装箱数
    ''' </summary>
    ''' <param name="gt"></param>
    Private Sub Complete_AppendSeqNoIX(gt As Tbl.T_GxTime)
        ' Gives a packing record a box number, FSeqNoX = FUPC + yyyyMMdd + item number + three
        ' digits, and a position in the box, FSeqNoI. With a box size of 4, an open box whose
        ' highest position is 3 gives position 4; once it holds 4, a new three-digit number starts
        ' at position 1.
        Dim bill99 As Tbl.ICMakeFlow = gt.bill99
        Dim tic As Tbl.T_ICItem = bill99.tic
        ' A box size of zero is treated as 1, so every unit gets its own box number; the change is
        ' made only on the loaded item, not saved.
        If tic.FStdFixFeeRate = 0 Then
            tic.FStdFixFeeRate = 1
            Toast.ShowWarning($"物料 [{tic.FNumber}]{tic.FName} 缺少 箱装数 设置，默认 1.", 4000, True)
        End If
        ' Takes the date from the database server, so every client builds the same daily key.
        Dim dt As DateTime = DBUtil.GetDBDateTime(MyEnv.oConn)
        Dim prefix As String = bill99.FUPC
        Dim minor As String = $"{DateUtil.ToStyleStr(dt, "yyyyMMdd")}{tic.FNumber}"
        ' Finds the highest open box number of this bill, employee and step: completed rows not
        ' yet linked by FInterIDRK, ending in exactly three digits (SQL Server LIKE ranges).
        Dim strSql As String = $"select max({NameOf(Tbl.T_GxTime.FSeqNoX)}) from {NameOf(Tbl.T_GxTime)} 
                               where FBillNo='{SqlText(bill99.FBillNo)}' and FEmpCode='{SqlText(gt.FEmpCode)}' and FGXCode='{SqlText(gt.FGXCode)}'
                                 and FAction={CInt(EGxState.Complete)} and isnull({NameOf(Tbl.T_GxTime.FInterIDRK)},0)=0
                                 and {NameOf(Tbl.T_GxTime.FSeqNoX)} like '{SqlText(prefix)}{SqlText(minor)}[0-9][0-9][0-9]'"

        Dim FSeqNoX As String = MyEnv.oConn.ExecuteScalar(strSql)
        If String.IsNullOrEmpty(FSeqNoX) Then
            Dim idNextth As String = GetNextFHeNo(2850101, NameOf(Tbl.T_GxTime.FSeqNoX), NameOf(Tbl.T_GxTime), prefix, minor)   '尝试分配一个可用分号
            gt.FSeqNoX = $"{prefix}{minor}{idNextth}"
            gt.FSeqNoI = 1
        Else
            gt.FSeqNoX = FSeqNoX
            strSql = $"select max({NameOf(Tbl.T_GxTime.FSeqNoI)}) from {NameOf(Tbl.T_GxTime)} where {NameOf(Tbl.T_GxTime.FSeqNoX)} = '{SqlText(FSeqNoX)}'"
            ' A missing or zero highest position restarts the box at position 1.
            Dim old As Integer = InputUtil.ToInt(MyEnv.oConn.ExecuteScalar(strSql))
            If old = 0 Then
                gt.FSeqNoI = 1
            Else
                If old < tic.FStdFixFeeRate Then
                    gt.FSeqNoI = old + 1
                Else
                    Dim idNextth As String = GetNextFHeNo(2850101, NameOf(Tbl.T_GxTime.FSeqNoX), NameOf(Tbl.T_GxTime), prefix, minor)   '尝试分配一个可用分号
                    gt.FSeqNoX = $"{prefix}{minor}{idNextth}"
                    gt.FSeqNoI = 1
                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' Asks T_CommonNextID for the next number under class type, prefix and minor key. The callback
    ''' seeds the counter from existing data as the highest three-digit suffix + 1, or 1 when none
    ''' exists.
    ''' </summary>
    Private Function GetNextFHeNo(FClassTypeID As Integer, Field As String, Tbl As String, prefix As String, minor As String) As String
        Dim fncNewMinor As New BFO.Tbl.T_CommonNextID.BuildNextID(
                            Function(newMinor As Boolean) As Integer
                                Dim strSql As String = $"select max({Field}) from {Tbl} where FSeqNoX like '{SqlText(prefix)}{SqlText(minor)}[0-9][0-9][0-9]'"
                                Dim fHeNoMax As String = MyEnv.oConn.ExecuteScalar(strSql)
                                If String.IsNullOrEmpty(fHeNoMax) Then
                                    Return 1
                                End If

                                ' The LIKE pattern guarantees three trailing digits; for example,
                                ' a stored suffix 042 yields 43.
                                Dim hao As String = fHeNoMax.Substring(fHeNoMax.Length - 3, 3)
                                Dim id As Integer
                                If Integer.TryParse(hao, id) Then
                                    Return id + 1
                                Else
                                    Return 1
                                End If
                            End Function)
        Dim myCodeData As New BFO.Tbl.T_CommonNextID(FClassTypeID, prefix, minor)
        Dim newNextID As Integer = myCodeData.GetNextID(MyEnv.oConn, fncNewMinor)
        ' The number wraps to three digits, and PadLeft keeps the width: 7 becomes "007", and 1000
        ' becomes "000".
        newNextID = newNextID Mod 1000

        Return newNextID.ToString.PadLeft(3, "0"c)
    End Function
    ''' <summary>
    ''' Runs only for lot (FXLH) and box-number (FSeqNoX) scans. It inserts one detail row of
    ''' quantity 1 for the step, writes the flow's detail count into the step entry, and inserts a
    ''' completed T_GxTime row linked to that detail. It then recomputes every entry of the flow and
    ''' the header, returning True in every case.
    ''' </summary>
    Public Overrides Function SaveOne_SaveAfter_UpdateBefore(dict As Dictionary, fid1 As Integer, timeItem As Tbl.T_GxTime, oDict As Dictionary, maxFID As Integer,
                                                             ByRef inc As AutoIncrement, ByRef count As Integer, ByRef qzx As Integer) As Boolean

        If timeItem.ScanKey = Tbl.T_GxTime.EScanKey.FXLH OrElse timeItem.ScanKey = Tbl.T_GxTime.EScanKey.FSeqNoX Then

            Dim strSql As String = String.Format("insert into ICMakeFlowEntryMX     (" &
          " FItemIDNumber,FItemIDName,FHourSJ,FHourYC,FEntryText1,FEntryText2,FQtyLP,FSeqNo,FDateJS,FDateST,FDateED,FDateSC," &
          "FInterID,FEntryID " &
          ")" &
          " values ('{0}','{1}',0,0,'','{2}','1','','{3}','{3}','{3}','{3}'," & fid1 & ",1)",
          SqlText(timeItem.FGXCode), SqlText(timeItem.ticGx.FName), SqlText(timeItem.FEmpCode), SqlText(oDict.Txt("FActionTime")))
            ' The AutoIncrement captures the new detail FID into qzx, which becomes FIDWG on the
            ' T_GxTime rows and links them to this detail row.
            inc = New AutoIncrement("ICMakeFlowEntryMX") With {.FMKey = "FID"}
            count += DBUtil.ExecuteInsert(GetDBConn(), strSql, inc)
            qzx = inc.LastInsertInt
            ' Counts every detail row of the flow regardless of step; for example, 3 rows set the
            ' step's FQtyLP to '3'.
            Dim strSql1 As String = String.Format("select COUNT(*) sl from ICMakeFlowEntryMX" +
                   " where FInterID=" & fid1 & "" +
          "", qzx)
            Dim rk1 As ADODB.Recordset
            rk1 = GetDBConn().Execute(strSql1)
            Dim sl As String
            sl = rk1.Txt("sl")
            rk1.Dispose()
            Dim snNextID As String = String.Format("update ICMakeFlowEntry set FQtyLP='" + sl + "'" +
          " where FInterID=" & fid1 & " and FItemID=" & timeItem.ticGx.FItemID & "", 0)
            GetDBConn().Execute(snNextID)
            ' Starts from the oDict values of SaveOne_LoadBefore and adds a completed record with
            ' zero quantities, linked to the new detail row and flagged as last.
            Dim splitBuilder As New DBUtil.InsertBuilder("T_GxTime", oDict)
            splitBuilder.TxtM("fbillno", "FXLH", "Fname", "FModel")
            splitBuilder.Num(NameOf(Tbl.T_GxTime.FQtyLP), 0).Num(NameOf(Tbl.T_GxTime.JZFQTY), 0)
            splitBuilder.Num(NameOf(Tbl.T_GxTime.FAction), CInt(EGxState.Complete)).Time(NameOf(Tbl.T_GxTime.FActionTime))
            splitBuilder.TxtM(NameOf(Tbl.T_GxTime.FEmpCode), NameOf(Tbl.T_GxTime.FGXCode))

            splitBuilder.Num(NameOf(Tbl.T_GxTime.FIDWG), qzx)

            splitBuilder.Num(NameOf(Tbl.T_GxTime.FIsLast), 1)
            splitBuilder.Num(NameOf(Tbl.T_GxTime.FQtyJH), 0)
            ' Packing completions get a new box position, while 品检 and 入库 completions carry the
            ' box number loaded from the scan, so later scans of that number find these rows.
            If timeItem.FGXCode = Tbl.T_ICItem.包装.FNumber Then
                Complete_AppendSeqNoIX(timeItem)
                splitBuilder.Num(NameOf(Tbl.T_GxTime.FSeqNoI), timeItem.FSeqNoI)
                splitBuilder.Txt(NameOf(Tbl.T_GxTime.FSeqNoX), timeItem.FSeqNoX, False)
            ElseIf timeItem.FGXCode = Tbl.T_ICItem.品检.FNumber OrElse timeItem.FGXCode = Tbl.T_ICItem.入库.FNumber Then
                If String.IsNullOrEmpty(timeItem.FSeqNoX) = False Then
                    splitBuilder.Txt(NameOf(Tbl.T_GxTime.FSeqNoX), timeItem.FSeqNoX, False)
                End If
            End If
            Dim strSqlTime As String = splitBuilder.ToSQL
            Dim incTime As New AutoIncrement("T_GxTime") With {.FMKey = "FID"}
            Dim splitCount As Integer = DBUtil.ExecuteInsert(MyEnv.oConn, strSqlTime, incTime)

            ' The new row keeps FIsLast = 1 and row maxFID gets FIsLast = 0; both are linked to
            ' qzx with a good quantity of 1.
            Dim savedFID1 As Integer = incTime.LastInsertInt
            Dim snNext1 As String = String.Format("update  t_gxtime set FIDWG=" & qzx & ",fqtyLP=1,FIsLast=1,FYWGSL=1 " +
          " where FID=" & savedFID1 & "" +
          "", 0)
            GetDBConn().Execute(snNext1)
            snNext1 = String.Format("update  t_gxtime set FIDWG=" & qzx & ",fqtyLP=1,FIsLast=0,FYWGSL=1 " +
          " where FID=" & maxFID & "" +
          "", 0)
            GetDBConn().Execute(snNext1)
            '使用包装工序领用时，返写工时
            Dim snNext As String = ""
            ' Sets each detail row's receiving step to the item of the next entry (FEntryID + 1);
            ' rows of the last step have no next entry and are left out by the inner join.
            snNext &= "update t1 set t1.fjsgxcode=ticj.FNumber,t1.fjsgxname=ticj.FName " & vbCrLf &
                "from ICMakeFlowEntryMX t1 inner join t_icitem ticw on t1.FItemIDNumber = ticw.FNumber " & vbCrLf &
                "inner join ICMakeFlowEntry u1 on t1.FInterID = u1.FInterID and u1.FItemID = ticw.FItemID " & vbCrLf &
                "inner join ICMakeFlowEntry u2 on u1.FInterID = u2.FInterID and u1.FEntryID +1 = u2.FEntryID " & vbCrLf &
                "inner join t_icitem ticj on ticj.FItemID = u2.FItemID " & vbCrLf &
                "where t1.FInterID =" & fid1
            GetDBConn().Execute(snNext)
            snNext = ""
            ' Clears the accumulated quantities, hours, amounts, dates and texts of every entry of
            ' the flow before the totals are rebuilt from the detail rows.
            snNext &= "update u1 set u1.FPercent =0,u1.FPercentLP =0" & vbCrLf &
        ",u1.fqtylp = 0,u1.fqtyblp = 0,u1.fqtyblptz = 0,u1.FHourSJ = 0,u1.FHourYC = 0,u1.FAmount = 0,u1.FHourAmount = 0,u1.FConsignAmount = 0 " & vbCrLf &
        ",u1.FDateSC = null,u1.FdateWC=null,u1.FDateSt = null,u1.FDateEd = null,u1.FEntryText1 ='',u1.FEntryText2 = '' ,u1.FBLYY = '',u1.FCustItemName = '',u1.FJJR = '',u1.FSupplyID = 0 " & vbCrLf &
        "from ICMakeFlowEntry u1 inner join ICMakeFlow v1 on v1.FInterID = u1.FInterID inner join t_icitem tic on u1.FItemID=tic.FItemID " & vbCrLf &
        "left join (select FItemIDNumber,FItemIDName,SUM(fqtylp) as fqtylp,SUM(fqtyblp) as fqtyblp,SUM(fqtyblptz) as fqtyblptz,SUM(FHourSJ) as FHourSJ,SUM(FHourYC) as FHourYC,SUM(FPlanAmount) as FAmount,SUM(FHourAmount) as FHourAmount,SUM(FConsignAmount) as FConsignAmount,MAX(FDateSC) as FDateSC,MAX(FDateST) as FDateST,MAX(FDateEd) as FDateEd,MAX(FEntryText1) as FEntryText1,MAX(FEntryText2) as FEntryText2,MAX(FBLYY) as FBLYY,MAX(FCustItemName) as FCustItemName,MAX(FJJR) as FJJR,MAX(FNote) as FNote,MAX(fsupplyid) as fsupplyid from ICMakeFlowEntryMX where FInterID =" & fid1 & " group by FItemIDNumber,FItemIDName) t1 on t1.FItemIDNumber = tic.FNumber " & vbCrLf &
         "where u1.FInterID = " & fid1
            GetDBConn().Execute(snNext)
            snNext = ""
            ' Received quantity is the header FQtyTL for entry 1 and, for later entries, the good
            ' quantity of detail rows whose receiving step is that entry; for example, 5 good rows
            ' passed to step 2 set its FQtyJH to 5.
            snNext &= "update u1 set u1.fupgxname=isnull(t1.FGXName,''), u1.fqtyjh =(case when u1.FEntryID =1 then v1.FQtyTL else isnull(t1.fqtylp,0) end),u1.FDateJS =(case when u1.FEntryID =1 then v1.fdate else t1.fdatesc end)" & vbCrLf &
              "from ICMakeFlowEntry u1 inner join ICMakeFlow v1 on v1.FInterID = u1.FInterID inner join t_icitem tic on u1.FItemID=tic.FItemID " & vbCrLf &
              "left join (select FJSGXCode,FJSGXName,max(FItemIDNumber) as FGXCode,max(FItemIDName) as FGXName,SUM(fqtylp) as fqtylp,MAX(FDateSC) as fdatesc from ICMakeFlowEntryMX where FInterID =" & fid1 & " group by FJSGXCode,FJSGXName) t1 on t1.FJSGXCode = tic.FNumber " & vbCrLf &
              "where u1.FInterID = " & fid1
            GetDBConn().Execute(snNext)
            snNext = ""
            ' FPercent = good ÷ (received − adjusted bad) × 100, rounded to 2 places, and 0 when
            ' the divisor is 0; for example, 6 ÷ (10 − 2) × 100 = 75.00. A zero aggregate keeps
            ' the entry's own value, which the reset above has already zeroed.
            snNext &= "update u1 set u1.FPercent =(case when (isnull(u1.FQtyJH,0) - isnull(t1.FQtyBLPTZ,0))=0 then 0 else Round((isnull(t1.FQtyLP,0) / (isnull(u1.FQtyJH,0) - isnull(t1.FQtyBLPTZ,0))) * 100, 2) end),u1.FPercentLP =(case when (isnull(u1.FQtyJH,0) - isnull(t1.FQtyBLPTZ,0))=0 then 0 else Round((isnull(t1.FQtyBLP,0) / (isnull(u1.FQtyJH,0) - isnull(t1.FQtyBLPTZ,0))) * 100, 2) end)" & vbCrLf &
                ",u1.fqtylp = (case when isnull(t1.fqtylp,0)=0 then u1.fqtylp else t1.fqtylp end),u1.fqtyblp = (case when isnull(t1.fqtyblp,0)=0 then u1.fqtyblp else t1.fqtyblp end),u1.fqtyblptz = (case when isnull(t1.fqtyblptz,0)=0 then u1.fqtyblptz else t1.fqtyblptz end),u1.FHourSJ = (case when isnull(t1.FHourSJ,0)=0 then u1.FHourSJ else t1.FHourSJ end),u1.FHourYC = (case when isnull(t1.FHourYC,0)=0 then u1.FHourYC else t1.FHourYC end),u1.FAmount = (case when isnull(t1.FAmount,0)=0 then u1.FAmount else t1.FAmount end),u1.FHourAmount = (case when isnull(t1.FHourAmount,0)=0 then u1.FHourAmount else t1.FHourAmount end),u1.FConsignAmount = (case when isnull(t1.FConsignAmount,0)=0 then u1.FConsignAmount else t1.FConsignAmount end) " & vbCrLf &
                ",u1.FDateSC = t1.FDateSC,u1.FdateWC=CONVERT(VARCHAR(24),t1.FDateSC,20),u1.FDateSt = t1.FDateST,u1.FDateEd = t1.FDateEd,u1.FEntryText1 =t1.FEntryText1,u1.FEntryText2 = t1.FEntryText2 ,u1.FBLYY = t1.FBLYY,u1.FCustItemName = t1.FCustItemName,u1.FJJR = t1.FJJR,u1.FSupplyID = (case when isnull(t1.fsupplyid,0)=0 then u1.fsupplyid else t1.fsupplyid end) " & vbCrLf &
                "from ICMakeFlowEntry u1 inner join ICMakeFlow v1 on v1.FInterID = u1.FInterID inner join t_icitem tic on u1.FItemID=tic.FItemID " & vbCrLf &
                "left join (select FItemIDNumber,FItemIDName,SUM(fqtylp) as fqtylp,SUM(fqtyblp) as fqtyblp,SUM(fqtyblptz) as fqtyblptz,SUM(FHourSJ) as FHourSJ,SUM(FHourYC) as FHourYC,SUM(FPlanAmount) as FAmount,SUM(FHourAmount) as FHourAmount,SUM(FConsignAmount) as FConsignAmount,MAX(FDateSC) as FDateSC,MAX(FDateST) as FDateST,MAX(FDateEd) as FDateEd,MAX(FEntryText1) as FEntryText1,MAX(FEntryText2) as FEntryText2,MAX(FBLYY) as FBLYY,MAX(FCustItemName) as FCustItemName,MAX(FJJR) as FJJR,MAX(FNote) as FNote,MAX(fsupplyid) as fsupplyid from ICMakeFlowEntryMX where FInterID =" & fid1 & " group by FItemIDNumber,FItemIDName) t1 on t1.FItemIDNumber = tic.FNumber " & vbCrLf &
                "where u1.FInterID = " & fid1

            GetDBConn().Execute(snNext)
            ' The header's finished quantity is the good quantity of the entry with the highest
            ' FEntryID, the flow's last step.
            GetDBConn().ExecuteNonQuery("update icmakeflow set fqtywg= (select fqtylp from icmakeflowentry where finterid=" & fid1 & " and FEntryID in (select MAX(fentryid) as fentryid from ICMakeFlowEntry where FInterID =" & fid1 & ")) where finterid = " & fid1)
            ' All sixteen fwgqty fields of the header are set to -1.
            GetDBConn().ExecuteNonQuery("update icmakeflow set fwgqty1=-1,fwgqty2=-1,fwgqty3=-1,fwgqty4=-1,fwgqty5=-1,fwgqty6=-1,fwgqty7=-1,fwgqty8=-1,fwgqty9=-1,fwgqty10=-1,fwgqty11=-1,fwgqty12=-1,fwgqty13=-1,fwgqty14=-1,fwgqty15=-1,fwgqty16=-1 where finterid = " & fid1)

        End If

        Return True
    End Function

    ''' <summary>
    ''' Uses the lot value passed as "XLH" in the save dictionary, the one filled in
    ''' ScanSaveOne_PrevUncompleted_SaveBefore, as both the gate and the FXLH filter. FIDWG -1
    ''' forces the uncompleted branch, and maxFID is excluded.
    ''' </summary>
    Public Overrides Function SaveOne_LoadUpdateWhere(dict As Dictionary, timeItem As Tbl.T_GxTime, maxFID As Integer) As String
        Dim dt As System.Data.DataTable = SelXLHiSNull(dict.Txt("XLH"))
        If dt.Rows.Count >= 1 Then
            Return GetWhere_By_FBillNo_FEmpCode_FGXCode_FSubGroup(dict.Txt("XLH"), timeItem.FBillNo, timeItem.FEmpCode, timeItem.FGXCode, timeItem.FSubGroup, timeItem.FSeqNo, -1, maxFID)
        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' Treats timeItem.FBillNo as the lot value and builds the uncompleted filter without excluding
    ''' any FID; a value that is not a known lot returns Nothing.
    ''' </summary>
    Public Overrides Function ConfirmCompleted_GetWhere(timeItem As Tbl.T_GxTime) As String
        Dim dt As System.Data.DataTable = SelXLHiSNull(timeItem.FBillNo)
        If dt.Rows.Count >= 1 Then
            Return GetWhere_By_FBillNo_FEmpCode_FGXCode_FSubGroup(timeItem.FBillNo, timeItem.FEmpCode, timeItem.FGXCode, timeItem.FSubGroup, timeItem.FSeqNo, -1, -1)
        End If
        Return Nothing
    End Function

End Class
