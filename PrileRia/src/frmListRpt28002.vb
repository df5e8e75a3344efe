' Shows a configurable report list: the report key in m_FClassTypeID selects the report
' definition, the filter panel's fields and the grid's column set, and the grid is filled by
' running the report SQL with the chosen filter merged in. InitData must run after m_FClassTypeID
' is set, because it loads m_oListPara and m_ColSet, which LoadData, the grid handlers and the
' print actions all read. RefreshData is the shared entry for the OK button, the refresh menu item
' and Enter in the search box. LoadData applies the search text as a recordset filter, can group
' rows by a chosen column, appends a totals row and hands the rows to SetGridData. The SQL it runs
' is kept in gDictSysICProp so that F2 can show it.
Option Strict Off
Option Explicit On
Imports BFO
Imports BFO.Vb
Imports BFO.Mdl
Imports BFO.Utils
Imports BFO.IO
Imports BFO.Forms
Imports BFO.Expression
Imports BFO.Common
Imports BFO.Const
Imports BFO.Ach
Imports BFO.Tbl
Imports BFO.Cfg
Imports BFO.QY
Imports BFO.Roles
Imports JYPublicBase
Imports JYPublicBase.modBillFunc
Imports JYExcExpImp
Imports JYExcExpImp.ExcelUtil
Friend Class frmListRpt28002
	Inherits System.Windows.Forms.Form
	
	
	''' <summary>
	''' Column definitions for the grid; InitForm may change FRepHide on these entries by access
	''' right, so every later use sees the adjusted hide flags.
	''' </summary>
	Dim m_ColSet As List(Of T_TblListTitle)
	''' <summary>
	''' Public so the caller can set the report key before calling InitData; it also keys the
	''' filter, column settings and print class type.
	''' </summary>
	Public m_FClassTypeID As Integer
	''' <summary>
	''' The T_Tbllist record for this report, used for the caption and passed to GetDataSqlByIDA to
	''' build the report SQL.
	''' </summary>
	Dim m_oListPara As Dictionary
	
	
	Private Sub frmListRpt28002_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown

        If e.KeyCode = Keys.F2 Then
            Dim strLastSql As String
            ' LoadData stores the SQL under FLastExeSql; before any load the value is empty and F2
            ' does nothing.
            strLastSql = gDictSysICProp.Txt("FLastExeSql")
            If Not String.IsNullOrEmpty(strLastSql) Then
                FrmRlt.ShowDialog(strLastSql)
            End If
        End If
	End Sub
	
	
	Private Sub pctFilter1_CmdItemButtonClick(ByVal sender As Object, ByVal e As PctFilter.TTag) Handles pctFilter1.CmdItemButtonClick
		Dim oDict As Dictionary
		Dim oTblSel As T_Select
        ' A Nothing result means no selection was made, and the item's text stays unchanged.
        oDict = g_oSel.ShowSelect(e.FCtrlSel, GetDBConn(), GetDbConnLoc(), Nothing, False, 0, "", g_UserID, 0, Nothing, Nothing)
		If oDict Is Nothing = False Then
			oTblSel = New T_Select(e.FCtrlSel)
			' The selection definition is loaded only to learn which field of the returned record
			' holds the code written into the filter item.
			oTblSel.LoadLoc(GetDbConnLoc())
			e.txtItem.Text = oDict.Txt(oTblSel.FSelCodeName)
		End If
	End Sub

    Private Sub pctFilter1_OKButtonClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles pctFilter1.OKButtonClick
        RefreshData()
    End Sub
    Public Sub InitData(Optional ByRef oFilter As Dictionary = Nothing)

        ' The key is an Integer, so only digits are concatenated into this SQL.
        m_oListPara = DBUtil.PackageRecord(GetDbConnLoc(), "select * from T_Tbllist where frepkey='" & m_FClassTypeID & "'")
        Me.Text = m_oListPara.Txt("FRepName") & "         -          " & MyEnv.oConn.Properties.AcctName & "      -      " & CType(MyEnv.CurrentUser, T_User).FName
        vsContent.EditModePermanent = False
        pctFilter1.SetUseDate()
        ' The filter panel is built before InitForm, and any default filter passed in is handed
        ' through to it.
        pctFilter1.InitFilter(m_FClassTypeID, GetDbConnLoc(), "T_TblFilter", gDictSysICProp, oFilter)
        Call InitForm()
        ' Loads at once only when FRptShowDataOpen is 1 and this key is absent from
        ' FDefaultNoShowObjList; the brackets make key 5 look for "[5]", so "[15]" does not match.
        If Val(gDictSysICProp.Item("FRptShowDataOpen")) = 1 And InStr(1, gDictSysICProp.Txt("FDefaultNoShowObjList"), "[" & m_FClassTypeID & "]") = 0 Then
            Call RefreshData()
        End If

    End Sub

    Private Sub ActBar_ClickEvent(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.ToolStripItemClickedEventArgs) Handles ToolStrip1.ItemClicked, mnulistset.DropDownItemClicked
        ' Clicks that ControlUtil reports as ignorable run no action.
        If ControlUtil.IsMenuIgnoreItemClicked(eventArgs) Then Exit Sub
        CallButtonClick(eventArgs.ClickedItem)
    End Sub
    Private Sub CallButtonClick(ByVal tool As ToolStripItem)
        ' Both the tool strip and the mnulistset drop-down route here, and items are matched by
        ' Name; the note and preview items both preview.
        Select Case tool.Name
            Case mnurefresh.Name
                Call RefreshData()
            Case mnuexport.Name
                Call ExportData()
            Case mnugridset.Name
                Call SetListHide()
            Case mnunoteset.Name
                Call NoteSet()
            Case mnunote.Name, mnupreview.Name
                Call PreviewBill()
            Case mnuexit.Name
                Me.Close()
        End Select
    End Sub

    Private Sub SetListHide()

        ' Any error while creating or showing the settings window is reported in a message box.
        On Error GoTo Err_

        Dim oSetForm As ITOPGUISelfSet
        oSetForm = ReflectionUtil.CreateTOPGUISelfSet
        oSetForm.ShowGuiSet(MyEnv, TGUISetType.gstListTitleSet, m_FClassTypeID)
        Me.Cursor = Cursors.Arrow
        Exit Sub
