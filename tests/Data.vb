' Test data: each test inserts its own rows (no sample data ships). Clean empties every business
' table of the main database; the settings tables of the stand-ins and the seeds are kept.
Public Module Data

    Private ReadOnly Kept As String() = {"t_user", "t_sysstring", "t_sysicprop", "t_selectsql", "t_accesscontrol"}

    Public Sub Clean(env As BFO.Env)
        For Each r As DataRow In env.oConn.ExecuteTable("select table_name from information_schema.tables where table_schema=database() and table_type='BASE TABLE'").Rows
            Dim name = CStr(r(0))
            If Not Kept.Contains(name.ToLower) Then env.oConn.ExecuteNonQuery("delete from " & name)
        Next
        env.oConn.ExecuteNonQuery("delete from t_user where FUserID<>16394")
    End Sub

    ''' <summary>An item (product or step) in t_icitem; returns its FItemID.</summary>
    Public Function AddItem(env As BFO.Env, number As String, name As String, Optional parentId As Integer = 0) As Integer
        env.oConn.ExecuteNonQuery("insert into t_icitem(FNumber,FName,FModel,FParentID) values(@p0,@p1,'',@p2)", number, name, parentId)
        Return CInt(env.oConn.ExecuteScalar("select LAST_INSERT_ID()"))
    End Function

    ''' <summary>A process step: an item under the step group (t_item class 4, FItemGXGroupNumber).</summary>
    Public Function AddStep(env As BFO.Env, number As String, name As String) As Integer
        Dim group = env.oDictSysICProp.Txt("FItemGXGroupNumber")
        Dim groupId = env.oConn.ExecuteScalar("select FItemID from t_item where FItemClassID=4 and FDetail=0 and FNumber=@p0", group)
        If groupId Is Nothing Then
            env.oConn.ExecuteNonQuery("insert into t_item(FItemClassID,FNumber,FName,FDetail) values(4,@p0,'工序',0)", group)
            groupId = env.oConn.ExecuteScalar("select LAST_INSERT_ID()")
        End If
        Return AddItem(env, number, name, CInt(groupId))
    End Function

    ''' <summary>An employee; stepCodes/machines are the comma lists of t_emp.FGXCode/FJTNumber.</summary>
    Public Function AddEmp(env As BFO.Env, number As String, name As String, Optional stepCodes As String = "", Optional machines As String = "") As Integer
        env.oConn.ExecuteNonQuery("insert into t_emp(FNumber,FName,FGXCode,FJTNumber) values(@p0,@p1,@p2,@p3)", number, name, stepCodes, machines)
        Return CInt(env.oConn.ExecuteScalar("select LAST_INSERT_ID()"))
    End Function

    Public Sub AddMachine(env As BFO.Env, number As String, name As String)
        env.oConn.ExecuteNonQuery("insert into t_gxJTEquipment(FNumber,FName,FDepName) values(@p0,@p1,'')", number, name)
    End Sub

    ''' <summary>A routing sheet (ICMakeFlow) of qty pieces of the product, with one entry per step in order.</summary>
    Public Function AddSheet(env As BFO.Env, billNo As String, productId As Integer, qty As Double, ParamArray stepIds As Integer()) As Integer
        env.oConn.ExecuteNonQuery("insert into ICMakeFlow(FBillNo,FDate,FDateJH,FItemID,FQtyDD,FQtyTL) values(@p0,NOW(),NOW(),@p1,@p2,@p2)", billNo, productId, qty)
        Dim id = CInt(env.oConn.ExecuteScalar("select LAST_INSERT_ID()"))
        For i = 0 To stepIds.Length - 1
            env.oConn.ExecuteNonQuery("insert into ICMakeFlowEntry(FInterID,FEntryID,FItemID,FQtyJH) values(@p0,@p1,@p2,@p3)", id, i + 1, stepIds(i), qty)
        Next
        Return id
    End Function

End Module
