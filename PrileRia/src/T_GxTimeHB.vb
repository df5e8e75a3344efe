''' <summary>
''' Reads rows of the T_GxTime table, which records timed Start, Pause and Complete actions by an
''' employee on a bill's process step, and sums the worked time from them. Instance methods build a
''' WHERE clause from the object's own key fields through GetWhere, then read the newest matching
''' rows ordered by FActionTime descending. CountGxHour walks those rows newest first and pairs each
''' Start with the later Pause or Complete to total the elapsed seconds. Shared methods take the
''' same keys as parameters and return tables or recordsets. Two system settings shape most filters:
''' IsMulti_By_FSubGroup_FSeqNo adds part, subgroup and sequence matching, and the configured codes
''' FGXSMOpenGXLLSGX and FGXSMOpenGXRKSGX drop the employee match so rows of every employee on the
''' bill are seen.
''' </summary>
Public Class T_GxTimeHB

#Region "特殊类"
    ''' <summary>
    ''' Result holder for CountGxHour: FHourSJ_Second accumulates seconds measured between Start and
    ''' Pause/Complete rows, and FHourYC sums the FHour values stored on the rows.
    ''' </summary>
    Friend Class GxHour
        ''' <summary>
        ''' 时间总长 - 秒
        ''' </summary>
        Friend FHourSJ_Second As Decimal

        ''' <summary>
        ''' 已加班时长
        ''' </summary>
        Friend FHourYC As Decimal


        ''' <summary>
        ''' Converts the accumulated seconds to hours before formatting with GetDecimalFmt, e.g.
        ''' 5400 seconds gives 1.5.
        ''' </summary>
        Friend ReadOnly Property FHourSJ As Decimal
            Get
                Return BFO.InputUtil.GetDecimalFmt(FHourSJ_Second / 3600)
            End Get
        End Property
    End Class
#End Region


    ''' <summary>
    ''' Threshold in seconds for IsZeroHour_GxHour_FHourSJ: a measured total below 36 counts as no
    ''' time worked.
    ''' </summary>
    Private Const C_Min_FHourSJ_Second As Integer = 36
    ''' <summary>
    ''' Filled by LoadConfirmData from the row with this FID; it stays Nothing until that call finds
    ''' a row.
    ''' </summary>
    Friend ToMX As ConfirmData


#Region "属性"
    ''' <summary>
    ''' Row key; when positive, GetWhere and the shared filters can exclude it with "FID &lt;&gt;"
    ''' so the current row is skipped.
    ''' </summary>
    Public FID As Integer
    Public FBillNo As String
    Public FEmpCode As String
    Public FGXCode As String
    Public FSubGroup As String
    Public FPauseYY As String
    Public FSeqNo As String
    ''' <summary>
    ''' Stored as the integer FAction column; LoadOne filters on it through CInt, so it must be set
    ''' before that call.
    ''' </summary>
    Public FAction As EGxState
    Public FActionTime As DateTime
    Public FIsLast As Boolean
    Public FJTNumber As String
    ''' <summary>
    ''' When greater than 0, GetWhere matches on FIDWG alone and ignores bill, employee and process
    ''' code; otherwise the filters require FIDWG &lt;= 0.
    ''' </summary>
    Public FIDWG As Integer
    Public FQtyJH As Decimal
    Public FJJR As String
    Public FHour As Decimal
    Public FEntryText3 As String
    Public Fname As String
    Public Fmodel As String
    Public Fitemid As String
    Public GX As String
    ''' <summary>
    ''' Used only in GetWhere's default branch; when it is Nothing, String.Format writes it as an
    ''' empty string, so it matches rows with FXLH = ''.
    ''' </summary>
    Public FXLH As String

    Public Const FID_Contain_Last As Integer = 0
#End Region

#Region "构造"
    Friend Sub New()
    End Sub
    Public Sub New(FID As Integer)
        Me.FID = FID
    End Sub
    ''' <summary>
    ''' Sets the keys GetWhere reads; FIDWG stays 0 and FXLH stays Nothing, so GetWhere uses the
    ''' bill-based branch with FXLH ''.
    ''' </summary>
    Friend Sub New(FJTNumber As String, FBillNo As String, FEmpCode As String, FGXCode As String, FSubGroup As String, FSeqNo As String)
        Me.FBillNo = FBillNo
        Me.FJTNumber = FJTNumber
        Me.FEmpCode = FEmpCode
        Me.FGXCode = FGXCode
        Me.FSubGroup = FSubGroup
        Me.FSeqNo = FSeqNo
    End Sub
    ''' <summary>
    ''' Copies the seven key columns from a grid row; FIDWG and FXLH keep their defaults, as in the
    ''' key constructor.
    ''' </summary>
    Friend Sub New(r As BFO.DBGridUtil.RowReader)
        FBillNo = r.Txt("FBillNo")
        FGXCode = r.Txt("FGXCode")
        FJTNumber = r.Txt("FJTNumber")
        FSubGroup = r.Txt("FSubGroup")
        FEntryText3 = r.Txt("FEntryText3")
        FSeqNo = r.Txt("FSeqNo")
        FEmpCode = r.Txt("FEmpCode")

    End Sub
    ''' <summary>
    ''' Same seven keys as the grid-row constructor, read from a dictionary.
    ''' </summary>
    Friend Sub New(oDict As BFO.Dictionary)
        FBillNo = oDict.Txt("FBillNo")
        FGXCode = oDict.Txt("FGXCode")
        FJTNumber = oDict.Txt("FJTNumber")
        FSubGroup = oDict.Txt("FSubGroup")
        FEntryText3 = oDict.Txt("FEntryText3")
        FSeqNo = oDict.Txt("FSeqNo")
        FEmpCode = oDict.Txt("FEmpCode")

    End Sub
