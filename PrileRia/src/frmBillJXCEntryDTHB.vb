' Declares the designer-managed part of a partial Windows Forms form: a constructor, a Dispose
' override, and fields holding its controls, three spread grids, relay serial-port settings,
' auto-pause timing, work-step objects and grid sorting state. Only the constructor and Dispose
' have bodies here, and the constructor calls InitializeComponent right after the base
' constructor.
Imports JYPublicBase.SharedFunctionsConsts
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Friend Class frmBillJXCEntryDTHB
    Inherits System.Windows.Forms.Form

#Region "Windows 窗体设计器生成的代码 "
    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    'Form 重写 Dispose，以清理组件列表。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
        ' Managed components are released only when Disposing is True, meaning Dispose was called
        ' explicitly rather than from a finalizer. The base Dispose runs in both cases.
        If Disposing Then
            If Not components Is Nothing Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(Disposing)
    End Sub

    'Windows 窗体设计器所必需的
    Private components As System.ComponentModel.IContainer

    Private ToolTip1 As System.Windows.Forms.ToolTip
    Private WithEvents Frame1 As System.Windows.Forms.GroupBox
    Friend WithEvents txtscan As System.Windows.Forms.TextBox
    Private WithEvents picttop As System.Windows.Forms.Panel
    Friend WithEvents vsContent As AxFPUSpreadADO.AxfpSpread
    Friend WithEvents vsContent2 As AxFPUSpreadADO.AxfpSpread
    Friend WithEvents vsContent3 As AxFPUSpreadADO.AxfpSpread
    Friend WithEvents txtEmpCode As System.Windows.Forms.TextBox
    Friend WithEvents cmb_gx As System.Windows.Forms.ComboBox
    Friend WithEvents txt_BillNoToGX As System.Windows.Forms.TextBox
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents mnurefresh As System.Windows.Forms.ToolStripSplitButton
    Friend WithEvents mnuAutoRefresh As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents autoRefreshTimer As System.Windows.Forms.Timer
    Friend WithEvents TextBox1 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox2 As System.Windows.Forms.TextBox
#End Region

    Public m_FClassTypeID As Integer

    Friend m_oListPara As BFO.Dictionary

    Dim m_Tbl As String ''prd_PDA

    Dim FGXScanUseEntrySortMode As Boolean

#Region "串口继电器模块"
    Private WithEvents _SerialPort As RelaySerialPort
    ''' <summary>
    ''' The ! suffix makes the literal a Single, so the delay is five seconds. Unlike the constants
    ''' around it, this is a variable and can be reassigned.
    ''' </summary>
    Dim _SerialPort_DelaySecond As Single = 5.0!
    Const _SerialPort_Num = 0

    '' 单路模块控制：
    Const BUFF_HEX_SIZE_FOURWAY As Byte = 9  ''BUFF_HEX_SIZE 标识每次需要读的 byte 个数
    Const BUFF_HEX_SIZE_ONEWAY As Byte = 4

    Dim _RelayType As RelayType = RelayType.FourWay 'default relay type

    Const HEAD0 As Byte = 0
    Const HEAD1 As Byte = 90
    Const DEVICE_CLASS As Byte = 83
#End Region

    Friend FromAutoPause As Boolean = False
#Region "自动暂停"
    Dim _workStatus As ETimeStatus
    ''' <summary>
    ''' 3.0 * 60 * 1000 works out to 180000 milliseconds, which is three minutes.
    ''' </summary>
    Dim C_Min_Interval_WorkStatus As Integer = 180000 '''3.0 * 60 * 1000
    Dim currentEmp As New Emp
#End Region

    Dim isLoaded As Boolean
#Region "工序步骤"
    Friend stepStart As PrileRia.frmBillJXCEntryDTHB.EntryStepHB
    Friend stepPause As PrileRia.frmBillJXCEntryDTHB.EntryStepHB
    Friend stepEnd As PrileRia.frmBillJXCEntryDTHB.EntryStepHB
#End Region

    Friend _ctrlSetting As BFO.CtlSetting

    Dim _rowSorter As BFO.DBGridUtil.RowSorter

    Dim _current_panel_index As PrileRia.EGxState

    ''' <summary>
    ''' Starting at DateTime.MinValue means any elapsed-time check against this value sees a very
    ''' large gap before the first combo-box click is recorded.
    ''' </summary>
    Dim dtCmbLastClick As DateTime = DateTime.MinValue
End Class
