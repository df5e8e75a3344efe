' Tracks one employee's work on process-flow bill lines across three grids: lines not yet started,
' lines started (in progress or completed, chosen by radio button), and all lines of the bill
' picked in either of those grids. Entering or picking an employee code sets currentEmp, and every
' reload depends on it. Each LoadData call builds SQL from the list report template by replacing
' its "t1.*" and "1=1" markers. The start, revert and complete buttons write one line through
' ICMakeFlowEntryMX and then reload the affected grids. Print, export and import act on the grid
' last clicked, tracked in _current_PanelIndex, which also decides where a green border is drawn.
Imports BFO
Imports BFO.Mdl
Imports BFO.TOP
Imports BFO.Common

Imports PrileRia.Tbl


Partial Friend Class frmBillJXCEntryDTJJ

    ''' <summary>
    ''' Must be set before InitData; it selects the list parameters, column layout, access checks
    ''' and print type used throughout the form.
    ''' </summary>
    Public m_FClassTypeID As Integer
    ''' <summary>
    ''' After InitForm, m_ColSet holds the detail grid's columns and m_ColSet2 holds those with
    ''' FRepPage = 2, which are shared by both employee grids.
    ''' </summary>
    Private m_ColSet, m_ColSet2 As List(Of BFO.Tbl.T_TblListTitle)
    ''' <summary>
    ''' Loaded in InitData; supplies the report name for the caption and is passed to the SQL
    ''' builder on every load.
    ''' </summary>
    Private m_oListPara As Dictionary
    Private m_Tbl As String

    ''' <summary>
    ''' Stays Nothing until a code is found, and LoadData and the three action buttons do nothing
    ''' while it is Nothing.
    ''' </summary>
    Private currentEmp As T_Emp
    ''' <summary>
    ''' The bill whose lines fill the detail grid; created once and reused, with FInterID and
    ''' FBillNo overwritten from the clicked or acted-on row.
    ''' </summary>
    Private currentFlow As ICMakeFlow
    ''' <summary>
    ''' Process of the row last clicked in the started grid; the defect reason picker needs it to
    ''' filter reasons.
    ''' </summary>
    Private currentGx As T_Item
    ''' <summary>
    ''' Created on the first LoadData call and then reused for every grid and state.
    ''' </summary>
    Private oBillPara As BFO.Tbl.ICTransactionType
    Friend _ctrlSetting As BFO.CtlSetting

    ''' <summary>
    ''' F2 shows the SQL that LoadData last stored in FLastExeSql, when there is one.
    ''' </summary>
    Private Sub frmBillJXCEntryDTJJ_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Windows.Forms.Keys.F2 Then
            Dim oProp As New JYPublicBase.SysICProp(MdlMain.MyEnv.oDictSysICProp)
            Dim sql As String = oProp.FLastExeSql

            If Not String.IsNullOrEmpty(sql) Then
                BFO.FrmRlt.ShowDialog(sql, False, MessageBoxIcon.None)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Created on the first header double-click and shared by all three grids.
    ''' </summary>
    Private _rowSorter As BFO.DBGridUtil.RowSorter  '排序器  复选框不进行排序

    ''' <summary>
    ''' Loads parameters, restores the date range and control settings, builds the grids and then
    ''' loads data; the load does nothing until an employee is chosen.
    ''' </summary>
    Public Sub InitData()
        m_oListPara = modGUISet.GetLocListParam(m_FClassTypeID)
        m_Tbl = "ICMakeFlowEntryMX"

        Text = m_oListPara.Txt("FRepName") & "         -          " & g_AcctName &
            "      -      " & MyEnv.CurrentUser.FName

        '日期用前端默认
        Dim FDateDelta As Integer = InputUtil.ToInt(
            GetSetting(My.Application.Info.AssemblyName, Name, FDate1.Name,
                CStr(1)
            )
        )
        Dim today As Date = Date.Today
        ' The stored value is the day span saved on close, with 1 as the default; a stored 7 puts
        ' FDate1 seven days before today.
        FDate1.Value = DateUtil.AddDay(today, -FDateDelta)
        FDate2.Value = today

        ' The same settings object is saved again in FormClosed.
        _ctrlSetting = CtlSetting.Load(Me, mnuPrintSplit, mnuUpdateRefresh, SplitContainer1, SplitContainer2)

        ' InitForm must run before RefreshData because LoadData reads the column sets it builds.
        InitForm()
        RefreshData()
    End Sub

    Friend Sub InitForm()
        m_ColSet = modGUISet.GetTblListGui(m_FClassTypeID)
        m_ColSet2 = New List(Of BFO.Tbl.T_TblListTitle)
        Dim oTit As BFO.Tbl.T_TblListTitle
        ' The loop runs backwards so RemoveAt does not shift indices not yet visited, and
        ' Insert(0) keeps the original order; columns A(page 1), B(2), C(2) give m_ColSet = A and
        ' m_ColSet2 = B, C.
        For i As Integer = m_ColSet.Count - 1 To 0 Step -1
            oTit = m_ColSet(i)
            If oTit.FRepPage = 2 Then
                m_ColSet.RemoveAt(i)
                m_ColSet2.Insert(0, oTit)
            End If
        Next

        lbl_EmpName.Text = String.Empty

        ' Both employee grids share the m_ColSet2 layout, while the detail grid uses m_ColSet.
        Dim _SysICProp As New BFO.BaseSysICProp(gDictSysICProp)
        InitEntry(vsContentNotStart, m_ColSet2, _SysICProp)
        InitEntry(vsContentStarted, m_ColSet2, _SysICProp)
        InitEntry(vsContent, m_ColSet, _SysICProp)
    End Sub

    Private Sub InitEntry(vsContent As AxFPUSpreadADO.AxfpSpread, oColSet As List(Of BFO.Tbl.T_TblListTitle), _SysICProp As BFO.BaseSysICProp)
        vsContent.OperationMode = FPUSpreadADO.OperationModeConstants.OperationModeRow
        'VS设置行高
        DBGridUtil.SetGridRowsHeigh(vsContent, _SysICProp, True, False)

        DBGridUtil.SetGridColsInit(vsContent, oColSet, False)
    End Sub

    Private Sub ActBar_ClickEvent(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.ToolStripItemClickedEventArgs) Handles ToolStrip1.ItemClicked, mnulistset.DropDownItemClicked
        ' Items that ControlUtil marks as ignorable are dropped before dispatch.
        If ControlUtil.IsMenuIgnoreItemClicked(eventArgs) Then
            Exit Sub
        End If
        CallButtonClick(eventArgs.ClickedItem)
    End Sub

    ''' <summary>
    ''' Dispatches on the clicked item's name; any runtime error is shown as a message box with its
    ''' description.
    ''' </summary>
    Private Sub CallButtonClick(ByVal tool As System.Windows.Forms.ToolStripItem)
        On Error GoTo eventErr

        Dim UseClose As Boolean
        Select Case tool.Name
            Case mnurefresh.Name
                '刷新列表
                RefreshData()
            Case mnuexport.Name
                '导出Excel
                If Not MdlMain.CheckAccessRight(MdlMain.GetDBConn, "SYERP", CStr(m_FClassTypeID), "Export", "", True) Then Exit Sub
                ExportData()
            Case mnuimport.Name
                If Not MdlMain.CheckAccessRight(MdlMain.GetDBConn, "SYERP", CStr(m_FClassTypeID), "Import", "", True) Then Exit Sub
                ImportData()
            Case mnugridset.Name
                '设置表格
                SetListHide()
            Case mnunoteset.Name
                '套打设置
                If Not MdlMain.CheckAccessRight(MdlMain.GetDBConn, "SYERP", "tblupd", "Preview", "", True) Then Exit Sub
                NoteSet()
            Case mnunote.Name
                '套打预览
                If Not MdlMain.CheckAccessRight(MdlMain.GetDBConn, "SYERP", "tblupd", "Preview", "", True) Then Exit Sub
                PreviewBill()
            Case mnuexit.Name
                Me.Close()
            Case Else

        End Select
        UseClose = False
        Exit Sub
eventErr:
        MsgBox(Err.Description, MsgBoxStyle.OkOnly, "信息提示")
    End Sub

    ''' <summary>
    ''' Acts on the grid last clicked and needs at least one data row; otherwise a toast is shown
    ''' and nothing prints.
    ''' </summary>
    Private Sub PreviewBill()
        Dim vsContent As AxFPUSpreadADO.AxfpSpread = GetCurrent_vsContent()
        If vsContent Is Nothing Then
            Exit Sub
        End If
        If vsContent.DataRowCnt <= 0 Then
            BFO.Toast.ShowInfo(vsContent, "当前表格没有数据。", 3000, True)
            Exit Sub
        End If

        Dim searchKey As String = String.Empty

        Dim oPar As ISYNotePrintGRP.Para
        Dim iSYNotePrintBase As ISYNotePrintGRP

        ' Print keys for the checked rows are cached before the print component is created and
        ' initialised.
        SetNoteRptFilter()

        iSYNotePrintBase = BFO.ReflectionUtil.CreateSYNotePrintGRP
        oPar = New ISYNotePrintGRP.Para(Nothing) With {
            .FClassTypeID = m_FClassTypeID,
            .FTranType = m_FClassTypeID,
            .FInterID = searchKey
        }
        iSYNotePrintBase.PrintInit(MdlMain.MyEnv, oPar)
        iSYNotePrintBase.PrintBill(False, -1, False)
    End Sub

    ''' <summary>设置打印过滤器</summary>
    Private Sub SetNoteRptFilter()
        ' Caches one print key per checked row (FSel = 1), or with split printing one key per unit
        ' of that line's FQtyLP; errors are reported through ErrUtil.
        On Error GoTo eventErr

        Dim ds As Dictionary = Nothing
        Dim i As Integer

        Dim vsContent As AxFPUSpreadADO.AxfpSpread = GetCurrent_vsContent()
        If vsContent Is Nothing Then
            Exit Sub
        End If

        ' Cleared first so that only the rows checked now are cached for this user.
        T_RptNoteFilter.ClearPrintData_By_UserId(g_UserID)

        Dim colSel As Integer = vsContent.GetColOrder("FSel")
        Dim colFID As Integer = vsContent.GetColOrder("FID")
        Dim colFIDWG As Integer = vsContent.GetColOrder("FIDWG")

        Dim FSel, FID, FIDWG, selNo As Integer
        Dim DQtyLP As Double
        selNo = 0
        For i = 1 To vsContent.DataRowCnt
            FSel = vsContent.Int(colSel, i)
            If FSel = 1 Then
                FID = vsContent.Int(colFID, i)
                ' selNo numbers the selected rows in grid order. It is shared by all split copies of
                ' the same row.
                selNo = selNo + 1
                ' With split printing a row whose FQtyLP is 3 caches keys with S = 1, 2 and 3, all
                ' under the same selNo. A row with FIDWG or FQtyLP of zero caches nothing but
                ' still uses up a selNo. CInt rounds, so 2.6 gives three keys.
                If mnuPrintSplit.Checked Then
                    FIDWG = vsContent.Int(colFIDWG, i)
                    If FIDWG > 0 Then
                        DQtyLP = Tbl.ICMakeFlowEntryMX.Get_FQtyLP(FIDWG)
                        If DQtyLP > 0 Then
                            For S As Integer = 1 To CInt(DQtyLP)
                                T_RptNoteFilter.CachePrintKey_By_UserId(FID, selNo, S, m_FClassTypeID, g_UserID)
                            Next
                        End If
                    End If
                Else
                    ' Without split printing each checked row caches a single key with 0 as its
                    ' sequence.
                    T_RptNoteFilter.CachePrintKey_By_UserId(FID, selNo, 0, m_FClassTypeID, g_UserID)
                End If
            End If
        Next

        Exit Sub