#End Region


    ''' <summary>
    ''' Doubles each single quote so the value can sit inside the quoted literals that String.Format
    ''' builds; Nothing is returned as Nothing, which String.Format then writes as an empty string.
    ''' </summary>
    Private Shared Function SqlStr(value As String) As String
        If value Is Nothing Then Return Nothing
        Return value.Replace("'", "''")
    End Function

    ''' <summary>
    ''' Filter on this object's own keys, including its process code, with no FIDWG override and no
    ''' FID excluded.
    ''' </summary>
    Friend Function GetWhere_Uncompleted() As String
        Return Me.GetWhere(-1, -1, False)
    End Function
    ''' <summary>
    ''' Newest row under that filter, or Nothing when no row matches.
    ''' </summary>
    Friend Function GetLast_Uncompleted() As T_GxTimeHB
        Return Load(GetWhere_Uncompleted)
    End Function
    ''' <summary>
    ''' Same filter, but it leaves out the row FIDCurrent, so when the current row is the newest
    ''' this returns the one before it.
    ''' </summary>
    Friend Function GetPrevLast_Uncompleted(FIDCurrent As Integer) As T_GxTimeHB
        Return Load(Me.GetWhere(-1, FIDCurrent))
    End Function

    ''' <summary>
    ''' 仅仅FAction、FIDWG不同
    ''' </summary>
    Friend Function LoadOne() As Boolean
        ' FIDWG and FAction must already hold the wanted values: they feed the filter, and on a
        ' match this instance's fields are overwritten by the newest row. When no row matches it
        ' returns False and leaves the fields unchanged.
        Dim where As String
        Dim whereBase As String
        whereBase = Me.GetWhere(FIDWG, -1)

        where = whereBase & String.Format(" and FAction={0}", CInt(FAction))
        Dim sql As String = String.Format("select top 1 FID, FAction, FGXCode, FJTNumber, FEmpCode, FBillNo, FActionTime from T_GxTime where {0} order by FActionTime desc",
                                              where)
        Using rd = BFO.DBUtil.GetDataReader(GetDBConn, sql, wantBreak:=False)
            If rd.Read Then
                FID = DBModule.IntD(rd, 0, 0)
                FAction = DBModule.IntD(rd, 1, 0)
                FGXCode = DBModule.TxtD(rd, 2, Nothing)
                FJTNumber = DBModule.TxtD(rd, 3, Nothing)
                FEmpCode = DBModule.TxtD(rd, 4, Nothing)
                FBillNo = DBModule.TxtD(rd, 5, Nothing)
                FActionTime = DBModule.DateD(rd, 6, DateTime.MinValue)
                Return True
            End If
        End Using
        Return False
    End Function


    ''' <summary>
    ''' Returns a new instance with only FID, FAction, FGXCode and FJTNumber filled; all other
    ''' fields keep their defaults.
    ''' </summary>
    Private Function Load(where As String) As T_GxTimeHB
        Dim sql As String = String.Format("select top 1 FID, FAction, FGXCode, FJTNumber from T_GxTime where {0} order by FActionTime desc",
                               where)
        Using rd = BFO.DBUtil.GetDataReader(GetDBConn, sql, wantBreak:=False)
            If rd.Read Then
                Dim o As New T_GxTimeHB
                o.FID = DBModule.IntD(rd, 0, 0)
                o.FAction = DBModule.IntD(rd, 1, 0)
                o.FGXCode = DBModule.TxtD(rd, 2, Nothing)
                o.FJTNumber = DBModule.TxtD(rd, 3, Nothing)
                Return o
            End If
        End Using
        Return Nothing
    End Function


    ''' <summary>
    ''' 按多个条件，by 单号 + 工号 + 工序码 + 子组  取工序中的最后一行
    ''' </summary>
    Private Function GetWhere(FIDWG As Integer, FID_Current As Integer,
                               Optional changing_FGXCode_FSubGroup_FSeqNo As Boolean = False, Optional ignoreFGXCode As Boolean = False) As String
        ' Starts as Nothing, so the outer If always runs.
        Dim where As String = Nothing

        If where Is Nothing Then
            ' A positive FIDWG overrides every other key, and the FID exclusion below still
            ' applies.
            If FIDWG > 0 Then
                where = String.Format(" FIDWG = {0} ", FIDWG)
            Else
                Dim FGXSMOpenGXLLSGX As String = MyEnv.oDictSysICProp.Txt("FGXSMOpenGXLLSGX")
                Dim FGXSMOpenGXRKSGX As String = MyEnv.oDictSysICProp.Txt("FGXSMOpenGXRKSGX")
                ' When the process code equals one of the two configured codes, only the bill is
                ' matched, so rows of any employee count. An empty setting disables its branch.
                If Not String.IsNullOrEmpty(FGXSMOpenGXLLSGX) AndAlso FGXCode = FGXSMOpenGXLLSGX Then
                    where = String.Format(" FBillNo ='{0}' and FIDWG <= 0 ", SqlStr(FBillNo))
                ElseIf Not String.IsNullOrEmpty(FGXSMOpenGXRKSGX) AndAlso FGXCode = FGXSMOpenGXRKSGX Then
                    where = String.Format(" FBillNo ='{0}' and FIDWG <= 0 ", SqlStr(FBillNo))
                Else
                    ' Default branch: bill, employee and FXLH must all match.
                    where = String.Format(" FBillNo ='{0}' And FEmpCode ='{1}' and FIDWG <= 0 and FXLH='{2}'", SqlStr(FBillNo), SqlStr(FEmpCode), SqlStr(FXLH))
                End If

                ' When changing is True, the process-code and part/subgroup/sequence filters are
                ' skipped, so rows of every process code under the same bill and employee are
                ' matched.
                If Not changing_FGXCode_FSubGroup_FSeqNo Then
                    If Not ignoreFGXCode Then
                        where &= String.Format(" and FGXCode = '{0}'", SqlStr(Me.FGXCode))
                    End If
                    ' Each extra key is added only when it is non-empty, so a blank FSubGroup
                    ' matches every subgroup.
                    If IsMulti_By_FSubGroup_FSeqNo Then
                        If Not String.IsNullOrEmpty(FJTNumber) Then where &= String.Format(" and FJTNumber = '{0}'", SqlStr(FJTNumber))
                        If Not String.IsNullOrEmpty(FSubGroup) Then where &= String.Format(" and FSubGroup = '{0}'", SqlStr(FSubGroup))
                        If Not String.IsNullOrEmpty(FSeqNo) Then where &= String.Format(" and FSeqNo = '{0}'", SqlStr(FSeqNo))
                    End If
                End If
            End If
        End If
        ' Applied in every branch, including the FIDWG branch.
        If FID_Current > 0 Then
            where &= String.Format(" and FID <> {0}", FID_Current)
        End If
        Return where
    End Function

    ''' <summary>
    ''' Read from the system properties on each access; any value above 0 turns on part, subgroup
    ''' and sequence matching.
    ''' </summary>
    Friend Shared ReadOnly Property IsMulti_By_FSubGroup_FSeqNo As Boolean
        Get
            'FGXTimeOneBillNoToMulti
            '最后更新版本：20150602-190325
            Return MdlMain.gDictSysICProp.Int("FGXTimeOneBillNoToMulti") > 0
        End Get
    End Property

    ''' <summary>
    ''' 当前时间未达到最小时长，如5分钟，不准进行最终的领取加工费处理
    ''' </summary>
    Friend Function IsZeroHour_GxHour_FHourSJ(_now As DateTime) As Boolean

        ' This temporary instance carries only the time that closes an open interval. If the
        ' newest row is a Start, the time from it up to _now is counted.
        Dim c As New T_GxTimeHB With {.FActionTime = _now}

        Dim hour As GxHour = CountGxHour(c)
        ' Example: a Start at 10:00:00 with no later Pause, checked at 10:00:30, gives 30 seconds,
        ' below 36, so True; checked at 10:01:00 it gives 60, so False.
        Return hour.FHourSJ_Second < C_Min_FHourSJ_Second
    End Function

    ''' <summary>
    ''' 根据某时间之前的所有履历，计算 FHour 的总和（增1次长）
    ''' </summary>
    ''' <param name="vtEnd">起始，默认为扫描的最后1条</param>
    Friend Function CountGxHour(vtEnd As T_GxTimeHB, Optional whereAdd As String = Nothing) As GxHour
        ' Unless whereAdd is passed, uses GetWhere_Uncompleted, so it reads the same rows as
        ' GetLast_Uncompleted, newest first.
        Dim _whereAdd As String
        If whereAdd Is Nothing Then
            _whereAdd = Me.GetWhere_Uncompleted
        Else
            _whereAdd = whereAdd
        End If

        Dim sql As String = String.Format("Select FID, FHour, FActionTime, FAction from T_GxTime where {0} order by FActionTime desc",
                                  _whereAdd)

        Dim o As New GxHour

        Dim vtPrev As T_GxTimeHB
        Dim vtCurrent As T_GxTimeHB

        ' Seeds the pending interval end with vtEnd; when vtEnd is Nothing, a trailing Start
        ' without a later Pause adds no time.
        Dim vtPause As T_GxTimeHB = vtEnd

        Using rd = BFO.DBUtil.GetDataReader(GetDBConn, sql, wantBreak:=False)
            While rd.Read
                vtCurrent = New T_GxTimeHB
                vtCurrent.FHour = DBModule.DecD(rd, 1, 0D)

                vtCurrent.FActionTime = DBModule.DateD(rd, 2, DateTime.MinValue)
                vtCurrent.FAction = DBModule.IntD(rd, 3, 0)

                ' FHourYC adds every row's stored FHour, whatever its action.
                o.FHourYC += vtCurrent.FHour
                ' Reading newest first, each Pause or Complete becomes the end of the pending
                ' interval, and an older one replaces a newer one. Each Start closes the interval
                ' and clears it, so a second Start in a row adds nothing. Example: Pause 12:00,
                ' Start 11:00, Pause 10:30, Start 10:00 gives 3600 + 1800 = 5400 seconds.
                If vtCurrent.FAction = EGxState.Pause _
                    Or vtCurrent.FAction = EGxState.Complete Then
                    vtPause = vtCurrent
                    Continue While
                ElseIf vtCurrent.FAction = EGxState.Start _
                    And vtPause IsNot Nothing Then
                    vtPrev = vtCurrent
                    Dim span As TimeSpan = vtPause.FActionTime.Subtract(vtPrev.FActionTime)
                    o.FHourSJ_Second += CDec(span.TotalSeconds)
                    vtPrev = Nothing
                    vtPause = Nothing
                End If
            End While
        End Using

        ' Rounds once, to 2 decimal places, after all the intervals are summed.
        o.FHourSJ_Second = Math.Round(o.FHourSJ_Second, 2)

        Return o
    End Function


    ''' <summary>
    ''' By 当前单据(之前的所有数据) + 最后一条为开始
    ''' By FBillNo, FEmpCode, FGxCode, (FJTNumber, FSubGroup, FSeqNo), --WHERE
    ''' </summary>
    Friend Function GetCurrentStartItem() As T_GxTimeHB
        ' Newest Start row under the uncompleted filter; only FQtyJH and FJJR are filled, and the
        ' method returns on the first row read.
        Dim where As String = Me.GetWhere_Uncompleted

        Dim sql As String = String.Format("Select top 1 FQtyJH, FJJR from T_GxTime where {0} and FAction={1} order by FActionTime desc",
                                      where,
                                      CInt(EGxState.Start))
        Using rd = BFO.DBUtil.GetDataReader(GetDBConn, sql, wantBreak:=False)
            While rd.Read
                Dim o As New T_GxTimeHB

                o.FQtyJH = DBModule.DecD(rd, 0, 0D)
                o.FJJR = DBModule.TxtD(rd, 1, Nothing)

                Return o
            End While
        End Using
        Return Nothing 'No Prev
    End Function


    ''' <summary>
    ''' By 当前单据之前的所有数据 + 最后一条为完工
    ''' By FBillNo, FEmpCode, FGxCode, (FJTNumber, FSubGroup, FSeqNo), --WHERE
    ''' </summary>
    Friend Function GetPrevGxCompleteItem() As T_GxTimeHB
        ' Looks on other process codes of the same bill with FIDWG > 0 and the same FEntryText3,
        ' without matching the employee, for the newest Complete row.
        Dim where As String = String.Format(" FBillNo ='{0}' and FIDWG > 0 and FGXCode <> '{1}' and FEntryText3='{2}' ",
                                              SqlStr(FBillNo), SqlStr(FGXCode), SqlStr(FEntryText3))
        If IsMulti_By_FSubGroup_FSeqNo Then
            If Not String.IsNullOrEmpty(FJTNumber) Then where &= String.Format(" and FJTNumber = '{0}'", SqlStr(FJTNumber))
            If Not String.IsNullOrEmpty(FSubGroup) Then where &= String.Format(" and FSubGroup = '{0}'", SqlStr(FSubGroup))
            If Not String.IsNullOrEmpty(FSeqNo) Then where &= String.Format(" and FSeqNo = '{0}'", SqlStr(FSeqNo))
        End If

        Dim sql As String = String.Format("Select top 1 FIDWG,FEntryText3 from T_GxTime where {0} and FAction={1} order by FActionTime desc",
                                      where,
                                      CInt(EGxState.Complete))
        Using rd = BFO.DBUtil.GetDataReader(GetDBConn, sql, wantBreak:=False)
            While rd.Read
                Dim o As New T_GxTimeHB
                o.FIDWG = DBModule.IntD(rd, 0, 0)
                o.FEntryText3 = DBModule.TxtD(rd, 1, Nothing)
                Return o
            End While
        End Using
        Return Nothing 'No Prev
    End Function


    ''' <summary>
    ''' Val gives 0 for text that is not numeric, so only a positive numeric setting turns this on.
    ''' </summary>
    Friend Shared ReadOnly Property FGxTimeCompletedConfirm As Boolean
        Get
            Return Val(gDictSysICProp.Item("FGxTimeCompletedConfirm")) > 0
        End Get
    End Property
    ''' <summary>
    ''' Selects by FID alone. It also overwrites this instance's FJTNumber and FEntryText3 and
    ''' stores the result in ToMX. When no row is found it returns Nothing and leaves ToMX as it
    ''' was.
    ''' </summary>
    Friend Function LoadConfirmData() As ConfirmData
        Dim sql As String = String.Format("Select top 1 FJTNumber,FEntryText3,FQtyLP,FQtyBLP,FBLYY,FJSR,FDateJS from T_GxTime where FID={0} order by FActionTime desc",
                                        FID)
        Using rd = BFO.DBUtil.GetDataReader(GetDBConn, sql, wantBreak:=False)
            While rd.Read
                '直接判定，不用再SELECT了
                FJTNumber = DBModule.TxtD(rd, 0, Nothing)
                FEntryText3 = DBModule.TxtD(rd, 1, Nothing)


                ToMX = New ConfirmData
                ToMX.FQtyLP = DBModule.DecD(rd, 2, 0D)
                ToMX.FQtyBLP = DBModule.DecD(rd, 3, 0D)
                ToMX.FBLYY = DBModule.TxtD(rd, 4, Nothing)
                ToMX.FJSR = DBModule.TxtD(rd, 5, Nothing)
                ToMX.FDateJS = DBModule.DateD(rd, 6, DateTime.MinValue)
                Return ToMX
            End While
        End Using
        Return Nothing
    End Function



    ''' <summary>
    ''' Quantities read at confirmation; LoadConfirmData fills neither FQtyBLPTZ nor FBLYYTZ, so
    ''' they stay 0 and Nothing there.
    ''' </summary>
    Friend Class ConfirmData
        Friend FQtyLP As Decimal
        Friend FQtyBLP As Decimal

        ''' <summary>
        ''' Sum of the three quantities, e.g. 90 + 8 + 2 = 100.
        ''' </summary>
        Friend ReadOnly Property FQtyJH As Decimal
            Get
                Return FQtyLP + FQtyBLP + FQtyBLPTZ
            End Get
        End Property

        Friend FQtyBLPTZ As Decimal

        Friend FBLYY As String
        Friend FBLYYTZ As String


        Friend FJSR As String
        Friend FDateJS As Date

    End Class

    ''' <summary>
    ''' Parameter version of GetWhere. Unlike GetWhere, it keeps FGXCode in the two configured-code
    ''' branches, adds FFPType&lt;&gt;1, and has no switch to drop the process code.
    ''' </summary>
    Friend Shared Function GetWhere_By_FBillNo_FEmpCode_FGXCode_FSubGroup(FJTNumber As String, FBillNo As String, FEmpCode As String,
                                FGXCode As String, FSubGroup As String, FSeqNo As String, FIDWG As Integer, FIDCur As Integer, FXLH As String) As String
        Dim where As String

        '变成多条@20150602-085934

        If FIDWG > 0 Then
            where = String.Format(" FIDWG = {0} ", FIDWG)
        Else
            Dim FGXSMOpenGXLLSGX As String = MyEnv.oDictSysICProp.Txt("FGXSMOpenGXLLSGX")
            Dim FGXSMOpenGXRKSGX As String = MyEnv.oDictSysICProp.Txt("FGXSMOpenGXRKSGX")
            If Not String.IsNullOrEmpty(FGXSMOpenGXLLSGX) AndAlso FGXCode = FGXSMOpenGXLLSGX Then
                where = String.Format(" FBillNo ='{0}' and FGXCode = '{1}' and FIDWG <= 0 and FFPType<>1 ", SqlStr(FBillNo), SqlStr(FGXCode))
            ElseIf Not String.IsNullOrEmpty(FGXSMOpenGXRKSGX) AndAlso FGXCode = FGXSMOpenGXRKSGX Then
                where = String.Format(" FBillNo ='{0}' and FGXCode = '{1}' and FIDWG <= 0 and FFPType<>1 ", SqlStr(FBillNo), SqlStr(FGXCode))

            Else
                where = String.Format(" FBillNo ='{0}' And FEmpCode ='{1}' and FGXCode = '{2}' and FXLH = '{3}' and FIDWG <= 0 and FFPType<>1 ", SqlStr(FBillNo), SqlStr(FEmpCode), SqlStr(FGXCode), SqlStr(FXLH))
            End If

            If IsMulti_By_FSubGroup_FSeqNo Then
                If Not String.IsNullOrEmpty(FJTNumber) Then where &= String.Format(" and FJTNumber = '{0}'", SqlStr(FJTNumber))
                If Not String.IsNullOrEmpty(FSubGroup) Then where &= String.Format(" and FSubGroup = '{0}'", SqlStr(FSubGroup))
                If Not String.IsNullOrEmpty(FSeqNo) Then where &= String.Format(" and FSeqNo = '{0}'", SqlStr(FSeqNo))
            End If
        End If

        ' A positive FIDCur is excluded in both the FIDWG and the bill branches.
        If FIDCur > 0 Then where &= String.Format(" and FID <> {0}", FIDCur)
        Return where
    End Function

    ''' <summary>
    ''' Returns only rows flagged FIsLast = 1 for the bill, newest first. FGXCode only chooses the
    ''' branch and is not itself filtered, so rows of every process code come back.
    ''' </summary>
    Public Shared Function GetUnCompletedTable_FID_FAction_FGXCode_FJTNumber_FSubGroup_FEntryText3(FJTNumber As String, FBillNo As String,
                                      FEmpCode As String, FSubGroup As String, FSeqNo As String, FGXCode As String) As DataTable

        'where @20150602-111318
        Dim where As String
        Dim FGXSMOpenGXLLSGX As String = MyEnv.oDictSysICProp.Txt("FGXSMOpenGXLLSGX")
        Dim FGXSMOpenGXRKSGX As String = MyEnv.oDictSysICProp.Txt("FGXSMOpenGXRKSGX")
        If Not String.IsNullOrEmpty(FGXSMOpenGXLLSGX) AndAlso FGXSMOpenGXLLSGX = FGXCode Then
            where = String.Format(" FBillNo ='{0}' and FIDWG <= 0 and FIsLast = 1",
                SqlStr(FBillNo), FEmpCode)
        ElseIf Not String.IsNullOrEmpty(FGXSMOpenGXRKSGX) AndAlso FGXSMOpenGXRKSGX = FGXCode Then
            where = String.Format(" FBillNo ='{0}' and FIDWG <= 0 and FIsLast = 1",
                SqlStr(FBillNo), FEmpCode)
        Else
            where = String.Format(" FBillNo ='{0}' And FEmpCode ='{1}' and FIDWG <= 0 and FIsLast = 1",
            SqlStr(FBillNo), SqlStr(FEmpCode))

        End If

        If IsMulti_By_FSubGroup_FSeqNo Then
            If Not String.IsNullOrEmpty(FJTNumber) Then where &= String.Format(" and FJTNumber = '{0}'", SqlStr(FJTNumber))
            If Not String.IsNullOrEmpty(FSubGroup) Then where &= String.Format(" and FSubGroup = '{0}'", SqlStr(FSubGroup))
            If Not String.IsNullOrEmpty(FSeqNo) Then where &= String.Format(" and FSeqNo = '{0}'", SqlStr(FSeqNo))
        End If

        Return BFO.DBUtil.GetDataTable(GetDBConn, String.Format("select fbillno,fqtyLP,JZFQTY,FID, FAction, FGXCode, FJTNumber,FSubGroup,FSeqNo,FEntryText3 from T_GxTime where {0} order by FActionTime desc", where))
    End Function
    ''' <summary>
    ''' Requires FIDWG &gt;= 0 and FIsLast = 1, and adds item name and model by left joins through
    ''' ICMakeFlow on FBillNoOld, so rows with no matching flow or item are still returned.
    ''' </summary>
    Public Shared Function GetUnCompletedTable_FID_FAction_FGXCode_FJTNumber_FSubGroup_FEntryText3WG(FJTNumber As String, FBillNo As String,
                                  FEmpCode As String, FSubGroup As String, FSeqNo As String) As DataTable


        'where @20150602-111318
        Dim where As String


        where = String.Format(" v1.FBillNo ='{0}' And v1.FEmpCode ='{1}' and v1.FIDWG >= 0 and FIsLast = 1",
        SqlStr(FBillNo), SqlStr(FEmpCode))

        If IsMulti_By_FSubGroup_FSeqNo Then
            If Not String.IsNullOrEmpty(FJTNumber) Then where &= String.Format(" and FJTNumber = '{0}'", SqlStr(FJTNumber))
            If Not String.IsNullOrEmpty(FSubGroup) Then where &= String.Format(" and FSubGroup = '{0}'", SqlStr(FSubGroup))
            If Not String.IsNullOrEmpty(FSeqNo) Then where &= String.Format(" and FSeqNo = '{0}'", SqlStr(FSeqNo))
        End If


        Return BFO.DBUtil.GetDataTable(GetDBConn, String.Format("select v1.fbillno,v1.fqtyLP,JZFQTY,v1.FID, FAction, FGXCode, FJTNumber,v1.FIDWG,v1.FSubGroup,v1.FSeqNo,v1.FEntryText3,v1.FEntryText5,v1.FName,v1.FModel
from T_GxTime as v1 
   left join ICMakeFlow u1 on u1.FBillNo = v1.FBillNoOld
LEFT join t_icitem ticcp on ticcp.FItemID =u1.fitemid  where {0} order by FActionTime desc", where))
    End Function
    ''' <summary>
    ''' Takes the FGXCode of the first FAction=3 row of the bill, then gathers the FIDs of "GX.002"
    ''' rows with FAction=3 whose FEntryText5 is the bill. With none it shows a message and returns
    ''' Nothing.
    ''' </summary>
    Public Shared Function GetUnCompletedTable_FID_FAction_FGXCode_FJTNumber_FSubGroup_FEntryText3Cha(FBillNo As String, FEmpCode As String, FSubGroup As String, FGXCode As String, FSeqNo As String) As DataTable
        'where @20150602-111318
        Dim sqllasg As String = String.Format("select FGXCode,FQtyLP,FQtyBLP from T_GxTime  where FBillNo='" & SqlStr(FBillNo) & "' and FAction=3")
        Dim rslasg As ADODB.Recordset = GetDBConn.Execute(sqllasg)
        '退料
        Dim FGXCODEif As String = rslasg.Txt("FGXCode")
        rslasg.Dispose()
        Dim sqlIDif As String
        Dim rsIDif As ADODB.Recordset
        Dim FCUST = "GX.002"
        sqlIDif = String.Format("select  FID from T_GxTime where FGXCode='" & FCUST & "' and FAction=3   and  FEntryText5='" & SqlStr(FBillNo) & "'")

        rsIDif = GetDBConn.Execute(sqlIDif)
        If rsIDif.RecordCount = 0 Then
            rsIDif.Dispose()
            MsgBox("工序已流转，请输入正确的工序流程转！", MsgBoxStyle.OkOnly, "信息提示")
            Return Nothing
        End If
        Dim strid1 As String = ""

        ' Builds a comma-separated FID list such as "12,15,20" for the IN clauses below.
        For i = 0 To rsIDif.RecordCount - 1


            If strid1 <> "" Then
                strid1 = strid1 & ","
            End If
            strid1 = strid1 & rsIDif.Rows(i).Item("FID")
        Next
        rsIDif.Dispose()
        ' Per-row branch: ABC is the row's FYWGSL minus the FYWGSL of other employees' rows in the
        ' list with the same FEntryText5. When no such row exists the subtraction is null and
        ' ISNULL falls back to FQtyLP. For example, 100 minus 40 gives 60 and the row is kept,
        ' while 100 minus 100 gives 0 and the row is dropped.
        If FSubGroup = "GX.002" And FGXCODEif = "GX.002" Then

            Return BFO.DBUtil.GetRecordSet(GetDBConn, String.Format("select *  from (select a.fbillno,a.fID,FSubGroup,FJTNumber,FSeqNo,FEntryText3,FQtyLP,FEntryText5,ABC=ISNULL(FYWGSL-(select SUM(FYWGSL) from T_GxTime b where fid in (" & strid1 & ") and b.FEmpCode<> A.FEmpCode and b.FEntryText5= a.FEntryText5 and b.FAction =3 ),FQtyLP) from  T_GxTime a   where FID in(" & strid1 & "))aa
            where aa.ABC <> 0"), wantBreak:=False)
        Else
            ' Otherwise returns one aggregated row per bill over its FAction=3 rows, summing
            ' JZFQTY and FQTYLP and taking the max of the other columns.
            Return BFO.DBUtil.GetRecordSet(GetDBConn, String.Format("select max(fid) as fid, max(fbillno) as fbillno,max(FSubGroup) as FSubGroup,max(FJTNumber) as FJTNumber,max(FSeqNo) as FSeqNo,max(FEntryText3) as FEntryText3,sum(JZFQTY) as JZFQTY ,sum(FQTYLP) as FQTYLP,max(FEntryText5) as FEntryText5,max(fitemid) as fitemid from   T_GxTime   where FBillNo='" & SqlStr(FBillNo) & "' and FAction=3 group by FBillNo "), wantBreak:=False)
        End If
    End Function
    ''' <summary>
    ''' Like the previous method, but the branch code comes from the first row whose FEntryText5 is
    ''' the bill, and the aggregated branch also adds item name and model.
    ''' </summary>
    Public Shared Function GetUnCompletedTable_FID_FAction_FGXCode_FJTNumber_FSubGroup_FEntryText3Cha1(FBillNo As String, FEmpCode As String, FSubGroup As String, FGXCode As String, FSeqNo As String) As DataTable
        'where @20150602-111318
        '退料
        Dim sqllasgIf As String = String.Format("select FGXCode from T_GxTime  where FEntryText5='" & SqlStr(FBillNo) & "'")

        Dim rslasgIF As ADODB.Recordset = GetDBConn.Execute(sqllasgIf)

        Dim FGXCODEifId As String = rslasgIF.Txt("FGXCode")

        Dim sqlId As String
        Dim rsId As ADODB.Recordset
        sqlId = String.Format("Select FInterID From ICMakeFlow Where FBillNo='" & SqlStr(FBillNo) & "'")
        rsId = GetDBConn.Execute(sqlId)
        Dim FInterID As Integer = rsId.Int("FInterID")
        Dim sqlIDif As String
        Dim rsIDif As ADODB.Recordset
        Dim FCUST = "GX.002"
        sqlIDif = String.Format("select  FID from T_GxTime where FGXCode='" & FCUST & "' and FAction=3   and  FEntryText5='" & SqlStr(FBillNo) & "'")

        rsIDif = GetDBConn.Execute(sqlIDif)
        ' With no matching "GX.002" rows, the user is shown a message and Nothing is returned
        ' before any list is built.
        If rsIDif.RecordCount = 0 Then
            MsgBox("工序已流转，请输入正确的工序流程转！", MsgBoxStyle.OkOnly, "信息提示")
            Return Nothing
        End If
        Dim strid1 As String = ""

        For i = 0 To rsIDif.RecordCount - 1


            If strid1 <> "" Then
                strid1 = strid1 & ","
            End If
            strid1 = strid1 & rsIDif.Rows(i).Item("FID")
        Next
        If FSubGroup = "GX.002" And FGXCODEifId = "GX.002" Then

            Return BFO.DBUtil.GetRecordSet(GetDBConn, String.Format("select *  from (select a.fbillno,a.fID,FSubGroup,FJTNumber,FSeqNo,FEntryText3,FQtyLP,FEntryText5,ABC=ISNULL(FYWGSL-(select SUM(FYWGSL) from T_GxTime b where fid in (" & strid1 & ") and b.FEmpCode<> A.FEmpCode and b.FEntryText5= a.FEntryText5 and b.FAction =3 ),FQtyLP) from  T_GxTime a   where FID in(" & strid1 & "))aa
            where aa.ABC <> 0"), wantBreak:=False)
        Else
            ' Groups the rows whose FEntryText5 is the bill by their own FBillNo, so it can return
            ' several rows, one per source bill.
            Return BFO.DBUtil.GetRecordSet(GetDBConn, String.Format("select max(v1.fid) as fid, max(v1.fbillno) as fbillno,max(v1.FSubGroup) as FSubGroup,max(FJTNumber) as FJTNumber,max(v1.FSeqNo) as FSeqNo,max(v1.FEntryText3) as FEntryText3,sum(JZFQTY) as JZFQTY ,sum(v1.FQTYLP) as FQTYLP,max(v1.FEntryText5) as FEntryText5, max(ticcp.FName) as fname,max(ticcp.FModel) as FModel
from   T_GxTime as v1 
 left join ICMakeFlow u1 on u1.FBillNo = v1.FBillNo 
LEFT join t_icitem ticcp on ticcp.FItemID =u1.fitemid where v1.FEntryText5='" & SqlStr(FBillNo) & "' and FAction=3 group by v1.FBillNo "), wantBreak:=False)
        End If
    End Function

    ''' <summary>
    ''' Gathers the "GX.001" FAction=3 rows of the bill and returns those whose remaining quantity
    ''' ABC is not 0.
    ''' </summary>
    Public Shared Function GetUnCompletedTable_FID_FAction_FGXCode_FJTNumber_FSubGroup_FEntryText3A(FBillNo As String, FEmpCode As String, FGXCode As String, FSubGroup As String, FSeqNo As String) As DataTable
        'where @20150602-111318
        Dim sqlId As String
        Dim rsId As ADODB.Recordset
        Dim strid1 As String = ""
        sqlId = String.Format("Select FInterID From ICMakeFlow Where FBillNo='" & SqlStr(FBillNo) & "'")
        rsId = GetDBConn.Execute(sqlId)
        Dim FInterID As Integer = rsId.Int("FInterID")
        Dim sqlIDif As String
        Dim rsIDif As ADODB.Recordset
        Dim FCUST = "GX.001"
        sqlIDif = String.Format("select  FID from T_GxTime where FGXCode='" & FCUST & "' and FAction=3   and  FBillNo='" & SqlStr(FBillNo) & "'")
        rsIDif = GetDBConn.Execute(sqlIDif)
        For i = 0 To rsIDif.RecordCount - 1



            If strid1 <> "" Then
                strid1 = strid1 & ","
            End If
            strid1 = strid1 & rsIDif.Rows(i).Item("FID")
        Next
        ' With no such record the list matches no row (an empty IN list is not valid SQL).
        If strid1 = "" Then strid1 = "0"

        ' Here ABC subtracts FYWGSL of rows anywhere on the bill from other employees with a
        ' different subgroup and the same FEntryText3, falling back to FQtyLP when there are none.
        Return BFO.DBUtil.GetRecordSet(GetDBConn, String.Format("select *  from (select a.fID,jzfqty,FSubGroup,FJTNumber,FSeqNo,FEntryText3,FQtyLP,ABC=ISNULL(FYWGSL-(select SUM(FYWGSL) from T_GxTime b where FBillNo='" & SqlStr(FBillNo) & "' and b.FEmpCode<> A.FEmpCode and a.FSubGroup<>b.FSubGroup and b.FEntryText3= a.FEntryText3 and b.FAction =3 ),FQtyLP) from  T_GxTime a   where FID in(" & strid1 & "))aa
where aa.ABC <> 0"), wantBreak:=False)
    End Function

    ''' <summary>
    ''' Tells whether FIDCur is the newest FFPType = 0 row for this bill, employee, process code and
    ''' empty FXLH, with part, subgroup and sequence added when multi mode is on.
    ''' </summary>
    Shared Function IsLastRow(FGXCode As String, FJTNumber As String, FBillNo As String, FEmpCode As String, FSubGroup As String, FSeqNo As String, FIDCur As Integer) As Boolean

        Dim where As String = String.Format(" FBillNo ='{0}' And FEmpCode ='{1}' and FXLH='' and FIDWG <= 0 and FGXCode = '{2}' ",
                                            SqlStr(FBillNo), SqlStr(FEmpCode), SqlStr(FGXCode))

        If IsMulti_By_FSubGroup_FSeqNo Then
            If Not String.IsNullOrEmpty(FJTNumber) Then where &= String.Format(" and FJTNumber = '{0}'", SqlStr(FJTNumber))
            If Not String.IsNullOrEmpty(FSubGroup) Then where &= String.Format(" and FSubGroup = '{0}'", SqlStr(FSubGroup))
            If Not String.IsNullOrEmpty(FSeqNo) Then where &= String.Format(" and FSeqNo = '{0}'", SqlStr(FSeqNo))
        End If

        Dim oLast = BFO.DBUtil.GetFieldValue(GetDBConn, String.
            Format("select top 1 FID from T_GxTime where {0} and FFPType = 0 order by FActionTime desc", where))
        ' When no row matches, the current row is treated as the last.
        If oLast Is Nothing Then Return True
        Dim FIDLast As Integer = CInt(oLast)
        Return FIDLast = FIDCur
    End Function


    ''' <summary>
    ''' 取"当前员工"的所有未完工的领工作(开始作业)中的零件编号FJTNumber
    ''' </summary>
    Shared Function GetList_FJTNumber_Emp_AlreadyStart_UnCompleted(FEmpCode As String) As List(Of String)
        ' Collects part numbers of the employee's rows that are flagged last and whose action is
        ' Start; duplicates are kept and order follows the recordset.
        Dim FAction = EGxState.Start
        Dim sql As String = String.Format("select FJTNumber from T_GxTime where FEmpCode ='{0}' and FIDWG <= 0 and FAction = {1} and FIsLast = 1",
               SqlStr(FEmpCode), CInt(FAction))
        Dim rs As ADODB.Recordset =
            BFO.DBUtil.GetRecordSet(GetDBConn,
            sql,
            wantBreak:=False)

        Dim lst As List(Of String)
        ' The capacity is sized from RecordCount, and the loop itself stops on EOF.
        lst = New List(Of String)(rs.RecordCount)
        While Not rs.EOF
            lst.Add(rs.Txt(0))
            rs.MoveNext()
        End While

        ' The recordset is released after every row has been copied into the list.
        BFO.DBUtil.DisposeRecordset(rs)
        Return lst
    End Function
End Class

#Region "子窗体"
''' <summary>
''' A SubFunc bound to a parent frmBillJXCEntryDTZT; its constructor only passes that parent to the
''' base class.
''' </summary>
Friend Class App_YM
    Inherits SubFunc
    Friend Sub New(parent As frmBillJXCEntryDTZT)
        MyBase.New(parent)
    End Sub


End Class
#End Region