Err_:
        MsgBox(Err.Description)

    End Sub
    Private Sub PreviewBill()
        Dim strSel As String
        Dim oPrint As ISYNotePrintGRP
        Dim oPara As ISYNotePrintGRP.Para

        ' The FItemID of the active row becomes the inter ID of the bill to print.
        strSel = vsContent.Int("FItemID", vsContent.ActiveRow)

        oPrint = ReflectionUtil.CreateSYNotePrintGRP()
        Dim lngClassTypeID As Integer

        ' The mapped class type is used as both FClassTypeID and FTranType of the print
        ' parameters.
        lngClassTypeID = GetCompat_FClassTypeID(m_FClassTypeID)

        oPara = New ISYNotePrintGRP.Para() With {
            .FClassTypeID = lngClassTypeID,
            .FTranType = lngClassTypeID,
            .FInterID = strSel
        }
        ' PrintInit must run before PrintBill so the printer knows which bill to use.
        oPrint.PrintInit(MyEnv, oPara)
        oPrint.PrintBill(False)
    End Sub

    Private Sub NoteSet()
        Dim strSel As String
        Dim oPrint As ISYNotePrintGRP
        Dim oPara As ISYNotePrintGRP.Para
        Dim lngClassTypeID As Integer

        ' Same setup as PreviewBill, but it opens the note layout setup instead of printing.
        strSel = vsContent.Int("FItemID", vsContent.ActiveRow)

        oPrint = ReflectionUtil.CreateSYNotePrintGRP()
        lngClassTypeID = GetCompat_FClassTypeID(m_FClassTypeID)

        oPara = New ISYNotePrintGRP.Para() With {
            .FClassTypeID = lngClassTypeID,
            .FTranType = lngClassTypeID,
            .FInterID = strSel
        }
        oPrint.PrintInit(MyEnv, oPara)
        oPrint.NoteSetup()

    End Sub
    Public Sub RefreshData()
        Dim oDictFilter As Dictionary
        ' When the panel returns Nothing, the grid is left as it is.
        oDictFilter = pctFilter1.GetFilterData
        If oDictFilter Is Nothing = False Then Call LoadData(oDictFilter)
    End Sub

    Private Sub InitForm()

        m_ColSet = GetTblListGui(m_FClassTypeID)

        '获取表头信息
        cmbsumcol.Items.Clear()
        ' The empty first entry means no grouping; LoadData skips grouping when the selected value
        ' is empty.
        cmbsumcol.Items.Add(New Item(Of String)(String.Empty, String.Empty))
        Dim j As Integer
        Dim bAmtView As Boolean
        Dim bConsignAmtView As Boolean
        ' Rights are checked once; only columns still visible are touched, so a column hidden in
        ' the settings stays hidden even when the user has the right.
        bAmtView = CheckAccessRight(GetDBConn(), "SYERP", "Public", "AmountView", "")
        bConsignAmtView = CheckAccessRight(GetDBConn(), "SYERP", "Public", "ConsignAmountView", "")

        For j = 0 To m_ColSet.Count - 1
            With m_ColSet.Item(j)
                If .FRepHide = 0 Then
                    ' The right key is compared case-insensitively, so "amountview" also matches.
                    If UCase(.FRightKey) = UCase("AmountView") Then
                        If Not bAmtView Then
                            .FRepHide = 1
                        Else
                            .FRepHide = 0
                        End If
                    End If
                End If
                If .FRepHide = 0 Then
                    If UCase(.FRightKey) = UCase("ConsignAmountView") Then
                        If Not bConsignAmtView Then
                            .FRepHide = 1
                        Else
                            .FRepHide = 0
                        End If
                    End If
                End If
                ' Only visible columns are offered for grouping, showing FRepCap and carrying
                ' FRepFld as the value.
                If .FRepHide = 0 Then
                    cmbsumcol.Items.Add(New Item(Of String)(.FRepCap, .FRepFld))
                End If
            End With
        Next


        ' The grid is built after the hide flags are adjusted, so columns hidden by right never
        ' appear.
        Call InitEntry()
    End Sub
    Private Sub InitEntry()

        DBGridUtil.SetGridRowsHeigh(vsContent, gDictSysICProp, True)
        '初始化Grid布局
        vsContent.MaxRows = 0
        DBGridUtil.SetGridColsInit(vsContent, m_ColSet, False)

    End Sub

    Private Sub LoadData(ByRef oDictFilter As Dictionary)


        On Error GoTo ErrHandle
        Dim strSql As String
        Dim strAndSql As String
        Dim rs As ADODB.Recordset
        strSql = GetDataSqlByIDA(MyEnv, EIDAType.gidaRepList, m_FClassTypeID, "FRepSql", ESqlType.gstFull, m_oListPara)
        strSql = pctFilter1.ParseSqlCondInfo(oDictFilter, strSql)
        ' Stored before execution, so F2 shows the SQL even when it fails.
        gDictSysICProp.Item("FLastExeSql") = strSql
        rs = GetDBConn.Execute(strSql)

        '添加搜索处理
        strAndSql = ""
        ' Each text-type field, plus adBinary, that is also a grid column adds an OR clause;
        ' fields FName and FNumber with search "ab" give " or FName like '%ab%' or FNumber like
        ' '%ab%'".
        If txtss.Text <> "" Then '开始搜索过虑语句
            For Each fldItem As ADODB.Field In rs.Fields
                Select Case fldItem.Type
                    Case ADODB.DataTypeEnum.adVarChar, ADODB.DataTypeEnum.adLongVarChar, ADODB.DataTypeEnum.adVarWChar, _
                         ADODB.DataTypeEnum.adLongVarWChar, ADODB.DataTypeEnum.adWChar, ADODB.DataTypeEnum.adChar, _
                         ADODB.DataTypeEnum.adBinary
                        If GetColOrder(vsContent, fldItem.Name) > 0 Then
                            strAndSql = strAndSql & " or " & fldItem.Name & " like '%" & ADODB.Recordset.ValidLike(txtss.Text) & "%'"
                        End If
                End Select
            Next
        End If
        If strAndSql <> "" Then
            ' Mid from position 4 drops the leading " or", leaving " FName like ..." as the
            ' filter.
            rs.Filter = Mid(strAndSql, 4)
        End If


        '处理分级汇总
        Dim oVect As Vector
        Dim oCmbItem As Item(Of String)
        oCmbItem = cmbsumcol.SelectedItem
        Dim ayList As List(Of String)
        ayList = T_TblListTitle.GetColSumFldList(m_ColSet, Nothing, Nothing)
        ' Grouping runs only when a non-empty grouping column is selected and some column has
        ' sums; the recordset is sorted by that field first, and the checked state of chkonlysum
        ' (1 when checked) is passed on.
        If Not oCmbItem Is Nothing AndAlso oCmbItem.Value <> String.Empty AndAlso ayList.Count > 0 Then
            rs.Sort = oCmbItem.Value
            oVect = PackageRecordsetEx(oDictFilter, rs)
            oVect = PackageRecordsetByVect(oVect, oCmbItem.Value, CInt(chkonlysum.CheckState), ayList, "", m_FClassTypeID)
        Else
            oVect = PackageRecordsetEx(oDictFilter, rs)
        End If
        ' The recordset is released once its rows have been copied into dictionaries.
        DBUtil.DisposeRecordset(rs)
        Call SetGridData(vsContent, oVect, m_ColSet)

        oVect.Clear()
        Exit Sub

