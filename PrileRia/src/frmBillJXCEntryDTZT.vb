' Declares the designer-managed controls and the state fields of the partial form class
' frmBillJXCEntryDTZT, with no logic of its own; each control marked WithEvents can have its
' events handled through Handles clauses in the class.
Imports BFO

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Friend Class frmBillJXCEntryDTZT
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Declared without WithEvents, so unlike the controls below it, it cannot be named in a
    ''' Handles clause.
    ''' </summary>
    Private ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents FDate2 As System.Windows.Forms.DateTimePicker
    Friend WithEvents FDate1 As System.Windows.Forms.DateTimePicker
    Friend WithEvents txtscan As System.Windows.Forms.TextBox
    Friend WithEvents btn_BatchUpdate As System.Windows.Forms.Button
    Friend WithEvents Label_FEntryDate1 As System.Windows.Forms.Label
    Friend WithEvents dtp_FEntryDate1 As System.Windows.Forms.DateTimePicker
    Friend WithEvents txt_FQtyJH As System.Windows.Forms.TextBox
    Friend WithEvents txt_FSeqNo As TextBox
    Friend WithEvents cmbDeptMangers As ComboBox
    Friend WithEvents txt_BillNoToGX As TextBox
    Friend WithEvents ToolStripMenuItem1 As ToolStripSeparator

#Region "变量"
    ''' <summary>
    ''' Reference fields such as this list start as Nothing, so they must be assigned before use.
    ''' </summary>
    Private m_ColSet As List(Of BFO.Tbl.T_TblListTitle)
    Public m_FClassTypeID As Integer
    Friend m_oListPara As BFO.Dictionary
    Private m_Tbl As String


    Private g_TOPExFunc_SubFunc As SubFunc

    ''' <summary>
    ''' Starts as False until it is set.
    ''' </summary>
    Private FGXScanUseEntrySortMode As Boolean


    ''' <summary>
    ''' Holds the enum's zero value until it is first assigned.
    ''' </summary>
    Private _workStatus As ETimeStatus



    ''' <summary>
    ''' 时间显示宽度
    ''' </summary>
    Private width_Date As Integer

    ''' <summary>
    ''' 界面数据是否已加载
    ''' </summary>
    Private isLoaded As Boolean

    '将 工位 分类
    Friend stepStart As EntryStep
    Friend stepPause As EntryStep
    Friend stepEnd As EntryStep '暂时用到这三种

    '<1> 反写工艺路线：创建流程卡时 要根据 以下参数 反建工艺路线
    '1.1 必备
    Friend _ctrlSetting As BFO.CtlSetting 'JT有 才写行
    '1.2  可能只要一次 主标识
    Private _rowSorter As BFO.DBGridUtil.RowSorter

    '<2> 记录 列表面板 当前选择的工位
    Private _current_panel_index As EGxState

    ''' <summary>
    ''' Public, so code outside the class can read or replace it; it stays Nothing until assigned.
    ''' </summary>
    Public _customSet As AuxCustomSet

    '记录上一此点击 cmb 的时间 与耗时评估
#End Region


End Class
