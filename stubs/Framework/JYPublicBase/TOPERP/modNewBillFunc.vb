' Stand-in for the host's shared library JYPublicBase.TOPERP, module modNewBillFunc: the flow-card
' (type 99) work the host does for the plug-in: the rollup of a card's steps from their detail rows,
' the process progress of the plan line, the card's unique GS number, and the screens it opens
' (bill, bill list, attachments, material lines), which are plain windows here.
Namespace JYPublicBase.TOPERP

    Public Module modNewBillFunc

        ''' <summary>
        ''' Recomputes the rollup of flow card FInterID: every ICMakeFlowEntry from the
        ''' ICMakeFlowEntryMX rows of its step (MX.FItemIDNumber = the step item's number): good,
        ''' bad and adjusted-bad quantities, hours, amount, dates and texts; the quantity received
        ''' (FQtyJH) is the card's FQtyTL for the first step and the previous step's good quantity
        ''' after it; the percentages are good (bad) over received less adjusted-bad; then
        ''' ICMakeFlow.FQtyWG is the last step's good quantity. A delegate, as the host hands it out.
        ''' </summary>
        Public ReadOnly UpdateMakeFlowEntry As Action(Of BFO.Env, Integer) = AddressOf RollupMakeFlowEntry

        Private Sub RollupMakeFlowEntry(env As BFO.Env, FInterID As Integer)
            Dim conn = env.oConn
            Dim head = ReadRows(conn, "select FQtyTL,FDate from ICMakeFlow where FInterID=@p0", FInterID)
            If head.Rows.Count = 0 Then Return
            Dim qtyTL = BFO.InputUtil.ToDbl(head.Rows(0)("FQtyTL"))
            Dim cardDate = head.Rows(0)("FDate")

            Dim sums As New Dictionary(Of String, DataRow)(StringComparer.OrdinalIgnoreCase)
            For Each r As DataRow In ReadRows(conn,
                    "select FItemIDNumber,sum(FQtyLP) as FQtyLP,sum(FQtyBLP) as FQtyBLP,sum(FQtyBLPTZ) as FQtyBLPTZ," &
                    "sum(FHourSJ) as FHourSJ,sum(FHourYC) as FHourYC,sum(FPlanAmount) as FAmount," &
                    "min(FDateST) as FDateSt,max(FDateED) as FDateEd,max(FDateSC) as FDateSC," &
                    "max(FEntryText1) as FEntryText1,max(FEntryText2) as FEntryText2,max(FBLYY) as FBLYY " &
                    "from ICMakeFlowEntryMX where FInterID=@p0 group by FItemIDNumber", FInterID).Rows
                sums(If(TypeOf r("FItemIDNumber") Is DBNull, "", CStr(r("FItemIDNumber")))) = r
            Next

            Dim entries = ReadRows(conn,
                "select u1.FEntryID,tic.FNumber,tic.FName from ICMakeFlowEntry u1 left join t_icitem tic on tic.FItemID=u1.FItemID " &
                "where u1.FInterID=@p0 order by u1.FEntryID", FInterID)

            Dim prevQtyLP As Double = qtyTL, prevName As String = "", prevDateSC As Object = cardDate
            Dim first = True
            For Each e As DataRow In entries.Rows
                Dim s As DataRow = Nothing
                sums.TryGetValue(If(TypeOf e("FNumber") Is DBNull, "", CStr(e("FNumber"))), s)
                Dim n = Function(col As String) As Double
                            Return If(s Is Nothing, 0, BFO.InputUtil.ToDbl(s(col)))
                        End Function
                Dim v = Function(col As String) As Object
                            Return If(s Is Nothing, DBNull.Value, s(col))
                        End Function
                Dim qtyJH = If(first, qtyTL, prevQtyLP)
                Dim baseQty = qtyJH - n("FQtyBLPTZ")
                Dim pct = Function(q As Double) As Double
                              Return If(baseQty = 0, 0, Math.Round(q / baseQty * 100, 2))
                          End Function
                conn.ExecuteNonQuery(
                    "update ICMakeFlowEntry set FQtyJH=@p0,FUpGXName=@p1,FDateJS=@p2,FQtyLP=@p3,FQtyBLP=@p4,FQtyBLPTZ=@p5," &
                    "FHourSJ=@p6,FHourYC=@p7,FAmount=@p8,FDateSt=@p9,FDateEd=@p10,FDateSC=@p11," &
                    "FEntryText1=@p12,FEntryText2=@p13,FBLYY=@p14,FPercent=@p15,FPercentLP=@p16 where FInterID=@p17 and FEntryID=@p18",
                    qtyJH, prevName, prevDateSC, n("FQtyLP"), n("FQtyBLP"), n("FQtyBLPTZ"),
                    n("FHourSJ"), n("FHourYC"), n("FAmount"), v("FDateSt"), v("FDateEd"), v("FDateSC"),
                    If(s Is Nothing, "", v("FEntryText1")), If(s Is Nothing, "", v("FEntryText2")), If(s Is Nothing, "", v("FBLYY")),
                    pct(n("FQtyLP")), pct(n("FQtyBLP")), FInterID, e("FEntryID"))
                prevQtyLP = n("FQtyLP")
                prevName = If(TypeOf e("FName") Is DBNull, "", CStr(e("FName")))
                prevDateSC = v("FDateSC")
                first = False
            Next
            If entries.Rows.Count > 0 Then
                conn.ExecuteNonQuery("update ICMakeFlow set FQtyWG=@p0 where FInterID=@p1", prevQtyLP, FInterID)
            End If
        End Sub

        ''' <summary>
        ''' Records the process progress of the plan line (ICMakeFlow.FMOInterID/FMOEntryID) of flow
        ''' card FInterID in the host's table t_MrpGXProcess: the step, action and time of the card's
        ''' latest time entry (t_gxtime).
        ''' </summary>
        Public Sub UpdateMrpGXProcess(env As BFO.Env, FInterID As Integer)
            Dim conn = env.oConn
            Dim card = ReadRows(conn, "select FBillNo,FMOInterID,FMOEntryID from ICMakeFlow where FInterID=@p0", FInterID)
            If card.Rows.Count = 0 OrElse BFO.InputUtil.ToInt(card.Rows(0)("FMOInterID")) <= 0 Then Return
            Dim last = ReadRows(conn,
                "select t1.FGXCode,tic.FName,t1.FAction,t1.FActionTime,t1.FEmpCode from t_gxtime t1 left join t_icitem tic on tic.FNumber=t1.FGXCode " &
                "where t1.FBillNo=@p0 order by t1.FActionTime desc,t1.FID desc limit 1", card.Rows(0)("FBillNo"))
            If last.Rows.Count = 0 Then Return
            Dim r = last.Rows(0)
            conn.ExecuteNonQuery(
                "insert into t_MrpGXProcess (FMOInterID,FMOEntryID,FInterID,FGXCode,FGXName,FAction,FActionTime,FEmpCode) values (@p0,@p1,@p2,@p3,@p4,@p5,@p6,@p7) " &
                "on duplicate key update FInterID=@p2,FGXCode=@p3,FGXName=@p4,FAction=@p5,FActionTime=@p6,FEmpCode=@p7",
                card.Rows(0)("FMOInterID"), card.Rows(0)("FMOEntryID"), FInterID, r("FGXCode"), r("FName"), r("FAction"), r("FActionTime"), r("FEmpCode"))
        End Sub

        ''' <summary>
        ''' The GS number for a new flow card: FBillNoGS when no other card has it, else the same
        ''' text with its trailing number raised until it is free (MO100-004 → MO100-005).
        ''' </summary>
        Public Function GetNewFBillNoGS(env As BFO.Env, FTranType As Integer, FInterID As Integer, FPrefix As String, FDate As Date,
                                        FBillNoGS As String, isShow As Boolean, FNote As String, FFlag As Integer) As String
            Dim candidate = FBillNoGS
            Do While env.oConn.ExecuteScalar("select 1 from ICMakeFlow where FBillNoGS=@p0 and FInterID<>@p1", candidate, FInterID) IsNot Nothing
                Dim digits = 0
                Do While digits < candidate.Length AndAlso Char.IsDigit(candidate(candidate.Length - 1 - digits))
                    digits += 1
                Loop
                Dim stem = candidate.Substring(0, candidate.Length - digits)
                Dim num = If(digits = 0, 0L, CLng(candidate.Substring(stem.Length)))
                candidate = stem & (num + 1).ToString.PadLeft(Math.Max(digits, 1), "0"c)
            Loop
            Return candidate
        End Function

        ''' <summary>The bill screen: the flow card (type 99) or stock bill FInterID with its lines.</summary>
        Public Sub ShowBillA(owner As Control, FTranType As Integer, FInterID As Integer, FEntryID As Integer, FMode As Integer,
                             para As BFO.Dictionary, getter As BFO.Dictionary)
            Dim conn = BFO.Env.Current.oConn
            If FTranType = 99 Then
                HostWindow.ShowRows(owner, "工序流程单 " & FInterID, conn,
                    "select v1.FBillNo,v1.FBillNoGS,v1.FDate,tic.FNumber as FItemNumber,tic.FName as FItemName,v1.FQtyTL,v1.FQtyWG," &
                    "u1.FEntryID,gx.FNumber as FGXCode,gx.FName as FGXName,u1.FQtyJH,u1.FQtyLP,u1.FQtyBLP " &
                    "from ICMakeFlow v1 left join ICMakeFlowEntry u1 on u1.FInterID=v1.FInterID left join t_icitem tic on tic.FItemID=v1.FItemID " &
                    "left join t_icitem gx on gx.FItemID=u1.FItemID where v1.FInterID=@p0 order by u1.FEntryID", FInterID)
            Else
                HostWindow.ShowRows(owner, "单据 " & FTranType & " " & FInterID, conn, StockBillSql & " where v1.FInterID=@p0 order by u1.FEntryID", FInterID)
            End If
        End Sub

        ''' <summary>The bill list screen of type FTranType filtered by the caller's where text (aliases v1 head, u1 line).</summary>
        Public Sub ShowBillListA(owner As Control, FTranType As Integer, where As String, para As BFO.Dictionary, getter As BFO.Dictionary)
            HostWindow.ShowRows(owner, "单据列表 " & FTranType, BFO.Env.Current.oConn,
                StockBillSql & " where v1.FTranType=@p0 and (" & If(String.IsNullOrEmpty(where), "1=1", where) & ") order by v1.FInterID,u1.FEntryID", FTranType)
        End Sub

        Private Const StockBillSql As String =
            "select v1.FInterID,v1.FBillNo,v1.FTranType,v1.FDate,u1.FEntryID,tic.FNumber,tic.FName,u1.FAuxQty,u1.FDCStockID," &
            "u1.FSourceInterID from ICStockBill v1 inner join ICStockBillEntry u1 on u1.FInterID=v1.FInterID left join t_icitem tic on tic.FItemID=u1.FItemID"

        ''' <summary>The attachment screen of bill FInterID of type FTypeID (t_attachfile); caption names the step.</summary>
        Public Sub ShowFileA(FTypeID As Integer, FInterID As Integer, FPath As String, owner As Control, caption As String)
            HostWindow.ShowRows(owner, "附件 " & FInterID & " " & caption, BFO.Env.Current.oConn,
                "select FIndex,FName,FDesc,FDate from t_attachfile where FTypeID=@p0 and FInterID=@p1 order by FIndex", FTypeID, FInterID)
        End Sub

        ''' <summary>The material issue screen of plan line FMOInterID/FMOEntryID: its material lines (icbackentry).</summary>
        Public Sub ShowBackLL(env As BFO.Env, FMOInterID As Integer, FMOEntryID As Integer)
            HostWindow.ShowRows(Nothing, "生产领料 " & FMOInterID & "-" & FMOEntryID, env.oConn,
                "select a.FEntryID,tic.FNumber,tic.FName,a.FAuxQty,a.FEntryNum1,a.FEntryNum2 from icbackentry a " &
                "inner join t_icitem tic on tic.FItemID=a.FItemID where a.FMOInterID=@p0 and a.FMOEntryID=@p1 order by a.FEntryID", FMOInterID, FMOEntryID)
        End Sub

    End Module

End Namespace
