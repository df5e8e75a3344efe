' Records an MRP entry's committed quantity and completion dates. The quantity comes from the
' finished count of its process steps.
Imports BFO

Namespace Tbl

    Public Class ICMRPEntry
        Inherits BFO.Tbl.ICMrpEntry

        Friend Shared Sub Update_PutInStorage(ByVal FInterID As Integer, ByVal FEntryID As Integer, ByVal FAuxCommitQty As Integer, ByVal FDateDH As Date)
            ' Val turns a missing or non-numeric FAuxQty into 0, and then any committed quantity
            ' of zero or more counts as complete.
            Dim FAuxQty = Val(DBUtil.GetFieldValue(MdlMain.GetDBConn, String.Format("select FAuxQty from ICMRPEntry where FInterID={0} and FEntryID={1}", FInterID, FEntryID)))

            Dim uDict = New Dictionary(3)
            uDict.Item("FAuxCommitQty") = FAuxCommitQty '指定任务单分录行的入库数等于已经完工的工序数
            Dim uDict_NoTime = DateUtil.IsEmpty(FDateDH)
            If Not uDict_NoTime Then
                uDict.Item("FDateDH") = FDateDH '实际完工时间设置为 最后完工的工序的“实际完工时间”
            End If
            ' For example, with FAuxQty 100: a commit of 100 also writes FdateSJWC, using Now when
            ' FDateDH is empty. A commit of 99 writes only the quantity and any non-empty FDateDH.
            If (FAuxCommitQty >= FAuxQty) Then '已完工数大于等于采购数量则记录时间
                If uDict_NoTime Then
                    FDateDH = Date.Now
                End If
                uDict.Item("FdateSJWC") = FDateDH
            End If
            Dim sUpd = New DBUtil.UpdateBuilder("ICMRPEntry", uDict).SetAllWhere.Num("FInterID", FInterID).Num("FEntryID", FEntryID).ToSQL
            MdlMain.GetDBConn.ExecuteNonQuery(sUpd)
        End Sub

    End Class

End Namespace
