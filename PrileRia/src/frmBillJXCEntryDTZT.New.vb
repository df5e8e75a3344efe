' Declares part of a Windows Forms form: its controls held WithEvents so handlers can bind to
' them, some state fields, a constructor that builds the designer layout, and a Dispose override
' that releases the designer's component container before the base form's cleanup.
Imports BarFactoryOCX

Partial Friend Class frmBillJXCEntryDTZT
    Inherits System.Windows.Forms.Form

    'Windows 窗体设计器所必需的

    Private WithEvents chkusedate As System.Windows.Forms.CheckBox
    Private WithEvents txtss As System.Windows.Forms.TextBox
    Private WithEvents Label10 As System.Windows.Forms.Label
    Private WithEvents Label3 As System.Windows.Forms.Label
    Private WithEvents Label2 As System.Windows.Forms.Label
    Private WithEvents Frame1 As System.Windows.Forms.GroupBox
    Private WithEvents picttop As System.Windows.Forms.Panel

    Friend FromAutoPause As Boolean = False
    Private C_Min_Interval_WorkStatus As Integer = 180000
    Private currentEmp As New Emp
    Private canClearUpdate As Boolean = True
    Private currentEntryMx As New MakeFlowEntryMX
    ''' <summary>
    ''' Starts at DateTime.MinValue, earlier than any real time, until code stores a click time.
    ''' </summary>
    Private dtCmbLastClick As DateTime = DateTime.MinValue

    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Sub New()
        InitializeComponent()
    End Sub

    'Form 重写 Dispose，以清理组件列表。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal Disposing As Boolean)
        ' Disposing is False on the finalizer path, where other managed objects must not be
        ' touched, so the container is released only on an explicit Dispose.
        If Disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(Disposing)
    End Sub
End Class
