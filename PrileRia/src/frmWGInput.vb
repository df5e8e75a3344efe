' Shows a work-order operation and records its quantities. InitData fills the labels from a
' dictionary row and database lookups, works out how many units can still be produced, and finds
' the previous operation's name and employee. The user, or AutoOK, enters good, defective and
' scrap quantities. OkClick checks them against the producible count when the system parameter
' asks for it, writes their sum to t_gxtime for the stored FID, and keeps the entered values in
' pv. FID is set only by InitData, so InitData must run before either OK path.
Imports BFO
Imports JYPublicBase

Public Class frmWGInput
    Private FID As Integer
    ''' <summary>
    ''' Assigned on each OkClick that passes the empty check, before the quantity check, so it can
    ''' hold values that were then rejected.
    ''' </summary>
    Friend pv As PresetValue = Nothing

    Public Sub InitData(ByVal oDict As BFO.Dictionary)
        blpqty.Text = 0.ToString()
        tccount.Text = 0.ToString()
        cansccount.Text = 0.ToString()
        beforegxname.Text = ""
        beforeempname.Text = ""

        Dim billno = oDict.Txt("FBillNo")
        gxbillno.Text = billno '系统单号
        empnumber.Text = oDict.Txt("FEmpCode")
        empname.Text = oDict.Txt("FEmpName")
        itemnumber.Text = oDict.Txt("FNumberCP")
        itemth.Text = oDict.Txt("FNoteCP")
        itemname.Text = oDict.Txt("FNameCP")
        itemmodel.Text = oDict.Txt("FModelCP")
        Dim gxnumber = oDict.Txt("FGXCode")
        Me.gxnumber.Text = gxnumber
        gxname.Text = oDict.Txt("FGXName")
        jtname.Text = CStr(MyEnv.oConn.ExecuteScalar($"select fname from t_gxjtequipment where fnumber='{Replace(oDict.Txt("FJTNumber"), "'", "''")}'"))
        yctime.Text = oDict.Dbl("FHour").ToString()
        notemsg.Text = oDict.Txt("FExplanationGX")
        '生产数量从生产工单表体FQtyTL    已完工数量 已录入执行数量从生产工单子体的 良品+不良数量
        FID = oDict.Int("FID")
        ' Only the first matching row is used. If none is found, tccount and cansccount keep the 0
        ' set above.
        Dim dt = MyEnv.oConn.Execute($"select FQtyTL,FInterID from icmakeflow where FBillNo = '{Replace(billno, "'", "''")}'")
        If dt.Rows.Count > 0 Then
            Dim dr = dt.Rows(0)
            ' sumliang below totals the good, defective and scrap quantities already recorded for
            ' this operation.
            Dim fqtytl = DblD(dr, 0)
            tccount.Text = fqtytl.ToString()
            Dim finterid = IntD(dr, 1)
            '已完工数量sumliang
            Dim sumliang = InputUtil.ToDbl(MyEnv.oConn.ExecuteScalar("select sum(fqtylp+FQtyBLP+FQtyBLPTZ) from ICMakeFlowEntryMX where finterid =" & CStr(finterid) & " and fitemidnumber = '" & Replace(gxnumber, "'", "''") & "'"))
            '可生产数=生产数-已完工数量
            Dim dt2 = MyEnv.oConn.Execute("select FQtyJH,fentryid from icmakeflowentry u1 inner join t_icitem tic on u1.fitemid=tic.fitemid where u1.finterid=" & CStr(finterid) & " and tic.fnumber='" & Replace(gxnumber, "'", "''") & "'")
            ' Reads FQtyJH from the entry whose item number equals the operation code; only the
            ' first row is used.
            If dt2.Rows.Count > 0 Then
                Dim dr2 = dt2.Rows(0)
                Dim isequal As Boolean = False
                ' Mode 2 always bases the count on the entry's FQtyJH. Otherwise the operation
                ' code must exactly match an item of the comma-separated list
                ' FGXScanModalTLToJHQty, with no trimming. For example, the list "A01,A02" with
                ' code "A02" selects FQtyJH.
                If MyEnv.oDictSysICProp.Int("FMakeFlowQtyMustEqual") = 2 Then
                    isequal = True
                Else
                    '工序排除判断
                    Dim strjiaoyan = MyEnv.oDictSysICProp.Txt("FGXScanModalTLToJHQty")
                    If Not isequal AndAlso Not String.IsNullOrEmpty(strjiaoyan) Then
                        Dim arrjiaoyan = strjiaoyan.Split(New Char() {","c})
                        For Each strjy In arrjiaoyan
                            If gxnumber = strjy Then
                                isequal = True
                                Exit For
                            End If
                        Next
                    End If
                End If
                If isequal Then
                    ' For example, FQtyJH 100 and sumliang 30 give 70. The result can go negative.
                    cansccount.Text = (DblD(dr2, 0) - sumliang).ToString()
                Else
                    cansccount.Text = (fqtytl - sumliang).ToString()
                End If
                Dim fentryid = IntD(dr2, 1)
                ' The previous operation is looked up as fentryid-1. Entry 1 has none, so its
                ' labels stay empty.
                If fentryid > 1 Then
                    '查询前道工序信息
                    Dim dt3 = MyEnv.oConn.Execute("select u1.FentryText2,tic.fname from icmakeflowentry u1 inner join t_icitem tic on u1.fitemid=tic.fitemid where u1.finterid=" & CStr(finterid) & " and u1.fentryid=" & CStr(fentryid - 1))
                    If dt3.Rows.Count > 0 Then
                        Dim dr3 = dt3.Rows(0)
                        ' Column 1 (fname) is the previous operation's name, and column 0
                        ' (FentryText2) is its employee.
                        beforegxname.Text = TxtD(dr3, 1)
                        beforeempname.Text = TxtD(dr3, 0)

                    End If
                End If
            End If
        End If
    End Sub


    Private Function GetPresetValue() As PresetValue
        ' Val reads only the leading numeric part: blank or non-numeric text gives 0, and "12abc"
        ' gives 12.
        Dim v1 = Convert.ToDecimal(Val(lpqty.Text))
        Dim v2 = Convert.ToDecimal(Val(blpqty.Text))
        Dim v3 = Convert.ToDecimal(Val(blpqtytz.Text))
        Dim v As New PresetValue(v1, v2, v3)
        v.FBLYY = blyy.Text
        Return v
    End Function

    Friend Function AutoOK() As Boolean
        ' Copies the producible count into the good quantity and zeroes the others, so the total
        ' equals cansccount.
        lpqty.Text = cansccount.Text  '良品数量=可生产数
        blpqty.Text = 0.ToString()    '不良数量=0
        blpqtytz.Text = 0.ToString()
        Return OkClick()
    End Function

    Private Function OkClick() As Boolean
        ' Only good and defective quantities are checked here. A blank scrap field becomes 0
        ' through Val.
        If String.IsNullOrEmpty(lpqty.Text) OrElse String.IsNullOrEmpty(blpqty.Text) Then
            MyEnv.MessageBox.Show("良品数量，不良数量不能为空（可以输入0）。", MessageBoxIcon.Exclamation)
            Return False
        End If
        pv = GetPresetValue()
        '从系统参数取是否检查数量
        Dim kz = MyEnv.oDictSysICProp.Int("FMakeFlowQtyMustEqual")
        If kz > 0 Then '大于0就要检查数量
            ' For example, 60+5+10=75 is rejected when cansccount is 70. No check is made when kz
            ' is 0 or less.
            If Convert.ToDouble(pv.FQtyJH) > Val(cansccount.Text) Then
                MyEnv.MessageBox.Show("执行数量(良品数量+不良数量+料废数量)超过可生产数量。", MessageBoxIcon.Error)
                Return False
            End If
        End If
        '刷新生产工单
        MyEnv.oConn.Execute($"update t_gxtime set FQtyJH = {pv.FQtyJH} where FID={FID}")
        Return True
    End Function

    Private Sub btnok_Click(sender As Object, e As EventArgs) Handles btnok.Click
        If Not OkClick() Then Return
        ' DialogResult is set only on success, so a failed check leaves the form open.
        Me.DialogResult = DialogResult.OK
    End Sub

    Friend Class PresetValue
        Friend ReadOnly FQtyLP As Decimal
        Friend ReadOnly FQtyBLP As Decimal
        Friend ReadOnly FQtyBLPTZ As Decimal
        Friend FBLYY As String
        ''' <summary>
        ''' Derived total, for example 60 good + 5 defective + 10 scrap = 75.
        ''' </summary>
        Friend ReadOnly Property FQtyJH As Decimal
            Get
                Return FQtyLP + FQtyBLP + FQtyBLPTZ
            End Get
        End Property
        Public Sub New(ByVal FQtyLP As Decimal, ByVal FQtyBLP As Decimal, ByVal FQtyBLPTZ As Decimal)
            Me.FQtyLP = FQtyLP
            Me.FQtyBLP = FQtyBLP
            Me.FQtyBLPTZ = FQtyBLPTZ
        End Sub
    End Class
End Class
