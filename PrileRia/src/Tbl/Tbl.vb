' Adds queries to three base table classes. T_ICItem builds a code/name list of process items from
' t_icitem. It first asks T_Item.Get_GxRootItem for the process root and lists that root's
' children. If no root is found, it lists only the requested codes. Either way, requested codes
' that are found are moved to the front. T_ICItem also caches three items loaded by name.
' T_RptNoteFilter deletes and inserts per-user rows in t_rptnotefilter.
Imports BFO
Imports BFO.DBUtil

Namespace Tbl

    Public Class T_ICItem : Inherits BFO.Tbl.T_ICItem

        ''' <summary>
        ''' While True, a Nothing code list is treated as empty. The full child list is queried
        ''' whenever a root exists, and requested codes are then reordered to the front.
        ''' </summary>
        Private Const C_HasAllGx As Boolean = True
        ''' <summary>
        ''' hasDef comes back True if the fallback filter query ran or if any requested code was
        ''' found in the full list. An empty result is returned as Nothing, not as an empty list.
        ''' </summary>
        Public Shared Function GetList_KeyValue_By_FGXCodes(ByVal FGXCodes As String, ByRef hasDef As Boolean) As List(Of Item(Of String))
            If FGXCodes Is Nothing Then
                If C_HasAllGx Then
                    FGXCodes = String.Empty
                Else
                    Return Nothing
                End If
            End If
            ' An empty string splits into one empty entry, so the list always has at least one
            ' element.
            Dim asGxNumbers As String() = FGXCodes.Split(","c)
            hasDef = False '默认时工序类别是只有那四个有checkbox

            Dim sql As String
            Dim GxRootItem As T_Item = T_Item.Get_GxRootItem()
            If C_HasAllGx AndAlso GxRootItem IsNot Nothing Then
                Dim GxRootItemID As Integer = GxRootItem.FItemID
                sql = String.Format("select tic.FNumber, tic.fname as FGXName" _
      & " from t_icitem tic where FParentID = {0} order by FNumber" _
      , GxRootItemID)
            Else
                hasDef = True
                ' Quotes are doubled because each code is inlined into an SQL literal. For
                ' example, codes A,B become 'A','B' inside the IN clause.
                Dim asGxSafe As String() = Array.ConvertAll(asGxNumbers, Function(s As String) s.Replace("'", "''"))
                Dim InGx As String = InputUtil.StrJoin(Of String)(asGxSafe, ","c, "'{0}'")
                sql = String.Format("select tic.FNumber, tic.fname as FGXName" _
                        & " from t_icitem tic where tic.FNumber in ({0}) order by FNumber" _
                        , InGx)
            End If

            Dim rs As ADODB.Recordset = DBUtil.GetRecordSet(MdlMain.GetDBConn, sql, False)
            Dim RowsCount As Integer = rs.RecordCount

            ' RecordCount is used only to size the list up front. Rows are read until EOF.
            Dim listAll As List(Of Item(Of String)) = New List(Of Item(Of String))(RowsCount)
            With rs
                While Not .EOF
                    ' Column 1 (the name) goes first and column 0 (the number) second. The number
                    ' ends up as Value, which the reordering below compares against.
                    Dim itm As Item(Of String) = New Item(Of String)(rs.Txt(1), rs.Txt(0))
                    listAll.Add(itm)
                    .MoveNext()
                End While
            End With
            DisposeRecordset(rs)

            If C_HasAllGx Then
                Dim lstDef As List(Of Item(Of String)) = New List(Of Item(Of String))(asGxNumbers.Length)
                ' Each requested code is taken in input order, and its first matching row is moved
                ' into lstDef. For example, rows 01,02,03 with codes "03,01" become 03,01,02. A
                ' duplicate code finds nothing the second time because its row was already
                ' removed.
                For Each GxNumber As String In asGxNumbers
                    Dim GxItem As Item(Of String)

                    For curCrs As Integer = 0 To listAll.Count - 1
                        GxItem = listAll(curCrs)
                        If GxItem.Value = GxNumber Then
                            ' Exit For right after RemoveAt keeps the index loop from running past
                            ' the shortened list.
                            listAll.RemoveAt(curCrs)
                            lstDef.Add(GxItem)
                            Exit For
                        End If
                    Next
                Next

                If lstDef.Count > 0 Then
                    hasDef = True '自定义时工序有checkbox
                    listAll.InsertRange(0, lstDef)
                End If
            End If

            If listAll.Count = 0 Then
                listAll = Nothing
            End If
            Return listAll
        End Function


        ''' <summary>
        ''' Returns the entry just before the current selection. Nothing comes back when the first
        ''' entry is selected or nothing is selected (index -1).
        ''' </summary>
        Friend Shared Function GetPrevGXCodeName(ByVal cmb_gx As System.Windows.Forms.ComboBox, ByVal FGXCode As String) As Item(Of String)
            If cmb_gx.SelectedIndex > 0 Then
                Return CType(cmb_gx.Items(cmb_gx.SelectedIndex - 1), Item(Of String))
            End If
            Return Nothing
        End Function

        Sub New(Optional ByVal FItemID As Integer = 0, Optional ByVal FNumber As String = Nothing _
                , Optional ByVal FName As String = Nothing, Optional ByVal load As ADODB.Connection = Nothing)
            MyBase.New(FItemID, FNumber, FName, False, load)
        End Sub
        ''' <summary>
        ''' With no reader, this supplies the three extra column names. With a reader, it reads
        ''' those same columns, in that order, at the positions right after prevLastIndex. Each
        ''' defaults to 0.
        ''' </summary>
        Protected Overrides Function AppendMoreFields(ByRef appendFields As String, ByVal reader As System.Data.Common.DbDataReader _
            , ByVal prevLastIndex As Integer) As Boolean
            If reader Is Nothing Then
                appendFields = ",FErpClsID,FPreDeadLine,FStdFixFeeRate"
            Else
                FErpClsID = IntD(reader, prevLastIndex + 1, 0)
                FPreDeadLine = IntD(reader, prevLastIndex + 2, 0)
                FStdFixFeeRate = IntD(reader, prevLastIndex + 3, 0)
            End If
            Return True
        End Function
        ''' <summary>
        ''' Each of the three items is created on first access through MyEnv.oConn, looked up by its
        ''' name. It is then reused for the life of the process.
        ''' </summary>
        Private Shared _bz As T_ICItem
        Public Shared ReadOnly Property 包装 As T_ICItem
            Get
                If _bz Is Nothing Then _bz = New T_ICItem(, , "包装", MyEnv.oConn)
                Return _bz
            End Get
        End Property
        Private Shared _pj As T_ICItem
        Public Shared ReadOnly Property 品检 As T_ICItem
            Get
                If _pj Is Nothing Then _pj = New T_ICItem(, , "品检", MyEnv.oConn)
                Return _pj
            End Get
        End Property
        Private Shared _rk As T_ICItem
        Public Shared ReadOnly Property 入库 As T_ICItem
            Get
                If _rk Is Nothing Then _rk = New T_ICItem(, , "入库", MyEnv.oConn)
                Return _rk
            End Get
        End Property
    End Class

    Public Class T_Item
        Inherits BFO.Tbl.T_Item

        ''' <summary>
        ''' These two properties are aliases that read and write the base FNumber and FName.
        ''' </summary>
        Friend Property FGXCode As String
            Get
                Return MyBase.FNumber
            End Get
            Set(ByVal value As String)
                MyBase.FNumber = value
            End Set
        End Property
        Friend Property FGXName As String
            Get
                Return MyBase.FName
            End Get
            Set(ByVal value As String)
                MyBase.FName = value
            End Set
        End Property

        Sub New()
            MyBase.New(BFO.Tbl.EItemClass.ItemGroup, 0, Nothing)

        End Sub

        ''' <summary>
        ''' Looks up the category numbered "GX" in the 工序 class. It returns a new ItemGroup item
        ''' that carries only that FItemID, or Nothing if the load fails.
        ''' </summary>
        Public Shared Function Get_GxRootItem() As T_Item
            Dim Itm As BFO.Tbl.T_Item = New BFO.Tbl.T_Item(BFO.Tbl.EItemClass.工序, 0, "GX")
            If Itm.LoadCategory(GetDBConn()) Then
                Dim newI As New T_Item()
                newI.FItemID = Itm.FItemID
                Return newI
            Else
                Return Nothing
            End If
        End Function
    End Class

    Public Class T_RptNoteFilter
        Inherits BFO.Tbl.T_RptNoteFilter

        Public Shared Function ClearPrintData_By_UserId(ByVal userID As Integer) As Integer
            ' Removes every row for the user and returns the number of rows affected.
            Dim sql As String = "delete from t_rptnotefilter where fuserid=" & userID
            Return GetDBConn.ExecuteNonQuery(sql)
        End Function

        Public Shared Function CachePrintKey_By_UserId(ByVal FID As Integer, ByVal sort As Integer _
            , ByVal lpSort As Integer, ByVal m_FClassTypeID As Integer, ByVal userID As Integer) As Integer

            ' FFlag stores the class type id, FInt1 stores sort and Fint2 stores lpSort. Rows
            ' accumulate until ClearPrintData_By_UserId removes the user's rows.
            Dim sql As String = String.Format("insert into t_rptnotefilter (FUserID,FFlag,FID,FInt1,Fint2) values ({0},{1},{2},{3},{4})" _
                                  , userID, m_FClassTypeID, FID, sort, lpSort)
            Return GetDBConn.ExecuteNonQuery(sql)
        End Function
    End Class

End Namespace
