Namespace Tbl

    ''' <summary>
    ''' A flow card (process routing sheet, bill type 99): the head row of ICMakeFlow, and its
    ''' product item.
    ''' </summary>
    Public Class ICMakeFlow
        Public FInterID As Integer
        Public FBillNo As String
        Public FTranType As Integer
        Public FItemID As Integer
        Public FQtyDD As Decimal
        Public FQtyTL As Decimal
        Public FMOInterID As Integer
        Public FMOEntryID As Integer
        Public FUPC As String
        ''' <summary>The product item; set by LoadOne.</summary>
        Public tic As T_ICItem

        Protected Const C_Columns As String = "v1.FInterID,v1.FBillNo,v1.FTranType,v1.FItemID,v1.FQtyDD,v1.FQtyTL,v1.FMOInterID,v1.FMOEntryID,v1.FUPC"

        Protected Sub New()
        End Sub

        ''' <summary>Loads the card with that FInterID when conn is given.</summary>
        Public Sub New(ByVal FInterID As Integer, ByVal conn As ADODB.Connection)
            Me.FInterID = FInterID
            If conn IsNot Nothing Then LoadOne(conn)
        End Sub

        ''' <summary>
        ''' Loads the card with that FBillNo when conn is given. A bill not found leaves FInterID
        ''' at 0.
        ''' </summary>
        Public Sub New(ByVal FBillNo As String, ByVal conn As ADODB.Connection)
            Me.FBillNo = FBillNo
            If conn IsNot Nothing Then LoadOne(conn)
        End Sub

        ''' <summary>
        ''' By FInterID when it is set, else by FBillNo. Also loads tic, the product item. False
        ''' when no card matches; the fields then stay as they were.
        ''' </summary>
        Public Function LoadOne(ByVal conn As ADODB.Connection) As Boolean
            Dim found As Boolean
            If FInterID > 0 Then
                found = Load(conn, "select " & C_Columns & " from ICMakeFlow v1 where v1.FInterID=@p0", FInterID)
            ElseIf Not String.IsNullOrEmpty(FBillNo) Then
                found = Load(conn, "select " & C_Columns & " from ICMakeFlow v1 where v1.FBillNo=@p0", FBillNo)
            End If
            tic = New T_ICItem(FItemID, Nothing, Nothing, If(found, conn, Nothing))
            Return found
        End Function

        ''' <summary>Reads the first row of sql (the columns of C_Columns, in order) into the fields.</summary>
        Protected Function Load(ByVal conn As ADODB.Connection, ByVal sql As String, ByVal ParamArray params() As Object) As Boolean
            Dim dt As DataTable = conn.ExecuteTable(sql, True, params)
            If dt.Rows.Count = 0 Then Return False
            Dim r As DataRow = dt.Rows(0)
            FInterID = DBModule.IntD(r, 0, 0)
            FBillNo = DBModule.TxtD(r, 1, Nothing)
            FTranType = DBModule.IntD(r, 2, 0)
            FItemID = DBModule.IntD(r, 3, 0)
            FQtyDD = DBModule.DecD(r, 4, 0D)
            FQtyTL = DBModule.DecD(r, 5, 0D)
            FMOInterID = DBModule.IntD(r, 6, 0)
            FMOEntryID = DBModule.IntD(r, 7, 0)
            FUPC = DBModule.TxtD(r, 8, Nothing)
            Return True
        End Function

        ''' <summary>
        ''' The finished quantity (FQtyWG) of all flow cards of one production-order line; 0 when
        ''' there are none.
        ''' </summary>
        Public Shared Function GetSum_FQtyWG_By_FMOInterID_FMOEntryID(ByVal FMOInterID As Integer, ByVal FMOEntryID As Integer) As Decimal
            Dim v = GetDBConn.ExecuteScalar("select sum(FQtyWG) from ICMakeFlow where FMOInterID=@p0 and FMOEntryID=@p1", FMOInterID, FMOEntryID)
            Return If(v Is Nothing, 0D, CDec(v))
        End Function
    End Class

    ''' <summary>
    ''' The flow card of a scan on the injection-moulding line. A scan names the bill (the first
    ''' line when there are several), its transfer order (FEntryText3), its sub-group and the step.
    ''' The card is the one of that bill number, or the card a scan record of that bill, transfer
    ''' order and sub-group was moved from (t_gxtime.FBillNoOld), and it must have the step.
    ''' </summary>
    Public Class ICMakeFlowPRINETO
        Inherits ICMakeFlow

        Public FEntryText3 As String
        Public FSubGroup As String
        Public FGXCode As String

        Public Sub New(ByVal FBillNo As String, ByVal FEntryText3 As String, ByVal FSubGroup As String, ByVal FGXCode As String, ByVal load As Boolean)
            Me.FBillNo = FBillNo
            Me.FEntryText3 = FEntryText3
            Me.FSubGroup = FSubGroup
            Me.FGXCode = FGXCode
            If load Then LoadOne()
        End Sub

        Public Overloads Function LoadOne() As Boolean
            Dim bill As String = If(FBillNo, "").Split(New String() {vbCrLf}, StringSplitOptions.RemoveEmptyEntries).FirstOrDefault()
            If String.IsNullOrEmpty(bill) Then Return False
            Dim sql As String = "select " & C_Columns & " from ICMakeFlow v1" &
                " inner join ICMakeFlowEntry u1 on u1.FInterID = v1.FInterID" &
                " inner join t_icitem tic on tic.FItemID = u1.FItemID and tic.FNumber = @p3" &
                " where v1.FBillNo = @p0 or v1.FBillNo in (select FBillNoOld from t_gxtime" &
                " where FBillNo = @p0 and isnull(FEntryText3,'') = @p1 and isnull(FSubGroup,'') = @p2)" &
                " order by case when v1.FBillNo = @p0 then 0 else 1 end, v1.FInterID"
            Return Load(GetDBConn, sql, bill, If(FEntryText3, ""), If(FSubGroup, ""), If(FGXCode, ""))
        End Function
    End Class

End Namespace
