' Stand-in for the host framework's list-layout settings (BFO.Mdl.GUISet): the column titles of a
' list, kept in the local table T_TblListTitle (FRepKey = class type id), and the widths and order
' the user gives the grid's columns, saved back there.
Namespace BFO.Mdl

    ''' <summary>Which kind of list SQL the host is asked for.</summary>
    Public Enum EIDAType
        gidaRepList = 1
        List = 2
        Group = 3
        TranTime_CB = 4
    End Enum

    Public NotInheritable Class GUISet

        Private Sub New()
        End Sub

        ''' <summary>The local connection of the environment (the plug-in's local database).</summary>
        Friend Shared Function LocConn(env As Env) As ADODB.Connection
            If env IsNot Nothing AndAlso env.oConnLoc IsNot Nothing Then Return env.oConnLoc
            Return DBUtil.GetMDBConn("PrileRia.db")
        End Function

        ''' <summary>
        ''' The columns of list FClassTypeID, ordered by page then FRepIndex; page -1 gives every page.
        ''' sysGui and the last two arguments choose among the host's layout variants; one layout is kept here.
        ''' </summary>
        Public Shared Function GetTblListTitle(env As Env, FClassTypeID As Integer, sysGui As Boolean, Optional page As Integer = -1,
                                               Optional para1 As Object = Nothing, Optional para2 As Object = Nothing) As List(Of Tbl.T_TblListTitle)
            Dim sql = "select * from T_TblListTitle where FRepKey=@p0" & If(page >= 0, " and FRepPage=@p1", "") & " order by FRepPage,FRepIndex"
            Dim list As New List(Of Tbl.T_TblListTitle)
            Using cmd = LocConn(env).CreateCommand(sql, CStr(FClassTypeID), page), rd = cmd.ExecuteReader()
                While rd.Read()
                    Dim t As New Tbl.T_TblListTitle With {
                        .FRepPage = IntOf(rd("FRepPage")),
                        .FRepIndex = IntOf(rd("FRepIndex")),
                        .FRepFld = TxtOf(rd("FRepFld")),
                        .FRepCap = TxtOf(rd("FRepCap")),
                        .FRepType = IntOf(rd("FRepType")),
                        .FRepWid = IntOf(rd("FRepWid")),
                        .FRepHide = IntOf(rd("FRepHide")),
                        .FRepSum = IntOf(rd("FRepSum")),
                        .FRepFormat = If(TxtOf(rd("FRepFormat")) = "", Nothing, TxtOf(rd("FRepFormat"))),
                        .FDecPlaces = IntOf(rd("FDecPlaces")),
                        .FRightKey = TxtOf(rd("FRightKey"))}
                    list.Add(t)
                End While
            End Using
            Return list
        End Function

        ''' <summary>Saves the new widths (in twips) of the columns e.Col1 to e.Col2 into the list's titles and T_TblListTitle.</summary>
        Public Shared Sub SetTblListColWidth(env As Env, sp As AxFPUSpreadADO.AxfpSpread, FClassTypeID As Integer,
                                             cols As List(Of Tbl.T_TblListTitle), e As AxFPUSpreadADO._DSpreadEvents_ColWidthChangeEvent,
                                             sysGui As Boolean)
            Dim conn = LocConn(env)
            For c = Math.Max(1, e.Col1) To Math.Min(e.Col2, sp.ColumnCount)
                Dim fld = sp.DataField(c)
                If fld = "" Then Continue For
                Dim twips = sp.Columns(c - 1).Width * 15
                Dim t = FindTitle(cols, fld)
                If t IsNot Nothing Then t.FRepWid = twips
                conn.ExecuteNonQuery("update T_TblListTitle set FRepWid=@p0 where FRepKey=@p1 and FRepFld=@p2" &
                                     If(t IsNot Nothing, " and FRepPage=@p3", ""), twips, CStr(FClassTypeID), fld, If(t Is Nothing, 0, t.FRepPage))
            Next
        End Sub

        ''' <summary>
        ''' Saves the column order the grid will have once column e.Col is moved to e.Position: the
        ''' list's titles of the grid's columns get FRepIndex 1, 2, ... in the new order, here and in T_TblListTitle.
        ''' </summary>
        Public Shared Sub SetTblListColMove(env As Env, sp As AxFPUSpreadADO.AxfpSpread, FClassTypeID As Integer,
                                            cols As List(Of Tbl.T_TblListTitle), e As AxFPUSpreadADO._DSpreadEvents_BeforeColMoveEvent,
                                            sysGui As Boolean)
            If e.Cancel OrElse e.Col < 1 OrElse e.Col > sp.ColumnCount Then Return
            Dim order = sp.Columns.Cast(Of DataGridViewColumn).OrderBy(Function(c) c.DisplayIndex).Select(Function(c) c.Index + 1).ToList()
            order.Remove(e.Col)
            order.Insert(Math.Max(0, Math.Min(e.Position - 1, order.Count)), e.Col)
            Dim conn = LocConn(env)
            Dim idx = 0
            For Each c In order
                Dim t = FindTitle(cols, sp.DataField(c))
                If t Is Nothing Then Continue For
                idx += 1
                t.FRepIndex = idx
                conn.ExecuteNonQuery("update T_TblListTitle set FRepIndex=@p0 where FRepKey=@p1 and FRepPage=@p2 and FRepFld=@p3",
                                     idx, CStr(FClassTypeID), t.FRepPage, t.FRepFld)
            Next
        End Sub

        Private Shared Function FindTitle(cols As List(Of Tbl.T_TblListTitle), fld As String) As Tbl.T_TblListTitle
            If cols Is Nothing OrElse String.IsNullOrEmpty(fld) Then Return Nothing
            Return cols.FirstOrDefault(Function(t) String.Equals(t.FRepFld, fld, StringComparison.OrdinalIgnoreCase))
        End Function

        Friend Shared Function IntOf(v As Object) As Integer
            Return InputUtil.ToInt(v)
        End Function

        Friend Shared Function TxtOf(v As Object) As String
            Return If(v Is Nothing OrElse TypeOf v Is DBNull, "", CStr(v))
        End Function
    End Class

End Namespace

Namespace BFO

    ''' <summary>Which part of a list's SQL the host is asked for.</summary>
    Public Enum ESqlType
        gstFull = 0
        Master = 1
        BasicSql = 2
    End Enum

End Namespace