ErrHandle:
        ' Any error in loading is shown in a message box and the recordset is released.
        MsgBox(Err.Description, MsgBoxStyle.OkOnly, "信息提示")
        DBUtil.DisposeRecordset(rs)
    End Sub


    ''' <summary>
    ''' Copies each row into a dictionary and sums every column whose FRepSum is 1 through Val, so
    ''' rows with 3 and "4" total 7 and text that is not numeric counts as 0.
    ''' </summary>
    Private Function PackageRecordsetEx(ByVal oDictFilter As Dictionary, ByVal rs As ADODB.Recordset) As Vector
        Dim I As Integer
        Dim strColName As String
        Dim oDict As Dictionary
        Dim oTotal As New Dictionary

        Dim oRecordVect As New Vector

        Dim lastColSeq As List(Of Integer)
        lastColSeq = Nothing    '初次调用PackageRecord(), 需要从记录集取得列序列, 以后则复用这个列序列

        Do While Not rs.EOF
            oDict = DBUtil.PackageRecord(rs, lastColSeq)
            For I = 0 To m_ColSet.Count - 1
                With m_ColSet.Item(I)
                    If .FRepSum = 1 Then
                        strColName = .FRepFld
                        Dim v As Object = Nothing
                        ' A sum column absent from the record is skipped rather than added as 0.
                        If oDict.Lookup(strColName, v) Then
                            If oTotal.Lookup(strColName) = False Then
                                oTotal.Item(strColName) = Val(v)
                            Else
                                oTotal.Item(strColName) = Val(oTotal.Item(strColName)) + Val(v)
                            End If
                        End If
                    End If
                End With
            Next
            oRecordVect.Add(oDict)
            rs.MoveNext()
        Loop
        ' The totals row is always appended, even when there are no rows, marked by FSumSort 101
        ' with the caption "合计" in FQY.
        oTotal.Item("FSumSort") = 101
        oTotal.Item("FQY") = "合计"
        oRecordVect.Add(oTotal)

        Return oRecordVect

    End Function

    Private Sub txtss_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtss.KeyDown
        If e.KeyCode = Keys.Enter Then
            Call RefreshData()
        End If
    End Sub

    ''' <summary>
    ''' Column moves and width changes are saved for this report through the helpers, using
    ''' m_ColSet.
    ''' </summary>
    Private Sub vsContent_BeforeColMove(ByVal sender As System.Object, ByVal e As AxFPUSpreadADO._DSpreadEvents_BeforeColMoveEvent) Handles vsContent.BeforeColMove
        SetTblListGuiColMove(vsContent, m_FClassTypeID, m_ColSet, e)
    End Sub

    Private Sub vsContent_ColWidthChange(ByVal sender As System.Object, ByVal e As AxFPUSpreadADO._DSpreadEvents_ColWidthChangeEvent) Handles vsContent.ColWidthChange
        SetTblListGuiColWidth(vsContent, m_FClassTypeID, m_ColSet, e)
    End Sub

    ''' <summary>
    ''' Created on first use and then kept, so later header sorts reuse the same sorter.
    ''' </summary>
    Private m_RowSorter As DBGridUtil.RowSorter
    Private Sub vsContent_DblClick(ByVal eventSender As System.Object, ByVal eventArgs As AxFPUSpreadADO._DSpreadEvents_DblClickEvent) Handles vsContent.DblClick
        With eventArgs
            ' Only a double-click on the header row (Row 0 or less) offers the column actions.
            If .Row <= 0 Then
                Dim iOpt As Integer
                Dim vList As Vector
                iOpt = InputUtil.ToInt(InputBox("请选择操作方式：0 - 当前列排序，1 - 当前列显示小计，2 - 当前列仅显示小计，3 - 当前列显示重复记录，4 - 当前列显示不重复记录。", "信息提示", CStr(0)))
                ' Answers outside 0 to 4 do nothing.
                If iOpt = 0 Then

                    '行排序
                    If m_RowSorter Is Nothing Then m_RowSorter = New DBGridUtil.RowSorter

                    m_RowSorter.Sort(eventSender, .Col)
                ElseIf (iOpt = 1) Or (iOpt = 2) Then
                    Dim ayList As List(Of String)

                    '取出汇总的行，避免参加后续的排序
                    DBGridUtil.RemoveGridSumLine(vsContent)
                    ayList = T_TblListTitle.GetColSumFldList(m_ColSet, Nothing, Nothing)
                    If ayList.Count > 0 Then
                        ' Option 2 passes 1 to show only the subtotals; option 1 passes 0.
                        vList = PackageRecordsetByGrid(vsContent, .Col, If(iOpt = 2, 1, 0), ayList)
                        SetGridData(vsContent, vList, m_ColSet)
                    Else
                        MsgBox("请通过表格设置合计栏目。", , "信息提示")
                    End If
                ElseIf (iOpt = 3) Or (iOpt = 4) Then
                    ' Option 4 passes 1 to keep distinct values; option 3 passes 0 to show
                    ' repeated ones.
                    SetGridData(vsContent, GetDblColTextVect(vsContent, .Col, If(iOpt = 4, 1, 0)), m_ColSet)
                End If
            End If
        End With
    End Sub

    Private Sub ExportData()
        ' The form caption, which holds the report, account and user names, is used as the export
        ' title.
        ExcelUtil.Export(vsContent, Me.Text)
    End Sub

    Private Sub vsContent_KeyDownEvent(ByVal eventSender As System.Object, ByVal eventArgs As AxFPUSpreadADO.CellKeyEventArgs) Handles vsContent.KeyDownEvent
        With eventArgs
            Select Case .KeyCode
                Case System.Windows.Forms.Keys.F3

                Case System.Windows.Forms.Keys.F6   '查阅条码源单
                    ' F6 is the only key here with an action.
                    Call JYPublicBase.modBillFunc.SetGridCellF6(vsContent, eventArgs)
                Case System.Windows.Forms.Keys.F7

                Case System.Windows.Forms.Keys.F8

                Case System.Windows.Forms.Keys.F12

                Case System.Windows.Forms.Keys.F4

                Case System.Windows.Forms.Keys.F5

            End Select
        End With
    End Sub

    Private Sub frmListRpt28002_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Applies the shared form setup when the form loads.
        ControlUtil.InitForm(Me)
    End Sub
End Class
