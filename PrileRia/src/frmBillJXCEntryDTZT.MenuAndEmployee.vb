' Drives the form's menus, employee choice, scanning and data reloads around three EntryStep
' objects for the start, pause and complete grids (vsContent, vsContent2 and vsContent3).
' CheckSteps creates the steps lazily. RefreshData reloads one of them, LoadData reloads all
' three, and the resize handler lays each one out in its own set of panels. Choosing an employee
' goes through SetCurrentEmp, which fills the process and machine combos, reloads the start grid
' and records currentEmp. Scans in txtscan are saved through the start step, and printing first
' caches the selected grid rows as per-user print keys before opening the print component.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports MSXML2
Imports VBA
Imports BFO
Imports BFO.Common
Imports BFO.Hash
Imports BFO.Dsnt
Imports BFO.Mdl
Imports PrileRia.MdlMain
Imports PrileRia.Tbl
Imports T_ObjectFunc = BFO.Tbl.T_ObjectFunc
Imports BFO.DBGridUtil

Partial Friend Class frmBillJXCEntryDTZT
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Only the day button's CheckedChanged is wired; it fires both when that button becomes
    ''' checked and when it becomes unchecked. Changes the form marks as ignored are skipped.
    ''' </summary>
    Private Sub radioBtn_timeMode_CheckedChanged(eventSender As System.Object, eventArgs As System.EventArgs) Handles radioBtn_timeMode_day.CheckedChanged
        If BFO.ControlUtil.IsFormIgnoreChange(Me) Then Return
        Timer_pause_OnlyCheck()
    End Sub

    ''' <summary>
    ''' Asks GetWorkTimeStatus about the current moment under the chosen mode and shows a toast
    ''' anchored to the clock picture.
    ''' </summary>
    Private Sub PictureBox_time_Click(eventSender As System.Object, eventArgs As System.EventArgs) Handles PictureBox_time.Click
        ' The day button selects the day mode; otherwise the night mode is used.
        Dim tMode As ETimeMode = If(Me.radioBtn_timeMode_day.Checked, ETimeMode.Day, ETimeMode.Night)
        Dim tlast As New TimeSpan
        Dim tClose As DateTime
        Dim needOR As Boolean
        ' GetWorkTimeStatus fills tlast (time left) and tClose (closing time) through its
        ' arguments, and only the office-time message uses them. A status not listed below shows
        ' no toast.
        Select Case GetWorkTimeStatus(tMode, Now, tlast, tClose, needOR)
            Case ETimeStatus.OfficeTime
                ' Placeholder {1} is the closing time and {0} the remaining time, so the arguments
                ' below come in the reverse order of their place in the text.
                BFO.Toast.ShowSuccess(Me.PictureBox_time, String.Format("现在是正班时间，正班下班时间为{1}, 离下班还有 {0}.",
                                                                           BFO.DateUtil.ToTimeStr(tlast),
                                                                           BFO.DateUtil.ToDateTimeStr(tClose)), 2000, True)
            Case ETimeStatus.ClosingTime
                BFO.Toast.ShowInfo(Me.PictureBox_time, "现在是下班时间", 3000, True)
            Case ETimeStatus.OverTime
                BFO.Toast.ShowInfo(Me.PictureBox_time, "现在是加班时间", 3000, True)
        End Select
    End Sub

    ''' <summary>
    ''' Must run before the grids are used: it loads m_ColSet for the current class type and creates
    ''' _customSet, whose startColSet and endColSet are read by InitStartEntry and InitEndEntry
    ''' below.
    ''' </summary>
    Friend Sub InitForm()
        m_ColSet = GetTblListGui(m_FClassTypeID)
        _customSet = New AuxCustomSet(Me)
        ' Stacks Frame1 4 pixels under the toolbar, then puts the three step panels 4 pixels under
        ' Frame1, all at the same top.
        Me.Frame1.Top = ToolStrip1.Height + 4
        Me.picttop.Top = Me.Frame1.Top + Me.Frame1.Height + 4
        picttop2.Top = picttop.Top
        picttop3.Top = picttop.Top
        Me.lbl_EmpName.Text = String.Empty
        Me.lbl_FGXName.Text = String.Empty
        lbl_FGXName2.Text = String.Empty
        lbl_FGXName3.Text = String.Empty

        ' One property wrapper over gDictSysICProp is shared, so all three grids get the same
        ' row-height settings.
        Dim _SysICProp As BFO.BaseSysICProp = New BFO.BaseSysICProp(gDictSysICProp)
        ' The start and complete grids take their columns from _customSet; the pause grid uses the
        ' class-type list m_ColSet.
        InitStartEntry(vsContent, _SysICProp)
        InitEntry(vsContent2, _SysICProp)
        InitEndEntry(vsContent3, _SysICProp)

    End Sub

    Private Sub InitStartEntry(ByVal vsContent As AxFPUSpreadADO.AxfpSpread, ByVal _SysICProp As BaseSysICProp)
        vsContent.OperationMode = FPUSpreadADO.OperationModeConstants.OperationModeRow
        BFO.DBGridUtil.SetGridRowsHeigh(vsContent, _SysICProp, True)
        BFO.DBGridUtil.SetGridColsInit(vsContent, _customSet.startColSet, False)

        ' GetColOrder gives a positive index only when the column exists, and setting Col selects
        ' it so the button caption is cleared on that column alone.
        vsContent.Col = vsContent.GetColOrder("FStartKG")
        If vsContent.Col > 0 Then
            vsContent.TypeButtonText = Nothing
        End If
    End Sub

    Private Sub InitEndEntry(ByVal vsContent As AxFPUSpreadADO.AxfpSpread, ByVal _SysICProp As BaseSysICProp)
        vsContent.OperationMode = FPUSpreadADO.OperationModeConstants.OperationModeRow
        BFO.DBGridUtil.SetGridRowsHeigh(vsContent, _SysICProp, True)
        BFO.DBGridUtil.SetGridColsInit(vsContent, _customSet.endColSet, False)

    End Sub

    Private Sub InitEntry(ByVal vsContent As AxFPUSpreadADO.AxfpSpread, ByVal _SysICProp As BaseSysICProp)
        vsContent.OperationMode = FPUSpreadADO.OperationModeConstants.OperationModeRow
        BFO.DBGridUtil.SetGridRowsHeigh(vsContent, _SysICProp, True)
        BFO.DBGridUtil.SetGridColsInit(vsContent, m_ColSet, False)
    End Sub

    ''' <summary>
    ''' One handler serves both the toolbar and the list-settings drop-down; items the menu marks as
    ''' ignorable are dropped before dispatch.
    ''' </summary>
    Private Sub ActBar_ClickEvent(eventSender As System.Object, eventArgs As System.Windows.Forms.ToolStripItemClickedEventArgs) Handles ToolStrip1.ItemClicked, mnulistset.DropDownItemClicked
        If BFO.ControlUtil.IsMenuIgnoreItemClicked(eventArgs) Then Return
        CallButtonClick(eventArgs.ClickedItem)
    End Sub

    ''' <summary>
    ''' Dispatches on the clicked item's Name, so an item must keep the same Name as the menu field
    ''' it is compared with. Any runtime error in a branch ends in an information message box
    ''' instead of propagating.
    ''' </summary>
    Private Sub CallButtonClick(tool As ToolStripItem)
        On Error GoTo MErr
        Dim printerNames As String
        Dim TipMsg As String
        Dim oVec As New BFO.Vector
        Select Case tool.Name
            Case mnuprintset.Name
                ' The printer list is kept in the VB settings store under this form, keyed by
                ' class type plus "ps"; for class type 123 the key is "123ps".
                printerNames = GetSetting(My.Application.Info.AssemblyName, Me.Name, CStr(m_FClassTypeID) & "ps", "")
                '从注册表中获取系统打印机名称
                TipMsg = "输入客标、盒标、箱标打印机名称（逗号隔开）："
                printerNames = InputBox(TipMsg, "信息输入", printerNames)
                ' InputBox returns an empty string on cancel, so cancelling or clearing the box
                ' leaves the saved list unchanged.
                If printerNames.Length = 0 Then
                    Exit Sub
                End If
                SaveSetting(My.Application.Info.AssemblyName, Me.Name, CStr(m_FClassTypeID) & "ps", printerNames)
            Case mnurefresh.Name
                RefreshData(EGxState.Start)
            Case mnuexport.Name
                ' Export and import are checked against the class type's own rights, while note
                ' setup and preview below check the shared "tblupd" Preview right.
                If Not CheckAccessRight(GetDBConn(), "SYERP", CStr(m_FClassTypeID), "Export") Then
                    Exit Sub
                End If
                ExportData()
            Case mnuimport.Name
                If Not CheckAccessRight(GetDBConn(), "SYERP", CStr(m_FClassTypeID), "Import") Then
                    Exit Sub
                End If
                ImportData()
            Case mnugridset.Name
                SetListHide()
            Case mnunoteset.Name
                If Not CheckAccessRight(GetDBConn(), "SYERP", "tblupd", "Preview") Then
                    Exit Sub
                End If
                NoteSet()
            Case mnunote.Name
                If Not CheckAccessRight(GetDBConn(), "SYERP", "tblupd", "Preview") Then
                    Exit Sub
                End If
                PreviewBill()
            Case mnuexit.Name
                Me.Close()
            Case mnurepairMxRow.Name
                If stepEnd IsNot Nothing Then stepEnd.OneUpdate_RepairFIDWG()

            Case mnuReCalMxHour.Name
                If stepEnd IsNot Nothing Then stepEnd.OneUpdate_ReCalMxHour()

            ' These two items only flip their check mark, and SetNoteRptFilter reads
            ' mnuPrintSplit.Checked when printing. With Option Strict Off the assignment is a
            ' runtime cast, which falls into MErr if the item is not a ToolStripMenuItem.
            Case mnuPrintSplit.Name, mnuUpdateRefresh.Name
                Dim miSplitPrint As ToolStripMenuItem = tool

                miSplitPrint.Checked = Not miSplitPrint.Checked

            Case mnuNextGXShowPrevCompleted.Name
                mnuNextGXShowPrevCompleted.Checked = Not mnuNextGXShowPrevCompleted.Checked

                ' The previous-process option is visible exactly while this item is checked.
                rdo_prevGx.Visible = mnuNextGXShowPrevCompleted.Checked

            Case mnuSecondDate.Name
                Dim toolSplit As ToolStripMenuItem = tool
                toolSplit.Checked = Not toolSplit.Checked

                ' The new check state drives ShowSecondDate, so the menu and the picker layout
                ' stay in step as long as every call comes from this toggle.
                ShowSecondDate(toolSplit.Checked)
            Case mnuGenBill2.Name
                EntryDTToBill2()
        End Select
        GoTo MExit
