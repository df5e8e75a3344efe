' Reads leader-to-member links from t_emplink. It can count a leader's members, give the employee
' codes of a leader and its members, and list the distinct leaders as code and name dictionaries.
Imports BFO
Imports BFO.DBUtil
Imports System.Collections.Generic
Imports System.Data.Common

Namespace Tbl
    Public Class T_EmpLink
        Inherits BFO.Tbl.T_EmpLink

        Public Shared Function GetCount_Leader_LinkEmp(ByVal FItemID As Integer) As Integer
            Dim sSQL = String.Format("select count(1) from t_emplink where FEmpIDGL = {0}", FItemID)
            Return GetFieldValue(GetDBConn, sSQL)
        End Function
        ''' <summary>
        ''' Returns the employee codes of the leader and its linked members.
        ''' </summary>
        Public Shared Function GetList_FEmpCode_Leader_LinkEmp(ByVal FItemID As Integer) As List(Of String)
            Dim sSQL = String.Format("select FEmpID from t_emplink where FEmpIDGL = {0}", FItemID)
            Dim rst = GetRecordSet(GetDBConn, sSQL, False)
            Dim list As New List(Of Integer)(rst.RecordCount)
            ' The leader's own id goes in first, so the result includes the leader's code even
            ' with no links. The list is never empty, so the callee does not return Nothing here.
            list.Add(FItemID)
            Dim FEmpID As Integer
            While Not rst.EOF
                FEmpID = rst.Int(0)
                list.Add(FEmpID)
                rst.MoveNext()
            End While
            rst.Dispose()
            Return T_Emp.GetList_FEmpCode_By_FItemID(list)
        End Function

        ''' <summary>
        ''' 获取连接的组长信息
        ''' </summary>
        ''' <returns></returns>
        Public Shared Function GetVect_Emp_Leader() As Vector
            ' Each distinct leader id is loaded from t_emp. Leaders whose employee row cannot be
            ' loaded are skipped.
            Dim rst = GetRecordSet(GetDBConn, "select DISTINCT FEmpIDGL from t_emplink", False)
            Dim vect_data = New Vector(rst.RecordCount)
            While Not rst.EOF
                Dim FEmpIDGL = rst.Int(0)
                Dim emp = New T_Emp(FEmpIDGL)
                If emp.LoadOne Then
                    Dim dict = New Dictionary(2)
                    dict.Add("FEmpCode", emp.FNumber)
                    dict.Add("FEmpName", emp.FName)
                    vect_data.Add(dict)
                End If
                rst.MoveNext()
            End While
            rst.Dispose()
            Return vect_data
        End Function
    End Class

End Namespace
