' Saves the edits made in a panel to the process-time record behind the grid's active row,
' checking step order first whenever the step changes. SaveUpdatePanel_StartPause reads the active
' row and validates a change of step code, subgroup or sequence number. It then writes the panel
' values to t_gxtime by FID and gets the group states of the old and new step rows so that the
' parent can refresh them. It then recalculates the outstanding quantity on ICMakeFlowEntryMX and
' copies the result back into the grid. T_Gx holds a step's preceding steps and formats them for
' messages.
Imports BFO

Partial Friend Class frmBillJXCEntryDTZT
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' 遍历处理步骤
    ''' </summary>
    ''' <remarks></remarks>
    Partial Friend Class EntryStep


        ''' <summary>
        ''' Returns Nothing when there is no active row or a check fails. Otherwise it returns the
        ''' row dictionary, which holds the saved values only if the update matched a row.
        ''' </summary>
        Public Function SaveUpdatePanel_StartPause(ByVal vsContent As AxFPUSpreadADO.AxfpSpread,
                                             ByVal txt_ZTYY As TextBox,
                                             ByVal txt_FGXCode As TextBox, ByVal lbl_FGXName As Label,
                                             ByVal txt_FSubGroup As TextBox, ByVal txt_FSeqNo As TextBox, ByVal txt_FJTNumber As String,
                                             ByVal txt_FMinuteYC As TextBox,
                                             ByVal txt_FNote As TextBox, ByVal hasSound As Boolean,
                                             ByVal txt_FEntryText3 As TextBox,
                                             ByVal txt_FQtyJH As TextBox, ByVal txt_FJJR As TextBox, ByVal dtp_FEntryDate1 As DateTimePicker,
                                             ByVal txt_FEntryNum1 As TextBox,
                                             ByVal txt_FEntryText4 As TextBox, ByVal toMX As Tbl.T_GxTime.ConfirmData) As Dictionary
            ' When no data row is active, nothing is read or written.
            If vsContent.ActiveRow <= 0 Then Return Nothing

            '获取单头
            Dim oGridDict As Dictionary = DBGridUtil.GetGridRowData(vsContent, vsContent.ActiveRow)

            '获取工序信息
            Dim FGXCode = oGridDict.Txt("FGXCode")
            Dim FSubGroup = oGridDict.Txt("FSubGroup")
            Dim FSeqNo = oGridDict.Txt("FSeqNo")

            '查新单头
            Dim txt_FGXCode_new = txt_FGXCode.Text
            Dim txt_FSubGroup_new = txt_FSubGroup.Text
            Dim txt_FSeqNo_new = txt_FSeqNo.Text


            '获取更新单身
            Dim oUpdateMxDict As New Dictionary
            '生产数量
            If txt_FQtyJH IsNot Nothing Then
                oUpdateMxDict.Item("txt_FQtyJH") = txt_FQtyJH.Text
                oUpdateMxDict.Item("FBillNo") = oGridDict.Item("FBillNo")
            End If


            ' The comparisons ignore case, so "ab" in the text box against "AB" in the grid counts
            ' as unchanged and skips the checks below.
            Dim isCurrentRow As Boolean = txt_FGXCode_new.Equals(FGXCode, StringComparison.OrdinalIgnoreCase)
            Dim isCurrentSubGroup As Boolean = txt_FSubGroup_new.Equals(FSubGroup, StringComparison.OrdinalIgnoreCase)
            Dim isCurrentSeqNo As Boolean = txt_FSeqNo_new.Equals(FSeqNo, StringComparison.OrdinalIgnoreCase)

            ' When the checks are skipped this keeps its default value, and that default is what
            ' gets compared with newState after the update.
            Dim oStartRowState As EGxState
            ' The step-order checks run only when the step code, subgroup or sequence number
            ' differs from the grid row.
            If Not isCurrentRow OrElse Not isCurrentSubGroup OrElse Not isCurrentSeqNo Then
                '校验 当前行已开始
                If Not _CheckUnallowUpdate(FGXCode, oGridDict.Txt("FJTNumber"), oGridDict.Txt("FBillNo"), oGridDict.Txt("FEmpCode"),
                                          FSubGroup, FSeqNo, oGridDict.Txt("FGXName"), oGridDict.Int("FID"), False) Then Return Nothing

                '校验 当前行上行已完工
                Dim prevFJTNumber As String = Nothing
                ' Previous-step completion is checked against the new step identity, using the
                ' row's machine number, bill and employee.
                Dim dbT_GxTime As New Tbl.T_GxTime(oGridDict.Txt("FJTNumber"), oGridDict.Txt("FBillNo"), oGridDict.Txt("FEmpCode"), txt_FGXCode_new, txt_FSubGroup_new, txt_FSeqNo_new)
                If Not _CheckPrevUncompleted(Nothing, dbT_GxTime, lbl_FGXName.Text, prevFJTNumber, 0, oGridDict.Int("FID"), False) Then Return Nothing

                '更改状态 - 下行再开始
                If True Then    '更改状态
                    ' Called with True on the old identity before the record moves, so
                    ' oStartRowState receives the group state of the step the row is leaving.
                    Tbl.T_GxTime.SetLastRow(oGridDict.Txt("FJTNumber"), oGridDict.Txt("FBillNo"), oGridDict.Txt("FEmpCode"), FGXCode, FSubGroup, FSeqNo, oGridDict.Int("FIDWG"), oGridDict.Int("FID"), True, oStartRowState)
                End If
            End If


            ' Val reads a leading number and gives 0 for non-numeric text, so "90" becomes 90
            ' minutes and FHour is 90 / 60 = 1.5.
            Dim oMinute As Double = Val(txt_FMinuteYC.Text)
            Dim oDict As New Dictionary
            oDict.Item("FGXCode") = txt_FGXCode_new
            oDict.Item("FSubGroup") = txt_FSubGroup_new
            oDict.Item("FSeqNo") = txt_FSeqNo_new
            oDict.Item("FJTNumber") = txt_FJTNumber
            If toMX IsNot Nothing Then
                ' FYWGSL and FQtyLP below are both filled from the same toMX.FQtyLP value.
                oDict.Item("FYWGSL") = toMX.FQtyLP
            End If
            oDict.Item("FHour") = InputUtil.GetDecimalFmt(oMinute / 60)
            oDict.Item("FPauseyy") = txt_FNote.Text
            oDict.Item("FPauseyy1") = txt_ZTYY.Text


            If txt_FQtyJH IsNot Nothing Then
                oDict.Item("FQtyJH") = Val(txt_FQtyJH.Text)
            End If
            If txt_FJJR IsNot Nothing Then
                oDict.Item("FJJR") = txt_FJJR.Text
            End If
            ' A hidden or absent date picker leaves FEntryDate1 untouched in the database.
            If dtp_FEntryDate1 IsNot Nothing AndAlso dtp_FEntryDate1.Visible Then
                oDict.Item("FEntryDate1") = dtp_FEntryDate1.Value
            End If
            If txt_FEntryNum1 IsNot Nothing Then
                oDict.Item("FEntryNum1") = Val(txt_FEntryNum1.Text)
            End If
            If txt_FEntryText3 IsNot Nothing Then
                oDict.Item("FEntryText3") = txt_FEntryText3.Text
            End If
            If txt_FEntryText4 IsNot Nothing Then
                oDict.Item("FEntryText4") = txt_FEntryText4.Text
            End If
            If toMX IsNot Nothing Then
                oDict.Item("FQtyLP") = toMX.FQtyLP
                oDict.Item("FQtyBLP") = toMX.FQtyBLP
                oDict.Item("FBLYY") = toMX.FBLYY
                oDict.Item("FJSR") = toMX.FJSR
                ' FDateJS is written only when a receiver is named, so an empty FJSR keeps the
                ' stored date.
                If Not String.IsNullOrEmpty(toMX.FJSR) Then
                    oDict.Item("FDateJS") = toMX.FDateJS
                End If
            End If
            Dim oFActionTime = oGridDict.DateD("FActionTime")
            Dim oFFPTime = oGridDict.DateD("FFPTime")
            ' When the row's action time equals its FFPTime and both are set, the action time is
            ' reset to the database server's current time.
            If oFActionTime <> Nothing AndAlso oFFPTime <> Nothing AndAlso oFActionTime = oFFPTime Then
                oDict.Item("FActionTime") = DBUtil.GetDBDateTime(MyEnv.oConn)
            End If

            ' The update is limited to the row's FID. A count of zero skips everything below, and
            ' the unchanged row dictionary is returned.
            Dim osql = (New DBUtil.UpdateBuilder("t_gxtime", oDict)).SetAllWhere.Num("FID", oGridDict.Item("FID")).ToSQL
            Dim scnt = GetDBConn.ExecuteNonQuery(osql)
            If scnt > 0 Then

                Dim newState As EGxState
                ' Called with False on the new identity, so newState holds the group state of the
                ' step the row now belongs to.
                Tbl.T_GxTime.SetLastRow(oGridDict.Txt("FJTNumber"), oGridDict.Txt("FBillNo"), oGridDict.Txt("FEmpCode"), txt_FGXCode_new, txt_FSubGroup_new, txt_FSeqNo_new, oGridDict.Int("FIDWG"), oGridDict.Int("FID"), False, newState)
                If oStartRowState <> newState Then  '工序大行状态不同，更新两个工序行
                    ' A None state never triggers a refresh, so a row moving in from or out to no
                    ' group refreshes only one side.
                    If oStartRowState <> EGxState.None Then
                        parent.RefreshData(oStartRowState)
                    End If
                    If newState <> EGxState.None Then
                        parent.RefreshData(newState)
                    End If
                Else    '工序大行状态相同，更新工序行状态
                    If newState <> EGxState.None Then
                        parent.RefreshData(newState)
                    End If

                End If

                If hasSound Then
                    PlayWavSound(PlayWavTag.铃)
                End If

                ' After the copy the grid dictionary holds the new step values, plus the label's
                ' step name and the minutes as typed, so the grid shows what was saved.
                oDict.CopyTo(oGridDict)
                oGridDict.Item("FGXName") = lbl_FGXName.Text
                oGridDict.Item("FMinute") = oMinute

                ' The outstanding quantity is the order's FQtyDD minus the summed FQtylp of this
                ' employee's faction=3 rows on the bill, for example 100 - (30 + 20) = 50. Single
                ' quotes in the values are doubled so that they stay inside the SQL literals.
                Dim osql1 = "select v1.FQtyDD-sum(t1.FQtylp) as FQtyWWC  from t_gxtime t1 left join ICMakeFlowEntryMX mx on mx.FID = t1.FIDWG  left join t_emp tem on t1.fempcode=tem.fnumber  left join t_icitem tic on tic.fnumber=t1.fgxcode left join ICMakeFlow v1 on t1.FBillNo = v1.FBillNo  LEFT join t_icitem ticcp on ticcp.FItemID =v1.fitemid left join t_item tit on tit.fitemid=tic.fparentid and tit.FItemClassID=4 and tit.fdetail=0 and tit.fnumber='gx' where 1=1 and t1.faction=3 and t1.FEmpCode ='" + Replace(oGridDict.Txt("FEmpCode"), "'", "''") + "' " _
                    & " and t1.FBillNo='" + Replace(oGridDict.Txt("FBillNo"), "'", "''") + "'group by v1.FQtyDD "
                Dim FQtyWWCRowSet = GetDBConn.Execute(osql1)
                Dim FQtyWWC = FQtyWWCRowSet.Int("FQtyWWC")
                oGridDict.Item("FQtyWWC") = FQtyWWC

                Dim sql3 = "select  FInterID from ICMakeFlow where FBillNo='" + Replace(oGridDict.Txt("FBillNo"), "'", "''") + "'"
                Dim rowset = GetDBConn.Execute(sql3)
                Dim InterID = rowset.Int("FInterID")
                ' The outstanding quantity is stored on the flow entry rows whose FInterID belongs
                ' to the bill and whose item number matches the row's step code.
                Dim sql4 = "update  ICMakeFlowEntryMX set FQtyWWC=" & FQtyWWC & " where  FInterID=" & InterID & " and FItemIDNumber='" & Replace(oGridDict.Txt("fgxcode"), "'", "''") & "'"
                GetDBConn.Execute(sql4)

                ' The grid row is rewritten only after a successful update.
                DBGridUtil.SetGridRowData(vsContent, vsContent.ActiveRow, oGridDict)

            End If

            Return oGridDict
        End Function

    End Class

    ''' <summary>
    ''' Holds the steps that must precede a step as value/label items, plus its next step, for
    ''' building order checks and messages.
    ''' </summary>
    Friend Class T_Gx
        Public prevList As New List(Of Item(Of String))
        Public nextGx As Item(Of String)
        Friend strSQL As String
        Friend r As DBGridUtil.RowReader

        Friend Sub New()
        End Sub

        ''' <summary>
        ''' One predecessor gives " [A] ". Labels A and B build "、A、B", and the leading separator is
        ''' then dropped and wrapped, giving " [A、B] ". An empty list gives an empty string.
        ''' </summary>
        Friend Function PrevToStr() As String
            If prevList.Count = 1 Then
                Dim prev = prevList(0)
                Return String.Format(" [{0}] ", prev.Label)
            ElseIf prevList.Count > 1 Then
                Dim sb As New System.Text.StringBuilder
                For i As Integer = 0 To prevList.Count - 1
                    Dim prev = prevList.Item(i)
                    sb.Append("、"c).Append(prev.Label)
                Next
                sb.Remove(0, 1).Insert(0, " [").Append("] ")
                Return sb.ToString
            Else
                Return String.Empty
            End If
        End Function

        ''' <summary>
        ''' Returns the predecessor step codes in list order, as a new list that the caller may
        ''' change.
        ''' </summary>
        Friend Function PrevFGXCodes() As List(Of String)
            Dim toList As New List(Of String)
            For Each prev In prevList
                toList.Add(prev.Value)
            Next
            Return toList
        End Function
        ''' <summary>
        ''' The match is exact and case-sensitive, unlike the case-insensitive step comparison in
        ''' SaveUpdatePanel_StartPause.
        ''' </summary>
        Friend Function IsPrevGx(ByVal pFGXCode As String) As Boolean
            For Each prev In prevList
                If String.Equals(pFGXCode, prev.Value) Then Return True
            Next
            Return False
        End Function

    End Class

    ''' <summary>
    ''' Pairs a record FID with a grid row index.
    ''' </summary>
    Private Class UItem
        Public FID As Integer
        Public RowI As Integer
    End Class

    Public Delegate Sub UpdateTextBox(ByVal strValue As String)

End Class