eventErr:
        ErrUtil.MsgBoxAndLine(Err, Err.Description)
    End Sub

    ''' <summary>
    ''' Caches the print keys first, as preview does, then opens the note layout setup for this
    ''' class type.
    ''' </summary>
    Private Sub NoteSet()
        SetNoteRptFilter()

        Dim FInterID As Integer
        Dim iSYNotePrintBase As ISYNotePrintGRP
        Dim oPar As ISYNotePrintGRP.Para

        iSYNotePrintBase = BFO.ReflectionUtil.CreateSYNotePrintGRP
        oPar = New ISYNotePrintGRP.Para(Nothing) With {
            .FClassTypeID = m_FClassTypeID,
            .FTranType = m_FClassTypeID,
            .FInterID = CStr(FInterID)
        }
        iSYNotePrintBase.PrintInit(MdlMain.MyEnv, oPar)
        iSYNotePrintBase.NoteSetup()
    End Sub

    ''' <summary>
    ''' Runs the callback, then removes the row from the grid and shrinks MaxRows by one so the row
    ''' count matches.
    ''' </summary>
    Private Sub DeleteLine(Row As Integer, IsNote As Boolean, gxState As EGxState, vsContent As AxFPUSpreadADO.AxfpSpread, deleteBefore As Action(Of Dictionary), oDict As Dictionary)
        If gxState = EGxState.Complete Then
            deleteBefore?.Invoke(oDict)
        Else
            deleteBefore?.Invoke(oDict)
        End If
        vsContent.DeleteRows(Row, 1)
        vsContent.MaxRows = vsContent.MaxRows - 1
    End Sub

    ''' <summary>
    ''' Opens the list column settings dialog for this class type.
    ''' </summary>
    Private Sub SetListHide()
        On Error GoTo eventErr

        BFO.ReflectionUtil.CreateTOPGUISelfSet().ShowGuiSet(MdlMain.MyEnv, TGUISetType.gstListTitleSet, m_FClassTypeID, 0, 0, Nothing)

        Exit Sub
eventErr:
        MsgBox(Err.Description)
    End Sub

    ''' <summary>
    ''' Enter reloads all three grids; LoadData applies the search text.
    ''' </summary>
    Private Sub txtss_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtss.KeyDown
        If e.KeyCode = Windows.Forms.Keys.Enter Then
            RefreshData()
        End If
    End Sub

    Private Sub chkusedate_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkusedate.CheckedChanged
        ' Skips the reload whenever ControlUtil says changes are to be ignored for this form.
        If ControlUtil.IsFormIgnoreChange(Me) Then
            Exit Sub
        End If
        RefreshData()
    End Sub

