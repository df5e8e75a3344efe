' Stand-in for the host framework's employee and department classes (tables t_emp, t_department).
Namespace BFO.Tbl

    Public Class T_Emp
        Inherits TblObject

        Public FItemID As Integer
        Public FNumber As String
        Public FName As String

        ''' <summary>Sets the keys only; the callers load through LoadOne (they pass conn Nothing).</summary>
        Public Sub New(FItemID As Integer, FNumber As String, FName As String, conn As ADODB.Connection)
            Me.FItemID = FItemID
            Me.FNumber = FNumber
            Me.FName = FName
        End Sub

        ''' <summary>By FItemID, else FNumber, else FName.</summary>
        Public Function LoadOne(conn As ADODB.Connection) As Boolean
            Return LoadByFirstKey(conn, "FItemID,FNumber,FName", "FItemID", "FNumber", "FName")
        End Function
    End Class

    Public Class T_Department
        Inherits TblObject

        Public FItemID As Integer
        Public FNumber As String
        Public FName As String

        ''' <summary>Sets the fields only (the callers pass conn Nothing).</summary>
        Public Sub New(FItemID As Integer, FNumber As String, FName As String, conn As ADODB.Connection)
            Me.FItemID = FItemID
            Me.FNumber = FNumber
            Me.FName = FName
        End Sub
    End Class

    ''' <summary>Team leader to employee links (t_emplink).</summary>
    Public Class T_EmpLink
        Inherits TblObject
    End Class

    ''' <summary>Machines (T_GxJTEquipment).</summary>
    Public Class T_GxJTEquipment
        Inherits TblObject
    End Class

End Namespace
