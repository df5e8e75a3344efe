' Describes an employee with a step code and a machine number, loaded by FItemID or FNumber.
' Shared helpers build the list of department managers, each holding its departments, and turn
' employee ids into employee codes.
Imports BFO
Imports BFO.DBUtil
Imports System.Collections.Generic
Imports System.Data.Common

Namespace Tbl
    Public Class T_Emp
        Inherits BFO.Tbl.T_Emp

        Public FGXCode As String
        Public FJTNumber As String

        Friend isValid As Boolean
        Friend departments As List(Of BFO.Tbl.T_Department)

        ''' <summary>
        ''' The base is built empty. Only when load is True does the constructor query the database
        ''' with the given id or number.
        ''' </summary>
        Public Sub New(Optional ByVal FItemID As Integer = 0, Optional ByVal FNumber As String = Nothing, Optional ByVal load As Boolean = False)
            MyBase.New(0, Nothing, Nothing, Nothing)
            Me.FItemID = FItemID
            Me.FNumber = FNumber
            If load Then
                Me.LoadOne()
            End If
        End Sub

        Public Overloads Function LoadOne() As Boolean
            Dim sWhere As String
            ' A positive FItemID takes precedence over FNumber. With neither, the method returns
            ' False without a query. "top 1" keeps only one row when a number matches several.
            If Me.FItemID > 0 Then
                sWhere = String.Format("FItemID ={0}", FItemID)
            ElseIf Not String.IsNullOrEmpty(FNumber) Then
                sWhere = String.Format("FNumber ='{0}'", FNumber.Replace("'", "''"))
            Else
                Return False
            End If
            Dim sql As String = "select top 1 FItemID,FNumber,tem.FName,tem.FGXCode,tem.FJTNumber from t_emp tem where " & sWhere
            Using rst = GetDataReader(GetDBConn, sql, False)
                If rst.Read Then
                    FItemID = IntD(rst, 0, 0)
                    FNumber = TxtD(rst, 1, Nothing)
                    FName = TxtD(rst, 2, Nothing)
                    FGXCode = TxtD(rst, 3, Nothing)
                    FJTNumber = TxtD(rst, 4, Nothing)
                    Me.isValid = True
                    Return True
                End If
            End Using
            Return False
        End Function
        Public ReadOnly Property FEmpCode As String
            Get
                Return FNumber
            End Get
        End Property
        Public ReadOnly Property FEmpName As String
            Get
                Return FName
            End Get
        End Property
        Public Overrides Function ToString() As String
            Return FName
        End Function

        ''' <summary>
        ''' 获取管理人员字典
        ''' </summary>
        ''' <returns></returns>
        Public Shared Function GetManagers() As List(Of T_Emp)
            ' Collects names from t_itemwb rows of item class 2, keyed by FItemID. Below, these
            ' keys are matched against department ids. A department found here gets these names as
            ' managers instead of its fmanager employee.
            Dim sql As String = "select FItemID, FName as emp_name from t_itemwb t1 where t1.fitemclassid = 2"
            Dim dict = New Dictionary(Of Integer, List(Of String))
            Using rst = MyEnv.oConn.ExecuteReader(sql, False)
                While rst.Read
                    Dim key = IntD(rst, 0, 0)
                    Dim emp_name = TxtD(rst, 1, Nothing)
                    Dim strs As List(Of String) = Nothing
                    If dict.TryGetValue(key, strs) Then
                        strs.Add(emp_name)
                    Else
                        dict.Add(key, New List(Of String) From {emp_name})
                    End If
                End While
            End Using

            ' Lists departments joined to their fmanager employee, ordered by department number,
            ' so each manager's departments are added in that order.
            sql = "select distinct t1.FItemID, t1.FNumber,t1.FName, t1.fmanager, tem.fname 
                from t_Department t1 inner join t_emp tem on t1.fmanager=tem.fitemid
                order by t1.FNumber"
            Dim list = New List(Of T_Emp)
            ' A manager already in the list, matched by FItemID or by name, gets the department
            ' added. Otherwise a new entry starts with this department.
            Dim sub_add = Sub(emp As T_Emp, dep As BFO.Tbl.T_Department)
                              For Each existing In list
                                  If existing.FItemID = emp.FItemID OrElse String.Equals(existing.FName, emp.FName) Then
                                      existing.departments.Add(dep)
                                      Return
                                  End If
                              Next
                              emp.departments = New List(Of BFO.Tbl.T_Department) From {dep}
                              ' Name-only entries have FItemID 0, so they are loaded through the
                              ' base LoadOne overload that takes a connection. If that returns
                              ' False, the entry is dropped and its department is not listed.
                              If emp.FItemID = 0 AndAlso Not emp.LoadOne(MyEnv.oConn) Then
                                  Return
                              End If
                              list.Add(emp)
                          End Sub
            Dim strList As List(Of String)
            Using rst = MyEnv.oConn.ExecuteReader(sql, False)
                While rst.Read
                    Dim dep = New BFO.Tbl.T_Department(0, Nothing, Nothing, Nothing) With {.FItemID = IntD(rst, 0, 0), .FNumber = TxtD(rst, 1, Nothing), .FName = TxtD(rst, 2, Nothing)}
                    Dim emp As New T_Emp() With {.FItemID = IntD(rst, 3, 0), .FName = TxtD(rst, 4, Nothing)}

                    ' For example, a department whose id has two names in dict adds two name-only
                    ' managers, and the join's own manager is ignored.
                    If dict.TryGetValue(dep.FItemID, strList) Then
                        For Each itemName In strList
                            Dim tmpEmp = New T_Emp() With {.FName = itemName}
                            sub_add(tmpEmp, dep)
                        Next

                    Else
                        sub_add(emp, dep)
                    End If
                End While
            End Using
            Return list
        End Function

        Public Shared Function GetList_FEmpCode_By_FItemID(ByVal FItemID_s As List(Of Integer)) As List(Of String)
            ' An empty id list returns Nothing rather than an empty list. The ids are joined with
            ' commas into the IN clause.
            If FItemID_s.Count > 0 Then
                Dim sWhere = InputUtil.StrJoin(FItemID_s, ",", Nothing)
                Dim rst = GetRecordSet(GetDBConn, String.Format("select FNumber from t_emp where FItemID in ({0})", sWhere), False)
                ' Codes come back in the database's row order, not in the order of FItemID_s.
                Dim list As New List(Of String)(rst.RecordCount)
                Dim emp_code As String
                While Not rst.EOF
                    emp_code = rst.Txt(0)
                    list.Add(emp_code)
                    rst.MoveNext()
                End While
                rst.Dispose()
                Return list
            End If
            Return Nothing
        End Function

    End Class
End Namespace
