Imports BFO

Partial Friend Class frmBillJXCEntryDTZT
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The chosen step (nextGx) and the steps before it (prevList), set by cmbgxChanged; the
    ''' complete grid colours and lists the previous steps' completions by it.
    ''' </summary>
    Friend m_T_Gx As T_Gx

    Partial Friend Class EntryStep
        ''' <summary>
        ''' The step of a scan that named none: the only candidate (the employee's open steps on the
        ''' bill, on a start also the employee's own steps), or the one picked among several. The
        ''' candidates' names are put in names.
        ''' </summary>
        Private Function Select_FGXCode(codes As List(Of String), names As List(Of String), FGXCode As String) As String
            If Not String.IsNullOrEmpty(FGXCode) OrElse codes.Count = 0 Then Return FGXCode
            Dim VectAll As New Vector
            For Each code As String In codes
                Dim dict1 As New Dictionary
                dict1("FNumber") = code
                dict1("FName") = CStr(MyEnv.oConn.ExecuteScalar("select FName from t_icitem where FNumber=@p0", code))
                names.Add(dict1.Txt("FName"))
                VectAll.Add(dict1)
            Next
            If codes.Count = 1 Then Return codes(0)
            Dim RowsTitle As New List(Of BFO.Tbl.T_TblListTitle)
            RowsTitle.Add(New BFO.Tbl.T_TblListTitle With {.FRepCap = "工序代码", .FRepFld = "FNumber", .FRepWid = 2})
            RowsTitle.Add(New BFO.Tbl.T_TblListTitle With {.FRepCap = "工序名称", .FRepFld = "FName", .FRepWid = 2})
            Dim dict As Dictionary = g_oSel.ShowSelectStaticVect("SelDTZTGX", "选择工序", VectAll, RowsTitle, Nothing)
            If dict Is Nothing Then Return FGXCode
            Return dict.Txt("FNumber")
        End Function
    End Class

#Region "扫描 暂停 完工"
    ''' <summary>
    ''' Enter in the pause box pauses the scanned step, as txtscan starts it.
    ''' </summary>
    Private Sub txtscan2_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtscan2.KeyDown
        ScanStepKeyDown(stepPause, txtscan2, lbl_FGXName2, lbl_FQtyDD2, e)
    End Sub

    ''' <summary>
    ''' Enter in the complete box completes the scanned step (ConfirmCompleted), as txtscan starts it.
    ''' </summary>
    Private Sub txtscan3_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtscan3.KeyDown
        ScanStepKeyDown(stepEnd, txtscan3, lbl_FGXName3, lbl_FQtyDD3, e)
    End Sub

    Private Sub ScanStepKeyDown(ByVal oStep As EntryStep, ByVal txt As TextBox, ByVal lblGXName As Label, ByVal lblQtyDD As Label, ByVal e As System.Windows.Forms.KeyEventArgs)
        On Error GoTo MErr
        Dim sWhere As String = String.Empty
        ' A blank or whitespace-only box ends handling for every key, not only Enter.
        If Trim(Replace(txt.Text, vbCrLf, "")) = "" Then
            Exit Sub
        End If
        If e.KeyCode = Keys.Enter Then
            CheckSteps()
            Dim gxTimeNew As New Tbl.T_GxTime
            oStep.ScanSaveOne(cmb_gx.Text, Nothing, txt.Text, txtEmpCode.Text, lblGXName.Text, lblQtyDD.Text, sWhere, True, Nothing, False, gxTimeNew)
            txt.Text = ""
            e.Handled = True

            ClearJsTask()
        End If
        GoTo mExit
MErr:
        Call MsgBox(Err.Description)
mExit:
    End Sub

    ''' <summary>
    ''' The scan box with the focus is coloured, and its step becomes the current panel.
    ''' </summary>
    Private Sub txtscan_Enter(ByVal sender As Object, ByVal e As EventArgs) Handles txtscan.Enter, txtscan2.Enter, txtscan3.Enter
        Dim txt As TextBox = DirectCast(sender, TextBox)
        txt.BackColor = SystemColors.Info
        _current_panel_index = GetState_txtscan(txt)
    End Sub

    Private Sub txtscan_Leave(ByVal sender As Object, ByVal e As EventArgs) Handles txtscan.Leave, txtscan2.Leave, txtscan3.Leave
        Dim txt As TextBox = DirectCast(sender, TextBox)
        txt.BackColor = SystemColors.Window
        _current_panel_index = GetState_txtscan(txt)
    End Sub

    Private Function GetState_txtscan(ByVal txt As TextBox) As EGxState
        If txt Is txtscan2 Then Return EGxState.Pause
        If txt Is txtscan3 Then Return EGxState.Complete
        Return EGxState.Start
    End Function

    ''' <summary>
    ''' Also while the form is built (SetCurrentEmp picks the first step), so m_T_Gx always
    ''' follows the chosen step.
    ''' </summary>
    Private Sub cmb_gx_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles cmb_gx.SelectedIndexChanged
        cmbgxChanged()
    End Sub
#End Region

#Region "过滤"
    ''' <summary>
    ''' The completion state and the manager filter every grid, so all three reload.
    ''' </summary>
    Private Sub cmb_wgzt_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles cmb_wgzt.SelectedIndexChanged, cmbDeptMangers.SelectedIndexChanged
        If ControlUtil.IsFormIgnoreChange(Me) Then Return
        RefreshData(EGxState.None)
    End Sub

    ''' <summary>
    ''' The step display mode (all / current / previous step) filters the complete grid only.
    ''' </summary>
    Private Sub rdo_GxMode_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles rdo_allGx.CheckedChanged, rdo_nowGx.CheckedChanged, rdo_prevGx.CheckedChanged
        If ControlUtil.IsFormIgnoreChange(Me) Then Return
        If Not DirectCast(sender, RadioButton).Checked Then Return
        RefreshData(EGxState.Complete)
    End Sub
#End Region

#Region "按键"
    Private Sub frmBillJXCEntryDTZT_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles Me.KeyDown
        Select Case e.KeyCode
            Case Keys.F2
                ' F2 is left to the grid while the grid has focus.
                If vsContent.Focused Then
                    Exit Sub
                End If

                ShowQuerySQL()
        End Select
    End Sub

    Private Sub ShowQuerySQL()
        Dim sSql As String = MyEnv.oDictSysICProp.Txt("FLastExeSql")
        If sSql.Trim <> "" Then
            FrmRlt.ShowDialog(sSql, False, MessageBoxIcon.None)
        Else
            FrmRlt.ShowDialog("未能获取到最近一次查询SQL语句，请先点击【刷新】按钮！", False, MessageBoxIcon.None)
        End If
    End Sub
#End Region

End Class
