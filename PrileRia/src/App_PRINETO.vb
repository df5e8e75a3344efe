' Customizes a shared production time-entry form through the SubFunc override hooks. It adds a
' sequence-number menu option, batch-input presets, inspection detail handling, and the scan flow
' that loads a worker's open process records and saves start or completion records per bill.
' ScanSaveOne_LoadUnCompleted_Before stores the action in FAction and fills vecUncompleted through
' Load_Or_Select_..., whose route depends on the combo text and the step's item name.
' ScanSaveOne_PrevUncompleted_SaveBefore then reads the first row of that vector to fill the time
' record before saving. SQL is built as text, with string values passed through SqlStr.
Imports BFO
Imports BFO.Common
Imports BFO.DBUtil
Imports BFO.Tbl
Imports System.Data.OleDb
Imports PrileRia.DBModule
Imports Tbl = PrileRia.Tbl

''' <summary>
''' Each hook checks which parent control raised it by comparing window handles, so one instance
''' serves several buttons, grids and combos of the parent form.
''' </summary>
Friend Class App_PRINETO
Inherits SubFunc

    ''' <summary>
    ''' Action of the current scan, copied in by both ScanSaveOne hooks. Load_Or_Select_... reads it
    ''' to decide whether the employee's own step codes are offered, so it must be set before that
    ''' call.
    ''' </summary>
    Friend FAction As Integer
    Friend isValid As Boolean
    Public FInterID As Integer
    Public FBillNo As String
    Public FDate As DateTime
    Public FDateJH As DateTime
    Public FQtyDD As Double
    Public FMOInterID As Integer
    Public FMOEntryID As Integer

    Friend Sub New(ByVal parent As frmBillJXCEntryDTZT)
        MyBase.New(parent)
    End Sub

    ''' <summary>
    ''' Flow-entry holder. Get_FEntryID_GX_FQtyJH_FQtyLP fills only Gx and FQtyLP, so the ids and
    ''' FQtyJH stay at their defaults.
    ''' </summary>
    Public Class ICMakeFlowEntry
        Public FInterID As Integer
        Public FEntryID As Integer
        Public FItemID As Integer
        Friend Gx As T_Item
        Public FQtyJH As Decimal
        Public FQtyLP As Decimal
    End Class

    ''' <summary>
    ''' Item record of the ItemGroup class, created with id 0. FGXCode and FGXName are plain aliases
    ''' of FNumber and FName, so a process step can be carried by its code and name.
    ''' </summary>
    Public Class T_Item
        Inherits BFO.Tbl.T_Item
        Public Sub New()
            MyBase.New(BFO.Tbl.EItemClass.ItemGroup, 0, Nothing)
        End Sub

        Friend Property FGXCode() As String
            Get
                Return FNumber
            End Get
            Set(ByVal value As String)
                FNumber = value
            End Set
        End Property

        Friend Property FGXName() As String
            Get
                Return FName
            End Get
            Set(ByVal value As String)
                FName = value
            End Set
        End Property

        ''' <summary>
        ''' Loads the category numbered "GX" under the 工序 item class. It returns a new T_Item
        ''' carrying only that category's FItemID, or Nothing when the category does not load.
        ''' </summary>
        Public Shared Function Get_GxRootItem() As T_Item
            Dim t = New BFO.Tbl.T_Item(BFO.Tbl.EItemClass.工序, 0, "GX")
            If t.LoadCategory(GetDBConn()) Then
                Return New T_Item With {.FItemID = t.FItemID}
            End If
            Return Nothing
        End Function

    End Class
    ''' <summary>
    ''' Assigned only in RptInitData_After. ScanSaveOne_CheckFActionBefore reads its Checked state,
    ''' so that hook depends on RptInitData_After having run first.
    ''' </summary>
    Private mnuBuildStartFSeqNo As System.Windows.Forms.ToolStripMenuItem

    ''' <summary>
    ''' Doubles single quotes so a value can sit inside a quoted SQL literal; for example a'b
    ''' becomes a''b. Nothing is returned as Nothing.
    ''' </summary>
    Private Shared Function SqlStr(ByVal s As String) As String
        If s Is Nothing Then Return Nothing
        Return s.Replace("'", "''")
    End Function

    Public Overrides Sub RptInitData_After()
        parent.btn_BatchUpdate.Visible = True
        ' Checked by default, and CheckOnClick lets a click toggle it. The item reaches the
        ' parent's settings control only after these defaults are set.
        mnuBuildStartFSeqNo = New System.Windows.Forms.ToolStripMenuItem With {.Name = "mnuBuildStartFSeqNo", .Text = "注射工序开始时生产序号"}
        mnuBuildStartFSeqNo.Checked = True
        mnuBuildStartFSeqNo.CheckOnClick = True
        parent._ctrlSetting.Load(mnuBuildStartFSeqNo)
    End Sub

    ''' <summary>
    ''' True when the system property FGXTimeOneBillNoToMulti is above zero. Only then do machine,
    ''' subgroup and sequence narrow the open-record query below.
    ''' </summary>
    Friend Shared ReadOnly Property IsMulti_By_FSubGroup_FSeqNo() As Boolean
        Get
            Dim FValue = gDictSysICProp.Int("FGXTimeOneBillNoToMulti")
            Return FValue > 0
        End Get
    End Property

    ''' <summary>
    ''' Only the batch-complete and batch-start buttons get a preset, from a modal FrmBatchInput
    ''' pre-filled with the current time. Cancelling yields a PresetValue with ResFlag False, and
    ''' any other button yields Nothing. The Using block disposes the dialog on every return.
    ''' </summary>
    Public Overrides Function ButtonClick_LoadPreset(btnBatch As System.Windows.Forms.Button) As FrmBatchInput.PresetValue
        Select Case btnBatch.Handle
            Case parent.btn_BatchCompleted.Handle, parent.btn_BatchStart.Handle
                Using new_FrmBatchInput = New FrmBatchInput
                    new_FrmBatchInput.Text = btnBatch.Text
                    new_FrmBatchInput.InitData(False, Date.Now, String.Empty)
                    If new_FrmBatchInput.ShowDialog() <> DialogResult.OK Then Return New FrmBatchInput.PresetValue() With {.ResFlag = False}
                    Return new_FrmBatchInput.GetPresetValue()
                End Using
            Case Else
        End Select
        Return Nothing
    End Function

    ''' <summary>
    ''' Returns the employee's open start records on a bill (FAction 1, FIsLast 1, FIDWG not
    ''' negative), newest FActionTime first. Each optional filter applies only in multi mode and
    ''' only when non-empty; for example, FSubGroup "B" adds a FSubGroup = 'B' condition, while an
    ''' empty FSeqNo adds nothing.
    ''' </summary>
    Public Shared Function GetUnCompletedTable_FID_FAction_FGXCode_FJTNumber_FSubGroup_FEntryText3(ByVal FJTNumber As String, FBillNo As String, FEmpCode As String, ByVal FSubGroup As String, ByVal FSeqNo As String) As DataTable
        Dim sWhere = String.Format(" FBillNo ='{0}' And FEmpCode ='{1}' and FIDWG >= 0 and FIsLast = 1 and FAction=1", SqlStr(FBillNo), SqlStr(FEmpCode))
        If IsMulti_By_FSubGroup_FSeqNo Then
            If Not String.IsNullOrEmpty(FJTNumber) Then sWhere &= String.Format(" and FJTNumber = '{0}'", SqlStr(FJTNumber))
            If Not String.IsNullOrEmpty(FSubGroup) Then sWhere &= String.Format(" and FSubGroup = '{0}'", SqlStr(FSubGroup))
            If Not String.IsNullOrEmpty(FSeqNo) Then sWhere &= String.Format(" and FSeqNo = '{0}'", SqlStr(FSeqNo))
        End If
        Return GetDataTable(GetDBConn, String.Format("select fbillno,fqtyLP,JZFQTY,FID, FAction, FGXCode, FJTNumber,FSubGroup,FSeqNo,FEntryText3 from t_gxtime where {0} order by FActionTime desc", sWhere))
    End Function

    ''' <summary>
    ''' Five conditions must all hold: the sequence option is on, the action is a start, the first
    ''' combo process is selected, the sequence box is visible, and the scanned step matches that
    ''' process. If a previous start record also exists, this start takes the next sequence number
    ''' and Nothing is returned in place of t_item. In every other case t_item comes back unchanged.
    ''' </summary>
    Public Function ScanSaveOne_CheckFActionBefore(ByVal FClassTypeID As Integer, _step As frmBillJXCEntryDTZT.EntryStep, timeItem As Tbl.T_GxTime, ByVal t_item As Tbl.T_GxTime) As Tbl.T_GxTime
        If mnuBuildStartFSeqNo.Checked AndAlso _step.FAction = EGxState.Start AndAlso parent.cmb_gx.SelectedIndex = 0 AndAlso parent.txt_FSeqNo.Visible Then
            Dim selItem = CType(parent.cmb_gx.SelectedItem, Item(Of String))
            If timeItem.FGXCode = selItem.Value Then
                If t_item IsNot Nothing AndAlso t_item.FAction = EGxState.Start Then
                    ' Fallback when no open record exists or the maximum does not parse. With
                    ' max(FSeqNo) = 4 the record gets 5.
                    timeItem.FSeqNo = 1
                    ' Key object built from this record's machine, bill, employee, step and
                    ' subgroup, with Nothing as the last argument. Its GetWhere_Uncompleted
                    ' supplies the WHERE clause.
                    Dim t As New Tbl.T_GxTime(timeItem.FJTNumber, timeItem.FBillNo, timeItem.FEmpCode, timeItem.FGXCode, timeItem.FSubGroup, Nothing)
                    Dim sql = $"select max(FSeqNo) from T_GxTime where {t.GetWhere_Uncompleted()}"
                    Dim s = DBUtil.GetFieldValue(GetDBConn(), sql)
                    If s IsNot Nothing AndAlso Integer.TryParse(s, Nothing) Then timeItem.FSeqNo = CInt(s) + 1
                    Return Nothing
                End If
            End If
        End If
        Return t_item
    End Function

    ''' <summary>
    ''' Reacts only to the parent's process combo. The next step's FModel is read as comma-separated
    ''' step names, and every combo entry whose label equals one of them goes into gx.prevList,
    ''' announced in a 3-second toast. For example, FModel "A,B" with labels A, B and C gives [A,
    ''' B]. When nothing matches, prevList is left as it was.
    ''' </summary>
    Public Overrides Sub ComboBoxChanged_After(ByVal cmb_gx As System.Windows.Forms.ComboBox, ByVal gx As frmBillJXCEntryDTZT.T_Gx)
        If Not cmb_gx.Handle = parent.cmb_gx.Handle Then Return
        If Not gx.nextGx Is Nothing Then
            Dim t = New BFO.Tbl.T_ICItem(0, gx.nextGx.Value, Nothing)
            If t.LoadOne(GetDBConn()) Then
                If Not String.IsNullOrEmpty(t.FModel) Then
                    Dim selItem As BFO.Item(Of String)
                    Dim lst As New List(Of BFO.Item(Of String))
                    ' Scans every combo entry on each call, so a name listed twice in FModel adds
                    ' its entry twice.
                    Dim addComboMatches = Sub(FGxName As String)
                                              For i = 0 To cmb_gx.Items.Count - 1
                                                  selItem = CType(cmb_gx.Items(i), Item(Of String))
                                                  If String.Equals(selItem.Label, FGxName) Then
                                                      lst.Add(selItem)
                                                  End If
                                              Next
                                          End Sub
                    Dim s = t.FModel.Split(CChar(","))
                    For Each i In s : addComboMatches(i) : Next
                    If lst.Count > 0 Then
                        gx.prevList = lst
                        Toast.ShowInfo(cmb_gx, $"上个工序是{gx.PrevToStr()}", 3000, True)
                    End If
                End If
            End If
        End If


    End Sub

    ''' <summary>
    ''' Acts on the completion grid in the Complete state only. Clicking a "检验" row that has detail
    ''' data shows the Discharge_PRINETO panel, which is created on first use. Any other click hides
    ''' the panel if it exists.
    ''' </summary>
    Public Overrides Sub vsContent_Clicked_After(ByVal vsContent As AxFPUSpreadADO.AxfpSpread, ByVal e As AxFPUSpreadADO._DSpreadEvents_ClickEvent, state As EGxState, oDict As Dictionary, oDictMx As Dictionary)
        If vsContent.Handle = parent.vsContent3.Handle Then
            If state = EGxState.Complete Then
                Dim FGXName = oDict.Txt("FGXName")
                ' Row and column are captured before the panel changes so that the same cell can
                ' be selected again afterwards.
                Dim r = vsContent.ActiveRow
                Dim c = vsContent.ActiveCol
                If oDictMx IsNot Nothing AndAlso FGXName = "检验" Then
                    If ctrl_Discharge Is Nothing Then
                        ctrl_Discharge = New Discharge_PRINETO : ctrl_Discharge.InitData(parent)
                    End If
                    ctrl_Discharge.ShowMx(oDictMx)
                ElseIf ctrl_Discharge IsNot Nothing Then
                    ctrl_Discharge.HideMx()
                End If
                ' Selects the captured cell again after 100 ms. SetActiveCell takes the column
                ' before the row.
                ThreadUtil.InvokeDelay(Sub()
                                           vsContent.SetActiveCell(c, r)
                                       End Sub, 100)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Shared by the click and save hooks. It stays Nothing until the first inspection row is
    ''' clicked, so saves before that skip the detail update.
    ''' </summary>
    Private ctrl_Discharge As Discharge_PRINETO

    ''' <summary>
    ''' After a Complete-state save from the completion tab's update button, passes the update
    ''' dictionary to the inspection panel if one exists. Returns True in every case.
    ''' </summary>
    Public Overrides Function ButtonClick_SaveAfter_UpdateBefore(btnUpdate As System.Windows.Forms.Button, state As EGxState, oDict As Dictionary, uDict As Dictionary) As Boolean
        If btnUpdate.Handle = parent.btn_update3.Handle AndAlso state = EGxState.Complete Then
            If ctrl_Discharge IsNot Nothing Then
                ctrl_Discharge.UpdateMx(uDict)
            End If
        End If
        Return True
    End Function

    ''' <summary>
    ''' For the 注射 bill type, returns every column of the T_GxTime row whose FID matches refDict's
    ''' FID; other types get Nothing. The FID is placed into the SQL unquoted, so it has to be
    ''' numeric.
    ''' </summary>
    Public Function BillSaveValid_Before(ByVal FClassTypeID As Integer, KDCtl As Common.IAxInputToolArray, oSpread As ISpread, refDict As Dictionary) As Dictionary
        Select Case FClassTypeID
            Case EDbClass.注射
                Dim s = String.Format("Select * from T_GxTime where FID ={0}", refDict.Item("FID"))
                Return DBUtil.GetFieldValues(GetDBConn, s)
            Case Else
                Return Nothing
        End Select
    End Function


    ''' <summary>
    ''' Stores the action in FAction first, because the loader reads it. For any step other than 注射,
    ''' g_TOPExFunc.BillCheck_SaveBefore runs first with bill, step, scan text and employee code,
    ''' and a failed check returns False before anything loads. The loader writes the picked row's
    ''' values back into timeItem through its ByRef arguments. Returns True once loading has run,
    ''' even when nothing was found.
    ''' </summary>
    Public Overrides Function ScanSaveOne_LoadUnCompleted_Before(timeItem As Tbl.T_GxTime, ByRef vecUncompleted As Vector, ByVal FEmpCode As String, ByVal cmb_gx As String, ByVal QD As String, ByRef lblGXName As String, ByRef ce As String) As Boolean
        FAction = timeItem.FAction
        Dim oDict As New Dictionary
        Dim FEntryText3 = ""
        Dim selItem As Item(Of String) = parent.cmb_gx.SelectedItem '新工序编码、名称
        If parent.cmb_gx.Text = "注射" Then
            vecUncompleted = Load_Or_Select_FGXCode_FJTNumber_FSubGroup_FEntryText3_By_FEmpCode(cmb_gx, QD, timeItem.FQtyJH, timeItem.FBillNo, timeItem.FEmpCode, timeItem.FGXCode, lblGXName, timeItem.FJTNumber, timeItem.FSubGroup, timeItem.FSeqNo, timeItem.FEntryText3, ce)
            parent.Invoke(New frmBillJXCEntryDTZT.UpdateTextBox(AddressOf parent.UpdateTX), FEntryText3)
        Else
            oDict.Item("FBillNo") = timeItem.FBillNo
            oDict.Item("FItemIDName3") = parent.cmb_gx.Text
            oDict.Item("txtscan3") = parent.txtscan3.Text.Trim()
            oDict.Item("GXDM") = FEmpCode

            If Not g_TOPExFunc.BillCheck_SaveBefore(parent.m_FClassTypeID, Nothing, Nothing, Nothing, oDict) Then Return False

            vecUncompleted = Load_Or_Select_FGXCode_FJTNumber_FSubGroup_FEntryText3_By_FEmpCode(cmb_gx, QD, timeItem.FQtyJH, timeItem.FBillNo, timeItem.FEmpCode, timeItem.FGXCode, lblGXName, timeItem.FJTNumber, timeItem.FSubGroup, timeItem.FSeqNo, timeItem.FEntryText3, ce)
            ' Nothing or UBound 0 counts as no rows and clears the quantity box; otherwise the box
            ' shows the first row's JZFQty.
            If vecUncompleted Is Nothing OrElse vecUncompleted.UBound = 0 Then
                parent.Invoke(New frmBillJXCEntryDTZT.UpdateTextBox(AddressOf parent.UpdateTX), "")
            Else
                parent.Invoke(New frmBillJXCEntryDTZT.UpdateTextBox(AddressOf parent.UpdateTX), vecUncompleted.List(0).Txt("JZFQty"))
            End If
        End If
        Return True
    End Function

    ''' <summary>
    ''' Chooses an open-record query from the combo text, QD and the step's item name. The 注射 route
    ''' returns an empty vector. The fallback route and the six named steps return their rows
    ''' without a dialog. Only the 摆舟 route with QD other than "批量启动" reaches the selection dialog,
    ''' whose pick is written back through the ByRef arguments.
    ''' </summary>
    Private Function Load_Or_Select_FGXCode_FJTNumber_FSubGroup_FEntryText3_By_FEmpCode(ByVal cmb_gx As String, ByVal QD As String, ByVal FQtyJH As Double, ByVal FBillNo As String, ByVal FEmpCode As String, ByRef FGXCode As String, ByRef FGXName As String, ByRef FJTNumber As String, ByRef FSubGroup As String, ByRef FSeqNo As String, ByRef FEntryText3 As String, ByRef ce As String) As Vector
        Dim vecRows As New Vector
        Dim da As DataTable = Nothing, kai As Boolean
        Dim dbm = "select FName from  t_ICItem  where Fnumber='" + SqlStr(FGXCode) + "'"
        Dim rs = GetDBConn().Execute(dbm)
        Dim FGXName3 As String = rs.Txt("FName")
        ' VB's string = treats Nothing and "" as equal, so a missing or empty item name falls back
        ' to the caller's FGXName.
        If FGXName3 = Nothing Then FGXName3 = FGXName
        ' This first chain only routes. The 摆舟 and named-step branches fall through to the second
        ' chain below, which queries again, while the other two branches return here.
        If cmb_gx = "摆舟" And QD <> "批量启动" Then
            da = Tbl.T_GxTime.GetUnCompletedTable_FID_FAction_FGXCode_FJTNumber_FSubGroup_FEntryText3A(FBillNo, FEmpCode, FGXCode, FSubGroup, FSeqNo)

        ElseIf FGXName3 = "催化脱脂" Or FGXName3 = "热脱脂" Or FGXName3 = "烧结" Or FGXName3 = "检验" Or FGXName3 = "后处理" Or FGXName3 = "入库" Then
            da = Tbl.T_GxTime.GetUnCompletedTable_FID_FAction_FGXCode_FJTNumber_FSubGroup_FEntryText3Cha(FBillNo, FEmpCode, FGXCode, FSubGroup, FSeqNo)


        ElseIf cmb_gx = "注射" Then
            Dim vecWG As New Vector
            Dim da3 = Tbl.T_GxTime.GetUnCompletedTable_FID_FAction_FGXCode_FJTNumber_FSubGroup_FEntryText3("", FBillNo, FEmpCode, FSubGroup, FSeqNo, "")
            Return vecWG
        Else
            Dim da3 = Tbl.T_GxTime.GetUnCompletedTable_FID_FAction_FGXCode_FJTNumber_FSubGroup_FEntryText3WG("", FBillNo, FEmpCode, FSubGroup, FSeqNo)
            Dim vecWG As New Vector
            Dim rowDict As New Dictionary

            ' One dictionary per WG row. FGXCode is the caller's code, not a column from the row.
            For Each dr As DataRow In da3.Rows
                rowDict = New Dictionary
                rowDict.Add("FID", IntD(dr, "FID"))
                rowDict.Add("FGXCode", FGXCode)
                rowDict.Add("FJTNumber", TxtD(dr, "FJTNumber"))
                rowDict.Add("FSubGroup", TxtD(dr, "FSubGroup"))
                rowDict.Add("fbillno", TxtD(dr, "fbillno"))
                rowDict.Add("FSeqNo", TxtD(dr, "FSeqNo"))
                rowDict.Add("FIDWG", TxtD(dr, "FIDWG"))
                rowDict.Add("Fname", TxtD(dr, "Fname"))
                rowDict.Add("FModel", TxtD(dr, "FModel"))
                rowDict.Add("FEntryText3", TxtD(dr, "FEntryText3"))
                rowDict.Add("JZFQTY", IntD(dr, "JZFQTY"))
                rowDict.Add("FQtyLP", IntD(dr, "FQtyLP"))
                rowDict.Add("FEntryText5", TxtD(dr, "FEntryText5"))
                vecWG.Add(rowDict)
            Next
            Return vecWG
        End If
        Dim dict As Dictionary
        Dim t_Emp As Tbl.T_Emp


        Dim gxCodes As New List(Of String)

        Dim NewFGXCode As String

        ' Every 摆舟 row carries the caller's FGXCode, so after the loop gxCodes holds just that
        ' code, or nothing if no rows came back.
        If cmb_gx = "摆舟" And QD <> "批量启动" Then
            da = Tbl.T_GxTime.GetUnCompletedTable_FID_FAction_FGXCode_FJTNumber_FSubGroup_FEntryText3A(FBillNo, FEmpCode, FGXCode, FSubGroup, FSeqNo)
            For Each dr As DataRow In da.Rows
                NewFGXCode = FGXCode
                If Not gxCodes.Contains(NewFGXCode) Then gxCodes.Add(NewFGXCode)
                dict = New Dictionary
                dict.Add("FID", IntD(dr, "FID"))
                dict.Add("JZFqty", TxtD(dr, "JZFqty"))
                dict.Add("FGXCode", FGXCode)
                dict.Add("FJTNumber", TxtD(dr, "FJTNumber"))
                dict.Add("FSubGroup", TxtD(dr, "FSubGroup"))
                dict.Add("FSeqNo", TxtD(dr, "FSeqNo"))
                dict.Add("FEntryText3", TxtD(dr, "FEntryText3"))
                dict.Add("FQtyLP", IntD(dr, "FQtyLP"))
                dict.Add("ABC", IntD(dr, "ABC"))
                vecRows.Add(dict)
            Next
            da.Dispose()

        ElseIf FGXName3 = "催化脱脂" Or FGXName3 = "热脱脂" Or FGXName3 = "烧结" Or FGXName3 = "检验" Or FGXName3 = "后处理" Or FGXName3 = "入库" Then
            ' Both sub-branches copy the same columns. The rows are returned directly, so no
            ' dialog is shown and the ByRef arguments keep their values.
            da = Tbl.T_GxTime.GetUnCompletedTable_FID_FAction_FGXCode_FJTNumber_FSubGroup_FEntryText3Cha1(FBillNo, FEmpCode, FGXCode, FSubGroup, FSeqNo)
            If FGXName3 = "催化脱脂" Then
                For Each dr As DataRow In da.Rows
                    NewFGXCode = FGXCode
                    If Not gxCodes.Contains(NewFGXCode) Then gxCodes.Add(NewFGXCode)
                    dict = New Dictionary
                    dict.Add("FID", IntD(dr, "FID"))
                    dict.Add("FGXCode", FGXCode)
                    dict.Add("FJTNumber", TxtD(dr, "FJTNumber"))
                    dict.Add("FSubGroup", TxtD(dr, "FSubGroup"))
                    dict.Add("fbillno", TxtD(dr, "fbillno"))
                    dict.Add("FSeqNo", TxtD(dr, "FSeqNo"))
                    dict.Add("Fname", TxtD(dr, "Fname"))
                    dict.Add("FModel", TxtD(dr, "FModel"))
                    dict.Add("FEntryText3", TxtD(dr, "FEntryText3"))
                    dict.Add("JZFQTY", IntD(dr, "JZFQTY"))
                    dict.Add("FQtyLP", IntD(dr, "FQtyLP"))
                    dict.Add("FEntryText5", TxtD(dr, "FEntryText5"))
                    vecRows.Add(dict)
                Next
            Else
                For Each dr As DataRow In da.Rows
                    NewFGXCode = FGXCode
                    If Not gxCodes.Contains(NewFGXCode) Then gxCodes.Add(NewFGXCode)
                    dict = New Dictionary
                    dict.Add("FID", IntD(dr, "FID"))
                    dict.Add("FGXCode", FGXCode)
                    dict.Add("Fname", TxtD(dr, "Fname"))

                    dict.Add("FJTNumber", TxtD(dr, "FJTNumber"))
                    dict.Add("FSubGroup", TxtD(dr, "FSubGroup"))
                    dict.Add("fbillno", TxtD(dr, "fbillno"))
                    dict.Add("FSeqNo", TxtD(dr, "FSeqNo"))
                    dict.Add("Fname", TxtD(dr, "Fname"))
                    dict.Add("FModel", TxtD(dr, "FModel"))
                    dict.Add("FEntryText3", TxtD(dr, "FEntryText3"))
                    dict.Add("FQtyLP", IntD(dr, "FQtyLP"))
                    dict.Add("JZFQTY", IntD(dr, "JZFQTY"))
                    dict.Add("FEntryText5", TxtD(dr, "FEntryText5"))
                    vecRows.Add(dict)
                Next
            End If
            da.Dispose()
            Return vecRows

        End If

        ' Reached only from the 摆舟 route. For a start, the employee's comma-separated FGXCode list
        ' joins gxCodes and kai is set. For example, caller code GX.005 plus employee codes
        ' "GX.005,GX.006" gives GX.005 and GX.006. An unset FJTNumber takes the employee's
        ' machine.
        t_Emp = New Tbl.T_Emp(0, FEmpCode, False)
        If t_Emp.LoadOne Then
            If FAction = EGxState.Start Then
                Dim vGxCode = t_Emp.FGXCode
                If Not String.IsNullOrEmpty(vGxCode) Then
                    Dim s = vGxCode.Split(CChar(","))
                    For Each NewFGXCode In s
                        If Not gxCodes.Contains(NewFGXCode) Then gxCodes.Add(NewFGXCode)
                    Next
                    kai = True
                End If
            End If
            If FJTNumber Is Nothing Then FJTNumber = t_Emp.FJTNumber
        End If
        Dim lst As New List(Of String)
        ' With no codes there is nothing to name or offer, so Nothing is returned.
        If gxCodes.Count > 0 Then
            ' Each code is escaped and quoted for the IN list, giving 'GX.005','GX.006' in the
            ' example above.
            Dim sa = String.Join(",", gxCodes.Select(Function(s1) $"'{SqlStr(s1)}'"))
            Dim sql = $"Select tic.fnumber as FGXCode,tic.fname as FGXName from t_icitem tic where tic.fnumber in ({sa})  order by tic.fnumber"
            Dim dtGx = GetDataTable(GetDBConn(), sql)
            ' Fills FGXName on each loaded record by matching its code against the lookup rows.
            For i As Integer = 1 To vecRows.UBound
                dict = vecRows(i)
                For Each dr As DataRow In dtGx.Rows
                    If dict.Txt("FGXCode") = TxtD(dr, "FGXCode") Then
                        dict.Item("FGXName") = TxtD(dr, "FGXName") : Exit For
                    End If
                Next
            Next
            ' For a start, one row per known code, holding only code and name, is appended so the
            ' user can pick a fresh step instead of an open record.
            If kai = True Then
                For Each dr As DataRow In dtGx.Rows
                    dict = New Dictionary
                    dict.Add("FGXCode", TxtD(dr, "FGXCode"))
                    dict.Add("FGXName", TxtD(dr, "FGXName"))
                    vecRows.Add(dict)
                Next
            End If
            ' Column definitions for the selection dialog. The subgroup heading comes from the
            ' parent's custom settings.
            Dim titles = New List(Of T_TblListTitle)
            titles.Add(New T_TblListTitle("ABC", "数量", OleDbType.VarChar, 2, False))
            titles.Add(New T_TblListTitle("FID", "内码", OleDbType.VarChar, 1, False))
            titles.Add(New T_TblListTitle("JZFqty", "上工序数量", OleDbType.VarChar, 3, False))
            titles.Add(New T_TblListTitle("FGXCode", "工序编码", OleDbType.VarChar, 2, False))
            titles.Add(New T_TblListTitle("FGXName", "工序名称", OleDbType.VarChar, 2, False))
            titles.Add(New T_TblListTitle("FJTNumber", "机台", OleDbType.VarChar, 1, False))    '机台:FJTNumber
            titles.Add(New T_TblListTitle("FSubGroup", parent._customSet.FSubGroup_Title, OleDbType.VarChar, 2, False))  '分工组？
            titles.Add(New T_TblListTitle("FEntryText3", "转移单号", OleDbType.VarChar, 2, False))
            dict = g_oSel.ShowSelectStaticVect("SelColText", "选择转移单号", vecRows, titles, Nothing)

            ' A pick returns a one-row vector holding the chosen dictionary; cancelling returns
            ' Nothing.
            If dict IsNot Nothing Then
                Dim vuOK = New Vector
                FEntryText3 = dict.Txt("FEntryText3")
                FGXCode = dict.Txt("FGXCode")
                FGXName = dict.Txt("FGXName")
                QD = dict.Txt("JZFQty")
                If Not String.IsNullOrEmpty(dict.Txt("FJTNumber")) Then FJTNumber = dict.Txt("FJTNumber")
                FSubGroup = dict.Txt("FSubGroup")
                FSeqNo = dict.Txt("FSeqNo")
                vuOK.Add(dict)
                Return vuOK
            Else
                Return Nothing
            End If
        End If
        Return Nothing
    End Function


    Public Shared Function Get_FEntryID_GX_FQtyJH_FQtyLP(ByVal Fbillno As String, ByVal FGXCode As String) As ICMakeFlowEntry
        ' Sums FQtyLP over this bill's FAction = 3 records for the process. The sum is the only
        ' column, so the entry carries the step code passed in and no entry id or plan.
        Dim sql = String.Format("select SUM(FQtyLP) as FQtyLP  from  t_gxtime where  FBillNo='" + SqlStr(Fbillno) + "' and FAction=3 and FGXCode='" + SqlStr(FGXCode) + "'")

        ' An aggregate with no GROUP BY yields one row even when nothing matches, so Nothing is
        ' returned only when the read finds no row.
        Using dr = GetDataReader(GetDBConn(), sql, False)
            If dr.Read Then
                Dim t As New ICMakeFlowEntry
                t.Gx = New T_Item With {.FGXCode = FGXCode}
                t.FQtyLP = DecD(dr, 0, 0D)

                Return t
            End If
        End Using

        Return Nothing
    End Function
    ''' <summary>
    ''' Codes GX.003 to GX.007 and GX.011 take their data from the first selected row in vecUncompleted. Every
    ''' other code saves once per bill line. Both paths return False after saving; True comes back
    ''' only for GX.002 with no selection.
    ''' </summary>
    Public Overrides Function ScanSaveOne_PrevUncompleted_SaveBefore(ByVal pStep As frmBillJXCEntryDTZT.EntryStep, timeItem As Tbl.T_GxTime, vecUncompleted As Vector, ByRef txtscanzj As String, IsBatchAuto As Boolean, ByRef lblGXName As String, ByRef lbl_FQtyDD As String, refreshStartPause As Boolean, presetValue As FrmBatchInput.PresetValue, ByRef ScanRes As Boolean) As Boolean
        ' Every later Start or Complete test in this method reads FAction, so it is set here
        ' first.
        FAction = pStep.FAction
        If timeItem.FGXCode IsNot Nothing Then
            If timeItem.FGXCode = "GX.003" Or timeItem.FGXCode = "GX.004" Or timeItem.FGXCode = "GX.005" Or timeItem.FGXCode = "GX.006" Or timeItem.FGXCode = "GX.007" Or timeItem.FGXCode = "GX.011" Then

                ' The flow is located by bill, transfer number, subgroup and step code, and its
                ' FInterID keys the entry lookup.
                Dim m = New Tbl.ICMakeFlowPRINETO(timeItem.FBillNo, timeItem.FEntryText3, timeItem.FSubGroup, timeItem.FGXCode, True)
                Dim o = Tbl.ICMakeFlowEntry.Get_FEntryID_GX_FQtyJH_FQtyLP(m.FInterID, timeItem.FGXCode)
                Dim vDict As New Dictionary
                vDict.Item("txtscanzj") = txtscanzj
                vDict.Item("FItemIDName") = timeItem.FGXCode  '新工序
                vDict.Item("FQtyLP") = Nothing
                vDict.Item("FItemIDName3") = parent.lbl_FGXName3.Text
                vDict.Item("SelSL") = vecUncompleted
                ' When the bill lacks this step, the undo sound plays and the error appears as a
                ' toast in batch mode or as a dialog otherwise. The scan text is then cleared and
                ' nothing is saved.
                If o Is Nothing Then
                    modPubFunc.PlayWavSound(PlayWavTag.撤销)
                    Dim sErr = $"当前流程单 {timeItem.FBillNo} 无 {timeItem.FGXCode} 工序"
                    If IsBatchAuto Then
                        Toast.ShowError(sErr, 5000, True)
                    Else
                        FrmRlt.ShowDialog(sErr)
                    End If

                    txtscanzj = String.Empty
                    Return False
                Else
                    Dim index As Integer = -1
                    ' When this check fails, nothing is saved and the method falls through to
                    ' return False.
                    If pStep._CheckPrevUncompleted(Nothing, timeItem, o.Gx.FGXName, timeItem.FJTNumber, index, 0, IsBatchAuto) Then

                        lblGXName = o.Gx.FGXName '提取工序名
                        lbl_FQtyDD = m.FQtyDD
                        ' lbl_FQtyDD ends up holding the plan-quantity text box value.
                        lbl_FQtyDD = parent.txt_FQtyJH.Text '提取计划数
                        Dim FActionTime = GetDBDateTime(MyEnv.oConn)
                        Dim vRow = 0
                        Dim t_Emp As New Tbl.T_Emp(0, timeItem.FEmpCode, True)

                        If timeItem.FJTNumber Is Nothing Then timeItem.FJTNumber = t_Emp.FJTNumber
                        timeItem.FJTNumber = pStep.Check_Emp_Next_FJTNumber(timeItem.FEmpCode, timeItem.FJTNumber, FAction)
                        If FAction = EGxState.Complete Then
                            ' A short completion only raises a warning; the save still goes ahead.
                            Dim saveZeroItem = timeItem.IsZeroHour_GxHour_FHourSJ(GetDBDateTime(MyEnv.oConn))
                            If saveZeroItem Then
                                Toast.ShowWarning("实际工时低于36秒将不统计工时", 4000, True)
                            End If
                        End If

                        Dim FQtyLP As Double = 0
                        Dim tGxTimePrev As Tbl.T_GxTime = timeItem.GetPrevGxCompleteItem()
                        ' With no previous completed step, the default for any action is plan
                        ' minus moved, floored at 0. With one, a non-start action keeps 0.
                        If tGxTimePrev IsNot Nothing Then
                            If parent._customSet IsNot Nothing AndAlso parent._customSet.IsLinkPrevGx("FEntryText3") Then timeItem.FEntryText3 = tGxTimePrev.FEntryText3 '上道工是()转移单

                            ' A start takes the previous step's completed quantity (JZFQTY) of the
                            ' first selected row when one is present. Otherwise it takes the plan
                            ' minus the quantity already moved, floored at 0. For example, plan 100
                            ' and moved 30 give 70; moved 120 gives 0.
                            If FAction = EGxState.Start Then
                                If vecUncompleted IsNot Nothing AndAlso vecUncompleted.List.Count > 0 AndAlso vecUncompleted.List(0).Dict("JZFQTY").ToString <> "" Then
                                    FQtyLP = vecUncompleted.List(0).Dbl("JZFQTY") '上道工是()完成数
                                Else
                                    FQtyLP = Math.Max(o.FQtyJH - o.FQtyLP, 0) '注射单分录流转数少于计划数时，数量默认值取计划数和流转数的差值；否则取0
                                End If
                            End If

                        Else
                            FQtyLP = Math.Max(o.FQtyJH - o.FQtyLP, 0)
                        End If

                        ' The scan may hold several bill numbers separated by line breaks. A
                        ' trailing break yields an empty piece, which the loop skips.
                        Dim vdtBillNo() As String = Split(timeItem.FBillNo, vbCrLf)
                        Dim sbillno As String
                        Dim In_FQtyLP As Integer, In_FEntryText3 As String, In_Fmodel As String, In_Fname As String, In_FSubGroup As String, In_FJTNumber As String
                        ' The first selected row overrides timeItem's transfer number, model,
                        ' name, subgroup and machine, and this runs after the previous-step link,
                        ' so the row's values win. With no selection, sbillno stays Nothing and
                        ' In_FQtyLP stays 0.
                        If vecUncompleted Is Nothing OrElse vecUncompleted.List.Count = 0 Then
                            sbillno = Nothing
                        Else
                            sbillno = vecUncompleted.List(0).Dict("fbillno").ToString
                            In_FQtyLP = vecUncompleted.List(0).Int("fqtyLP")
                            In_FEntryText3 = vecUncompleted.List(0).Dict("FEntryText3").ToString
                            In_Fmodel = vecUncompleted.List(0).Dict("Fmodel").ToString
                            In_Fname = vecUncompleted.List(0).Dict("Fname").ToString
                            In_FSubGroup = vecUncompleted.List(0).Dict("FSubGroup").ToString
                            In_FJTNumber = vecUncompleted.List(0).Dict("FJTNumber").ToString
                            timeItem.FEntryText3 = In_FEntryText3
                            timeItem.Fmodel = In_Fmodel
                            timeItem.Fname = In_Fname
                            timeItem.FSubGroup = In_FSubGroup
                            timeItem.FJTNumber = In_FJTNumber

                        End If

                        For Each billNo As String In vdtBillNo
                            If billNo = "" Then Continue For
                            ' Saves one record per bill number, all sharing FActionTime. vRow is
                            ' then used to rewrite that grid row.
                            Dim new_Dict = pStep._SaveOne(pStep.vsContent, Nothing, In_FQtyLP, sbillno, timeItem, t_Emp, o.Gx.FGXName, timeItem.FEntryText3, billNo, FQtyLP, FActionTime, vRow, presetValue)
                            ScanRes = True
                            If FAction = EGxState.Complete Then
                                ' With the confirm setting on, completion is not confirmed here.
                                ' Otherwise ConfirmCompleted runs now, and if it fails ScanRes
                                ' becomes False; this method does not undo the saved time record.
                                If Tbl.T_GxTime.FGxTimeCompletedConfirm Then
                                Else
                                    Dim entryMX = pStep.ConfirmCompleted(o, timeItem, timeItem.FJTNumber, timeItem.FEntryText3, FActionTime, presetValue, -1)
                                    If entryMX IsNot Nothing Then
                                        modPubFunc.PlayWavSound(PlayWavTag.红包)
                                        new_Dict.Item("FIDWG") = entryMX.FID
                                        ' The grid shows the first selected row's quantity, not
                                        ' entryMX's.
                                        new_Dict.Item("FQtyLP") = In_FQtyLP
                                        DBGridUtil.SetGridRowData(pStep.vsContent, vRow, new_Dict)
                                        If refreshStartPause Then parent.stepStart.LoadData() : parent.stepPause.LoadData()
                                    Else
                                        ScanRes = False
                                    End If
                                End If
                            Else
                                If refreshStartPause Then
                                    ' After a non-complete action, the action of the prior open
                                    ' record decides which list refreshes. A start also restarts
                                    ' the office-work timer.
                                    Dim tUncompleted As Tbl.T_GxTime = timeItem.GetPrevLast_Uncompleted(new_Dict.Int("FID"))
                                    If tUncompleted IsNot Nothing Then parent.RefreshData(tUncompleted.FAction)
                                End If
                                If FAction = EGxState.Start Then parent.ReStartTimer_OfficeWork(True)
                                modPubFunc.PlayWavSound(PlayWavTag.铃)
                            End If
                            parent.txt_FQtyLP3.Text = CStr(In_FQtyLP)


                            txtscanzj = String.Empty
                        Next
                    End If


                End If
            Else
                If timeItem.FGXCode = "GX.002" And vecUncompleted Is Nothing Then
                    Return True
                End If
                Dim vdtBillNo() As String = Split(timeItem.FBillNo, vbCrLf)
                For Each billNo As String In vdtBillNo
                    If billNo = "" Then Continue For
                    ' Per-bill path: each bill loads its own flow. A bill missing the step stops
                    ' the loop with False, and bills already saved earlier in the loop stay saved.
                    Dim m = New Tbl.ICMakeFlow(billNo, MyEnv.oConn)
                    Dim o = Tbl.ICMakeFlowEntry.Get_FEntryID_GX_FQtyJH_FQtyLP(m.FInterID, timeItem.FGXCode)
                    If o Is Nothing Then
                        modPubFunc.PlayWavSound(PlayWavTag.撤销)
                        Dim sErr = $"当前流程单 {billNo} 无 {timeItem.FGXCode} 工序"
                        If IsBatchAuto Then
                            Toast.ShowError(sErr, 5000, True)
                        Else
                            FrmRlt.ShowDialog(sErr)
                        End If

                        txtscanzj = String.Empty
                        Return False
                    Else
                        Dim index As Integer = -1
                        If pStep._CheckPrevUncompleted(Nothing, timeItem, o.Gx.FGXName, timeItem.FJTNumber, index, 0, IsBatchAuto) Then

                            Dim FQtyDD As Integer = m.FQtyDD

                            lblGXName = o.Gx.FGXName '提取工序名
                            lbl_FQtyDD = FQtyDD
                            Dim FActionTime = GetDBDateTime(MyEnv.oConn)
                            Dim vRow = 0
                            Dim t_Emp As New Tbl.T_Emp(0, timeItem.FEmpCode, True)

                            If timeItem.FJTNumber Is Nothing Then timeItem.FJTNumber = t_Emp.FJTNumber
                            timeItem.FJTNumber = pStep.Check_Emp_Next_FJTNumber(timeItem.FEmpCode, timeItem.FJTNumber, FAction)
                            If FAction = EGxState.Complete Then
                                Dim saveZeroItem = timeItem.IsZeroHour_GxHour_FHourSJ(FActionTime)
                                If saveZeroItem Then
                                    Toast.ShowWarning("实际工时低于36秒将不统计工时", 4000, True)
                                End If
                            End If

                            Dim FQtyLP As Double = 0
                            Dim tGxTimePrev As Tbl.T_GxTime = timeItem.GetPrevGxCompleteItem()
                            If tGxTimePrev IsNot Nothing Then
                                If parent._customSet IsNot Nothing AndAlso parent._customSet.IsLinkPrevGx("FEntryText3") Then timeItem.FEntryText3 = tGxTimePrev.FEntryText3 '上道工是()转移单

                                ' Here the start quantity comes from the flow's detail records for
                                ' this step rather than from the selection.
                                If FAction = EGxState.Start Then FQtyLP = Tbl.ICMakeFlowEntryMX.Get_FQtyLP(m.FInterID, timeItem.FGXCode) '上道工是()完成数
                            Else
                                FQtyLP = Math.Max(o.FQtyJH - o.FQtyLP, 0) '注射单分录流转数少于计划数时，数量默认值取计划数和流转数的差值；否则取0
                            End If

                            Dim JZFQty As String
                            If vecUncompleted Is Nothing OrElse vecUncompleted.List.Count = 0 Then
                                JZFQty = Nothing
                            Else
                                ' The first selected row's JZFqty is read as an integer and passed
                                ' to the save as text. With no selection, Nothing is passed.
                                JZFQty = vecUncompleted.List(0).Int("JZFqty")
                            End If
                            Dim new_Dict = New Dictionary

                            new_Dict = pStep._SaveOne(pStep.vsContent, Nothing, JZFQty, Nothing, timeItem, t_Emp, o.Gx.FGXName, timeItem.FEntryText3, billNo, FQtyLP, FActionTime, vRow, presetValue)
                            ScanRes = True
                            If FAction = EGxState.Complete Then
                                If Tbl.T_GxTime.FGxTimeCompletedConfirm Then
                                Else
                                    Dim entryMX = pStep.ConfirmCompleted(o, timeItem, timeItem.FJTNumber, timeItem.FEntryText3, FActionTime, presetValue, -1)
                                    If entryMX IsNot Nothing Then
                                        modPubFunc.PlayWavSound(PlayWavTag.红包)
                                        new_Dict.Item("FIDWG") = entryMX.FID
                                        ' Unlike the selection path, this path shows entryMX's own
                                        ' FQtyLP in the grid.
                                        new_Dict.Item("FQtyLP") = entryMX.FQtyLP
                                        DBGridUtil.SetGridRowData(pStep.vsContent, vRow, new_Dict)
                                        If refreshStartPause Then parent.stepStart.LoadData() : parent.stepPause.LoadData()
                                    Else
                                        ScanRes = False
                                    End If
                                End If
                            Else
                                If refreshStartPause Then
                                    Dim tUncompleted As Tbl.T_GxTime = timeItem.GetPrevLast_Uncompleted(new_Dict.Int("FID"))
                                    If tUncompleted IsNot Nothing Then parent.RefreshData(tUncompleted.FAction)
                                End If
                                If FAction = EGxState.Start Then parent.ReStartTimer_OfficeWork(True)
                                modPubFunc.PlayWavSound(PlayWavTag.铃)
                            End If
                        End If

                        txtscanzj = String.Empty

                    End If
                Next
            End If

        End If
        ' Reached after either path saves, after a failed previous-step check, or when timeItem
        ' has no step code.
        Return False

    End Function

End Class
