' Abstract base class for customising frmBillJXCEntryDTZT. A subclass overrides only the hooks it
' needs, and each hook is named after an event of that form with a Before or After suffix. Every
' default does nothing. Boolean hooks return True and the others return Nothing, so a hook that is
' not overridden changes no outcome. The parent form passed to the constructor is the one piece of
' state shared with subclasses.
Imports BFO

Friend MustInherit Class SubFunc
    ''' <summary>
    ''' Shared slot for one extension instance, visible to any code in the assembly.
    ''' </summary>
    Friend Shared g_TOPExFunc_SubFunc As SubFunc
    ''' <summary>
    ''' Form being customised. It is protected so overrides such as App_BelneNorSC2 can read and
    ''' change its controls, timers and step lists.
    ''' </summary>
    Protected parent As frmBillJXCEntryDTZT
    Friend Sub New(parent As frmBillJXCEntryDTZT)
        Me.parent = parent
    End Sub

    ''' <summary>
    ''' Sub hooks default to an empty body, leaving the form unchanged after the event.
    ''' </summary>
    Public Overridable Sub RptInitData_After()
    End Sub

    Public Overridable Sub ComboBoxChanged_After(cmb_gx As ComboBox, gx As frmBillJXCEntryDTZT.T_Gx)

    End Sub

    Public Overridable Function SetCurrentEmp_Before(FEmpCode As String) As Boolean
        Return True
    End Function

    ''' <summary>
    ''' Nothing means no preset batch values are supplied.
    ''' </summary>
    Public Overridable Function ButtonClick_LoadPreset(btnBatch As Button) As FrmBatchInput.PresetValue
        Return Nothing
    End Function

    ''' <summary>
    ''' Boolean hooks return True by default; an override returns False to report a refusal to the
    ''' caller.
    ''' </summary>
    Public Overridable Function ButtonClick_SaveAfter_UpdateBefore(btnUpdate As Button, state As EGxState, oDict As Dictionary, uDict As Dictionary) As Boolean
        Return True
    End Function

    Public Overridable Function vsContent_ButtonClicked_SaveBefore(vsContent As AxFPUSpreadADO.AxfpSpread, e As AxFPUSpreadADO._DSpreadEvents_ButtonClickedEvent, timeItem As Tbl.T_GxTime) As Boolean
        Return True
    End Function

    Public Overridable Function txt_FNote2_DoubleClick_Before(vsContent As AxFPUSpreadADO.AxfpSpread, txt_FNote2 As TextBox, e As EventArgs) As Boolean
        Return True
    End Function

    Public Overridable Sub vsContent_Clicked_After(vsContent As AxFPUSpreadADO.AxfpSpread, e As AxFPUSpreadADO._DSpreadEvents_ClickEvent, state As EGxState, oDict As Dictionary, oDictMx As Dictionary)
    End Sub

    Public Overridable Function ScanSaveOne_LoadUnCompleted_Before(timeItem As Tbl.T_GxTime, ByRef vecUncompleted As Vector, FEmpCode As String, cmb_gx As String, QD As String, ByRef FGXName As String, ByRef ce As String) As Boolean
        Return True
    End Function

    Public Overridable Function ScanSaveOne_LoadGxTime_Before(timeItem As Tbl.T_GxTime, txtscanzj As String, cmb_gx As String, gx As String, FEmpCode As String, ByRef hasLoad As Boolean, pStepAction As Integer) As Boolean
        Return True
    End Function

    ''' <summary>
    ''' The default True lets the scan proceed. App_BelneNorSC2 overrides this and always
    ''' returns False, reporting the result through ScanRes instead.
    ''' </summary>
    Public Overridable Function ScanSaveOne_PrevUncompleted_SaveBefore(pStep As frmBillJXCEntryDTZT.EntryStep, timeItem As Tbl.T_GxTime, vecUncompleted As Vector, ByRef txtscanzj As String, IsBatchAuto As Boolean, ByRef lblGXName As String, ByRef lbl_FQtyDD As String, refreshStartPause As Boolean, presetValue As FrmBatchInput.PresetValue, ByRef ScanRes As Boolean) As Boolean
        Return True
    End Function

    ''' <summary>
    ''' Hooks returning a record or a where-clause default to Nothing; App_BelneNorSC2 overrides
    ''' none of them.
    ''' </summary>
    Public Overridable Function CheckPrevUncompleted_LoadLastOne(where As String, timeItem As Tbl.T_GxTime, FIDCur As Integer, ByRef getItem As Boolean) As Tbl.T_GxTime
        Return Nothing
    End Function

    Public Overridable Function SaveOne_LoadBefore(timeItem As Tbl.T_GxTime, dict As Dictionary, ByRef fid1 As Integer) As Dictionary
        Return Nothing
    End Function

    ''' <summary>
    ''' ByRef parameters such as inc, count and qzx let an override change the caller's values; the
    ''' default leaves them as passed.
    ''' </summary>
    Public Overridable Function SaveOne_SaveAfter_UpdateBefore(dict As Dictionary, fid1 As Integer, timeItem As Tbl.T_GxTime, oDict As Dictionary, maxFID As Integer, ByRef inc As DBUtil.AutoIncrement, ByRef count As Integer, ByRef qzx As Integer) As Boolean
        Return True
    End Function

    Public Overridable Function SaveOne_LoadUpdateWhere(dict As Dictionary, timeItem As Tbl.T_GxTime, maxFID As Integer) As String
        Return Nothing
    End Function

    Public Overridable Function ConfirmCompleted_GetWhere(timeItem As Tbl.T_GxTime) As String
        Return Nothing
    End Function

    Public Overridable Function T_GxTime_GetWhere(t As Tbl.T_GxTime, FIDWG As Integer, FID_Current As Integer, Optional changing_FGXCode_FSubGroup_FSeqNo As Boolean = False, Optional ignoreFGXCode As Boolean = False) As String
        Return Nothing
    End Function

    Public Overridable Function T_GxTime_GetUnCompletedTable_FID_FAction_FGXCode_FJTNumber_FSubGroup_FEntryText3(FJTNumber As String, FBillNo As String, FEmpCode As String, FSubGroup As String, FSeqNo As String) As String
        Return Nothing
    End Function
End Class
