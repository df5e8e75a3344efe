' Holds the state shared by the launchers: the cloned environment, a local database connection
' opened on first use, the account name, and the compatibility flag that maps new class ids back
' to old ones. The read-only properties only forward members of MyEnv, so a launcher's Show must
' assign it before any of them is read.
Imports BFO
Imports BFO.Tbl
Imports BFO.Common

Module MdlMain

    Friend MyEnv As BFO.Env
    Dim m_oDBConnLoc As ADODB.Connection
    Public g_AcctName As String

    Public Const m_conAppName As String = "SYERP"
    Public Const m_LocDBName As String = "PrileRia.db"

    ''' <summary>
    ''' Rpt28001 and Rpt28002 set this before they delegate. While it is True, ids above 28500 are
    ''' lowered by 500.
    ''' </summary>
    Friend RightIsCompat As Boolean


    Public Function CheckAccessRight(ByVal oConn As ADODB.Connection, _
                                     ByVal FApp As String, _
                                     ByVal FFrm As String, _
                                     ByVal FFunc As String, _
                                     Optional ByVal FName As String = "", _
                                     Optional ByVal IsShowNote As Boolean = True) As Boolean

        ' Example: with the flag on, FFrm "28501" becomes "28001" before the check. Non-numeric
        ' keys and keys up to 28500 pass through unchanged.
        If RightIsCompat Then
            Dim icid As Integer
            If Integer.TryParse(FFrm, icid) Then
                If icid > 28500 Then FFrm = icid - 500
            End If
        End If

        Return T_AccessControl.CheckAccessRight(MyEnv, FApp, FFrm, FFunc, FName, IsShowNote, Nothing, False)
    End Function


    Friend ReadOnly Property gDictSysICProp() As BFO.Dictionary
        Get
            Return MyEnv.oDictSysICProp
        End Get
    End Property

    Friend ReadOnly Property g_UserID() As Integer
        Get
            ' DirectCast throws if the current user is not a T_User.
            Return DirectCast(MyEnv.CurrentUser, T_User).FUserID
        End Get
    End Property

    Friend ReadOnly Property g_oSel() As IReportSelect
        Get
            Return MyEnv.oSel
        End Get
    End Property

    Friend ReadOnly Property g_TOPExFunc() As ITOPExFunc
        Get
            Return MyEnv.oTOPExFunc
        End Get
    End Property

    Public Function GetDBConn() As ADODB.Connection
        Return MyEnv.oConn
    End Function

    Public Function GetDbConnLoc() As ADODB.Connection
        On Error GoTo ErrHandler

        ' The connection is opened once and cached. If opening fails, the message is shown and
        ' Nothing is returned, and because the field stays Nothing the next call tries again.
        If m_oDBConnLoc Is Nothing Then
            m_oDBConnLoc = DBUtil.GetMDBConn(m_LocDBName, True)
        End If
        Return m_oDBConnLoc

ErrHandler:
        MsgBox(Err.Description)
        Return Nothing
    End Function

    '兼容检查，指定旧功能码映射，由于代码中使用大量的旧功能码，改以映射方式兼容
    ' ----BILL
    '采购收货单:28004改为28504
    '采购入库单:28005改为28505
    'BP采购退货单:28006改为28506
    '采购发票：2843 改为 28632
    '采购结算单：28007 改为28507
    '销售发货单：28008 改为 28508
    '电子发货通知单：28781 改为 28791
    '销售出库单：28009 改为28509
    '销售退货单：28010 改为28510
    '。销售发票：2844 改为 28633
    ' ----REPORT
    '采购单:28001改为28502
    '采购到货单:28002改为28501
    '在途物资-采购到货明细表:28004 改为  28024
    ' 28005 改为 28025
    Friend Function GetCompat_FClassTypeID(ByVal FClassTypeID As Integer) As Integer
        ' This uses the same rule as CheckAccessRight. For example, 28503 maps to 28003 while the
        ' flag is on.
        If RightIsCompat AndAlso FClassTypeID > 28500 Then
            Return FClassTypeID - 500
        End If
        Return FClassTypeID
    End Function

End Module