MErr:
        Call MsgBox(Err.Description, MsgBoxStyle.OkOnly + MsgBoxStyle.Information, "信息提示")
MExit:
    End Sub

    ''' <summary>
    ''' Widens or restores the two range pickers and shifts the controls to their right by the
    ''' change in width. width_Date is captured only when showing, so a hide call relies on an
    ''' earlier show. Example: with FDate1 100 wide and dtp_FEntryDate1 150 wide, moveWidth is 50 on
    ''' show and -50 on hide.
    ''' </summary>
    Private Sub ShowSecondDate(show As Boolean)

        Dim moveWidth As Integer
        If show Then
            width_Date = FDate1.Width
            FDate1.CustomFormat = dtp_FEntryDate1.CustomFormat
            FDate2.CustomFormat = dtp_FEntryDate1.CustomFormat
            FDate1.Format = dtp_FEntryDate1.Format
            FDate2.Format = dtp_FEntryDate1.Format
            FDate1.Width = dtp_FEntryDate1.Width
            FDate2.Width = dtp_FEntryDate1.Width
            moveWidth = dtp_FEntryDate1.Width - width_Date
        Else
            FDate1.Format = DateTimePickerFormat.Short
            FDate2.Format = DateTimePickerFormat.Short
            FDate1.Width = width_Date
            FDate2.Width = width_Date
            moveWidth = width_Date - dtp_FEntryDate1.Width
        End If

        ' Label2 and FDate2 move by one width change because only FDate1 to their left grew; the
        ' right panel moves by twice that because both pickers grew.
        Label2.Left += moveWidth
        FDate2.Left += moveWidth
        Panel_dateRight.Left += moveWidth * 2
    End Sub

    ''' <summary>
    ''' Previews the grid of the given step. The selected rows are cached as print keys first, then
    ''' the print component is opened for the compatible class type with an empty FInterID.
    ''' </summary>
    Private Sub PreviewBill(Optional state As EGxState = EGxState.Start)
        Dim vsCurrent = GetCurrent_vsContent(state)
        If vsCurrent Is Nothing Then Return
        ' A step with no data rows shows a notice and prints nothing.
        If vsCurrent.DataRowCnt <= 0 Then
            Toast.ShowInfo(vsCurrent, "当前表格没有数据。")
            Return
        End If

        Dim FInterID As String = String.Empty
        SetNoteRptFilter(state)
        Dim oNotePrint As ISYNotePrintGRP = ReflectionUtil.CreateSYNotePrintGRP()
        Dim tranType As Int32 = GetCompat_FClassTypeID(m_FClassTypeID)
        Dim _para As ISYNotePrintGRP.Para = New ISYNotePrintGRP.Para(Nothing)
        _para.FClassTypeID = tranType
        _para.FTranType = tranType
        _para.FInterID = FInterID
        oNotePrint.PrintInit(MyEnv, _para)
        oNotePrint.PrintBill(False)
    End Sub

    ''' <summary>
    ''' Replaces the current user's cached print keys with entries for each selected row (FSel = 1)
    ''' of the chosen grid. printKeyMX numbers the selected rows in grid order and is incremented
    ''' before the split checks, so a row skipped later still uses up a number.
    ''' </summary>
    Private Sub SetNoteRptFilter(Optional state As EGxState = EGxState.Start)
        On Error GoTo errHandle
        Dim Row As Integer
        Dim oDict As Dictionary = Nothing

        Dim vsCurrent = GetCurrent_vsContent(state)
        If vsCurrent Is Nothing Then Exit Sub

        ' This user's old keys are cleared first, so an empty selection leaves nothing cached.
        T_RptNoteFilter.ClearPrintData_By_UserId(g_UserID)

        Dim PFSel As Integer = vsCurrent.GetColOrder("FSel")
        Dim PFID As Integer = vsCurrent.GetColOrder("FID")
        Dim PFIDWG As Integer = vsCurrent.GetColOrder("FIDWG")
        Dim FSel As Integer, FID As Integer, FIDWG As Integer
        Dim printCount As Double
        Dim printKeyMX As Integer = 0

        Dim cntDT As Integer = vsCurrent.DataRowCnt

        ' DataRowCnt is the last row holding data, so trailing empty rows are not scanned.
        For Row = 1 To cntDT
            FSel = vsCurrent.Int(PFSel, Row)
            If FSel <> 1 Then Continue For

            FID = vsCurrent.Int(PFID, Row)

            printKeyMX += 1

            ' Split printing caches one key per label copy, with copy index 1 to N, where N is
            ' FQtyLP for the row's FIDWG; a row without FIDWG or with no quantity is left out.
            ' Example: selected rows with quantities 3 and 0 give keys (FID,1,1), (FID,1,2),
            ' (FID,1,3), and nothing for the second row, whose number 2 is spent.
            If mnuPrintSplit.Checked Then
                FIDWG = vsCurrent.Int(PFIDWG, Row)
                If FIDWG <= 0 Then Continue For

                printCount = ICMakeFlowEntryMX.Get_FQtyLP(FIDWG)
                If printCount <= 0 Then Continue For

                For i As Integer = 1 To printCount
                    T_RptNoteFilter.CachePrintKey_By_UserId(FID, printKeyMX, i, m_FClassTypeID, g_UserID)
                Next
            Else
                ' Without split printing, each selected row gets a single key with copy index 0.
                T_RptNoteFilter.CachePrintKey_By_UserId(FID, printKeyMX, 0, m_FClassTypeID, g_UserID)
            End If
        Next

        GoTo mExit
errHandle:
        BFO.ErrUtil.MsgBoxAndLine(Err, Err.Description)
mExit:
    End Sub

    ''' <summary>
    ''' Caches the start grid's selection, then opens the print template setup for the compatible
    ''' class type with FInterID 0.
    ''' </summary>
    Private Sub NoteSet()
        SetNoteRptFilter()

        Dim FInterID As Int32
        Dim oNotePrint As ISYNotePrintGRP = ReflectionUtil.CreateSYNotePrintGRP()
        Dim tranType As Int32 = GetCompat_FClassTypeID(m_FClassTypeID)
        Dim _para As ISYNotePrintGRP.Para = New ISYNotePrintGRP.Para(Nothing)
        _para.FClassTypeID = tranType
        _para.FTranType = tranType
        _para.FInterID = FInterID
        oNotePrint.PrintInit(MyEnv, _para)
        oNotePrint.NoteSetup()
    End Sub

    ''' <summary>
    ''' Deletes one record of a step grid. The deleteBefore callback runs first in every state, and
    ''' for the complete state the completion is then cancelled on vsContent3 using FID and FIDWG
    ''' from oDict. The table row is deleted by FID next, and only after that are the grid row
    ''' removed and MaxRows reduced by one, so a delete that throws leaves the grid untouched.
    ''' </summary>
    Private Sub DeleteLine(ByVal Row As Integer, IsNote As Boolean, gxState As EGxState, ByVal vsContent As AxFPUSpreadADO.AxfpSpread, deleteBefore As Action(Of Dictionary), oDict As Dictionary)

        If gxState = EGxState.Complete Then
            If deleteBefore IsNot Nothing Then deleteBefore.Invoke(oDict)

            stepEnd.CancelComplete(vsContent3, oDict.Int("FID"), oDict.Int("FIDWG"))
        Else
            If deleteBefore IsNot Nothing Then deleteBefore.Invoke(oDict)
        End If

        ' FID is read after the callback, so a callback that changes oDict changes which record is
        ' deleted.
        Dim FID As Int32 = oDict.Int("FID")
        GetDBConn().ExecuteNonQuery(String.Format("delete from {0} where fid= {1}", m_Tbl, FID))

        vsContent.DeleteRows(Row, 1)
        vsContent.MaxRows = vsContent.MaxRows - 1
    End Sub

    ''' <summary>
    ''' Opens the list-title settings dialog for this class type; errors are only shown in a message
    ''' box.
    ''' </summary>
    Private Sub SetListHide()
        On Error GoTo MErr

        Dim oSet As ITOPGUISelfSet = ReflectionUtil.CreateTOPGUISelfSet()

        oSet.ShowGuiSet(MyEnv, TGUISetType.gstListTitleSet, m_FClassTypeID)

        GoTo mExit
MErr:
        Call MsgBox(Err.Description)
mExit:
    End Sub

    ''' <summary>
    ''' Enter in the search box reloads only the start grid, because RefreshData defaults to the
    ''' start state.
    ''' </summary>
    Private Sub txtss_KeyDown(eventSender As System.Object, eventArgs As System.Windows.Forms.KeyEventArgs) Handles txtss.KeyDown
        If eventArgs.KeyCode = Windows.Forms.Keys.Enter Then
            RefreshData()
        End If
    End Sub

    ''' <summary>
    ''' Toggling the date filter also reloads only the start grid; changes the form marks as ignored
    ''' are skipped.
    ''' </summary>
    Private Sub chkusedate_CheckedChanged(sender As Object, e As EventArgs) Handles chkusedate.CheckedChanged
        If BFO.ControlUtil.IsFormIgnoreChange(Me) Then Return
        RefreshData()
    End Sub

    ''' <summary>
    ''' F7 acts like a double-click and opens the employee picker; Enter applies the typed code.
    ''' </summary>
    Private Sub txtEmpCode_KeyDown(sender As Object, e As KeyEventArgs) Handles txtEmpCode.KeyDown
        Select Case e.KeyCode
            Case Keys.F7
                txtEmpCode_DoubleClick(sender, e)
            Case KeyCodeConstants.vbKeyReturn
                If txtEmpCode.Text.Length = 0 Then Exit Sub

                ' When a new code is scanned after the current one without clearing the box, the
                ' current code is cut off the front: with current code "E01" and text "E01E02" the
                ' box becomes "E02". Text equal to the current code is kept as is.
                If Not currentEmp.FEmpCode Is Nothing Then
                    If currentEmp.FEmpCode.Length > 0 Then
                        If txtEmpCode.Text.StartsWith(currentEmp.FEmpCode) And txtEmpCode.Text.Length > currentEmp.FEmpCode.Length Then
                            txtEmpCode.Text = txtEmpCode.Text.Substring(currentEmp.FEmpCode.Length)
                            txtEmpCode.SelectionStart = txtEmpCode.Text.Length
                        End If
                    End If
                End If

                SetCurrentEmp(txtEmpCode.Text)
        End Select
    End Sub

    ''' <summary>
    ''' When the system property FGXZDDepartMentToEmp holds a department code, the picker lists only
    ''' employees whose department number starts with that code and a dot: "01" matches "01.03" but
    ''' not "01" or "012". Otherwise the general employee selector is shown, and in both cases a
    ''' cancelled pick (Nothing) changes nothing.
    ''' </summary>
    Private Sub txtEmpCode_DoubleClick(sender As Object, e As EventArgs) Handles txtEmpCode.DoubleClick
        Dim FGXZDDepartMentCode As String = gDictSysICProp.Txt("FGXZDDepartMentToEmp")

        If Not String.IsNullOrEmpty(FGXZDDepartMentCode) Then
            ' Single quotes are doubled so the code stays one SQL string literal.
            Dim strSql As String = $"select a.fnumber,a.fname,tdp.fname as FDeptIDName,tdp.fnumber as FDeptIDNumber from t_emp a inner join t_Department tdp on a.FDepartmentID = tdp.FItemID and tdp.fnumber like '{FGXZDDepartMentCode.Replace("'", "''")}.%'"

            Dim selDict As Dictionary = g_oSel.ShowSelectStatic(MyEnv.oConn, "SelEmpBindGX", "当前工序职员", strSql, "编码,姓名,部门名称,部门编码", "1000,1000,1000,1000", True)

            If selDict IsNot Nothing Then
                SetCurrentEmp(selDict.Txt("FNumber"))
            End If
            Return
        End If

        Dim selEmpDict As Dictionary = g_oSel.ShowSelect("SelEmp", GetDBConn(), GetDbConnLoc(), "", False, 0, "", g_UserID)

        If selEmpDict IsNot Nothing Then
            SetCurrentEmp(selEmpDict.Txt("FNumber"))
        End If
    End Sub

    ''' <summary>
    ''' Switches the form to another employee. It loads the record, fills the process and machine
    ''' lists and reloads the start grid, and only then stores the employee in currentEmp and
    ''' updates the batch and task controls. An optional extension hook may reject the code before
    ''' any of this.
    ''' </summary>
    Private Sub SetCurrentEmp(FEmpCode As String)
        If g_TOPExFunc_SubFunc IsNot Nothing Then
            If Not g_TOPExFunc_SubFunc.SetCurrentEmp_Before(FEmpCode) Then Exit Sub
        End If

        txtEmpCode.Text = FEmpCode

        Dim empMdl As New T_Emp(0, FEmpCode)
        ' An unknown code shows a red notice, clears the box and plays a sound, while currentEmp
        ' and the lists keep their previous state.
        If Not empMdl.LoadOne() Then
            lbl_EmpName.Text = $"职员代码[{FEmpCode}]不存在"
            lbl_EmpName.ForeColor = Color.Red
            txtEmpCode.Text = String.Empty
            PlayWavSound(PlayWavTag.撤销)
            Exit Sub
        End If

        lbl_EmpName.ForeColor = SystemColors.Highlight
        lbl_EmpName.Text = empMdl.FEmpName

        Dim noGx As Boolean
        ' A Nothing list hides the process combo and warns that process codes must be set; an
        ' empty list keeps it visible but empty.
        Dim gxList As List(Of Item(Of String)) = T_ICItem.GetList_KeyValue_By_FGXCodes(empMdl.FGXCode, noGx)
        If gxList IsNot Nothing Then
            cmb_gx_label.Visible = True
            cmb_gx.Visible = True
            cmb_gx.Items.Clear()
            If gxList.Count > 0 Then
                For Each gx As Item(Of String) In gxList
                    cmb_gx.Items.Add(gx)
                Next

                cmb_gx.Text = String.Empty
            End If

            ' noGx as set by the lookup decides whether the first process is preselected;
            ' otherwise the text is left blank for the user to pick.
            If noGx AndAlso gxList.Count > 0 Then
                cmb_gx.SelectedIndex = 0
            End If
        Else
            cmb_gx.Visible = False
            cmb_gx_label.Visible = False
            cmb_gx.Items.Clear()

            Toast.ShowWarning("职员资料需要设置工序代码,多个工序代码需要用英文逗号隔开")
        End If

        Dim FJTNumber As String = empMdl.FJTNumber
        ' noGx is passed again here, and the value it holds after this call decides whether the
        ' first machine is preselected.
        Dim equipList As List(Of Item(Of String)) = T_GxJTEquipment.GetList_KeyValue_By_FJTNumbers(FJTNumber, True, noGx)
        If equipList IsNot Nothing Then
            cmb_jt.Visible = True
            cmb_jt_label.Visible = True
            cmb_jt.Items.Clear()
            For Each equip As Item(Of String) In equipList
                cmb_jt.Items.Add(equip)
            Next
            If noGx And equipList.Count > 0 Then
                cmb_jt.SelectedIndex = 0
            End If
        Else
            cmb_jt.Visible = False
            cmb_jt_label.Visible = False
            cmb_jt.Items.Clear()
        End If

        ' The start grid is reloaded here, before currentEmp is set to this employee below.
        RefreshData()

        '----------设置当前职员-----------
        currentEmp.FEmpCode = FEmpCode
        currentEmp.FItemID = empMdl.FItemID
        currentEmp.FEmpName = empMdl.FEmpName
        ' Batch mode is switched off on every employee change, so it must be authorised again, and
        ' the checkbox is offered only when this employee leads linked employees.
        chk_rightBatch.Checked = False

        Dim empCount As Int32 = T_EmpLink.GetCount_Leader_LinkEmp(currentEmp.FItemID)
        chk_rightBatch.Visible = empCount > 0

        btn_BatchSubmitMX.Visible = False

        ' The task count is taken by employee name, limited to FDate1..FDate2 only when the date
        ' filter is on.
        Dim jsCount As Int32 = ICMakeFlowEntryMX.Count_JS_By_FEmpName(currentEmp.FEmpName, chkusedate.Checked, Me.FDate1.Value, Me.FDate2.Value)
        currentEmp.jsCount = jsCount
        Dim showJS As Boolean
        If jsCount > 0 Then
            btn_EmpJsCount.Text = String.Format("任务列表({0})", jsCount)
            showJS = True
        Else
            showJS = False
        End If

        ' The start step is laid out again only when the task panel's visibility actually changes.
        ' With a count of 0 the button text keeps its old value, but the panel is hidden.
        If showJS <> Panel_JS.Visible Then
            Panel_JS.Visible = showJS

            stepStart.InitForm(Me.picttop, Me.txtscan, Me.vsContent, Me.Panel_update, Me.Panel_foot)
        End If
    End Sub

    ''' <summary>
    ''' Checking batch mode needs an authorising user for the per-process batch function; unchecking
    ''' needs no check.
    ''' </summary>
    Private Sub chk_rightBatch_CheckedChanged(sender As Object, e As EventArgs) Handles chk_rightBatch.CheckedChanged
        If Not chk_rightBatch.Checked Then
            Exit Sub
        End If

        Dim tpUserID As String = GetTPUserOK(T_ObjectFunc.EFunc.每道工序批量.ToString, currentEmp.FEmpName)
        ' With no authoriser the box is unchecked again, which raises this handler once more; it
        ' then returns at once because the box is unchecked.
        If String.IsNullOrEmpty(tpUserID) Then
            chk_rightBatch.Checked = False
            Exit Sub
        End If

        ' The batch submit button appears only when completion confirmation is enabled.
        If T_GxTime.FGxTimeCompletedConfirm Then
            btn_BatchSubmitMX.Visible = True
        End If

        RefreshData()
    End Sub

    ''' <summary>
    ''' Makes sure the steps exist, clears the shared FLastExeSql entry, then reloads only the grid
    ''' of the given state, the start grid by default. Any other EGxState value falls to LoadData,
    ''' which reloads all three.
    ''' </summary>
    Public Sub RefreshData(Optional prevState As EGxState = EGxState.Start)
        CheckSteps()
        gDictSysICProp.Item("FLastExeSql") = ""

        Select Case prevState
            Case EGxState.Start
                stepStart.LoadData()

            Case EGxState.Pause
                stepPause.LoadData()

            Case EGxState.Complete
                stepEnd.LoadData()

            Case Else
                LoadData()

        End Select
    End Sub

    Private Sub frmBillJXCEntryDTZT_Activated(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Me.Activated
        ' Each activation returns focus to the scan box so scanner input lands there.
        txtscan.Focus()
    End Sub

    Private Sub frmBillJXCEntryDTZT_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        BFO.ControlUtil.InitForm(Me)

        ' isLoaded is set before calling the resize handler, which ignores every earlier resize,
        ' so the first layout happens here.
        isLoaded = True

        frmBillJXCEntryDTZT_Resize(eventSender, eventArgs)
    End Sub

    Private Sub frmBillJXCEntryDTZT_Resize(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Me.Resize
        If Not isLoaded Then Exit Sub

        ' Layout is skipped while the form is minimized.
        If Me.WindowState = FormWindowState.Minimized Then Return

        CheckSteps()
        ' Each step is laid out in its own set of controls; the suffixes 2 and 3 belong to the
        ' pause and complete steps.
        stepStart.InitForm(Me.picttop, Me.txtscan, Me.vsContent, Me.Panel_update, Me.Panel_foot)
        stepPause.InitForm(Me.picttop2, Me.txtscan2, Me.vsContent2, Me.Panel_update2, Me.Panel_foot2)
        stepEnd.InitForm(Me.picttop3, Me.txtscan3, Me.vsContent3, Me.Panel_update3, Me.Panel_foot3)
    End Sub

    Private Sub CheckSteps()
        ' Creates all three steps together on first use; checking stepStart alone is enough
        ' because this code never assigns them separately. FGXTimeDisabledPauseStep is read only
        ' at that moment and counts as set only when its value is 1.
        If stepStart Is Nothing Then
            Dim disabledPauseStep As Boolean = Val(gDictSysICProp.Item("FGXTimeDisabledPauseStep")) = 1

            stepStart = New EntryStep(Me, EGxState.Start, vsContent, disabledPauseStep)
            stepPause = New EntryStep(Me, EGxState.Pause, vsContent2, disabledPauseStep)
            stepEnd = New EntryStep(Me, EGxState.Complete, vsContent3, disabledPauseStep)
        End If
    End Sub

    ''' <summary>
    ''' Reloads all three grids, then runs the pause check once if auto-pause at closing time is on.
    ''' </summary>
    Private Sub LoadData()
        CheckSteps()

        stepStart.LoadData()
        stepPause.LoadData()
        stepEnd.LoadData()

        If HasCloseTimeAutoPause() Then
            Timer_pause_OnlyCheck()
        End If
    End Sub

    Private Sub frmBillJXCEntryDTZT_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        ' Saves the status filter index and the length of the date range in days rather than the
        ' dates themselves: a range from the 1st to the 8th is stored as 7.
        SaveSetting(My.Application.Info.AssemblyName, Me.Name, cmb_wgzt.Name, CStr(cmb_wgzt.SelectedIndex))
        Dim offsetDays As Int32 = Me.FDate2.Value.Subtract(Me.FDate1.Value).Days
        SaveSetting(My.Application.Info.AssemblyName, Me.Name, FDate1.Name, CStr(offsetDays))

        ' _ctrlSetting is saved only if it was created.
        If _ctrlSetting IsNot Nothing Then _ctrlSetting.Save()
    End Sub

    ''' <summary>
    ''' Runs on every key but acts on Enter only, and blank text (ignoring line breaks) is ignored
    ''' for any key.
    ''' </summary>
    Private Sub txtscan_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtscan.KeyDown
        On Error GoTo MErr

        Dim scanType As String = String.Empty
        Dim scanDatas As String = String.Empty
        Dim rowdt As String = String.Empty
        Dim sWhere As String = String.Empty

        Dim iGroup As New Dictionary
        iGroup.Item("iGroup") = txtscan.Text.Trim()

        If Trim(Replace(iGroup.Txt("iGroup"), vbCrLf, "")) = "" Then
            Exit Sub
        End If

        Dim curTxt1 As String = cmb_gx.Text
        Dim curIndex1 As Int32 = cmb_gx.SelectedIndex
        Dim curTxt2 As String = cmb_jt.Text

        iGroup.Item("GX") = curTxt1
        iGroup.Item("FJTNumber") = curTxt2

        iGroup.Item("GX") = cmb_gx.Text

        If (e.KeyCode = KeyCodeConstants.vbKeyReturn) Then
            Dim gxTimeNew As New T_GxTime


            ' In entry-sort mode the scan is taken as a flow bill number. An employee must be
            ' chosen, the bill must exist, and it needs at least one entry for the selected
            ' process name whose FQtyJH still exceeds the sum of FQtyLP, FQtyBLP and FQtyBLPTZ.
            ' Example: 100 against 60 + 5 + 0 leaves 35, so the scan is saved.
            If FGXScanUseEntrySortMode Then
                If String.IsNullOrEmpty(txtEmpCode.Text) Then
                    BFO.Toast.ShowError("未选择职员。")
                    Exit Sub
                End If

                ' Quotes are doubled in the scanned text and the process name so each stays one
                ' SQL string literal.
                Dim FInterID As Int32 = MyEnv.oConn.ExecuteScalar(String.Format("select v1.finterid from icmakeflow v1 where v1.fbillno='{0}' ", txtscan.Text.Trim.Replace("'", "''")))
                If FInterID > 0 Then
                    Dim dt As DataTable = MyEnv.oConn.Execute(String.Format("select 1
from icmakeflowentry u1
inner join t_icitem tic on tic.fitemid=u1.fitemid
where u1.finterid={0} and (u1.FQtyJH-u1.FQtyLP-u1.FQtyBLP-u1.FQtyBLPTZ) >0 and tic.FName='{1}'", FInterID, cmb_gx.Text.Replace("'", "''")))

                    If dt.Rows.Count > 0 Then

                        stepStart.ScanSaveOne(cmb_gx.Text, Nothing, txtscan.Text, txtEmpCode.Text, lbl_FGXName.Text, lbl_FQtyDD.Text, sWhere, True, Nothing, False, gxTimeNew)
                    Else

                        BFO.Toast.ShowError("上一道工序未完成。")
                        Exit Sub
                    End If
                Else
                    BFO.Toast.ShowError("没有找到相应的工序流程单，请检查扫描内容是否正确。")
                    Exit Sub
                End If
            Else

                ' Outside that mode the scan goes straight to the start step with no pre-check.
                stepStart.ScanSaveOne(cmb_gx.Text, Nothing, txtscan.Text, txtEmpCode.Text, lbl_FGXName.Text, lbl_FQtyDD.Text, sWhere, True, Nothing, False, gxTimeNew)
            End If

            ' The box is cleared only after a save attempt, so the early exits above keep the
            ' scanned text in place. Marking the key handled stops the control from processing
            ' Enter further, and the task list is cleared afterwards.
            txtscan.Text = ""
            e.Handled = True

            ClearJsTask()
        End If
        GoTo mExit
MErr:
        Call MsgBox(Err.Description)
mExit:
    End Sub

End Class
