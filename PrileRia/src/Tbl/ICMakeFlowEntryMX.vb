' Keeps the completion detail rows of a process flow card. The shared insert, update and delete
' methods write one row, then recalculate the parent flow through an external routine, then run
' the putaway check, always in that order. When the row's step is the putaway item, the check sums
' the completed quantity of every flow of the same MRP entry into that entry. Instance methods
' record a row's start or completion with FBillerID and add one t_gxtime log line per action. The
' clear methods undo these. Other helpers count rows per handler name, reassign the handler and
' read FQtyLP.
Imports BFO
Imports BFO.DBUtil
Imports System.Collections.Generic
Imports System.Data.Common

Namespace Tbl
    Class ICMakeFlowEntryMX
        Inherits BFO.Tbl.ICMakeFlowEntryMX

        ''' <summary>
        ''' Written together with every state change in both UpdateOne and UpdateOne_Clear.
        ''' </summary>
        Public FBillerID As Integer

        ''' <summary>
        ''' Read only by the t_gxtime insert in UpdateOne. Set flow and emp before Start or Complete
        ''' whenever no log row exists yet.
        ''' </summary>
        Friend flow As ICMakeFlow
        Friend emp As T_Emp

        ''' <summary>
        ''' Returns the row's flow id and its step item number, aliased as FGXCode. The follow-up
        ''' calls need both.
        ''' </summary>
        Private Shared Function Get_FInterID_FGXCode_By_FID(ByVal FID As Integer) As Dictionary
            Dim sSQL = String.Format("Select FInterID, FItemIDNumber as FGXCode from ICMakeFlowEntryMX v1 where v1.FID ={0}", FID)
            Return GetFieldValues(GetDBConn, sSQL)
        End Function

        ''' <summary>
        ''' 获得指定员工已经完工的工序数量，这是吧员工当作组长的情况
        ''' </summary>
        ''' <param name="FEmpName"></param>
        ''' <param name="chkusedate"></param>
        ''' <param name="FDateStart"></param>
        ''' <param name="FDateEnd"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Shared Function Count_JS_By_FEmpName(ByVal FEmpName As String, ByVal chkusedate As Boolean, ByVal FDateStart As Date, ByVal FDateEnd As Date) As Integer
            ' A null name counts as empty. Single quotes are doubled so the name stays inside the
            ' SQL literal.
            Dim sSQL As String = String.Format("select count(1) from ICMakeFlowEntryMX where FJSR = '{0}'", If(FEmpName, "").Replace("'", "''"))
            If chkusedate Then
                ' The end bound is the day after FDateEnd and is exclusive, so the whole end day
                ' is included. For example, day 1 to day 3 gives FDateJS >= day 1 and < day 4.
                sSQL &= String.Format(" and FDateJS >='{0}' and FDateJS < '{1}'", FDateStart, DateUtil.AddDay(FDateEnd, 1))
            End If
            Return DBUtil.GetFieldValue(GetDBConn, sSQL)
        End Function
        Public Shared Function Update_Change_FJSR_By_FID(ByVal FID As Integer, ByVal FEmpName As String) As Integer
            ' Replaces the handler name on one row and returns the number of affected rows.
            Dim sSQL As String = String.Format("update ICMakeFlowEntryMX set FJSR = '{1}' where FID = {0}", FID, If(FEmpName, "").Replace("'", "''"))
            Return GetDBConn.ExecuteNonQuery(sSQL)
        End Function

        ''' <summary>
        ''' Adds FInterID and FEntryID to the caller's iDict, so the caller's dictionary is changed.
        ''' The new FID is read back through the AutoIncrement key. Follow-ups run only when that
        ''' key is positive. Otherwise the result is Nothing; on success it is an instance with only
        ''' FID set.
        ''' </summary>
        Friend Shared Function InsertOne_To(ByVal flowEntry As ICMakeFlowEntry, ByVal iDict As Dictionary, ByVal FGXCode As String, ByVal now As Date) As ICMakeFlowEntryMX
            iDict.Item("FInterID") = flowEntry.FInterID
            iDict.Item("FEntryID") = flowEntry.FEntryID
            Dim sIns = New InsertBuilder("ICMakeFlowEntryMX", iDict).AllToSQL
            Dim nKey = New AutoIncrement("ICMakeFlowEntryMX") With {.FMKey = "FID"}
            ExecuteInsert(GetDBConn, sIns, nKey)
            Dim lastkey = nKey.LastInsertInt
            If lastkey > 0 Then
                UpdateMakeFlowEntry(flowEntry.FInterID)
                CheckUpdate_PutInStorage(flowEntry.FInterID, FGXCode, now)
                Return New ICMakeFlowEntryMX With {.FID = lastkey}
            End If
            Return Nothing
        End Function

        Friend Shared Function UpdateOne(ByVal FID As Integer, ByVal uDict As Dictionary) As Integer
            ' Writes every field in uDict to row FID. Only when a row changed does it re-read the
            ' flow id and step code and run the follow-ups with the current time.
            Dim sUpd = New UpdateBuilder("ICMakeFlowEntryMX", uDict).SetAllWhere.Num("FID", FID).ToSQL
            Dim num = GetDBConn.ExecuteNonQuery(sUpd)
            If num > 0 Then
                Dim dict = Get_FInterID_FGXCode_By_FID(FID)
                Dim FInterID = dict.Int("FInterID")
                Dim FGXCode = dict.Txt("FGXCode")
                UpdateMakeFlowEntry(FInterID)
                CheckUpdate_PutInStorage(FInterID, FGXCode, Now)
            End If
            Return num
        End Function

        Friend Shared Function DeleteOne(ByVal FID As Integer) As Integer
            ' The flow id and step code are read before the delete because the row is gone
            ' afterwards. If no row is found, the method returns 0 without deleting.
            Dim dict = Get_FInterID_FGXCode_By_FID(FID)
            If dict Is Nothing Then Return 0
            Dim FInterID = dict.Int("FInterID")
            Dim FGXCode = dict.Txt("FGXCode")
            Dim n = GetDBConn.ExecuteNonQuery(String.Format("delete from ICMakeFlowEntryMX where FID ={0}", FID))
            If n > 0 Then
                UpdateMakeFlowEntry(FInterID)
                CheckUpdate_PutInStorage(FInterID, FGXCode, Now)
            End If
            Return n
        End Function

        Friend Shared Sub CheckUpdate_PutInStorage(ByVal FInterID As Integer, ByVal FGXCode As String, ByVal now As Date)
            ' Loads the item set up with "入库". The check continues only when that load succeeds
            ' and the item's FNumber equals the step code.
            Dim item = New T_ICItem(0, Nothing, "入库", Nothing)
            ' A FGXRKNoUpdateMRP value of 0 enables the MRP update; any other value turns it off.
            Dim isEnabled = MyEnv.oDictSysICProp.Int("FGXRKNoUpdateMRP") = 0
            If isEnabled AndAlso item.LoadOne(MyEnv.oConn) AndAlso item.FNumber = FGXCode Then
                Dim flow = New ICMakeFlow(FInterID, MyEnv.oConn)
                ' Sums FQtyWG over all flows that share this flow's FMOInterID and FMOEntryID. The
                ' sum becomes the MRP entry's committed quantity, with the given time as
                ' completion time.
                Dim nSumQtyWG = Tbl.ICMakeFlow.GetSum_FQtyWG_By_FMOInterID_FMOEntryID(flow.FMOInterID, flow.FMOEntryID)
                Tbl.ICMRPEntry.Update_PutInStorage(flow.FMOInterID, flow.FMOEntryID, nSumQtyWG, now)
            End If
        End Sub

        Private Shared Sub UpdateMakeFlowEntry(ByVal FInterID As Integer)
            ' Passes the environment and the flow id to the external flow recalculation routine.
            JYPublicBase.TOPERP.modNewBillFunc.UpdateMakeFlowEntry.Invoke(MyEnv, FInterID)
        End Sub

        Friend Shared Function Get_FQtyLP(ByVal FID As Integer) As Double
            ' Val yields 0 when no row exists.
            Return Val(DBUtil.GetFieldValue(GetDBConn, String.Format("select top 1 FQtyLP from ICMakeFlowEntryMX where FID={0}", FID)))
        End Function
        ''' <summary>
        ''' 获取工序是否为最后完工
        ''' </summary>
        ''' <param name="FID"></param>
        ''' <param name="GX"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Friend Shared Function Get_FQtyLP(ByVal FID As Integer, ByVal GX As String) As Double

            Dim ssql As String
            ' Here FID is used as an ICMakeFlow FInterID, not a detail row id. A step item with a
            ' nonzero FForSale returns 1 at once.
            ssql = String.Format("select FForSale  from t_icitem where FNumber='{0}'", If(GX, "").Replace("'", "''"))
            Dim FForSale As Integer = BFO.InputUtil.ToInt(BFO.DBUtil.GetFieldValue(GetDBConn, ssql))
            If (FForSale = 0) Then
                ' For FForSale 0, the query takes the other steps of the product's FTopID whose
                ' item has FForSale 1 and whose number differs from GX. It returns 1 when their
                ' row count equals the sum of their FQtyLP. For example, three rows with 1,1,1
                ' give 3=3 and return 1; rows with 1,0,1 give 0. With no rows, COUNT is 0 and SUM
                ' is NULL, so the result is 0.
                ssql = String.Format("
            select  case when COUNT(v1.FInterID)=SUM (u2.FQtyLP) then 1 else 0 end  from ICMakeFlow v1
            inner join t_icitem tic on v1.FItemID = tic.FItemID
            left join icmakeflowentry u1 on u1.FInterID=tic.FTopID
            left join t_icitem tic1 on u1.FItemID=tic1.FItemID
            left join ICMakeFlowentry u2 on u2.FInterID=v1.FInterID and u2.FItemID=u1.FItemID
            where v1.FInterID={0}  and tic1.FForSale=1 and tic1.FNumber<>'{1}'
            ", FID, If(GX, "").Replace("'", "''"))
                FForSale = BFO.InputUtil.ToInt(BFO.DBUtil.GetFieldValue(GetDBConn, ssql))
            Else
                FForSale = 1
            End If

            Return FForSale
        End Function

        ''' <summary>
        ''' Start writes FDateSt and Complete writes FDateEd, the quantities and the defect reasons,
        ''' each together with FBillerID. Any other state changes nothing and returns 0. The log
        ''' insert reads flow and emp, so both must be set. The return value adds up the affected
        ''' rows of both statements.
        ''' </summary>
        Friend Function UpdateOne(ByVal state As EGxState) As Integer
            Dim sUpd As String
            Dim iNum As Integer
            Select Case state
                Case EGxState.Start
                    ' The table name comes from the runtime type name, which is ICMakeFlowEntryMX
                    ' for this class. Running Start again overwrites FDateSt.
                    sUpd = New UpdateBuilder(Me.GetType.Name).Set.Num("FBillerID", FBillerID).Time("FDateSt", FDateSt).Where.Num("FID", FID).ToSQL
                    iNum += MyEnv.oConn.ExecuteNonQuery(sUpd)

                    '追加到工序时间表
                    Dim objTime = New Tbl.T_GxTime() With {.FIDWG = Me.FID, .FAction = state}
                    ' LoadOne looks for a log row with this FID and action. A row is inserted only
                    ' when none exists, so a repeated Start keeps the first FActionTime.
                    If Not objTime.LoadOne() Then
                        sUpd = New InsertBuilder("t_gxtime").Num("FIDWG", Me.FID) _
                                                .Txt("FBillNo", Me.flow.FBillNo) _
                                                .Txt("FGXCode", Me.FItemIDNumber) _
                                                .Txt("FEmpCode", Me.emp.FEmpCode) _
                                                .Txt("FJTNumber", Me.FEntryText1) _
                                                .Num("FAction", CInt(state)) _
                                                .Time_Now("FActionTime").ToSQL
                        iNum += MyEnv.oConn.ExecuteNonQuery(sUpd)
                    End If

                Case EGxState.Complete
                    sUpd = New UpdateBuilder(Me.GetType.Name).Set.Num("FBillerID", FBillerID).Time("FDateEd", FDateEd).Num("FQtyLP", FQtyLP).Num("FQtyBLP", FQtyBLP).Txt("FBLYY", FBLYY).Where.Num("FID", FID).ToSQL
                    iNum += MyEnv.oConn.ExecuteNonQuery(sUpd)

                    '追加到工序时间表
                    Dim objTime = New Tbl.T_GxTime() With {.FIDWG = Me.FID, .FAction = state}
                    ' Same rule for Complete: one log row per row and action, stamped with the
                    ' insert time.
                    If Not objTime.LoadOne() Then
                        sUpd = New InsertBuilder("t_gxtime").Num("FIDWG", Me.FID) _
                                                .Txt("FBillNo", Me.flow.FBillNo) _
                                                .Txt("FGXCode", Me.FItemIDNumber) _
                                                .Txt("FEmpCode", Me.emp.FEmpCode) _
                                                .Txt("FJTNumber", Me.FEntryText1) _
                                                .Num("FAction", CInt(state)) _
                                                .Time_Now("FActionTime").ToSQL
                        iNum += MyEnv.oConn.ExecuteNonQuery(sUpd)
                    End If
            End Select
            Return iNum
        End Function

        ''' <summary>
        ''' Starting clears both dates and deletes every log row for this FID. StartComplete clears
        ''' only FDateEd and deletes only the Complete log row, so the start log remains. Any other
        ''' state returns 0 without writing. The result adds up the affected rows of both
        ''' statements.
        ''' </summary>
        Friend Function UpdateOne_Clear(ByVal state As EGxStateJJ) As Integer
            Dim sUpd As String
            Dim iNum As Integer
            Select Case state
                Case EGxStateJJ.Starting
                    sUpd = New UpdateBuilder(Me.GetType.Name).Set.Num("FBillerID", FBillerID).[Null]("FDateSt").[Null]("FDateEd").Where.Num("FID", FID).ToSQL
                    iNum += MyEnv.oConn.ExecuteNonQuery(sUpd)
                    '从工序时间表 删除信息
                    sUpd = New DeleteBuilder("t_gxtime").Where.Num("FIDWG", FID).ToSQL
                    iNum += MyEnv.oConn.ExecuteNonQuery(sUpd)

                Case EGxStateJJ.StartComplete
                    sUpd = New UpdateBuilder(Me.GetType.Name).Set.Num("FBillerID", FBillerID).[Null]("FDateEd").Where.Num("FID", FID).ToSQL
                    iNum += MyEnv.oConn.ExecuteNonQuery(sUpd)
                    '从工序时间表 删除信息
                    sUpd = New DeleteBuilder("t_gxtime").Where.Num("FIDWG", FID).Num("FAction", CInt(EGxState.Complete)).ToSQL
                    iNum += MyEnv.oConn.ExecuteNonQuery(sUpd)

            End Select
            Return iNum
        End Function
    End Class

End Namespace
