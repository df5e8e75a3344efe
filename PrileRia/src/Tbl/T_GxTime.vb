' Keeps a work-time log in the t_gxtime table: each row records one action (start, pause,
' complete) by an employee on a process step of a bill, and this class both holds one such row and
' queries the others. The instance fields, set by the constructors, SetLotNo or SetSeqNoX, feed
' GetWhere, and most instance queries build their filter through it. A hook object in SubFunc may
' supply that filter first, and two system settings name process codes for which rows are matched
' without the employee filter. When the FGXTimeOneBillNoToMulti setting is positive, filters also
' narrow by FJTNumber, FSubGroup and FSeqNo. The shared functions build similar filters from their
' arguments and return tables or counts without touching an instance.
Imports System.Data.Common
Imports BFO.DBUtil
Imports BFO
Imports ADODB
Namespace Tbl
Public Class T_GxTime
    Inherits BFO.Tbl.T_GxTime

    Public FSubGroup As String
    Public FSeqNo As String
    Public FHour As Decimal
    Public FEntryText3 As String
    Public Fname As String
    Public Fmodel As String

    Private _tic_gx As PrileRia.Tbl.T_ICItem
    Public FXLH As String
    Public FSeqNoI As Integer

    Public FSeqNoX As String
    Public FInterIDRK As Integer

    ''' <summary>
    ''' When no item has been assigned, a new T_ICItem is built from the current FGXCode on every
    ''' read and is not stored, so changing FGXCode changes what later reads return.
    ''' </summary>
    Public Property ticGx As PrileRia.Tbl.T_ICItem
        Get
            If _tic_gx Is Nothing Then
                Return New T_ICItem(0, FGXCode)
            End If
            Return _tic_gx
        End Get
        Set(value As PrileRia.Tbl.T_ICItem)
            _tic_gx = value
        End Set
    End Property

    ''' <summary>
    ''' Records which scanned key identified this row; SetLotNo sets it to FXLH and SetSeqNoX sets
    ''' it to FSeqNoX.
    ''' </summary>
    Friend ScanKey As EScanKey

    ''' <summary>
    ''' The values are distinct powers of two (1, 2, 4).
    ''' </summary>
    Public Enum EScanKey
        FBillNo = 1
        FXLH = 2
        FSeqNoX = 4
    End Enum

    Friend lotNo As ICStockBillEntryLotNo
    Friend bill99 As ICMakeFlow
    Friend billEntry99 As ICMakeFlowEntry

    ''' <summary>
    ''' Makes a blank row; Load, CountGxHour and the other readers use it and fill only the columns
    ''' they select.
    ''' </summary>
    Friend Sub New()

    End Sub
    Public Sub New(FID As Integer)
        Me.FID = FID
    End Sub

    ''' <summary>
    ''' Fills exactly the key fields that GetWhere reads, so the new row can query its own
    ''' uncompleted history right away.
    ''' </summary>
    Friend Sub New(FJTNumber As String, _
                   FBillNo As String, _
                   FEmpCode As String, _
                   FGXCode As String, _
                   FSubGroup As String, _
                   FSeqNo As String)
        Me.FBillNo = FBillNo
        Me.FJTNumber = FJTNumber
        Me.FEmpCode = FEmpCode
        Me.FGXCode = FGXCode
        Me.FSubGroup = FSubGroup
        Me.FSeqNo = FSeqNo
    End Sub

    ''' <summary>
    ''' Reads the same seven key fields as the dictionary constructor, including FEntryText3, which
    ''' GetPrevGxCompleteItem needs.
    ''' </summary>
    Friend Sub New(r As BFO.Common.ISpread)
        FBillNo = r.Txt("FBillNo")
        FGXCode = r.Txt("FGXCode")
        FJTNumber = r.Txt("FJTNumber")
        FSubGroup = r.Txt("FSubGroup")
        FEntryText3 = r.Txt("FEntryText3")
        FSeqNo = r.Txt("FSeqNo")
        FEmpCode = r.Txt("FEmpCode")
    End Sub

    Friend Sub New(oDict As BFO.Dictionary)
        FBillNo = oDict.Txt("FBillNo")
        FGXCode = oDict.Txt("FGXCode")
        FJTNumber = oDict.Txt("FJTNumber")
        FSubGroup = oDict.Txt("FSubGroup")
        FEntryText3 = oDict.Txt("FEntryText3")
        FSeqNo = oDict.Txt("FSeqNo")
        FEmpCode = oDict.Txt("FEmpCode")
    End Sub

    ''' <summary>
    ''' Doubles each single quote so the value can sit inside a quoted SQL literal, e.g. O'Neil
    ''' becomes O''Neil; Nothing is returned unchanged, and String.Format then writes it as an empty
    ''' string.
    ''' </summary>
    Private Shared Function SqlStr(value As String) As String
        If value Is Nothing Then Return value
        Return value.Replace("'", "''")
    End Function

    ''' <summary>
    ''' lotNo must not be Nothing, because its FTxt2 and Bill99 are read at once.
    ''' </summary>
    Public Sub SetLotNo(lotNo As ICStockBillEntryLotNo)
        Me.lotNo = lotNo
        Me.ScanKey = EScanKey.FXLH
        Me.FXLH = lotNo.FTxt2
        bill99 = lotNo.Bill99
    End Sub
    Public Sub SetSeqNoX(FSeqNoX As String)
        Me.FSeqNoX = FSeqNoX
        Me.ScanKey = EScanKey.FSeqNoX
    End Sub

    ''' <summary>
    ''' Passing -1 for both arguments means no FIDWG shortcut and no row excluded, so the filter
    ''' comes from bill, employee and process fields.
    ''' </summary>
    Friend Function GetWhere_Uncompleted() As String
        Return GetWhere(-1, -1)
    End Function

    ''' <summary>
    ''' 取得未完成的单据
    ''' </summary>
    Friend Function GetLast_Uncompleted() As T_GxTime
        ' Returns the newest matching row by FActionTime, or Nothing when none is open.
        Return Load(GetWhere_Uncompleted)
    End Function


    ''' <summary>
    ''' The same search as GetLast_Uncompleted, but the row FIDCurrent is left out, so it finds the
    ''' open row before the current one.
    ''' </summary>
    Friend Function GetPrevLast_Uncompleted(FIDCurrent As Integer) As T_GxTime
        Return Load(GetWhere(-1, FIDCurrent))
    End Function

    ''' <summary>
    ''' Searches with this instance's own FIDWG, so when FIDWG is above 0 the filter is only FIDWG
    ''' plus FAction. On a match it overwrites seven of this instance's fields with the newest row
    ''' and returns True; with no match the fields stay as they were.
    ''' </summary>
    Friend Function LoadOne() As Boolean
        Dim w As String = GetWhere( _
                   FIDWG:=FIDWG, _
                   FID_Current:=-1 _
                   ) & _
                   String.Format(" and FAction={0}", FAction)
        Dim sql As String = String.Format("select top 1 FID, FAction, FGXCode, FJTNumber, FEmpCode, FBillNo, FActionTime from t_gxtime where {0} order by FActionTime desc", w)
        Using dr As System.Data.Common.DbDataReader = BFO.DBUtil.GetDataReader(GetDBConn, sql)
            If dr.Read Then
                FID = DBModule.IntD(dr, 0, 0)
                FAction = DBModule.IntD(dr, 1, 0)
                FGXCode = DBModule.TxtD(dr, 2)
                FJTNumber = DBModule.TxtD(dr, 3)
                FEmpCode = DBModule.TxtD(dr, 4)
                FBillNo = DBModule.TxtD(dr, 5)
                FActionTime = DBModule.DateD(dr, 6)
                Return True
            End If
        End Using
        Return False
    End Function

    ''' <summary>
    ''' Fills only FID, FAction, FGXCode and FJTNumber of the returned row; all other fields keep
    ''' their defaults.
    ''' </summary>
    Private Function Load(where As String) As T_GxTime
        Dim sql As String = String.Format("select top 1 FID, FAction, FGXCode, FJTNumber from t_gxtime where {0} order by FActionTime desc", where)
        Using dr As System.Data.Common.DbDataReader = BFO.DBUtil.GetDataReader(GetDBConn, sql)
            If dr.Read Then
                Dim gxTime As New T_GxTime
                gxTime.FID = DBModule.IntD(dr, 0, 0)
                gxTime.FAction = DBModule.IntD(dr, 1, 0)
                gxTime.FGXCode = DBModule.TxtD(dr, 2)
                gxTime.FJTNumber = DBModule.TxtD(dr, 3)
                Return gxTime
            End If
        End Using
        Return Nothing
    End Function

    ''' <param name="FIDWG">如果>0,则不按其它条件查询</param>
    Private Function GetWhere(FIDWG As Integer, FID_Current As Integer, _
                                     Optional changing_FGXCode_FSubGroup_FSeqNo As Boolean = False, _
                                     Optional ignoreFGXCode As Boolean = False) As String
        ' A non-Nothing result from the hook is used as the whole filter, skipping every branch
        ' below; only the FID exclusion at the end is still added to it.
        Dim where0 As String = Nothing
        If PrileRia.SubFunc.g_TOPExFunc_SubFunc IsNot Nothing Then
            where0 = PrileRia.SubFunc.g_TOPExFunc_SubFunc.T_GxTime_GetWhere(Me, _
                                            FIDWG, FID_Current, _
                                            changing_FGXCode_FSubGroup_FSeqNo, ignoreFGXCode)
        End If
        If where0 Is Nothing Then
            ' FIDWG above 0 replaces all other conditions. Otherwise rows must have FIDWG <= 0.
            ' Example: FBillNo A1, FEmpCode E1, FGXCode G1 matching neither setting, multi mode
            ' off, no exclusion gives " FBillNo ='A1' And FEmpCode ='E1' and FIDWG <= 0  and
            ' FGXCode = 'G1'".
            If FIDWG > 0 Then
                where0 = String.Format(" FIDWG = {0} ", FIDWG)
            Else
                Dim s1 As String = MdlMain.MyEnv.oDictSysICProp.Txt("FGXSMOpenGXLLSGX")
                Dim s2 As String = MdlMain.MyEnv.oDictSysICProp.Txt("FGXSMOpenGXRKSGX")
                ' When FGXCode equals either configured code, the employee condition is dropped
                ' and rows of every employee on the bill match. An empty setting never matches.
                If Not String.IsNullOrEmpty(s1) AndAlso FGXCode = s1 Then
                    where0 = String.Format(" FBillNo ='{0}' and FIDWG <= 0 ", SqlStr(FBillNo))
                ElseIf Not String.IsNullOrEmpty(s2) AndAlso FGXCode = s2 Then
                    where0 = String.Format(" FBillNo ='{0}' and FIDWG <= 0 ", SqlStr(FBillNo))
                Else
                    where0 = String.Format(" FBillNo ='{0}' And FEmpCode ='{1}' and FIDWG <= 0 ", SqlStr(FBillNo), SqlStr(FEmpCode))
                End If
                ' changing_FGXCode_FSubGroup_FSeqNo drops the process and sub-key conditions
                ' together, while ignoreFGXCode drops only the process condition.
                If Not changing_FGXCode_FSubGroup_FSeqNo Then
                    If Not ignoreFGXCode Then where0 &= String.Format(" and FGXCode = '{0}'", SqlStr(FGXCode))
                    If IsMulti_By_FSubGroup_FSeqNo Then
                        ' Each sub-key is added only when it is non-empty, so an empty FSubGroup
                        ' matches rows of any subgroup.
                        If Not String.IsNullOrEmpty(FJTNumber) Then where0 &= String.Format(" and FJTNumber = '{0}'", SqlStr(FJTNumber))
                        If Not String.IsNullOrEmpty(FSubGroup) Then where0 &= String.Format(" and FSubGroup = '{0}'", SqlStr(FSubGroup))
                        If Not String.IsNullOrEmpty(FSeqNo) Then where0 &= String.Format(" and FSeqNo = '{0}'", SqlStr(FSeqNo))
                    End If
                End If
            End If
        End If
        ' Added on both the hook path and the built path; a value of 0 or below excludes nothing.
        If FID_Current > 0 Then where0 &= String.Format(" and FID <> {0}", FID_Current)
        Return where0
    End Function

    ''' <summary>
    ''' The setting is read on each access, so a change takes effect on the next query; any value
    ''' above 0 turns multi mode on.
    ''' </summary>
    Friend Shared ReadOnly Property IsMulti_By_FSubGroup_FSeqNo As Boolean
        Get
            Dim i As Integer = MdlMain.gDictSysICProp.Int("FGXTimeOneBillNoToMulti")
            Return i > 0
        End Get
    End Property
    ''' <summary>
    ''' 36秒内算是0
    ''' </summary>
    Const C_Min_FHourSJ_Second As Integer = 36

    ''' <summary>
    ''' The synthetic row at _now is passed as the end point, so an open Start with no later Pause
    ''' or Complete is timed up to _now. Example: a Start at 10:00:00 and _now at 10:00:30 give 30
    ''' seconds, below 36, so True.
    ''' </summary>
    Friend Function IsZeroHour_GxHour_FHourSJ(_now As DateTime) As Boolean
        Dim gxT As New T_GxTime
        gxT.FActionTime = _now
        Dim xHour = CountGxHour(gxT)
        Return xHour.FHourSJ_Second < C_Min_FHourSJ_Second
    End Function

    ''' <summary>
    ''' Holds the measured seconds and the sum of the logged FHour values. FHourSJ converts seconds
    ''' to hours on each read, e.g. 5400 seconds gives 1.5.
    ''' </summary>
    Friend Class GxHour
        Friend FHourSJ_Second As Decimal
        Friend ReadOnly Property FHourSJ As Decimal
            Get
                Return BFO.InputUtil.GetDecimalFmt(FHourSJ_Second / 3600)
            End Get
        End Property
        '预测耗时
        Friend FHourYC As Decimal
    End Class

    ''' <summary>
    ''' Rows are read newest first. A Pause or Complete row becomes the pending end, and the next
    ''' older Start closes the pair by adding end minus start in seconds. Example: Complete 11:00,
    ''' Start 10:30, Pause 10:00, Start 09:00 gives 1800 + 3600 = 5400 seconds. A Start with no
    ''' pending end is skipped. Of two end rows in a row, the older one replaces the newer. vtEnd
    ''' seeds the pending end, and by default the rows are the uncompleted ones from GetWhere.
    ''' </summary>
    Friend Function CountGxHour(Optional vtEnd As T_GxTime = Nothing, Optional whereAdd As String = Nothing) As GxHour
        If whereAdd Is Nothing Then whereAdd = GetWhere_Uncompleted()
        Dim sql As String = String.Format("Select FID, FHour, FActionTime, FAction from t_gxtime where {0} order by FActionTime desc", whereAdd)
        Dim xH As New GxHour
        Dim gxd1 As T_GxTime
        Dim gxTime0 As T_GxTime = vtEnd
        Using dr As System.Data.Common.DbDataReader = BFO.DBUtil.GetDataReader(GetDBConn, sql)
            Do While dr.Read
                Dim m As New T_GxTime
                m.FHour = DBModule.DecD(dr, 1, 0)
                m.FActionTime = DBModule.DateD(dr, 2, Nothing)
                m.FAction = DBModule.IntD(dr, 3, 0)
                ' FHourYC adds the FHour of every row read, whatever its action.
                xH.FHourYC += m.FHour
                If m.FAction = EGxState.Pause Or m.FAction = EGxState.Complete Then
                    gxTime0 = m
                ElseIf m.FAction = EGxState.Start And gxTime0 IsNot Nothing Then
                    gxd1 = m
                    Dim ts As TimeSpan = gxTime0.FActionTime.Subtract(gxd1.FActionTime)
                    xH.FHourSJ_Second += CDec(ts.TotalSeconds)
                    gxd1 = Nothing
                    gxTime0 = Nothing
                End If
            Loop
        End Using
        ' Rounding happens once after the loop, so per-pair fractions are summed at full
        ' precision.
        xH.FHourSJ_Second = Math.Round(xH.FHourSJ_Second, 2)
        Return xH
    End Function


    Friend Function GetCurrentStartItem() As T_GxTime
        ' Returns a row holding only FQtyJH and FJJR from the newest open Start. The loop returns
        ' on its first pass, so at most one row is read; with none it returns Nothing.
        Dim sql As String = String.Format("Select top 1 FQtyJH, FJJR from t_gxtime where {0} and FAction={1} order by FActionTime desc", GetWhere_Uncompleted, CInt(EGxState.Start))
        Using dr As System.Data.Common.DbDataReader = BFO.DBUtil.GetDataReader(GetDBConn, sql)
            Do While dr.Read
                Dim it As New T_GxTime
                it.FQtyJH = DBModule.DecD(dr, 0, 0)
                it.FJJR = DBModule.TxtD(dr, 1)
                Return it
            Loop
        End Using
        Return Nothing
    End Function

    ''' <summary>
    ''' 取得上一道流完的工序
    ''' </summary>
    Friend Function GetPrevGxCompleteItem() As T_GxTime
        ' Looks only at rows already linked (FIDWG > 0) on the same bill and FEntryText3 but under
        ' a different process code. Of the Complete rows, the newest is taken, and only its FIDWG
        ' and FEntryText3 are returned.
        Dim where As String = String.Format(" FBillNo ='{0}' and FIDWG > 0 and FGXCode <> '{1}' and FEntryText3='{2}' ", SqlStr(FBillNo), SqlStr(FGXCode), SqlStr(FEntryText3))
        If IsMulti_By_FSubGroup_FSeqNo Then
            If Not String.IsNullOrEmpty(FJTNumber) Then where &= String.Format(" and FJTNumber = '{0}'", SqlStr(FJTNumber))
            If Not String.IsNullOrEmpty(FSubGroup) Then where &= String.Format(" and FSubGroup = '{0}'", SqlStr(FSubGroup))
            If Not String.IsNullOrEmpty(FSeqNo) Then where &= String.Format(" and FSeqNo = '{0}'", SqlStr(FSeqNo))
        End If
        Dim sql As String = String.Format("Select top 1 FIDWG,FEntryText3 from t_gxtime where {0} and FAction={1} order by FActionTime desc", where, CInt(EGxState.Complete))
        Using dr As System.Data.Common.DbDataReader = BFO.DBUtil.GetDataReader(GetDBConn, sql)
            Do While dr.Read
                Dim it As New T_GxTime
                it.FIDWG = DBModule.IntD(dr, 0, 0)
                it.FEntryText3 = DBModule.TxtD(dr, 1)
                Return it
            Loop
        End Using
        Return Nothing
    End Function

    ''' <summary>
    ''' 工时完成确认时,是否自动完成流转
    ''' </summary>
    Friend Shared ReadOnly Property FGxTimeCompletedConfirm As Boolean
        Get
            ' Val yields 0 for an empty or non-numeric setting, so only a positive number turns
            ' this on.
            Return Val(gDictSysICProp.Item("FGxTimeCompletedConfirm")) > 0
        End Get
    End Property

    ''' <summary>
    ''' FQtyJH is derived on each read, e.g. 90 + 8 + 2 = 100. LoadConfirmData never sets FQtyBLPTZ
    ''' or FBLYYTZ, so for loaded data FQtyJH equals FQtyLP + FQtyBLP.
    ''' </summary>
    Friend Class ConfirmData
        Friend FQtyLP As Decimal
        Friend FQtyBLP As Decimal
        Friend ReadOnly Property FQtyJH As Decimal
            Get
                Return FQtyLP + FQtyBLP + FQtyBLPTZ
            End Get
        End Property
        Friend FQtyBLPTZ As Decimal
        Friend FBLYY As String
        Friend FBLYYTZ As String
        Friend FJSR As String
        Friend FDateJS As DateTime
    End Class

    Friend ToMX As ConfirmData

    ''' <summary>
    ''' FID must already be set. Besides returning the data, it overwrites FJTNumber and FEntryText3
    ''' and stores the result in ToMX; when no row has that FID it returns Nothing and leaves ToMX
    ''' as it was.
    ''' </summary>
    Friend Function LoadConfirmData() As ConfirmData
        Dim sql As String = String.Format("Select top 1 FJTNumber,FEntryText3,FQtyLP,FQtyBLP,FBLYY,FJSR,FDateJS from t_gxtime where FID={0} order by FActionTime desc", FID)
        Using dr As System.Data.Common.DbDataReader = BFO.DBUtil.GetDataReader(GetDBConn, sql)
            Do While dr.Read
                FJTNumber = DBModule.TxtD(dr, 0)
                FEntryText3 = DBModule.TxtD(dr, 1)
                ToMX = New ConfirmData
                ToMX.FQtyLP = DBModule.DecD(dr, 2, 0)
                ToMX.FQtyBLP = DBModule.DecD(dr, 3, 0)
                ToMX.FBLYY = DBModule.TxtD(dr, 4)
                ToMX.FJSR = DBModule.TxtD(dr, 5)
                ToMX.FDateJS = DBModule.DateD(dr, 6)
                Return ToMX
            Loop
        End Using
        Return Nothing
    End Function
    ''' <param name="FIDWG">=0,则忽略它</param>
    ''' <param name="FIDCur">=0表示没有这个限制</param>
    Friend Shared Function GetWhere_By_FBillNo_FEmpCode_FGXCode_FSubGroup(FJTNumber As String, _
                                  FBillNo As String, _
                                  FEmpCode As String, _
                                  FGXCode As String, _
                                  Optional FSubGroup As String = Nothing, _
                                  Optional FSeqNo As String = Nothing, _
                                  Optional FIDWG As Integer = 0, Optional FIDCur As Integer = 0) As String
        ' A shared counterpart of GetWhere with no hook. It always requires FGXCode, even when the
        ' employee condition is dropped, and always excludes FFPType 1, so its matches can differ
        ' from GetWhere's for the same values.
        Dim where0 As String

        If FIDWG > 0 Then
            where0 = String.Format(" FIDWG = {0} ", FIDWG)
        Else
            Dim s1 As String = MdlMain.MyEnv.oDictSysICProp.Txt("FGXSMOpenGXLLSGX")
            Dim s2 As String = MdlMain.MyEnv.oDictSysICProp.Txt("FGXSMOpenGXRKSGX")
            If Not String.IsNullOrEmpty(s1) AndAlso FGXCode = s1 Then
                where0 = String.Format(" FBillNo ='{0}' and FGXCode = '{1}' and FIDWG <= 0 and FFPType<>1 ", SqlStr(FBillNo), SqlStr(FGXCode))
            ElseIf Not String.IsNullOrEmpty(s2) AndAlso FGXCode = s2 Then
                where0 = String.Format(" FBillNo ='{0}' and FGXCode = '{1}' and FIDWG <= 0 and FFPType<>1 ", SqlStr(FBillNo), SqlStr(FGXCode))
            Else
                where0 = String.Format(" FBillNo ='{0}' And FEmpCode ='{1}' and FGXCode = '{2}' and FIDWG <= 0 and FFPType<>1 ", SqlStr(FBillNo), SqlStr(FEmpCode), SqlStr(FGXCode))
            End If
            If IsMulti_By_FSubGroup_FSeqNo Then
                If Not String.IsNullOrEmpty(FJTNumber) Then where0 &= String.Format(" and FJTNumber = '{0}'", SqlStr(FJTNumber))
                If Not String.IsNullOrEmpty(FSubGroup) Then where0 &= String.Format(" and FSubGroup = '{0}'", SqlStr(FSubGroup))
                If Not String.IsNullOrEmpty(FSeqNo) Then where0 &= String.Format(" and FSeqNo = '{0}'", SqlStr(FSeqNo))
            End If
        End If
        If FIDCur > 0 Then where0 &= String.Format(" and FID <> {0}", FIDCur)
        Return where0
    End Function

    ''' <summary>
    ''' 0 is the value that the FIDCur and FID_Current parameters here treat as no exclusion,
    ''' because they only exclude when above 0.
    ''' </summary>
    Public Const FID_Contain_Last As Integer = 0
    ''' <summary>
    ''' 取得未完成的单据
    ''' </summary>
    ''' <remarks>考虑多人时,只能取当前人的工时明细</remarks>
    Public Shared Function GetUnCompletedTable_FID_FAction_FGXCode_FJTNumber_FSubGroup_FEntryText3(FJTNumber As String, FBillNo As String, FEmpCode As String, FSubGroup As String, FSeqNo As String, FGXCode As String) As DataTable
        Dim where0 As String = Nothing
        If SubFunc.g_TOPExFunc_SubFunc IsNot Nothing Then
            where0 = SubFunc.g_TOPExFunc_SubFunc.T_GxTime_GetUnCompletedTable_FID_FAction_FGXCode_FJTNumber_FSubGroup_FEntryText3(FJTNumber, FBillNo, FEmpCode, FSubGroup, FSeqNo)
        End If
        ' Without a hook filter, the condition mirrors GetWhere's employee rule and adds FIsLast =
        ' 1, so only rows that SetLastRow marked as last are returned.
        If where0 Is Nothing Then

            Dim s1 As String = MdlMain.MyEnv.oDictSysICProp.Txt("FGXSMOpenGXLLSGX")
            Dim s2 As String = MdlMain.MyEnv.oDictSysICProp.Txt("FGXSMOpenGXRKSGX")
            If Not String.IsNullOrEmpty(s1) AndAlso s1 = FGXCode Then
                where0 = String.Format(" FBillNo ='{0}' and FGXCode='{2}' and FIDWG <= 0 and FIsLast = 1", SqlStr(FBillNo), SqlStr(FEmpCode), SqlStr(FGXCode))
            ElseIf Not String.IsNullOrEmpty(s2) AndAlso s2 = FGXCode Then
                where0 = String.Format(" FBillNo ='{0}' and FGXCode='{2}' and FIDWG <= 0 and FIsLast = 1", SqlStr(FBillNo), SqlStr(FEmpCode), SqlStr(FGXCode))
            Else
                where0 = String.Format(" FBillNo ='{0}' And FEmpCode ='{1}' and FGXCode='{2}' and FIDWG <= 0 and FIsLast = 1", SqlStr(FBillNo), SqlStr(FEmpCode), SqlStr(FGXCode))
            End If

        End If
        ' Appended even to a hook-supplied filter, unlike GetWhere, where the hook result is used
        ' whole.
        If IsMulti_By_FSubGroup_FSeqNo Then
            If Not String.IsNullOrEmpty(FJTNumber) Then where0 &= String.Format(" and FJTNumber = '{0}'", SqlStr(FJTNumber))
            If Not String.IsNullOrEmpty(FSubGroup) Then where0 &= String.Format(" and FSubGroup = '{0}'", SqlStr(FSubGroup))
            If Not String.IsNullOrEmpty(FSeqNo) Then where0 &= String.Format(" and FSeqNo = '{0}'", SqlStr(FSeqNo))
        End If
        Return BFO.DBUtil.GetDataTable(GetDBConn, String.Format("select fbillno,fqtyLP,JZFQTY,FID, FAction, FGXCode, FJTNumber,FSubGroup,FSeqNo,FEntryText3 from t_gxtime where {0} order by FActionTime desc", where0))
    End Function


    Public Shared Function GetUnCompletedTable_FID_FAction_FGXCode_FJTNumber_FSubGroup_FEntryText3WG(FJTNumber As String, FBillNo As String, FEmpCode As String, FSubGroup As String, FSeqNo As String) As DataTable
        Dim where0 As String


        ' FIDWG >= 0 covers both unlinked rows (0) and linked ones. The name and model columns
        ' selected come from t_gxtime itself, joined through FBillNoOld.
        where0 = String.Format(" v1.FBillNo ='{0}' And v1.FEmpCode ='{1}' and v1.FIDWG >= 0 and FIsLast = 1", SqlStr(FBillNo), SqlStr(FEmpCode))

        If IsMulti_By_FSubGroup_FSeqNo Then
            If Not String.IsNullOrEmpty(FJTNumber) Then where0 &= String.Format(" and FJTNumber = '{0}'", SqlStr(FJTNumber))
            If Not String.IsNullOrEmpty(FSubGroup) Then where0 &= String.Format(" and FSubGroup = '{0}'", SqlStr(FSubGroup))
            If Not String.IsNullOrEmpty(FSeqNo) Then where0 &= String.Format(" and FSeqNo = '{0}'", SqlStr(FSeqNo))
        End If
        Return BFO.DBUtil.GetDataTable(GetDBConn, String.Format("select v1.fbillno,v1.fqtyLP,JZFQTY,v1.FID, FAction, FGXCode, FJTNumber,v1.FIDWG,v1.FSubGroup,v1.FSeqNo,v1.FEntryText3,v1.FEntryText5,v1.FName,v1.FModel
from t_gxtime as v1 
   left join ICMakeFlow u1 on u1.FBillNo = v1.FBillNoOld
LEFT join t_icitem ticcp on ticcp.FItemID =u1.fitemid  where {0} order by FActionTime desc", where0))
    End Function


    Public Shared Function GetUnCompletedTable_FID_FAction_FGXCode_FJTNumber_FSubGroup_FEntryText3Cha(FBillNo As String, FEmpCode As String, FSubGroup As String, FGXCode As String, FSeqNo As String) As DataTable
        ' Takes FGXCode from the first FAction = 3 row of the bill, then collects the FIDs of
        ' FAction = 3 rows under a fixed process code whose FEntryText5 equals the bill. An empty
        ' collection shows a message and returns Nothing.
        Dim sqlcx As String = String.Format("select FGXCode,FQtyLP,FQtyBLP from t_gxtime  where FBillNo='" + SqlStr(FBillNo) + "' and FAction=3")
        Dim rsgx As ADODB.Recordset = GetDBConn.Execute(sqlcx)
        Dim FGXCodeA As String = rsgx.Txt("FGXCode")
        sqlcx = String.Format("select  FID from t_gxtime where FGXCode='" + "GX.002" + "' and FAction=3   and  FEntryText5='" + SqlStr(FBillNo) + "'")
        Dim rsgxx As ADODB.Recordset = GetDBConn.Execute(sqlcx)
        If rsgxx.RecordCount = 0 Then
            MsgBox("工序已流转，请输入正确的工序流程转！", vbOKOnly, "信息提示")

            Return Nothing
        Else
            Dim fids As String = ""
            For i As Integer = 0 To rsgxx.RecordCount - 1
                If fids <> "" Then fids &= ","
                fids &= rsgxx.Rows(i)("FID")
            Next
            ' When both FSubGroup and the first row's code equal the fixed code, each collected
            ' row is returned with ABC = its FYWGSL minus the FYWGSL of other employees' collected
            ' rows with the same FEntryText5. When no such rows exist the SUM is null, so ISNULL
            ' falls back to FQtyLP. Rows whose ABC is 0 are dropped.
            If FSubGroup = "GX.002" And FGXCodeA = "GX.002" Then
                Return DBUtil.GetRecordSet(GetDBConn, String.Format("select *  from (select a.fbillno,a.fID,FSubGroup,FJTNumber,FSeqNo,FEntryText3,FQtyLP,FEntryText5,ABC=ISNULL(FYWGSL-(select SUM(FYWGSL) from t_gxtime b where fid in (" + fids + ") and b.FEmpCode<> A.FEmpCode and b.FEntryText5= a.FEntryText5 and b.FAction =3 ),FQtyLP) from  t_gxtime a   where FID in(" + fids + "))aa
            where aa.ABC <> 0"))
            Else
                ' Otherwise returns one aggregated row per bill, summing JZFQTY and FQTYLP over
                ' its FAction = 3 rows and taking the maximum of the text columns.
                Return DBUtil.GetRecordSet(GetDBConn, String.Format("select max(fid) as fid, max(fbillno) as fbillno,max(FSubGroup) as FSubGroup,max(FJTNumber) as FJTNumber,max(FSeqNo) as FSeqNo,max(FEntryText3) as FEntryText3,sum(JZFQTY) as JZFQTY ,sum(FQTYLP) as FQTYLP,max(FEntryText5) as FEntryText5,max(fitemid) as fitemid from   t_gxtime   where FBillNo='" + SqlStr(FBillNo) + "' and FAction=3 group by FBillNo "))
            End If
        End If

    End Function

    ''' <summary>
    ''' Works like the Cha variant, except that the first code is taken from rows whose FEntryText5
    ''' is the bill, and the aggregated branch groups rows by that FEntryText5 and adds item name
    ''' and model through ICMakeFlow.
    ''' </summary>
    Public Shared Function GetUnCompletedTable_FID_FAction_FGXCode_FJTNumber_FSubGroup_FEntryText3Cha1(FBillNo As String, FEmpCode As String, FSubGroup As String, FGXCode As String, FSeqNo As String) As DataTable
        Dim sqlcx As String = String.Format("select FGXCode from t_gxtime  where FEntryText5='" + SqlStr(FBillNo) + "'")
        Dim rsgx As ADODB.Recordset = GetDBConn.Execute(sqlcx)
        Dim FGXCodeA As String = rsgx.Txt("FGXCode")




        sqlcx = String.Format("Select FInterID From ICMakeFlow Where FBillNo='" + SqlStr(FBillNo) + "'")
        Dim rs As ADODB.Recordset = GetDBConn.Execute(sqlcx)
        Dim FinterIDa As Integer = rs.Int("FInterID")
        sqlcx = String.Format("select  FID from t_gxtime where FGXCode='" + "GX.002" + "' and FAction=3   and  FEntryText5='" + SqlStr(FBillNo) + "'")
        Dim rsgxx As ADODB.Recordset = GetDBConn.Execute(sqlcx)
        If rsgxx.RecordCount = 0 Then
            MsgBox("工序已流转，请输入正确的工序流程转！", vbOKOnly, "信息提示")

            Return Nothing
        Else
            Dim fids As String = ""
            For i As Integer = 0 To rsgxx.RecordCount - 1
                If fids <> "" Then fids &= ","
                fids &= rsgxx.Rows(i)("FID")
            Next
            If FSubGroup = "GX.002" And FGXCodeA = "GX.002" Then
                Return DBUtil.GetRecordSet(GetDBConn, String.Format("select *  from (select a.fbillno,a.fID,FSubGroup,FJTNumber,FSeqNo,FEntryText3,FQtyLP,FEntryText5,ABC=ISNULL(FYWGSL-(select SUM(FYWGSL) from t_gxtime b where fid in (" + fids + ") and b.FEmpCode<> A.FEmpCode and b.FEntryText5= a.FEntryText5 and b.FAction =3 ),FQtyLP) from  t_gxtime a   where FID in(" + fids + "))aa
            where aa.ABC <> 0"))
            Else
                Return DBUtil.GetRecordSet(GetDBConn, String.Format("select max(v1.fid) as fid, max(v1.fbillno) as fbillno,max(v1.FSubGroup) as FSubGroup,max(FJTNumber) as FJTNumber,max(v1.FSeqNo) as FSeqNo,max(v1.FEntryText3) as FEntryText3,sum(JZFQTY) as JZFQTY ,sum(v1.FQTYLP) as FQTYLP,max(v1.FEntryText5) as FEntryText5, max(ticcp.FName) as fname,max(ticcp.FModel) as FModel
from   t_gxtime as v1 
 left join ICMakeFlow u1 on u1.FBillNo = v1.FBillNo 
LEFT join t_icitem ticcp on ticcp.FItemID =u1.fitemid where v1.FEntryText5='" + SqlStr(FBillNo) + "' and FAction=3 group by v1.FBillNo "))
            End If
        End If


    End Function


    Public Shared Function GetUnCompletedTable_FID_FAction_FGXCode_FJTNumber_FSubGroup_FEntryText3A(
                 FBillNo As String,
                 FEmpCode As String, FGXCode As String, FSubGroup As String, FSeqNo As String) As DataTable


        ' A fixed process code is used for the FID list here. ABC subtracts the FYWGSL of other
        ' employees' FAction = 3 rows on the same bill whose FSubGroup differs but whose
        ' FEntryText3 matches. With no such rows, ISNULL falls back to FQtyLP.
        Dim sqlcx As String = String.Format("Select FInterID From ICMakeFlow Where FBillNo='" + SqlStr(FBillNo) + "'")
        Dim rs As ADODB.Recordset = GetDBConn.Execute(sqlcx)

        Dim FinterIDa As Integer = rs.Int("FInterID")
        Dim s1 As String = "GX.001"
        sqlcx = String.Format("select  FID from t_gxtime where FGXCode='" + s1 + "' and FAction=3   and  FBillNo='" + SqlStr(FBillNo) + "'")
        Dim rsgx As ADODB.Recordset = GetDBConn.Execute(sqlcx)
        Dim fids As String = ""
        For i As Integer = 0 To rsgx.RecordCount - 1
            If fids <> "" Then fids &= ","
            fids &= rsgx.Rows(i)("FID")
        Next
        ' With no such record the list matches no row (an empty IN list is not valid SQL).
        If fids = "" Then fids = "0"
        Return DBUtil.GetRecordSet(GetDBConn, String.Format("select *  from (select a.fID,jzfqty,FSubGroup,FJTNumber,FSeqNo,FEntryText3,FQtyLP,ABC=ISNULL(FYWGSL-(select SUM(FYWGSL) from t_gxtime b where FBillNo='" + SqlStr(FBillNo) + "' and b.FEmpCode<> A.FEmpCode and a.FSubGroup<>b.FSubGroup and b.FEntryText3= a.FEntryText3 and b.FAction =3 ),FQtyLP) from  t_gxtime a   where FID in(" + fids + "))aa
where aa.ABC <> 0"))
    End Function
    ''' <summary>
    ''' 检查是否是最后一行
    ''' </summary>
    Public Shared Function IsLastRow(FGXCode As String, FJTNumber As String, FBillNo As String, FEmpCode As String, FSubGroup As String, FSeqNo As String, FIDCur As Integer) As Boolean
        Dim where0 As String

        ' The employee condition is always required here, unlike in GetWhere.
        where0 = String.Format(" FBillNo ='{0}' And FEmpCode ='{1}' and FIDWG <= 0 and FGXCode='{2}' ", SqlStr(FBillNo), SqlStr(FEmpCode), SqlStr(FGXCode))
        If IsMulti_By_FSubGroup_FSeqNo Then
            If Not String.IsNullOrEmpty(FJTNumber) Then where0 &= String.Format(" and FJTNumber = '{0}'", SqlStr(FJTNumber))
            If Not String.IsNullOrEmpty(FSubGroup) Then where0 &= String.Format(" and FSubGroup = '{0}'", SqlStr(FSubGroup))
            If Not String.IsNullOrEmpty(FSeqNo) Then where0 &= String.Format(" and FSeqNo = '{0}'", SqlStr(FSeqNo))
        End If
        ' Only FFPType = 0 rows count. With no matching row, FIDCur counts as last.
        Dim obj As Object = BFO.DBUtil.GetFieldValue(GetDBConn, String.Format("select top 1 FID from t_gxtime where {0} and FFPType = 0 order by FActionTime desc", where0))
        If obj Is Nothing Then Return True
        Dim FID As Integer = obj
        ' Example: if the newest match has FID 57, FIDCur 57 returns True and 56 returns False.
        Return FID = FIDCur
    End Function

    ''' <summary>
    ''' 设为最后一行这时,将上一行设为非最后一行
    ''' </summary>
    Public Shared Function SetLastRow(FJTNumber As String, FBillNo As String, FEmpCode As String, FGXCode As String, FSubGroup As String, FSeqNo As String, FIDWG As Integer, lastFID As Integer, isLast As Boolean, ByRef prevState As EGxState) As Integer
        ' lastFID is passed as the exclusion, so the row found is the newest matching row other
        ' than lastFID. When FIDWG is above 0, that value alone decides the match.
        Dim where0 As String = T_GxTime. _
                                GetWhere_By_FBillNo_FEmpCode_FGXCode_FSubGroup(FJTNumber, _
                                                              FBillNo, FEmpCode, FGXCode, _
                                                              FSubGroup, FSeqNo, FIDWG, lastFID)
        Dim v As BFO.Dictionary = BFO.DBUtil.GetFieldValues(GetDBConn, _
                                                           String.Format("select top 1 FID, FAction from t_gxtime where {0} order by FActionTime desc", where0) _
                                                           )
        ' Its FAction is returned through prevState, and its FIsLast becomes 1 or 0 from isLast.
        ' The result is the number of rows updated, or 0 with prevState unchanged when no row
        ' matches.
        If v IsNot Nothing Then
            prevState = v.Int("FAction")
            Dim sql As String = String.Format("update t_gxtime set FIsLast = {1} where FID = {0}", v.Item("FID"), If(isLast, 1, 0))
            Return GetDBConn.ExecuteNonQuery(sql)
        End If
        Return 0
    End Function

    Public Shared Function GetList_FJTNumber_Emp_AlreadyStart_UnCompleted(FEmpCode As String) As List(Of String)
        Dim FAction As Integer = EGxState.Start
        ' Lists the FJTNumber of every unlinked row where this employee's latest flagged action is
        ' still Start; duplicates are kept.
        Dim sql As String = String.Format("select FJTNumber from t_gxtime where FEmpCode ='{0}' and FIDWG <= 0 and FAction = {1} and FIsLast = 1", SqlStr(FEmpCode), FAction)
        Dim rs As ADODB.Recordset = BFO.DBUtil.GetRecordSet(GetDBConn, sql)
        Dim oList As New List(Of String)(rs.RecordCount)
        Do While Not rs.EOF
            oList.Add(rs.Txt(0))
            rs.MoveNext()
        Loop
        ' The recordset is disposed only after the loop has copied every value into the list.
        BFO.DBUtil.DisposeRecordset(rs)
        Return oList
    End Function
End Class
End Namespace