#Region "职员条码输入"
    ''' <summary>
    ''' F7 opens the employee picker, Enter looks up the typed code, and all other keys are ignored.
    ''' </summary>
    Private Sub txtEmpCode_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles txtEmpCode.KeyDown
        Select Case e.KeyCode
            Case Keys.F7
                txtEmpCode_DoubleClick(sender, e)
                Exit Sub
            Case Keys.Enter
            Case Else
                Exit Sub
        End Select
        If Me.txtEmpCode.Text.Length = 0 Then Exit Sub

        '扫码枪 替换前缀
        If currentEmp IsNot Nothing AndAlso currentEmp.FEmpCode.Length > 0 Then
            ' When a scan is appended to the code already in the box, only the new part is kept;
            ' with current code E01, the text E01E05 becomes E05. Text equal to the current code
            ' is left unchanged.
            If txtEmpCode.Text.StartsWith(currentEmp.FEmpCode) AndAlso txtEmpCode.Text.Length > currentEmp.FEmpCode.Length Then
                txtEmpCode.Text = txtEmpCode.Text.Substring(currentEmp.FEmpCode.Length)
                txtEmpCode.SelectionStart = txtEmpCode.Text.Length
            End If
        End If

        SetCurrentEmp(txtEmpCode.Text)
    End Sub

    Private Sub txtEmpCode_DoubleClick(ByVal sender As Object, ByVal e As EventArgs) Handles txtEmpCode.DoubleClick
        Dim TmpValue As Dictionary = MdlMain.MyEnv.oSel.ShowSelect("SelEmp", MdlMain.GetDBConn, MdlMain.GetDbConnLoc, "", True, 0, "", MdlMain.g_UserID, 0, Nothing, Nothing)
        ' The picker returns Nothing on cancel, which leaves the current employee in place.
        If TmpValue IsNot Nothing Then
            SetCurrentEmp(TmpValue.Txt("FNumber"))
        End If
    End Sub

    ''' <summary>
    ''' An unknown code clears the box, shows a red message and plays a sound but keeps the previous
    ''' currentEmp; a known code replaces it and reloads all grids.
    ''' </summary>
    Private Sub SetCurrentEmp(FEmpCode As String)
        txtEmpCode.Text = FEmpCode
        Dim theemp As T_Emp = New T_Emp(0, FEmpCode, False)
        Dim bExists As Boolean = theemp.LoadOne()
        If Not bExists Then
            lbl_EmpName.Text = $"职员代码[{FEmpCode}]不存在"
            lbl_EmpName.ForeColor = Color.Red
            txtEmpCode.Text = String.Empty
            modPubFunc.PlayWavSound(PlayWavTag.撤销)
        Else
            currentEmp = theemp
            lbl_EmpName.ForeColor = SystemColors.Highlight
            lbl_EmpName.Text = theemp.FEmpName

            RefreshData()
        End If

    End Sub

#End Region

    ''' <summary>
    ''' All, or any state not listed, loads the not-started, started and detail grids in that order.
    ''' Starting and StartComplete share one grid, and the radio buttons decide which rows it shows.
    ''' </summary>
    Public Sub RefreshData(Optional state As EGxStateJJ = EGxStateJJ.All)
        Select Case state
            Case EGxStateJJ.NotStart, EGxStateJJ.Starting, EGxStateJJ.StartComplete, EGxStateJJ.Detail
                LoadData(state)
            Case Else
                LoadData(EGxStateJJ.NotStart)
                LoadData(EGxStateJJ.Starting)
                LoadData(EGxStateJJ.Detail)
        End Select
    End Sub

    Private Sub LoadData(state As EGxStateJJ)
        If currentEmp Is Nothing Then Exit Sub

        ' The template must contain "t1.*" and "1=1" for the column list and filters below to be
        ' inserted.
        Dim sql = JYPublicBase.modBillFunc.GetDataSqlByIDA(MdlMain.MyEnv, EIDAType.List, m_FClassTypeID, "FRepSql", , m_oListPara)
        If oBillPara Is Nothing Then
            oBillPara = New BFO.Tbl.ICTransactionType(m_FClassTypeID) With {.FEntryTable = m_Tbl}
        End If

        Dim entryTitles As String
        Dim FilterByEntry As String

        Dim vsContent As AxFPUSpreadADO.AxfpSpread, oSortBy As String
        Select Case state
            Case EGxStateJJ.NotStart
                entryTitles = oBillPara.GetEntrySqlTitles(MyEnv.oConn, BFO.Tbl.ICTransactionType.EPrefix.t1, sql, m_ColSet2)
                ' Rows belong to the employee whose name is in FEntryText2, with quotes doubled; a
                ' not-started line has no FDateSt.
                FilterByEntry = $"1=1 and t1.FEntryText2='{Replace(currentEmp.FEmpName, "'", "''")}' and t1.FDateSt is null"
                vsContent = vsContentNotStart
                oSortBy = " order by v1.FDate, v1.FDateJH desc"
            Case EGxStateJJ.Starting, EGxStateJJ.StartComplete
                entryTitles = oBillPara.GetEntrySqlTitles(MyEnv.oConn, BFO.Tbl.ICTransactionType.EPrefix.t1, sql, m_ColSet2)
                ' Started lines have FDateSt; the radio buttons, not the state passed in, add the
                ' FDateEd test that splits in-progress from completed.
                FilterByEntry = $"1=1 and t1.FEntryText2='{Replace(currentEmp.FEmpName, "'", "''")}' and t1.FDateSt is not null"
                If rdoStarting.Checked Then
                    FilterByEntry += " and t1.FDateEd is null"
                ElseIf rdoStartComplete.Checked Then
                    FilterByEntry += " and t1.FDateEd is not null"
                End If
                vsContent = vsContentStarted
                oSortBy = " order by t1.FDateSt"
            Case EGxStateJJ.Detail
                entryTitles = oBillPara.GetEntrySqlTitles(MyEnv.oConn, BFO.Tbl.ICTransactionType.EPrefix.t1, sql, m_ColSet)
                ' With no bill selected yet, the method exits before running any SQL and leaves
                ' the detail grid unchanged.
                If currentFlow Is Nothing Then Exit Sub
                FilterByEntry = $"1=1 and t1.FInterID={currentFlow.FInterID}"
                vsContent = Me.vsContent
                oSortBy = " order by t1.FID"
            Case Else
                Exit Sub
        End Select
        sql = Replace(sql, "t1.*", entryTitles)

        ' The date filter goes in first and keeps a leading "1=1", so the entry filter replaces
        ' that marker next and both conditions end up in the query. Replace changes every "1=1" in
        ' the template. Example: "where 1=1" becomes "where 1=1 and (dates)" and then "where 1=1
        ' and t1.FEntryText2=... and (dates)".
        If chkusedate.Checked Then
            sql = Replace(sql, "1=1", String.Format("1=1 and ((v1.FDate >='{0}' and v1.FDate <= '{1}') or (v1.FDateJH >='{0}' and v1.FDateJH <= '{1}'))", DBModule.DateFmt(FDate1.Value, Nothing), DBModule.DateFmt(FDate2.Value, Nothing)))
        End If

        sql = Replace(sql, "1=1", FilterByEntry)

        ' The template's last ORDER BY is cut off together with the character before it and
        ' replaced by the grid's own order. A match at position 0 is not cut.
        Dim iOrderByBeg As Integer = sql.ToLower.LastIndexOf("order by")
        If iOrderByBeg > 0 Then sql = sql.Substring(0, iOrderByBeg - 1)
        sql &= oSortBy

        Dim _SysICProp As New JYPublicBase.SysICProp(gDictSysICProp)
        ' Stored so the F2 handler can show the query just run.
        _SysICProp.FLastExeSql = sql

        Dim rs As ADODB.Recordset = MdlMain.GetDBConn().Execute(sql)
        ' Fuzzy search is applied afterwards as a Recordset filter over the grid's own column set,
        ' not in the SQL. An empty filter string leaves all rows.
        If txtss.Text <> "" Then
            ' Fuzzy search runs as a Recordset filter over the grid's own columns; when it builds
            ' an empty filter, all rows remain.
            Dim search As New FuzzySearch(ADODB.Recordset.ValidLike(txtss.Text), rs, If(vsContent Is Me.vsContent, m_ColSet, m_ColSet2))
            Dim plusFilter As String = search.GetPlusFilter
            If plusFilter.Length > 0 Then
                rs.Filter = plusFilter
            End If
        End If

        Dim oData As Vector = DBUtil.PackageRecordset(rs, Nothing)

        ' The column set has to match the grid it fills: m_ColSet for detail, m_ColSet2 for the
        ' two employee grids.
        MdlBase.SetGridData(vsContent, oData, If(vsContent Is Me.vsContent, m_ColSet, m_ColSet2))
    End Sub

    Private Sub rdoStarting_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles rdoStarting.CheckedChanged
        ' Toggling between the two radio buttons fires this both when rdoStarting is checked and
        ' when it is cleared, so the started grid reloads under the new filter.
        RefreshData(EGxStateJJ.Starting)
    End Sub

    Private Sub frmBillJXCEntryDTJJ_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        ControlUtil.InitForm(Me)

        ' Focus starts in the employee box so a scanner can be used at once.
        txtEmpCode.Focus()
    End Sub

    Private Sub frmBillJXCEntryDTJJ_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        '计算日期差值
        Dim FDateDelta As Integer = FDate2.Value.Subtract(FDate1.Value).Days
        SaveSetting(My.Application.Info.AssemblyName, Me.Name, FDate1.Name, CStr(FDateDelta))

        If _ctrlSetting IsNot Nothing Then _ctrlSetting.Save()
    End Sub

    Private Sub vsContent_BeforeColMove(ByVal eventSender As System.Object, ByVal eventArgs As AxFPUSpreadADO._DSpreadEvents_BeforeColMoveEvent) Handles vsContent.BeforeColMove
        ' Column moves and width changes are stored only for the detail grid's layout.
        modGUISet.SetTblListGuiColMove(vsContent, m_FClassTypeID, m_ColSet, eventArgs)
    End Sub

    Private Sub vsContent_ColWidthChange(ByVal eventSender As System.Object, ByVal eventArgs As AxFPUSpreadADO._DSpreadEvents_ColWidthChangeEvent) Handles vsContent.ColWidthChange
        modGUISet.SetTblListGuiColWidth(vsContent, m_FClassTypeID, m_ColSet, eventArgs)
    End Sub

    ''' <summary>
    ''' Import and export both work on the grid last clicked and do nothing when none is active.
    ''' </summary>
    Private Sub ImportData()
        Dim vsContent As AxFPUSpreadADO.AxfpSpread = GetCurrent_vsContent()
        If vsContent Is Nothing Then
            Exit Sub
        End If

        JYExcExpImp.ExcelUtil.Import(vsContent, Nothing, Nothing)
    End Sub

    Private Sub ExportData()
        Dim vsContent As AxFPUSpreadADO.AxfpSpread = GetCurrent_vsContent()
        If vsContent Is Nothing Then
            Exit Sub
        End If

        JYExcExpImp.ExcelUtil.Export(vsContent, Me.Text, Nothing, Nothing)
    End Sub

    Private Sub vsContent_DblClick(eventSender As Object, eventArgs As AxFPUSpreadADO._DSpreadEvents_DblClickEvent) Handles vsContent.DblClick, vsContentNotStart.DblClick, vsContentStarted.DblClick
        ' Only header double-clicks (Row 0 or less) sort; data rows are ignored.
        If eventArgs.Row > 0 Then
            Exit Sub
        End If

        If _rowSorter Is Nothing Then _rowSorter = New BFO.DBGridUtil.RowSorter
        _rowSorter.Sort(eventSender, eventArgs.Col, _current_PanelIndex)
    End Sub

    Private Sub vsContent_KeyDownEvent(ByVal eventSender As Object, ByVal eventArgs As AxFPUSpreadADO.CellKeyEventArgs) Handles vsContent.KeyDownEvent
        vsContent.Col = vsContent.ActiveCol
        Dim sFldName As String = vsContent.DataField(-1)

        Select Case eventArgs.KeyCode
            Case Keys.F3

            Case Keys.F4
            Case Keys.F5


            Case Keys.F6

            Case Keys.F7
            Case Keys.F8

            Case Keys.F12
        End Select
    End Sub

    ''' <summary>
    ''' Identifies the grid last clicked. Writes through current_PanelIndex repaint the panel
    ''' borders; writes straight to the field do not.
    ''' </summary>
    Private _current_PanelIndex As EGxStateJJ
    Private WriteOnly Property current_PanelIndex() As EGxStateJJ
        Set(value As EGxStateJJ)
            ' All three panels are invalidated so Paint removes the old border and draws the new
            ' one.
            If _current_PanelIndex = value Then Exit Property

            _current_PanelIndex = value

            SplitContainer2.Panel1.Invalidate()
            SplitContainer2.Panel2.Invalidate()
            SplitContainer1.Panel2.Invalidate()
        End Set
    End Property

    Private Function GetCurrent_vsContent(Optional state As EGxStateJJ = EGxStateJJ.All) As AxFPUSpreadADO.AxfpSpread
        ' All means the active panel; a state with no grid returns Nothing, which every caller
        ' checks before use.
        If state = EGxStateJJ.All Then state = _current_PanelIndex
        Dim ret As AxFPUSpreadADO.AxfpSpread = Nothing
        Select Case state
            Case EGxStateJJ.NotStart
                ret = vsContentNotStart
            Case EGxStateJJ.Starting, EGxStateJJ.StartComplete
                ret = vsContentStarted
            Case EGxStateJJ.Detail
                ret = vsContent
            Case Else
        End Select

        Return ret
    End Function

    ''' <summary>
    ''' Marks the clicked grid as active, then for the two employee grids loads the row's bill into
    ''' the detail grid, and for the started grid also fills the edit fields.
    ''' </summary>
    Private Sub vsContent_ClickEvent(sender As Object, e As EventArgs) Handles vsContent.Click, vsContentStarted.Click, vsContentNotStart.Click
        Dim vsContent As AxFPUSpreadADO.AxfpSpread = sender
        Select Case vsContent.Name
            Case vsContentNotStart.Name
                current_PanelIndex = EGxStateJJ.NotStart
            Case vsContentStarted.Name
                current_PanelIndex = If(rdoStarting.Checked, EGxStateJJ.Starting, EGxStateJJ.StartComplete)
            Case Me.vsContent.Name
                current_PanelIndex = EGxStateJJ.Detail
            Case Else
        End Select

        ' Clicks that leave no current cell only change the active panel.
        If vsContent.CurrentCell Is Nothing Then Exit Sub
        vsContent.Row = vsContent.ActiveRow

        Select Case vsContent.Name
            Case vsContentNotStart.Name, vsContentStarted.Name
                If currentFlow Is Nothing Then currentFlow = New ICMakeFlow(0, Nothing)
                currentFlow.FInterID = vsContent.Int("FInterID", -1)
                currentFlow.FBillNo = vsContent.Txt("FBillNo", -1)
                ' A row with FInterID of zero or less leaves the label and detail grid unchanged,
                ' although currentFlow has already been overwritten.
                If currentFlow.FInterID > 0 Then
                    lbl_FBillNo.Text = $"{currentFlow.FBillNo} 执行情况："
                    RefreshData(EGxStateJJ.Detail)
                End If
            Case Else
        End Select

        Select Case vsContent.Name
            Case vsContentStarted.Name
                If currentGx Is Nothing Then currentGx = New T_Item()
                currentGx.FGXCode = vsContent.Txt("FItemIDNumber", -1)
                currentGx.FGXName = vsContent.Txt("FItemIDName", -1)
                Me.txt_FQtyLP.Text = CStr(vsContent.Dbl("FQtyLP", -1))
                Me.txt_FQtyBLP.Text = CStr(vsContent.Dbl("FQtyBLP", -1))
                Me.txt_FBLYY.Text = vsContent.Txt("FBLYY", -1)
                Me.txt_FNote.Text = vsContent.Txt("FNote", -1)

                ' Completion is allowed only in in-progress mode and only for rows whose
                ' FEntryText2 matches the current employee's name.
                Me.btn_update.Enabled = (Me.rdoStarting.Checked AndAlso vsContent.Txt("FEntryText2", -1) = Me.currentEmp.FEmpName)
            Case Else
        End Select
    End Sub

    ''' <summary>
    ''' Draws a 2-pixel green border around the panel that holds the active grid; all other panels
    ''' draw nothing.
    ''' </summary>
    Private Sub SplitContainer_Panel_Paint(sender As Object, e As PaintEventArgs) Handles SplitContainer1.Panel2.Paint, SplitContainer2.Panel1.Paint, SplitContainer2.Panel2.Paint
        Dim bValid As Boolean
        Dim ctl As Control = sender
        Select Case _current_PanelIndex
            Case EGxStateJJ.NotStart
                bValid = (ctl.Handle = Me.SplitContainer2.Panel1.Handle)
            Case EGxStateJJ.Starting, EGxStateJJ.StartComplete
                bValid = (ctl.Handle = Me.SplitContainer2.Panel2.Handle)
            Case EGxStateJJ.Detail
                bValid = (ctl.Handle = Me.SplitContainer1.Panel2.Handle)
            Case Else
                Exit Sub
        End Select
        If bValid Then
            Dim cr As Color = Color.Green, size As Integer = 2, lt As ButtonBorderStyle = ButtonBorderStyle.Solid
            ControlPaint.DrawBorder(e.Graphics, ctl.ClientRectangle, cr, size, lt, cr, size, lt, cr, size, lt, cr, size, lt)
        End If
    End Sub

    Private Sub txt_FQty_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txt_FQtyLP.KeyPress, txt_FQtyBLP.KeyPress
        ' Keys that KeyUtil rejects for a decimal number are swallowed.
        Dim iValid As Boolean = KeyUtil.KeyPressOnlyFloat(CType(sender, TextBox), e)
        If Not iValid Then
            e.Handled = True
        End If
    End Sub

    Private Sub btn_print_Click(sender As Object, e As EventArgs)
        ' Writes the field directly, with no border repaint, so the preview uses the detail grid.
        _current_PanelIndex = EGxStateJJ.Detail
        CallButtonClick(mnunote)
    End Sub

    Private Sub txt_FBLYY_DoubleClick(sender As Object, e As EventArgs) Handles txt_FBLYY.DoubleClick
        If currentGx Is Nothing Then Exit Sub

        Dim sql As String
        ' Lists defect reasons for the current process code, with blank quantity and selection
        ' columns for the user to fill.
        sql = "select tit.FNumber as fitemidnumber,tit.FName as fitemidname,t1.Fname,'' as FQty,'' as FSel from T_ItemWB t1 left join t_item tit on t1.FItemID = tit.FItemID and t1.FItemClassID = tit.FItemClassID where 1=1 and t1.FItemClassID =4 and tit.FNumber ='" & Replace(Me.currentGx.FGXCode, "'", "''") & "' order by t1.FID"
        Dim sOut As String
        Dim vnt = g_oSel.ShowSelectStaticMult(MdlMain.GetDBConn, "SelFBLYY", "选择不良原因", sql, "工序代码,工序名称,不良原因,数量,选择", "500,600,1000,800,300", True, "", 0, MdlMain.g_UserID, Nothing)
        Dim dsrow As BFO.Dictionary
        Dim xsl As Double
        Dim iRows As Integer
        Dim I As Integer
        xsl = 0
        If Not vnt Is Nothing Then
            iRows = vnt.UBound
            sOut = ""
            For I = 1 To iRows
                dsrow = vnt.Item(I)
                ' Val turns a blank or non-numeric quantity into 0; reasons A with 2 and B with 1
                ' give "A(2),B(1)" and a total of 3.
                xsl = xsl + Val(dsrow.Item("FQty"))
                If sOut = "" Then
                    sOut = dsrow.Txt("FName") & "(" & Val(dsrow.Item("FQty")) & ")"
                Else
                    sOut = sOut & "," & dsrow.Txt("FName") & "(" & Val(dsrow.Item("FQty")) & ")"
                End If
            Next
            ' FQtyBLPOld holds the defective quantity from before the pick. The
            ' good quantity moves by the change in defectives, so the total stays the same.
            ' Example: good 10 and defective 2, then reasons totalling 3 give good 9 and defective
            ' 3.
            Dim FQtyBLPOld As Double = 0
            Double.TryParse(Me.txt_FQtyBLP.Text, FQtyBLPOld)
            Me.txt_FBLYY.Text = sOut
            Me.txt_FQtyBLP.Text = CStr(xsl)

            If Not String.IsNullOrEmpty(Me.txt_FQtyLP.Text) Then
                Dim FSL As Double
                If Double.TryParse(Me.txt_FQtyLP.Text, FSL) Then
                    Me.txt_FQtyLP.Text = CStr(FSL + FQtyBLPOld - xsl)
                End If
            End If
        End If
    End Sub

    Private Sub txt_FBLYY_KeyDown(sender As Object, e As KeyEventArgs) Handles txt_FBLYY.KeyDown
        Select Case e.KeyCode
            Case Keys.F7
                txt_FBLYY_DoubleClick(sender, e)
            Case Else
        End Select
    End Sub

    Private Sub btn_start_Click(sender As Object, e As EventArgs) Handles btn_start.Click
        ' Moves the selected not-started line to in progress, stamping FDateSt with the current
        ' time and the employee as biller.
        If vsContentNotStart.CurrentCell Is Nothing OrElse currentEmp Is Nothing Then Exit Sub

        current_PanelIndex = EGxStateJJ.NotStart
        vsContentNotStart.Row = vsContentNotStart.ActiveRow
        If currentFlow Is Nothing Then currentFlow = New ICMakeFlow(0, Nothing)
        currentFlow.FInterID = vsContentNotStart.Int("FInterID", -1)
        currentFlow.FBillNo = vsContentNotStart.Txt("FBillNo", -1)

        Dim theFlowEntry = New ICMakeFlowEntryMX With {
            .FID = vsContentNotStart.Int("FID", -1),
            .FEntryText1 = vsContentNotStart.Txt("FEntryText1", -1),
            .FItemIDNumber = vsContentNotStart.Txt("FItemIDNumber", -1),
            .FDateSt = Date.Now,
            .FBillerID = currentEmp.FItemID,
            .flow = currentFlow,
            .emp = currentEmp
        }
        Dim iRows As Integer = theFlowEntry.UpdateOne(EGxState.Start)
        If iRows > 0 Then
            Toast.ShowSuccess(btn_start, "未开始 → 进行中，成功。", 2000, True)

            ' On success the row is removed locally instead of reloading the not-started grid; the
            ' started and detail grids are reloaded.
            vsContentNotStart.DeleteRow(vsContentNotStart.ActiveRow)

            RefreshData(EGxStateJJ.Starting)
            RefreshData(EGxStateJJ.Detail)
        End If
    End Sub

    ''' <summary>
    ''' Steps the selected line back one stage: from in progress to not started, or from completed
    ''' to in progress, depending on the radio buttons.
    ''' </summary>
    Private Sub btn_delete_Click(sender As Object, e As EventArgs) Handles btn_delete.Click
        If vsContentStarted.CurrentCell Is Nothing OrElse currentEmp Is Nothing Then Exit Sub

        current_PanelIndex = EGxStateJJ.Starting
        vsContentStarted.Row = vsContentStarted.ActiveRow
        If currentFlow Is Nothing Then currentFlow = New ICMakeFlow(0, Nothing)
        currentFlow.FInterID = vsContentStarted.Int("FInterID", -1)
        currentFlow.FBillNo = vsContentStarted.Txt("FBillNo", -1)

        Dim state As EGxStateJJ = If(rdoStarting.Checked, EGxStateJJ.Starting, EGxStateJJ.StartComplete)
        Dim theFlowEntry = New ICMakeFlowEntryMX With {
            .FID = vsContentStarted.Int("FID", -1),
            .FBillerID = currentEmp.FItemID
        }
        Dim iRows As Integer = theFlowEntry.UpdateOne_Clear(state)
        If iRows > 0 Then
            vsContentStarted.DeleteRow(vsContentStarted.ActiveRow)
            ' Only the in-progress case reloads the not-started grid; in the completed case the
            ' reverted line is not shown until the started grid is reloaded.
            If state = EGxStateJJ.Starting Then
                RefreshData(EGxStateJJ.NotStart)
                Toast.ShowSuccess(btn_delete, "进行中 → 未开始，成功。", 2000, True)
            Else
                Toast.ShowSuccess(btn_delete, "已完工 → 进行中，成功。", 2000, True)
            End If

            RefreshData(EGxStateJJ.Detail)
        End If
    End Sub

    ''' <summary>
    ''' Completes the selected in-progress line with the quantities and reasons typed in, stamping
    ''' FDateEd with the current time.
    ''' </summary>
    Private Sub btn_update_Click(sender As Object, e As EventArgs) Handles btn_update.Click
        If vsContentStarted.CurrentCell Is Nothing OrElse currentEmp Is Nothing Then Exit Sub

        current_PanelIndex = EGxStateJJ.StartComplete
        vsContentStarted.Row = vsContentStarted.ActiveRow
        If currentFlow Is Nothing Then currentFlow = New ICMakeFlow(0, Nothing)
        currentFlow.FInterID = vsContentStarted.Int("FInterID", -1)
        currentFlow.FBillNo = vsContentStarted.Txt("FBillNo", -1)

        ' Val gives 0 for a blank quantity box, so an empty field is saved as zero.
        Dim theFlowEntry = New ICMakeFlowEntryMX With {
            .FID = vsContentStarted.Int("FID", -1),
            .FEntryText1 = vsContentStarted.Txt("FEntryText1", -1),
            .FItemIDNumber = vsContentStarted.Txt("FItemIDNumber", -1),
            .FQtyLP = Val(txt_FQtyLP.Text),
            .FQtyBLP = Val(txt_FQtyBLP.Text),
            .FBLYY = txt_FBLYY.Text,
            .FDateEd = Date.Now,
            .FBillerID = currentEmp.FItemID,
            .flow = currentFlow,
            .emp = currentEmp
        }
        Dim iRows As Integer = theFlowEntry.UpdateOne(EGxState.Complete)
        If iRows > 0 Then
            ' The completed row is removed from the started grid, and only the detail grid is
            ' reloaded.
            Me.vsContentStarted.DeleteRow(Me.vsContentStarted.ActiveRow)
            Toast.ShowSuccess(Me.btn_update, "进行中 → 已完工，成功。", 2000, True)

            RefreshData(EGxStateJJ.Detail)
        End If
    End Sub

End Class
