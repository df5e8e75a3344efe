' Lays out and loads a process-scanning screen that has up to three step columns: start, pause and
' complete. AuxCustomSet binds each column setting in oColSet to a free label and input pair on
' one of three update panels, places visible pairs right to left, and keeps the field lists used
' by IsSaveToMX and IsLinkPrevGx. Each EntryStep instance is one step column: the constructor
' stores the form and grid, InitForm sizes and places the step's panel, and Panel_update_Resize
' fits the grid below the update panel. LoadData adds filters to a stored query by replacing its
' "1=1" text, fills and colours the grid, then clicks the last row or clears the update panel. In
' the completed step with ShowGxMode 2, a worker thread queries the next process and appends the
' rows it finds to vsContent3 through ThreadUtil.Invoke.
Imports System.Threading
Imports BFO
Imports JYPublicBase

Partial Friend Class frmBillJXCEntryDTZT
    Inherits Form

    Partial Public Class AuxCustomSet

        ''' <summary>
        ''' 该表格操作时 能够对该表格已有数据进行删除 修改 等操作
        ''' </summary>
        Private Sub InitForm_Input(oColSet As List(Of BFO.Tbl.T_TblListTitle))

            ' The capacity of 6 only sets the starting size; the list grows to hold all 17 pairs
            ' added below.
            Dim inputList = New List(Of LabelTextBox)(6)
            '每一个分列4个字段 英文名 固定字段1|2
            inputList.Add(New LabelTextBox(11, "FJTNumber", parent.Panel_update, parent.Label_FJTNumber, parent.txt_FJTNumber, EGxState.Start))
            ' The start panel has two groups of pairs, marked by the leading numbers 11 and 12.
            inputList.Add(New LabelTextBox(11, "FSubGroup", parent.Panel_update, parent.Label_FSubGroup1, parent.txt_FSubGroup1, EGxState.Start))
            inputList.Add(New LabelTextBox(11, "FEntryText3", parent.Panel_update, parent.Label_FEntryText31, parent.txt_FEntryText31, EGxState.Start))
            inputList.Add(New LabelTextBox(11, "FSeqNo", parent.Panel_update, parent.Label_FSeqNo, parent.txt_FSeqNo, EGxState.Start))

            ' FEntryDate1 is bound to a date picker, but it is still laid out through the TextBox
            ' slot like the text fields.
            inputList.Add(New LabelTextBox(12, "FJJR", parent.Panel_update, parent.Label_FJJR, parent.txt_FJJR, EGxState.Start))
            inputList.Add(New LabelTextBox(12, "FEntryDate1", parent.Panel_update, parent.Label_FEntryDate1, parent.dtp_FEntryDate1, EGxState.Start))
            '每一个分列4个字段 英文名 固定字段1|2
            inputList.Add(New LabelTextBox(21, "FJTNumber", parent.Panel_update2, parent.Label_FJTNumber2, parent.txt_FJTNumber2, EGxState.Pause))
            inputList.Add(New LabelTextBox(21, "FSubGroup", parent.Panel_update2, parent.Label_FSubGroup2, parent.txt_FSubGroup2, EGxState.Pause))
            inputList.Add(New LabelTextBox(21, "FEntryText3", parent.Panel_update2, parent.Label_FEntryText32, parent.txt_FEntryText32, EGxState.Pause))
            inputList.Add(New LabelTextBox(21, "FSeqNo", parent.Panel_update2, parent.Label_FSeqNo2, parent.txt_FSeqNo2, EGxState.Pause))

            inputList.Add(New LabelTextBox(31, "FJTNumber", parent.Panel_update3, parent.Label_FJTNumber3, parent.txt_FJTNumber3, EGxState.Complete))
            inputList.Add(New LabelTextBox(31, "FSubGroup", parent.Panel_update3, parent.Label_FSubGroup3, parent.txt_FSubGroup3, EGxState.Complete))
            inputList.Add(New LabelTextBox(31, "FEntryText3", parent.Panel_update3, parent.Label_FEntryText33, parent.txt_FEntryText33, EGxState.Complete))
            inputList.Add(New LabelTextBox(31, "FSeqNo", parent.Panel_update3, parent.Label_FSeqNo3, parent.txt_FSeqNo3, EGxState.Complete))

            ' The complete panel adds three more fields. FEmpCodeA is shown in the FJSR3 label and
            ' box.
            inputList.Add(New LabelTextBox(32, "FEmpCodeA", parent.Panel_update3, parent.Label_FJSR3, parent.txt_FJSR3, EGxState.Complete))
            inputList.Add(New LabelTextBox(32, "FEntryNum1", parent.Panel_update3, parent.Label_FEntryNum13, parent.txt_FEntryNum13, EGxState.Complete))
            inputList.Add(New LabelTextBox(32, "FEntryText4", parent.Panel_update3, parent.Label_FEntryText43, parent.txt_FEntryText43, EGxState.Complete))

            ' This must be stored before findInput runs, because the lambda reads _inputList
            ' rather than the local list.
            Me._inputList = inputList

            Dim findInput = Function(state As EGxState, col As BFO.Tbl.T_TblListTitle)
                         Dim found As LabelTextBox
                         Dim k, cnt As Integer
                         cnt = _inputList.Count - 1
                         For k = 0 To cnt
                             found = _inputList(k)
                             ' The lookup goes by state and field name only, ignoring case;
                             ' the page number passed to the constructor plays no part. A
                             ' control whose ColSet is already bound is skipped, so a second
                             ' column with the same field and state gets the next unbound
                             ' control, or none.
                             If found.FAction = state AndAlso found.ColSet Is Nothing AndAlso String.Equals(found.FRepFld, col.FRepFld, StringComparison.OrdinalIgnoreCase) Then
                                 Return found
                             End If
                         Next
                         ' No free pair matches, so the column being processed gets no control and
                         ' is skipped by the layout loop.
                         Return Nothing
                     End Function

            Dim aftertopStart As Integer
            Dim ip As LabelTextBox
            '每一列关键字段的cnt
            Dim i, tc, R1CtlColCnt, R2CtlColCnt, R3CtlColCnt, pageRow As Integer
            Dim pCol As BFO.Tbl.T_TblListTitle


            ' This is cleared so that the first visible FSubGroup column found below sets the
            ' title again.
            _FSubGroup_Title = Nothing
            ' Only FEntryText3 is treated as linked to the previous process.
            link_PrevGx = New List(Of String)
            link_PrevGx.Add("FEntryText3")

            ' This maps each field name saved to the detail rows to its caption; IsSaveToMX looks
            ' names up in it.
            saveToMX = New BFO.Dictionary(7)
            saveToMX.Add("FEntryText1", "机台")
            saveToMX.Add("FEntryText2", "职工姓名")
            saveToMX.Add("FSubGroup", "子分组")
            saveToMX.Add("FSeqNo", "序号")
            saveToMX.Add("FEntryText3", "转移单号")
            saveToMX.Add("FEntryText4", "烧结层数")
            saveToMX.Add("FEntryDate1", "入炉时间")

            ' FEntryNum1 is a separate key from FEntryText4, even though the captions are alike.
            saveToMX.Add("FEntryNum1", "烧结层数（之前）")

            ' The page counters start at -1, so the first increment gives 0. pageRow starts at -1,
            ' so the first visible pair always starts a new row at the right edge.
            R1CtlColCnt = -1
            R2CtlColCnt = -1
            R3CtlColCnt = -1
            pageRow = -1
            '放在后面的需放前列增加top值 top=右边的-10-我+8 开始算
            tc = oColSet.Count - 1

            For i = 0 To tc
                pCol = oColSet(i)

                ip = Nothing
                ' FRepPage values 11, 12 and 13 look up controls in the start, pause and complete
                ' states. A column with any other page gets no control.
                Select Case pCol.FRepPage
                    Case 11
                        R1CtlColCnt += 1
                        ip = findInput(EGxState.Start, pCol)
                    Case 12
                        R2CtlColCnt += 1
                        ip = findInput(EGxState.Pause, pCol)
                    Case 13
                        R3CtlColCnt += 1
                        ip = findInput(EGxState.Complete, pCol)
                End Select


                If ip IsNot Nothing Then
                    ' The column is bound before the hidden check. A hidden column still claims
                    ' its control, so findInput will not give that control to another column with
                    ' the same field.
                    ip.ColSet = pCol

                    ' Hidden pairs skip the layout, so pageRow and aftertopStart stay as the last
                    ' visible pair left them.
                    If pCol.FRepHide = 1 Then
                        ip.Label.Visible = False
                        ip.TextBox.Visible = False
                        Continue For
                    End If

                    ip.Label.Visible = True
                    ip.TextBox.Visible = True

                    ' Only the first visible FSubGroup column sets the title, cut to two
                    ' characters; for example, "子分组" becomes "子分".
                    If _FSubGroup_Title Is Nothing AndAlso
                        String.Equals(pCol.FRepFld, "FSubGroup", StringComparison.OrdinalIgnoreCase) Then
                        _FSubGroup_Title = pCol.FRepCap
                        If _FSubGroup_Title.Length > 2 Then _FSubGroup_Title = _FSubGroup_Title.Substring(0, 2)
                    End If

                    ip.Label.Text = pCol.FRepCap & ":"
                    ' The width is set first, because both Left positions below are worked out
                    ' from it.
                    ip.TextBox.Width = Twip.ToPixel(pCol.FRepWid)
                    ' Example: panel width 300, text box 80 and label 50. The first pair in a row
                    ' gets box Left 300-80-8+1=213 and label Left 213-50+2=165. The next pair in
                    ' the same row, with a box of 60, gets box Left 165-60-4=101 and label Left
                    ' 53.
                    If ip.PageRow <> pageRow Then
                        ip.TextBox.Left = ip.Parent.Width - ip.TextBox.Width - 8 + 1 '-right
                        ip.Label.Left = ip.TextBox.Left - ip.Label.Width + 2 '-right
                        pageRow = ip.PageRow
                    Else
                        ip.TextBox.Left = aftertopStart - ip.TextBox.Width - 4 '-right
                        ip.Label.Left = ip.TextBox.Left - ip.Label.Width + 2   '-right
                    End If
                    ' The next pair in this row is placed to the left of this label.
                    aftertopStart = ip.Label.Left
                End If
            Next
        End Sub

        ''' <summary>
        ''' 保存到明细的控件列记录
        ''' </summary>
        Friend Function IsSaveToMX(name As String) As Boolean
            Return saveToMX.Lookup(name, Nothing)
        End Function

        ''' <summary>
        ''' 上工序
        ''' </summary>
        Friend Function IsLinkPrevGx(name As String) As Boolean
            Return link_PrevGx.Contains(name)
        End Function
    End Class

    Partial Friend Class EntryStep
        Private parent As frmBillJXCEntryDTZT
        ''' <summary>
        ''' The step number; it is compared with the EGxState values and used for the t1.FAction
        ''' filter in LoadData.
        ''' </summary>
        Friend FAction As Integer
        Friend vsContent As AxFPUSpreadADO.AxfpSpread
        ''' <summary>
        ''' When true, the layout has two columns instead of three, and the pause step hides itself
        ''' and loads no data.
        ''' </summary>
        Private hidePause As Boolean

        Private m_oConn As ADODB.Connection

        Private _GridMenuStrip As BFO.Ctl.GridContextMenuStrip

        Public Const C_Left_4 As Integer = 4  '4个边距
        Private Const C_Interval_Step_10 As Integer = 10  '每一步之间 右侧预留10个


        ''' <summary>
        ''' Stays -1 until the first InitForm records the panel's original Top, so later layouts
        ''' move the panel from that first Top and not from a Top already shifted.
        ''' </summary>
        Private _init_top As Integer = -1
        Private picttop As Panel,
            Panel_update As Panel,
            Panel_foot As Panel
        Private txtscan As TextBox

        ''' <summary>
        ''' Holds the worker thread started by CheckNextGxComplete.
        ''' </summary>
        Private nextGxThread As Thread

        ''' <summary>
        ''' The right-click handler is attached here, once per instance.
        ''' </summary>
        Public Sub New(ByRef parent As frmBillJXCEntryDTZT,
                          FAction As Integer,
                          ByRef vsContent As AxFPUSpreadADO.AxfpSpread, hidePause As Boolean)
            Me.parent = parent
            Me.FAction = FAction
            Me.vsContent = vsContent
            Me.hidePause = hidePause

            '弹出右键菜单 使用Grid自己的ContextMenuStrip
            AddHandler vsContent.MouseDown, AddressOf vsContent_MouseDownEvent

        End Sub

        Public Sub InitData(env As Env)
            Me.m_oConn = env.oConn
        End Sub

        Private Sub vsContent_MouseDownEvent(sender As Object, e As System.Windows.Forms.MouseEventArgs)
            If e.Button = Windows.Forms.MouseButtons.Right Then
                ' The menu is made on the first right-click and reused after that; its callback
                ' refills this grid with the form's column settings.
                If _GridMenuStrip Is Nothing Then
                    Dim showSet = Sub(oVect As BFO.Vector)
                                      Call SetGridData(vsContent, oVect, parent.m_ColSet)
                                  End Sub
                    _GridMenuStrip = New BFO.Ctl.GridContextMenuStrip(vsContent, Nothing, showSet)
                End If
                _GridMenuStrip.Show(e.X, e.Y)
            End If
        End Sub

        ''' <summary>
        ''' 初始化录入界面
        ''' </summary>
        Public Sub InitForm(picttop As Panel, txtscan As TextBox, vsContent As AxFPUSpreadADO.AxfpSpread,
                            Panel_update As Panel, Panel_foot As Panel)
            ' The steps are numbered as the comments below list them, and idx is the zero-based
            ' column position of this step.
            Dim divCount = 3 '分为三步
            '1 开工
            '2 暂停
            '3 完工
            Dim idx = FAction - 1
            If hidePause Then
                divCount = 2  '分为2步 没有暂停
                '1 开工
                '3 完工
                Select Case FAction
                    Case EGxState.Start
                    Case EGxState.Pause
                        '为了保证完工时 删除暂停一步的数据 加载了该Step 所以隐藏
                        '必须在RUN中完成 解决下载错误的问题
                        '完工 在InitForm_click状态下会取完工时间字段内容不了
                        picttop.Visible = False
                        parent.btn_BatchPause.Visible = False
                        ' The pause step is not laid out at all when pauses are hidden, and the
                        ' batch-pause button is hidden with it.
                        Return
                    Case EGxState.Complete
                        ' With two columns, the complete step moves from position 2 to position 1,
                        ' the second column.
                        idx -= 1
                End Select
            End If

            ' Example: form width 1000 with three steps gives CInt(954/3)=318. The complete step's
            ' Left is then (318+10)*2+4=660.
            Dim stepWidth = CInt((parent.Width - 8 - 20 - 18) / divCount)
            picttop.Width = stepWidth
            ' The panel fills the client area below Frame1, less an 8-pixel margin.
            picttop.Height = parent.ClientSize.Height - parent.Frame1.Height - parent.Frame1.Top - 8
            picttop.Left = (stepWidth + C_Interval_Step_10) * idx + C_Left_4
            If _init_top = -1 Then
                _init_top = picttop.Top
            End If

            ' Only the start step is placed at the recorded Top. When Panel_JS is visible, that
            ' panel takes the top slot and the step panel is moved down and made shorter by its
            ' height.
            If FAction = EGxState.Start Then
                If parent.Panel_JS.Visible Then
                    '有连接批号
                    parent.Panel_JS.Top = _init_top
                    parent.Panel_JS.Left = picttop.Left
                    parent.Panel_JS.Width = picttop.Width
                    picttop.Top = _init_top + parent.Panel_JS.Height
                    picttop.Height -= parent.Panel_JS.Height
                Else
                    picttop.Top = _init_top
                End If
            End If

            ' The scan box sits at the panel's top-left corner and spans its full width.
            txtscan.Location = New System.Drawing.Point(0, 0)
            txtscan.Width = picttop.Width

            ' These are stored before Panel_update_Resize, which reads them.
            Me.picttop = picttop
            Me.txtscan = txtscan
            Me.vsContent = vsContent
            Me.Panel_update = Panel_update
            Me.Panel_foot = Panel_foot

            Panel_update_Resize(False)
        End Sub

        ''' <summary>
        ''' Example: Panel_update with Top 30 and Height 100 puts the grid at Top 130. With a step
        ''' panel height 600 and a footer of 40, the grid height is 600-130-40-4=426.
        ''' </summary>
        Friend Sub Panel_update_Resize(setSel As Boolean)
            '调整Grid的大小
            vsContent.Location = New System.Drawing.Point(txtscan.Left, Panel_update.Top + Panel_update.Height)
            vsContent.Width = txtscan.Width
            vsContent.Height = picttop.Height - vsContent.Top - Panel_foot.Height - C_Left_4
        End Sub

        ''' <summary>
        ''' Returns an SQL condition on t1.FEmpCode. If the employee manages departments
        ''' that have employees, every code in them is listed; otherwise only the given code is
        ''' matched. The given code is included only when it belongs to one of those
        ''' departments.
        ''' </summary>
        Private Function GetLeaderEmpWhere(txtEmpCode As String) As String
            ' The employee's item id is found by number; single quotes are doubled so the code
            ' stays inside the SQL literal.
            Dim empId = CInt(MyEnv.oConn.ExecuteScalar(String.Format("select FItemID from t_emp where FNumber = '{0}'", txtEmpCode.Replace("'", "''"))))
            '查询他管理了哪些部门
            Dim t = MyEnv.oConn.Execute(String.Format("select FItemID from t_Department where fmanager = {0}", empId))
            If t.Rows.Count > 0 Then
                Dim empCodes As List(Of String) = New List(Of String)()

                ' Each managed department is queried in turn, and the employee codes from all of
                ' them are collected into one list.
                For Each dr As DataRow In t.Rows
                    Dim demp = MyEnv.oConn.Execute(String.Format("select FNumber from t_Emp where FDepartmentID = {0}", IntD(dr, 0)))
                    For Each sdr As DataRow In demp.Rows
                        empCodes.Add(String.Format("'{0}'", TxtD(sdr, 0).Replace("'", "''")))
                    Next
                Next
                ' When the managed departments have no employees, this falls back to matching the
                ' given code alone.
                If empCodes.Count > 0 Then
                    Return String.Format("t1.FEmpCode in ({0})", String.Join(",", empCodes))
                Else
                    Return String.Format("t1.FEmpCode ='{0}'", txtEmpCode.Replace("'", "''"))
                End If
            Else
                Return String.Format("t1.FEmpCode ='{0}'", txtEmpCode.Replace("'", "''"))
            End If
        End Function

        ''' <summary>
        ''' Builds the step's query, runs it, fills and colours the grid, then selects the last row
        ''' or clears the update panel.
        ''' </summary>
        Public Sub LoadData()

            ' When pauses are hidden, the pause step loads nothing and its grid keeps its current
            ' contents.
            If FAction = EGxState.Pause AndAlso hidePause Then Return
            ' A picker with a custom format gives its value in that format; otherwise the value is
            ' widened to the start or end of its day.
            Dim getDate = Function(dp As DateTimePicker, isStart As Boolean) As String
                              Dim di = dp.Value
                              If dp.Format = DateTimePickerFormat.Custom Then
                                  Return DateUtil.ToStyleStr(di, dp.CustomFormat)
                              Else
                                  If isStart Then
                                      Return DateUtil.GetOneDayStart(di)
                                  Else
                                      Return DateUtil.GetOneDayEnd(di)
                                  End If
                              End If
                          End Function
            Dim isDate = parent.chkusedate.Checked
            Dim date1 As String = getDate.Invoke(parent.FDate1, True),
                date2 As String = getDate.Invoke(parent.FDate2, False)
            Dim txtss As String = parent.txtss.Text
            Dim txtEmpCode As String = parent.txtEmpCode.Text

            ' Every filter below is added by replacing the text "1=1" in this stored query.
            ' Replace changes every occurrence, and each new condition lands just after "1=1", so
            ' later filters come first. For example, after the date and action filters the text
            ' reads "1=1 and t1.faction=3 and t1.FActionTime >= ...".
            Dim dataSQL = GetDataSqlByIDA(MyEnv, Mdl.EIDAType.Group, parent.m_FClassTypeID, "FRepSql", ESqlType.Master, parent.m_oListPara)

            If isDate Then
                dataSQL = Replace(dataSQL, "1=1", "1=1 and t1.FActionTime >='" & date1 & "' and t1.FActionTime <= '" & date2 & "'")
            End If

            ' A new T_Gx stands in when the form has none.
            Dim o_T_GX As T_Gx = If(parent.m_T_Gx, New T_Gx())


            'SQL组装
            Dim isNoEmpCode As Boolean

            ' In batch-rights mode, rows are limited to the employees linked to the current
            ' leader; an empty link list adds no employee filter.
            If parent.chk_rightBatch.Visible And parent.chk_rightBatch.Checked Then
                Dim emps = Tbl.T_EmpLink.GetList_FEmpCode_Leader_LinkEmp(parent.currentEmp.FItemID)
                If emps.Count > 0 Then
                    dataSQL = Replace(dataSQL, "1=1", String.Format("1=1 and t1.FEmpCode in ({0})", InputUtil.StrJoin(emps, ",", "'{0}'")))
                End If
            Else
                '取连接工号的
                '只要如果设置了连接 就取连接列表
                If Not txtEmpCode.Length > 0 Then
                    ' With no employee code, the grid is loaded empty, unless the
                    ' department-manager filter below resets this flag.
                    isNoEmpCode = True
                Else

                    Dim _empwhere = String.Empty
                    '增加检查班组长时，显示子部门工号权限
                    isNoEmpCode = False
                    ' A system option decides whether a leader also sees the employees of the
                    ' departments they manage.
                    If MyEnv.oDictSysICProp.Int("FGXScanLeaderShowDeptChilds") = 1 Then
                        _empwhere = GetLeaderEmpWhere(txtEmpCode)
                    Else
                        _empwhere = String.Format("t1.FEmpCode ='{0}'", txtEmpCode.Replace("'", "''"))
                    End If

                    ' Only the complete step uses the process selection.
                    If FAction = EGxState.Complete Then  '工序
                        If parent.cmb_gx.SelectedIndex >= 0 Then
                            '如果有链接
                            Dim addPriorGx As Action = Sub()
                                                           '如果上工序已完成，需要把完成的上工序都列出来
                                                           If o_T_GX.prevList.Count > 0 Then
                                                               '进行的查询，增加完成的上工序
                                                               Dim prevFGXCodes = InputUtil.StrJoin(o_T_GX.PrevFGXCodes(), ",", "'{0}'")
                                                               ' Example: "(t1.FEmpCode ='E1' or (t1.FGXCode in
                                                               ' ('A','B') and t1.FAction = 3))" also shows rows
                                                               ' where a previous process was completed by anyone.
                                                               _empwhere = String.Format(" ({0} or (t1.FGXCode in ({1}) and t1.FAction = {2}))",
                                                                                       _empwhere, prevFGXCodes, 3)
                                                           End If
                                                       End Sub

                            ' Mode 0 can add completed previous-process rows. Mode 1 limits rows
                            ' to the selected process. Mode 2 either adds those rows, or shows
                            ' only completed previous-process rows in place of the employee
                            ' condition, or shows nothing when there is no previous process.
                            Select Case parent.ShowGxMode
                                Case 0
                                    '如果上工序已完成，需要把完成的上工序都列出来
                                    If parent.mnuNextGXShowPrevCompleted.Checked Then
                                        addPriorGx.Invoke()
                                    End If
                                Case 1
                                    '指定显示工序
                                    Dim c As Item(Of String) = DirectCast(parent.cmb_gx.SelectedItem, Item(Of String))

                                    _empwhere = String.Format(" ({0} and t1.FGXCode = '{1}' )",
                                    _empwhere, c.Value.Replace("'", "''"))

                                Case 2
                                    If parent.mnuNextGXShowPrevCompleted.Checked Then
                                        addPriorGx.Invoke()
                                    ElseIf o_T_GX.prevList.Count > 0 Then
                                        '只有完成的时候才显示
                                        _empwhere = String.Format(" (t1.FGXCode in ({0}) and t1.FAction = {1})",
                                            InputUtil.StrJoin(o_T_GX.PrevFGXCodes(), ",", "'{0}'"), 3)
                                    Else
                                        isNoEmpCode = True
                                    End If
                            End Select
                        Else
                            ' With no process selected in any mode other than 0, a warning is
                            ' shown and the grid is loaded empty.
                            If parent.ShowGxMode <> 0 Then
                                Toast.ShowWarning(parent.cmb_gx, "请选择工序", 4000, True)
                                isNoEmpCode = True
                            End If
                        End If
                    End If

                    dataSQL = Replace(dataSQL, "1=1", String.Format("1=1 and {0}", _empwhere))

                End If
            End If


            ' Index 0 adds no manager filter. Otherwise rows are limited to orders that have flow
            ' entries in the manager's departments, and the list is loaded even without an
            ' employee code.
            If parent.cmbDeptMangers.SelectedIndex > 0 Then
                Dim manager = DirectCast(parent.cmbDeptMangers.SelectedItem, Tbl.T_Emp)
                If manager.departments IsNot Nothing Then
                    Dim depts As List(Of String) = New List(Of String)()
                    For Each dept In manager.departments
                        depts.Add(dept.FName)
                    Next
                    If depts.Count > 0 Then
                        Dim strDeptNames = InputUtil.StrJoin(depts, ",", "'{0}'")
                        dataSQL = Replace(dataSQL, "1=1", String.Format("1=1 and v1.FInterID in (select distinct FInterID from ICMakeFlowEntry where FDeptName in ({0}))", strDeptNames))
                        isNoEmpCode = False
                    End If
                End If
            End If
            ' The start step shows either non-planned rows (mode 1) or planned rows on open
            ' orders. Only the planned case turns on canShowFPTime.
            Dim canShowFPTime As Boolean = False
            Select Case FAction
                Case EGxState.Start
                    Select Case parent.ShowStartMode
                        Case 1  '显示非计划工时
                            dataSQL = Replace(dataSQL, "1=1", "1=1 and t1.ffptype=0 and isnull(t1.ffptime,'')<>t1.factiontime")
                        Case Else
                            canShowFPTime = True
                            '显示计划工时
                            dataSQL = Replace(dataSQL, "1=1", "1=1 and t1.ffptype=1 and t1.ffptime=t1.factiontime and v1.fclosed=0")
                    End Select

            End Select


            ' Every load is limited to rows whose action equals this step's number.
            dataSQL = Replace(dataSQL, "1=1", "1=1 and t1.faction=" & FAction)

            ' The FIsLast=1 filter applies to every load except the planned-time view of the start
            ' step.
            If Not canShowFPTime Then
                dataSQL = Replace(dataSQL, "1=1", "1=1 and t1.FIsLast=1")
            End If

            ' Index 1 keeps rows with FIDWG above 0, index 2 keeps rows at or below 0, and any
            ' other index adds no filter.
            Select Case parent.cmb_wgzt.SelectedIndex
                Case 1
                    dataSQL = Replace(dataSQL, "1=1", "1=1 and t1.FIDWG > 0")
                Case 2
                    dataSQL = Replace(dataSQL, "1=1", "1=1 and t1.FIDWG <= 0")
            End Select

            Dim _data As BFO.Vector
            If isNoEmpCode Then
                _data = New BFO.Vector()
            Else
                ' Each executed query is appended to FLastExeSql, followed by a dashed separator
                ' line.
                MyEnv.oDictSysICProp("FLastExeSql") = String.Concat(MyEnv.oDictSysICProp.Txt("FLastExeSql"), dataSQL, vbCrLf, "---------------------", vbCrLf)
                Dim rec = GetDBConn.Execute(dataSQL)

                Dim keyword As String = txtss
                'Filter 关键字 大小写敏感 
                If keyword <> "" Then
                    Dim _like = String.Empty
                    ' Only character fields that are also grid columns take part in the keyword
                    ' search.
                    For Each ff As ADODB.Field In rec.Fields
                        Select Case ff.Type
                            Case ADODB.DataTypeEnum.adVarChar, ADODB.DataTypeEnum.adChar, ADODB.DataTypeEnum.adVarWChar, ADODB.DataTypeEnum.adWChar
                                If GetColOrder(vsContent, ff.Name) > 0 Then '表格字段才加入
                                    _like &= " or  " & ff.Name & " like '%" & ADODB.Recordset.ValidLike(keyword) & "%'"
                                End If
                        End Select
                    Next
                    If _like <> "" Then
                        ' Mid from position 5 removes the leading " or " text. For example, " or
                        ' FBillNo like '%A%' or  FName like '%A%'" becomes " FBillNo like '%A%' or
                        ' FName like '%A%'".
                        rec.Filter = Mid(_like, 5)
                    End If
                End If

                _data = DBUtil.PackageRecordset(rec, Nothing)
                rec.Dispose()
            End If
            ' Each row runs its own query to count non-planned start records for the same bill,
            ' employee and process, and shows the count as text.
            If canShowFPTime Then
                '再加个sql求出粉碎工时开工数
                For Each dict In _data
                    Dim startCount As Integer = DBUtil.GetDataTable(MyEnv.oConn, String.Format("select 1 from t_gxtime where FAction=1 and ffptype=0 and ffptime<>factiontime and FBillNo='{0}' and FEmpCode='{1}' and FGXCode='{2}'", dict.Txt("FBillNo").Replace("'", "''"), dict.Txt("FEmpCode").Replace("'", "''"), dict.Txt("FGXCode").Replace("'", "''"))).Rows.Count
                    dict.Item("FStartKG") = String.Format("开工{0}个", startCount)
                Next
            End If


            SetGridData(vsContent, _data, parent.m_ColSet)
            ' The last row is made active; the click below also targets that row.
            vsContent.SetActiveCell(1, vsContent.MaxRows)

            Dim r As DBGridUtil.RowReader = New DBGridUtil.RowReader(vsContent, -1)
            '设置上工序已完成的背景色
            If FAction = EGxState.Complete Then
                If o_T_GX.prevList.Count > 0 Then
                    Dim fGXCode As Integer = r.GetColOrder("FGXCode"),
                        fGXName As Integer = r.GetColOrder("FGXName"),
                        fEmpCode As Integer = r.GetColOrder("FEmpCode")

                    If fGXCode > 0 Then
                        Dim bc_Deleted = ColorTranslator.FromOle(BFO.DBGridUtil.BColor.Gray_Deleted), '删除
                            gxcode As String,
                            empcode As String

                        For i As Integer = 1 To vsContent.DataRowCnt
                            r.Row = i
                            gxcode = r.GetText("FGXCode", Nothing)
                            empcode = r.GetText("FEmpCode", Nothing)
                            '已完成上工序
                            If o_T_GX.IsPrevGx(gxcode) AndAlso Not String.Equals(parent.txtEmpCode.Text, empcode) Then
                                vsContent.Row = i
                                vsContent.Col = fGXCode
                                vsContent.BackColor = bc_Deleted
                                vsContent.Col = fGXName
                                vsContent.BackColor = bc_Deleted
                            End If
                        Next
                    End If

                    ' Mode 2 goes on to check the next process on a worker thread.
                    If parent.ShowGxMode = 2 Then
                        '下工序完成，单号颜色变为绿色
                        CheckNextGxComplete(o_T_GX, r)
                    End If

                End If
            End If

            ' In the priority column, the urgency words "加急", "紧急" and "普通" each colour the cell;
            ' empty and other values keep the default colour.
            Dim bc_huangjin As Color = ColorTranslator.FromOle(BFO.DBGridUtil.BColor.Red_255_136_136) '加急
            Dim bc_jingji As Color = ColorTranslator.FromOle(BFO.DBGridUtil.BColor.Yellow_250_247_12), '紧急
                bc_putong As Color = ColorTranslator.FromOle(12648384)

            Dim fPriority As Integer = r.GetColOrder("FPriority")
            If fPriority > 0 Then
                vsContent.Col = fPriority

                Dim _FPriority As String
                For i As Integer = 1 To vsContent.DataRowCnt
                    r.Row = i
                    _FPriority = r.GetText("FPriority", Nothing)
                    Select Case _FPriority
                        Case ""
                            Continue For
                        Case "加急"
                            vsContent.Row = i
                            vsContent.BackColor = bc_huangjin
                        Case "紧急"
                            vsContent.Row = i
                            vsContent.BackColor = bc_jingji
                        Case "普通"
                            vsContent.Row = i
                            vsContent.BackColor = bc_putong
                    End Select
                Next

            End If

            ' When completion confirmation is on, the confirm-state cell is coloured by FIDWG:
            ' above 0 uses the ordinary colour, otherwise red.
            If FAction = EGxState.Complete Then '完工
                If Tbl.T_GxTime.FGxTimeCompletedConfirm Then
                    Dim fConfirmState As Integer = r.GetColOrder("FConfirmState")
                    If fConfirmState > 0 Then
                        vsContent.Col = fConfirmState

                        Dim _FIDWG As Integer
                        For i As Integer = 1 To vsContent.DataRowCnt
                            r.Row = i
                            _FIDWG = r.Int("FIDWG")
                            vsContent.Row = i
                            vsContent.BackColor = If(_FIDWG > 0, bc_putong, bc_huangjin)
                        Next
                    End If
                End If
            End If

            Try
                ' When UBound is above 0, the last row is clicked so the update panel shows it.
                ' When UBound is exactly 0, the update panel of the step that owns this grid
                ' (picked by the grid's name) is cleared.
                If _data.UBound > 0 Then
                    parent.vsContent_ClickEvent(vsContent, New AxFPUSpreadADO._DSpreadEvents_ClickEvent(1, vsContent.MaxRows))
                ElseIf _data.UBound = 0 Then
                    Select Case vsContent.Name
                        Case "vsContent"
                            parent.canClearUpdate = True
                            parent.ClearGridUpdatePanel(EGxState.Start)
                        Case "vsContent2"
                            parent.canClearUpdate = True
                            parent.ClearGridUpdatePanel(EGxState.Pause)
                        Case "vsContent3"
                            parent.canClearUpdate = True
                            parent.ClearGridUpdatePanel(EGxState.Complete)
                    End Select
                End If
            Catch ex As Exception
                ' Errors are shown in a message box whose title names the grid, and loading goes
                ' on to the cleanup below.
                MessageBox.Show(ex.Message, "LoadData.1." & vsContent.Name)
            End Try
            _data.Clear()
            _data = Nothing
        End Sub

        '上工序已完成颜色高亮
        Private Sub CheckNextGxComplete(gx As T_Gx, r As DBGridUtil.RowReader)
            ' An empty grid starts no query and no thread.
            If vsContent.DataRowCnt = 0 Then Return
            Dim sb As New System.Text.StringBuilder

            Dim fBillNo As Integer = r.GetColOrder("FBillNo")
            For i As Integer = 1 To vsContent.DataRowCnt
                r.Row = i
                If sb.Length > 0 Then
                    sb.Append(" or ")
                End If
                ' Builds one OR condition with every bill number in the grid, quotes doubled.
                sb.AppendFormat(" FBillNo='{0}'", r.Txt(fBillNo).Replace("'", "''"))

            Next
            ' Finds start records (action 1) of the next process for those bills, with the
            ' employee name joined in. gx.nextGx must have a value.
            Dim sql = String.Format("select FBillNo,FSubGroup,FSeqNo,FEntryText3,tem.FName as FEmpName,FActionTime from t_gxtime t1 left join t_emp tem on t1.FEmpCode=tem.Fnumber where t1.FGXCode = '{0}' and FAction = {1} and ({2})", gx.nextGx.Value.Replace("'", "''"), 1, sb)
            ' The reader and the SQL travel to the worker thread on the T_Gx object passed to
            ' Start.
            gx.r = r
            gx.strSQL = sql
            ' Each call starts a new thread; a thread started by an earlier call is not stopped.
            nextGxThread = New Thread(AddressOf Me.checkThreadComplete)
            nextGxThread.Priority = ThreadPriority.AboveNormal
            nextGxThread.Start(gx)
        End Sub

        ''' <summary>
        ''' Runs on the worker thread. The query runs there, and all grid changes are passed to
        ''' vsContent3's thread through ThreadUtil.Invoke.
        ''' </summary>
        Private Sub checkThreadComplete(obj As Object)

            Dim gx As T_Gx = DirectCast(obj, T_Gx)
            Dim dt = DBUtil.GetDataTable(GetDBConn, gx.strSQL)
            ' With no next-process rows, vsContent3 is left untouched.
            If dt.Rows.Count = 0 Then Return
            Dim fCheckDone = Sub()
                                 parent.canClearUpdate = True
                                 ' gx.r is the reader left on the last row by the loop that built
                                 ' the query, so this holds whenever that grid had rows.
                                 If gx.r.Row > 0 Then

                                     '设置数据 FBillNo,FSubGroup,FSeqNo,FEntryText3,tem.FName,FActionTime
                                     Dim _comGx = BFO.DBGridUtil.RowReader.MkRow(parent.vsContent3, "FBillNo,FSubGroup,FSeqNo,FEntryText3,FEmpName,FActionTime")

                                     ' Each result row is appended as a new row. The six values go
                                     ' to columns 1, 2, 3, 4, 17 and 15 in query order, and each
                                     ' of those columns is set hidden.
                                     For Each dr In dt.Rows
                                         parent.vsContent3.MaxRows += 1
                                         parent.vsContent3.Row = parent.vsContent3.MaxRows
                                         _comGx.LoadFromDr(dr)
                                         parent.vsContent3.Col = 1
                                         parent.vsContent3.Text = _comGx.GetText(0, Nothing)
                                         parent.vsContent3.SetColHidden(parent.vsContent3.Col, True)
                                         parent.vsContent3.Col = 2
                                         parent.vsContent3.Text = _comGx.GetText(1, Nothing)
                                         parent.vsContent3.SetColHidden(parent.vsContent3.Col, True)
                                         parent.vsContent3.Col = 3
                                         parent.vsContent3.Text = _comGx.GetText(2, Nothing)
                                         parent.vsContent3.SetColHidden(parent.vsContent3.Col, True)
                                         parent.vsContent3.Col = 4
                                         parent.vsContent3.Text = _comGx.GetText(3, Nothing)
                                         parent.vsContent3.SetColHidden(parent.vsContent3.Col, True)
                                         parent.vsContent3.Col = 17
                                         parent.vsContent3.Text = _comGx.GetText(4, Nothing)
                                         parent.vsContent3.SetColHidden(parent.vsContent3.Col, True)
                                         parent.vsContent3.Col = 15
                                         parent.vsContent3.Text = _comGx.GetText(5, Nothing)
                                         parent.vsContent3.SetColHidden(parent.vsContent3.Col, True)


                                     Next
                                 End If

                             End Sub
            ThreadUtil.Invoke(parent.vsContent3, fCheckDone)
        End Sub
    End Class

End Class
