''' <summary>
''' This is a plain data holder with public fields and no checks.
''' </summary>
Public Class Emp
    Public FItemID As Int32     '人员ID
    Public FEmpCode As String   '人员编码
    Public FEmpName As String   '人员名称

	Public jsCount As Int32   '结算人员数量
End Class

Public Class MakeFlowEntryMX
    Public FID As Int32         'FItem.FItemID 物料
    Public FJSR As String
End Class
