' Stand-in for the host's shared library JYPublicBase.TOPERP, module modGenBill: a bill generated
' from a flow card (type 99), here the product stock-in bill (ICStockBill + ICStockBillEntry).
Namespace JYPublicBase.TOPERP

    Public Module modGenBill

        ''' <summary>
        ''' Makes a bill of type FTranType for the product of flow card FInterID99: quantity FQty, or
        ''' when FQty is 0 the card's finished quantity (FQtyWG) not yet on a bill of that type;
        ''' stock dict("FDCStockID") when given; FSourceKey (e.g. the time entry) goes to the log.
        ''' The bill line points back to the card (FSourceTranType 99, FSourceInterID). Returns the new bill's FInterID, 0 when the card is missing or nothing is left.
        ''' isShow opens the new bill.
        ''' </summary>
        Public Function GenBillDataBy99(env As BFO.Env, FInterID99 As Integer, FQty As Double, FSourceKey As String, FTranType As Integer,
                                        dict As BFO.Dictionary, isShow As Boolean) As Integer
            Dim conn = env.oConn
            Dim card = ReadRows(conn, "select FBillNo,FItemID,FQtyWG from ICMakeFlow where FInterID=@p0", FInterID99)
            If card.Rows.Count = 0 Then
                BFO.Log.Write("bill", "GenBillDataBy99: no flow card " & FInterID99)
                Return 0
            End If
            Dim cardNo = CStr(card.Rows(0)("FBillNo"))
            Dim qty = FQty
            If qty <= 0 Then
                Dim done = BFO.InputUtil.ToDbl(conn.ExecuteScalar(
                    "select sum(u1.FAuxQty) from ICStockBill v1 inner join ICStockBillEntry u1 on u1.FInterID=v1.FInterID " &
                    "where v1.FTranType=@p0 and v1.FCancellation=0 and u1.FSourceTranType=99 and u1.FSourceInterID=@p1", FTranType, FInterID99))
                qty = BFO.InputUtil.ToDbl(card.Rows(0)("FQtyWG")) - done
            End If
            If qty <= 0 Then
                BFO.Toast.ShowWarning(String.Format("工序流程单 {0} 没有可生成单据的数量", cardNo))
                Return 0
            End If
            Dim stockID = If(dict Is Nothing, 0, dict.Int("FDCStockID"))
            Dim user = TryCast(env.CurrentUser, BFO.Tbl.T_User)

            Dim id As Integer
            Dim billNo As String
            conn.BeginTrans()
            Try
                id = InsertRow(conn, "insert into ICStockBill (FBillNo,FTranType,FDate,FDCStockID,FBillerID,FClosed,FCancellation) values ('',@p0,@p1,@p2,@p3,0,0)",
                               FTranType, Today, stockID, If(user Is Nothing, 0, user.FUserID))
                billNo = String.Format("{0}{1:000000}", If(FTranType = 2, "RK", "T" & FTranType & "-"), id)
                conn.ExecuteNonQuery("update ICStockBill set FBillNo=@p0 where FInterID=@p1", billNo, id)
                InsertRow(conn, "insert into ICStockBillEntry (FInterID,FEntryID,FItemID,FAuxQty,FDCStockID,FSourceTranType,FSourceInterID) " &
                                "values (@p0,1,@p1,@p2,@p3,99,@p4)",
                          id, card.Rows(0)("FItemID"), qty, stockID, FInterID99)
                conn.CommitTrans()
            Catch
                conn.RollbackTrans()
                Throw
            End Try
            BFO.Log.Write("bill", String.Format("bill {0} (type {1}) made from flow card {2}: quantity {3}, stock {4}, source {5}",
                                                billNo, FTranType, cardNo, qty, stockID, FSourceKey))
            If isShow Then modNewBillFunc.ShowBillA(Nothing, FTranType, id, 0, 0, Nothing, Nothing)
            Return id
        End Function

    End Module

End Namespace
