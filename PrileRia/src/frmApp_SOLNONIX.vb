''' <summary>
''' Lists the material feed log rows whose JobRevision equals the given bill number and lets the
''' operator confirm each row by scanning. A barcode in txtss plus a scanned station marks the
''' matching row as scanned in the database and in the grid. Once every row is scanned, the dialog
''' closes with OK. A scan that matches nothing locks scanning until the administrator's key is
''' entered. Grid buttons for continuing and changing material also require that key and write
''' straight to the log.
''' </summary>
Public Class frmApp_SOLNONIX

    Private ReadOnly env As BFO.Env
    Private ReadOnly FBillNo As String
    Private ReadOnly m_ColSet As List(Of BFO.Tbl.T_TblListTitle)
    ''' <summary>
    ''' Set after a scan that matches no row. Only a correct key entered in ScanItem clears it.
    ''' </summary>
    Private isLock As Boolean = False

    ''' <summary>
    ''' Stored in XRXFDLog.FTPStatus. Any value other than 1 or 2 is shown as not scanned.
    ''' </summary>
    Friend Enum ETPType As Integer
        None = 0
        Scan = 1
        Extend = 2
    End Enum

    Public Sub New(ByVal env As BFO.Env,
                   ByVal FBillNo As String)
        ' 此调用是设计器所必需的。
        InitializeComponent()
        Me.env = env
        Me.FBillNo = FBillNo

        Dim vt As New List(Of BFO.Tbl.T_TblListTitle)
        Dim Add =
            Sub(ByVal FRepIndex As Integer,
                ByVal FRepFld As String,
                ByVal FRepCap As String,
                ByVal FRepWid As Integer,
                ByVal FRepType As Integer,
                ByVal FRepHide As Integer)
                Dim t As New BFO.Tbl.T_TblListTitle With {
                    .FRepIndex = FRepIndex,
                    .FRepFld = FRepFld,
                    .FRepCap = FRepCap,
                    .FRepWid = FRepWid,
                    .FRepType = FRepType,
                    .FRepHide = FRepHide
                }
                vt.Add(t)
            End Sub

        ' FID and FTPStatus are hidden but still filled, since scanning and the buttons look rows
        ' up by them.
        Add(1, "FID", "内码", 0, 3, 1)

        Add(10, "FNumber", "物料代码", 2, 200, 0)
        Add(20, "FName", "物料名称", 2, 200, 0)
        Add(30, "fsSetPos", "站位", 2, 200, 0)
        Add(40, "FTPStatus", "状态", 0, 3, 1)
        Add(50, "FTPStatusName", "状态", 2, 200, 0)
        Add(60, "FChangeItem", "换料", 2, 7, 0)
        Add(70, "FContinueItem", "接料", 2, 7, 0)
        Dim ColsSet_Init As New BFO.Ctl.PopGridColsInit(vsContent, vt)

        vsContent.OperationMode = FPUSpreadADO.OperationModeConstants.OperationModeNormal
        vsContent.EditModePermanent = False '否则单元格的内容在没有编辑时也可以点击
        ' Every column is locked, so the grid cannot be typed into. Status changes come only from
        ' scanning and the buttons.
        For c = 1 To vsContent.MaxCols
            vsContent.LockColumn(Col:=c, Lock:=True)
        Next

        BFO.DBGridUtil.SetGridRowsHeigh(vsContent, env.oDictSysICProp, True)

        BFO.DBGridUtil.SetGridColsInit(vsContent, vt, False)
        m_ColSet = vt

    End Sub

    ''' <summary>
    ''' Loads the full list with no keyword. It must be called after construction, because the
    ''' constructor only sets up the columns.
    ''' </summary>
    Friend Sub InitData()
        ReGetData()
    End Sub

    ''' <summary>
    ''' The unlock key is the system parameter FGXScanUnlockKey, set by the administrator; while it
    ''' is empty no key unlocks.
    ''' </summary>
    Private Function IsKey(ByVal key As String) As Boolean
        Dim setKey As String = env.oDictSysICProp.Txt("FGXScanUnlockKey")
        Return setKey <> "" AndAlso key = setKey
    End Function

    ''' <summary>
    ''' 搜索含有指定关健字的字符型字段所在的行
    ''' </summary>
    Private Function SearchStrColumn(ByVal fromTable As DataTable, ByVal keyword As String) As DataTable
        ' Builds one filter that ORs a LIKE test over every string column. For example, the
        ' keyword "A1" gives "FNumber like '%A1%' or FName like '%A1%' …". The matches go into an
        ' empty clone of the table. An empty keyword, or a table with no string columns, returns
        ' the input table itself.
        If Not String.IsNullOrEmpty(keyword) Then
            Dim strBuilder As New System.Text.StringBuilder()
            Dim strType As Type = GetType(String)
            For Each col As DataColumn In fromTable.Columns
                If col.DataType Is strType Then
                    If strBuilder.Length > 0 Then strBuilder.Append(" or ")
                    strBuilder.Append(String.Format("{0} like '%{1}%'", col.ColumnName, ADODB.Recordset.ValidLike(keyword)))
                End If
            Next
            If strBuilder.Length > 0 Then
                Dim dr() As DataRow = fromTable.Select(strBuilder.ToString())
                Dim dt As DataTable = fromTable.Clone()
                For Each row As DataRow In dr
                    dt.ImportRow(row)
                Next
                Return dt
            End If
        End If
        Return fromTable
    End Function

    Private Sub ReGetData(Optional keyword As String = "")
        vsContent.ClearRows()

        Dim col_FID = vsContent.GetColOrder("FID")
        Dim col_FNumber = vsContent.GetColOrder("FNumber")
        Dim col_FName = vsContent.GetColOrder("FName")
        Dim col_FTPStatus = vsContent.GetColOrder("FTPStatus")
        Dim col_FTPStatusName = vsContent.GetColOrder("FTPStatusName")
        Dim col_FsetPos = vsContent.GetColOrder("fsSetPos")

        Dim SQL As String
        ' The inner join on seqMemo = FNumber hides log rows whose seqMemo names no item. The
        ' fields are read by position below, so they must stay in this select order.
        SQL = String.Format("select a.FID,tic.FNumber,tic.FName,a.fsSetPos,a.FTPStatus from XRXFDLog a inner join t_icitem tic on tic.FNumber=a.seqMemo where a.JobRevision = '{0}' order by a.FID", If(FBillNo, "").Replace("'", "''"))
        Dim tbList As DataTable = env.oConn.Execute(SQL)
        tbList = SearchStrColumn(tbList, keyword)

        For Each drList As DataRow In tbList.Rows
            Dim iRow = vsContent.AddDataRow()
            vsContent.Row = iRow

            vsContent.Int(col_FID) = DBModule.IntD(drList, 0)
            vsContent.Txt(col_FNumber) = DBModule.TxtD(drList, 1)
            vsContent.Txt(col_FName) = DBModule.TxtD(drList, 2)
            vsContent.Txt(col_FsetPos) = DBModule.TxtD(drList, 3)

            Dim FTPStatus As Integer = DBModule.IntD(drList, 4)
            vsContent.Int(col_FTPStatus) = FTPStatus
            ' Only scanned rows turn green. Rows with continued material keep the default colour.
            Select Case FTPStatus
                Case ETPType.Scan
                    vsContent.Txt(col_FTPStatusName) = "已扫描"
                    vsContent.SetRowBackColor(iRow, System.Drawing.ColorTranslator.FromOle(BFO.DBGridUtil.BColor.Green_6_216_55), True)
                Case ETPType.Extend
                    vsContent.Txt(col_FTPStatusName) = "接料"
                Case Else
                    vsContent.Txt(col_FTPStatusName) = "未扫描"
            End Select


        Next


    End Sub

    ''' <summary>
    ''' 扫描物料
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub ScanItem()
        ' A correct key unlocks and goes on with this same scan. A wrong key leaves the form
        ' locked.
        If isLock Then
            Dim pwd As String = InputBox("请扫描密钥", "扫码输入")
            If IsKey(pwd) Then
                isLock = False
            Else
                BFO.Toast.ShowError("密钥错误")
                Return
            End If

        End If

        With vsContent
            If .MaxRows < 1 Then
                BFO.Toast.ShowError("没有需要扫描的数据")
                Return
            End If

            Dim putposition As String = InputBox("请扫描站位", "扫码输入")
            ' An empty answer starts the whole scan over through a fresh call, including the row
            ' check.
            If String.IsNullOrEmpty(putposition) Then
                BFO.Toast.ShowError("站位为空,请重新扫描")
                ScanItem()
                Return
            End If

            ' The item number is the second '/'-separated part when there are more than two parts,
            ' otherwise the first. For example, "B01/MAT-7/200" gives "MAT-7", and "MAT-7/200"
            ' gives "MAT-7". An empty box ends the scan with no message after the station prompt.
            Dim FBatchNo As String = txtss.Text
            If String.IsNullOrEmpty(FBatchNo) Then Return
            Dim inArray() As String = FBatchNo.Split("/"c)
            Dim strFNumber As String = String.Empty
            If inArray.Length > 2 Then
                strFNumber = inArray(1)
            Else
                strFNumber = inArray(0)
            End If


            Dim col_FNumber = vsContent.GetColOrder("FNumber")
            Dim col_FID = vsContent.GetColOrder("FID")
            Dim col_FTPStatus = vsContent.GetColOrder("FTPStatus")
            Dim col_FTPStatusName = vsContent.GetColOrder("FTPStatusName")
            Dim col_FsetPos = vsContent.GetColOrder("fsSetPos")
            Dim maxRow As Integer = .MaxRows
            For r As Integer = 1 To maxRow
                vsContent.Row = r
                ' The item number is compared without regard to case, while the station must match
                ' exactly. Only the first matching row is updated, even if it was already scanned.
                If vsContent.Txt(col_FNumber).ToLower = strFNumber.ToLower AndAlso vsContent.Txt(col_FsetPos) = putposition Then
                    vsContent.SetActiveCell(col_FNumber, r)

                    Dim FID As Integer = vsContent.Int(col_FID)
                    Dim ub As New BFO.DBUtil.UpdateBuilder("XRXFDLog")
                    Dim FTPStatus As Integer = ETPType.Scan '扫描
                    ub.Set.Num("FTPStatus", FTPStatus)
                    ub.Where.Num("FID", FID)
                    ' The grid and the success message change only when exactly one log row was
                    ' updated.
                    Dim cnt As Integer = env.oConn.ExecuteNonQuery(ub.Where.ToSQL)
                    If cnt = 1 Then
                        vsContent.Int(col_FTPStatus) = FTPStatus
                        vsContent.Txt(col_FTPStatusName) = "已扫描"
                        vsContent.SetRowBackColor(r, System.Drawing.ColorTranslator.FromOle(BFO.DBGridUtil.BColor.Green_6_216_55), True)
                        BFO.Toast.ShowSuccess("执行成功")

                        '数据都扫描完了，自动关闭窗口
                        Dim scaCnt As Integer = 0
                        ' Only rows whose status is exactly Scan are counted. A single row marked
                        ' as continued material therefore keeps the dialog open.
                        Dim maxCnt As Integer = vsContent.MaxRows
                        For r1 As Integer = 1 To maxCnt
                            vsContent.Row = r1
                            If vsContent.Int(col_FTPStatus) = ETPType.Scan Then
                                scaCnt += 1
                            End If
                        Next

                        If scaCnt = vsContent.MaxRows Then
                            ' Setting DialogResult on a form shown with ShowDialog closes it and
                            ' returns OK.
                            Me.DialogResult = DialogResult.OK
                        End If

                    Else
                        BFO.Toast.ShowError("执行失败")
                    End If
                    Return

                End If
            Next

            ' Reaching here means no row matched both the item and the station.
            isLock = True
            BFO.Toast.ShowError("未找到匹配项，已锁定，请联系管理员进行解锁")
        End With

    End Sub

    Private Sub txtss_KeyDown(sender As Object, e As KeyEventArgs) Handles txtss.KeyDown
        If e.KeyCode = Keys.Enter Then
            ' The box is emptied whatever the scan's outcome, ready for the next barcode.
            ScanItem()
            txtss.Text = String.Empty
        End If
    End Sub

    Private Sub vsContent_ButtonClicked(sender As Object, e As AxFPUSpreadADO._DSpreadEvents_ButtonClickedEvent) Handles vsContent.ButtonClicked
        Dim col As Integer = e.Col

        If col = vsContent.GetColOrder("FContinueItem") Then '点击了接料

            Dim Irow As Integer = e.Row
            vsContent.Row = Irow
            Dim FID = vsContent.Int("FID")
            ' The status is read from the database rather than the grid. A row still at None
            ' cannot be marked as continued material.
            Dim FTPStatus As Integer = env.oConn.ExecuteScalar($"select FTPStatus from XRXFDLog where FID={FID}")
            If FTPStatus = ETPType.None Then
                BFO.Toast.ShowError("该物料未扫描，无需接料")
                Return
            End If

            Dim ret As String = InputBox("请扫描密钥", "扫码输入")
            If IsKey(ret) Then

            Else
                BFO.Toast.ShowError("密钥错误")
                Return
            End If

            Dim ub As New BFO.DBUtil.UpdateBuilder("XRXFDLog")
            FTPStatus = ETPType.Extend '接料
            ub.Set.Num("FTPStatus", FTPStatus)
            ub.Where.Num("FID", FID)
            ' The grid row is changed in place without reloading the list.
            env.oConn.ExecuteNonQuery(ub.Where.ToSQL)
            vsContent.Int("FTPStatus") = FTPStatus
            vsContent.Txt("FTPStatusName") = "接料"


        ElseIf col = vsContent.GetColOrder("FChangeItem") Then '点击了换料
            Dim ret As String = InputBox("请扫描密钥", "扫码输入")
            If IsKey(ret) Then

            Else
                BFO.Toast.ShowError("密钥错误")
                Return
            End If

            Dim iRow As Integer = e.Row
            vsContent.Row = iRow

            ' Cancelling the picker leaves the row as it was. The new number goes into seqMemo,
            ' the column the list joins on, so the item name shown updates only on the next load.
            ' The status is left as it was.
            Dim dic As BFO.Dictionary = env.oSel.ShowSelect("SelItem", env.oConn, env.oConnLoc)
            If dic IsNot Nothing Then
                Dim FID As Integer = vsContent.Int("FID")
                Dim FNumber As String = dic.Txt("FNumber")
                Dim ub As New BFO.DBUtil.UpdateBuilder("XRXFDLog")
                ub.Set.Txt("seqMemo", FNumber)
                ub.Where.Num("FID", FID)
                env.oConn.ExecuteNonQuery(ub.Where.ToSQL)
                vsContent.Txt("FNumber") = FNumber
            End If
        End If


    End Sub

    Private Sub frmApp_SOLNONIX_Activated(sender As Object, e As EventArgs) Handles Me.Activated
        ' Keeps the focus in the scan box so that scanner input lands there each time the form is
        ' activated.
        txtss.Focus()
    End Sub
End Class
