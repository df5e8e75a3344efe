' Stand-in for the host framework's BFO.Hb business module: a new flow card (type 99, ICMakeFlow
' with its steps in ICMakeFlowEntry) made from the header and step rows the caller assembled.
Namespace BFO.Hb

    Public Module HbBill

        ''' <summary>
        ''' vect(1) is the card header (every key that is an ICMakeFlow column is written, e.g. FUPC,
        ''' FMOInterID, FMOEntryID, FItemID, FQtyDD, FQtyTL, FDate, FDateJH, FBillNoGS); vect(2..) are
        ''' the steps in order (keys that are ICMakeFlowEntry columns, e.g. FItemID, FUnitID). The card
        ''' gets bill number MKFL + its FInterID (6 digits) and its steps FEntryID 1, 2...; then the
        ''' rollup sets each step's received quantity. FInterID and FDate (yyyyMMdd) return the new
        ''' card; on failure the result is False and msg says why.
        ''' </summary>
        Public Function GenBill99ByVect(env As Env, vect As Vector, ByRef FInterID As Integer, ByRef FDate As Integer, ByRef msg As String,
                                        options As Dictionary) As Boolean
            FInterID = 0
            If vect Is Nothing OrElse vect.Count < 1 OrElse TypeOf vect(1) IsNot Dictionary Then
                msg = "没有流程单单据头"
                Return False
            End If
            If vect.Count < 2 Then
                msg = "工序没有设置"
                Return False
            End If
            Dim head As New Dictionary
            CType(vect(1), Dictionary).CopyTo(head)
            If head.DateD("FDate") = DateTime.MinValue Then head("FDate") = Today
            head("FBillNo") = ""
            head("FCancellation") = 0
            head.Remove("FInterID")

            Dim conn = env.oConn
            Dim id As Integer
            conn.BeginTrans()
            Try
                id = JYPublicBase.TOPERP.HostWindow.InsertColumns(conn, "ICMakeFlow", head)
                conn.ExecuteNonQuery("update ICMakeFlow set FBillNo=@p0 where FInterID=@p1", "MKFL" & id.ToString("000000"), id)
                For i = 2 To vect.Count
                    Dim entry As New Dictionary
                    CType(vect(i), Dictionary).CopyTo(entry)
                    entry("FInterID") = id
                    entry("FEntryID") = i - 1
                    JYPublicBase.TOPERP.HostWindow.InsertColumns(conn, "ICMakeFlowEntry", entry)
                Next
                conn.CommitTrans()
            Catch ex As Exception
                conn.RollbackTrans()
                msg = ex.Message
                Log.Error(ex, "GenBill99ByVect")
                Return False
            End Try
            JYPublicBase.TOPERP.modNewBillFunc.UpdateMakeFlowEntry(env, id)
            FInterID = id
            FDate = CInt(head.DateD("FDate").ToString("yyyyMMdd"))
            Log.Write("bill", String.Format("flow card MKFL{0:000000} made with {1} steps", id, vect.Count - 1))
            Return True
        End Function

    End Module

End Namespace
