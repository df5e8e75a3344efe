Namespace Tbl

    ''' <summary>
    ''' One step of a flow card (ICMakeFlowEntry): its planned (FQtyJH) and passed (FQtyLP)
    ''' quantities, and the step item as Gx (FGXCode = the item's FNumber, FGXName its FName).
    ''' </summary>
    Public Class ICMakeFlowEntry
        Public FInterID As Integer
        Public FEntryID As Integer
        Public FItemID As Integer
        Public FQtyJH As Decimal
        Public FQtyLP As Decimal
        Public Gx As T_Item

        Private Const C_Select As String = "select u1.FInterID,u1.FEntryID,u1.FItemID,u1.FQtyJH,u1.FQtyLP,tic.FNumber,tic.FName" &
            " from ICMakeFlowEntry u1 left join t_icitem tic on tic.FItemID = u1.FItemID"

        Private Sub New()
        End Sub

        ''' <summary>
        ''' Loads when conn is given: the step FEntryID of the card, or, when FEntryID is 0, the
        ''' card's step of item FItemID. A step not found leaves FEntryID at 0.
        ''' </summary>
        Public Sub New(ByVal FInterID As Integer, ByVal FEntryID As Integer, ByVal FItemID As Integer, ByVal conn As ADODB.Connection)
            Me.FInterID = FInterID
            Me.FEntryID = FEntryID
            Me.FItemID = FItemID
            If conn IsNot Nothing Then
                Dim row As DataRow
                If FEntryID > 0 Then
                    row = ReadRow(conn, C_Select & " where u1.FInterID=@p0 and u1.FEntryID=@p1", FInterID, FEntryID)
                Else
                    row = ReadRow(conn, C_Select & " where u1.FInterID=@p0 and u1.FItemID=@p1 order by u1.FEntryID", FInterID, FItemID)
                End If
                If row Is Nothing Then
                    Me.FEntryID = 0
                Else
                    Fill(row)
                End If
            End If
        End Sub

        Private Shared Function ReadRow(ByVal conn As ADODB.Connection, ByVal sql As String, ByVal ParamArray params() As Object) As DataRow
            Dim dt As DataTable = conn.ExecuteTable(sql, True, params)
            Return If(dt.Rows.Count = 0, Nothing, dt.Rows(0))
        End Function

        Private Sub Fill(ByVal r As DataRow)
            FInterID = DBModule.IntD(r, 0, 0)
            FEntryID = DBModule.IntD(r, 1, 0)
            FItemID = DBModule.IntD(r, 2, 0)
            FQtyJH = DBModule.DecD(r, 3, 0D)
            FQtyLP = DBModule.DecD(r, 4, 0D)
            Gx = New T_Item With {.FItemID = FItemID, .FGXCode = DBModule.TxtD(r, 5, Nothing), .FGXName = DBModule.TxtD(r, 6, Nothing)}
        End Sub

        ''' <summary>
        ''' The step of the card whose item number is FGXCode, or Nothing when the card has no such
        ''' step.
        ''' </summary>
        Public Shared Function Get_FEntryID_GX_FQtyJH_FQtyLP(ByVal FInterID As Integer, ByVal FGXCode As String) As ICMakeFlowEntry
            Dim row = ReadRow(GetDBConn, C_Select & " where u1.FInterID=@p0 and tic.FNumber=@p1 order by u1.FEntryID", FInterID, If(FGXCode, ""))
            If row Is Nothing Then Return Nothing
            Dim entry As New ICMakeFlowEntry
            entry.Fill(row)
            Return entry
        End Function

        ''' <summary>The step before this one on the card (FEntryID - 1), or Nothing.</summary>
        Public Function GetPrevOne() As ICMakeFlowEntry
            If FEntryID <= 1 Then Return Nothing
            Dim prev As New ICMakeFlowEntry(FInterID, FEntryID - 1, 0, GetDBConn)
            Return If(prev.FEntryID > 0, prev, Nothing)
        End Function
    End Class

End Namespace
