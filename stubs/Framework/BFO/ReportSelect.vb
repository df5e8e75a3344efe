' Stand-in for the host framework's pick-lists (Env.oSel, BFO.Common.IReportSelect): a dialog with
' a grid and OK / Cancel over a query (a stored one keyed in the main table t_selectsql, or the SQL
' or rows the caller passes); it returns the chosen row(s), or Nothing on cancel, and logs both.
Namespace BFO.Common

    Public Class ReportSelect
        Implements IReportSelect

        Public Function ShowSelect(selKey As String, conn As ADODB.Connection, connLoc As ADODB.Connection,
                                   Optional filter As String = "", Optional reload As Boolean = False, Optional flag As Integer = 0,
                                   Optional defValue As String = "", Optional userID As Integer = 0, Optional flag2 As Integer = 0,
                                   Optional owner As Object = Nothing, Optional para As Object = Nothing) As Dictionary Implements IReportSelect.ShowSelect
            Dim def = conn.ExecuteTable("select FTitle,FSql,FCaps,FWidths from t_selectsql where FKey=@p0", True, New Object() {selKey})
            If def.Rows.Count = 0 Then
                Toast.ShowWarning("没有定义选择器：" & selKey, 3000)
                Return Nothing
            End If
            Dim r = def.Rows(0)
            Dim sql = TxtOf(r("FSql"))
            If Not String.IsNullOrEmpty(filter) Then
                sql = If(sql.Contains("1=1"), sql.Replace("1=1", "1=1 and (" & filter & ")"),
                         "select * from (" & sql & ") t_sel where " & filter)
            End If
            Return PickOne(selKey, TxtOf(r("FTitle")), conn.ExecuteTable(sql), TxtOf(r("FCaps")), TxtOf(r("FWidths")))
        End Function

        Public Function ShowSelectStatic(conn As ADODB.Connection, selKey As String, title As String, sql As String,
                                         caps As String, widths As String, Optional reload As Boolean = False,
                                         Optional filter As String = "", Optional flag As Integer = 0, Optional defValue As String = "",
                                         Optional userID As Integer = 0, Optional owner As Object = Nothing) As Dictionary Implements IReportSelect.ShowSelectStatic
            Return PickOne(selKey, title, conn.ExecuteTable(sql), caps, widths)
        End Function

        Public Function ShowSelectStaticMult(conn As ADODB.Connection, selKey As String, title As String, sql As String,
                                             caps As String, widths As String, Optional reload As Boolean = False,
                                             Optional filter As String = "", Optional mode As IReportSelect.ESelectMode = IReportSelect.ESelectMode.e_SelMult,
                                             Optional userID As Integer = 0, Optional owner As Object = Nothing) As Vector Implements IReportSelect.ShowSelectStaticMult
            Dim dt = conn.ExecuteTable(sql)
            Log.Write("select", String.Format("{0} {1}: {2} 行", selKey, title, dt.Rows.Count))
            Using f As New FrmSelect(title, dt, Split(caps), Split(widths), True, filter)
                If f.ShowDialog() <> DialogResult.OK Then
                    Log.Write("select", selKey & ": 取消")
                    Return Nothing
                End If
                Dim v As New Vector
                For Each row In f.CheckedRows
                    v.Add(FrmSelect.RowToDict(row))
                Next
                Log.Write("select", String.Format("{0}: 选中 {1} 行", selKey, v.Count))
                Return v
            End Using
        End Function

        Public Function ShowSelectStaticVect(selKey As String, title As String, rows As Vector,
                                             cols As List(Of Tbl.T_TblListTitle), Optional owner As Object = Nothing) As Dictionary Implements IReportSelect.ShowSelectStaticVect
            Dim dt As New DataTable
            Dim caps As New List(Of String), widths As New List(Of String)
            For Each c In cols
                If dt.Columns.Contains(c.FRepFld) Then Continue For
                dt.Columns.Add(c.FRepFld, GetType(Object))
                caps.Add(If(c.FRepHide <> 0, "", c.FRepCap))
                ' Small widths are size classes (1, 2, 3...), larger ones twips.
                widths.Add(CStr(If(c.FRepHide <> 0, 0, If(c.FRepWid < 20, Math.Max(1, c.FRepWid) * 900, c.FRepWid))))
            Next
            dt.Columns.Add(FrmSelect.IndexColumn, GetType(Integer))
            For i = 1 To If(rows Is Nothing, 0, rows.Count)
                Dim d = TryCast(rows(i), Dictionary)
                If d Is Nothing Then Continue For
                Dim r = dt.NewRow()
                For Each c As DataColumn In dt.Columns
                    If c.ColumnName <> FrmSelect.IndexColumn AndAlso d(c.ColumnName) IsNot Nothing Then r(c) = d(c.ColumnName)
                Next
                r(FrmSelect.IndexColumn) = i
                dt.Rows.Add(r)
            Next
            Log.Write("select", String.Format("{0} {1}: {2} 行", selKey, title, dt.Rows.Count))
            Using f As New FrmSelect(title, dt, caps.ToArray, widths.ToArray, False, Nothing)
                If f.ShowDialog() <> DialogResult.OK OrElse f.ChosenRow Is Nothing Then
                    Log.Write("select", selKey & ": 取消")
                    Return Nothing
                End If
                Dim chosen = CType(rows(CInt(f.ChosenRow(FrmSelect.IndexColumn))), Dictionary)
                Log.Write("select", selKey & ": " & String.Join(",", chosen.Values))
                Return chosen
            End Using
        End Function

        Private Shared Function PickOne(selKey As String, title As String, dt As DataTable, caps As String, widths As String) As Dictionary
            Log.Write("select", String.Format("{0} {1}: {2} 行", selKey, title, dt.Rows.Count))
            Using f As New FrmSelect(title, dt, Split(caps), Split(widths), False, Nothing)
                If f.ShowDialog() <> DialogResult.OK OrElse f.ChosenRow Is Nothing Then
                    Log.Write("select", selKey & ": 取消")
                    Return Nothing
                End If
                Dim d = FrmSelect.RowToDict(f.ChosenRow)
                Log.Write("select", selKey & ": " & String.Join(",", d.Values))
                Return d
            End Using
        End Function

        Private Shared Function Split(s As String) As String()
            If String.IsNullOrEmpty(s) Then Return New String() {}
            Return s.Split(","c).Select(Function(x) x.Trim).ToArray
        End Function

        Private Shared Function TxtOf(v As Object) As String
            Return If(v Is Nothing OrElse TypeOf v Is DBNull, "", CStr(v))
        End Function
    End Class

    ''' <summary>
    ''' The pick-list window: the rows in a grid (captions and widths in twips in column order; an
    ''' empty caption or width 0 hides a column). One-row mode: OK or a double click takes the
    ''' current row. Many-row mode: the FSel column (added when the query has none) is a check box,
    ''' the cells can be edited, rows matching the filter start checked, and OK takes the checked rows.
    ''' </summary>
    Public Class FrmSelect
        Inherits Form

        Friend Const IndexColumn As String = "__index"
        Public ReadOnly Grid As New DataGridView With {.Name = "grid", .Dock = DockStyle.Fill, .AllowUserToAddRows = False,
                                                        .AllowUserToDeleteRows = False, .RowHeadersVisible = False,
                                                        .SelectionMode = DataGridViewSelectionMode.FullRowSelect, .MultiSelect = False}
        Public ReadOnly btnOK As New Button With {.Name = "btnOK", .Text = "确定", .DialogResult = DialogResult.OK}
        Public ReadOnly btnCancel As New Button With {.Name = "btnCancel", .Text = "取消", .DialogResult = DialogResult.Cancel}
        Private ReadOnly m_Table As DataTable
        Private ReadOnly m_Multi As Boolean
        Private ReadOnly m_SelCol As String

        Public Sub New(title As String, dt As DataTable, caps As String(), widths As String(), multi As Boolean, filter As String)
            Text = title
            StartPosition = FormStartPosition.CenterScreen
            Width = 640
            Height = 420
            MinimizeBox = False
            m_Multi = multi
            m_Table = dt
            If multi Then m_SelCol = PrepareCheckColumn(dt, filter)

            Grid.AutoGenerateColumns = True
            Grid.ReadOnly = Not multi
            Grid.DataSource = dt
            Dim bar As New FlowLayoutPanel With {.Dock = DockStyle.Bottom, .FlowDirection = FlowDirection.RightToLeft, .Height = 36}
            bar.Controls.Add(btnCancel)
            bar.Controls.Add(btnOK)
            Controls.Add(Grid)
            Controls.Add(bar)
            AcceptButton = btnOK
            CancelButton = btnCancel
            AddHandler Grid.DataBindingComplete, Sub() Layout_(caps, widths)
            AddHandler Grid.CellDoubleClick, Sub(s As Object, e As DataGridViewCellEventArgs)
                                                 If Not m_Multi AndAlso e.RowIndex >= 0 Then
                                                     DialogResult = DialogResult.OK
                                                 End If
                                             End Sub
        End Sub

        ''' <summary>The row under the cursor (one-row mode).</summary>
        Public ReadOnly Property ChosenRow As DataRow
            Get
                If Grid.CurrentRow Is Nothing Then Return Nothing
                Return CType(Grid.CurrentRow.DataBoundItem, DataRowView).Row
            End Get
        End Property

        ''' <summary>The checked rows in grid order (many-row mode).</summary>
        Public ReadOnly Property CheckedRows As List(Of DataRow)
            Get
                Grid.EndEdit()
                CType(BindingContext(m_Table), CurrencyManager).EndCurrentEdit()
                Dim list As New List(Of DataRow)
                For Each gr As DataGridViewRow In Grid.Rows
                    Dim r = CType(gr.DataBoundItem, DataRowView).Row
                    If TypeOf r(m_SelCol) Is Boolean AndAlso CBool(r(m_SelCol)) Then list.Add(r)
                Next
                Return list
            End Get
        End Property

        ''' <summary>Makes FSel a Boolean column (adding it first when missing); rows matching filter, or holding 1, start checked.</summary>
        Private Shared Function PrepareCheckColumn(dt As DataTable, filter As String) As String
            Dim old = dt.Columns.Cast(Of DataColumn).FirstOrDefault(Function(c) String.Equals(c.ColumnName, "FSel", StringComparison.OrdinalIgnoreCase))
            Dim name = If(old Is Nothing, "FSel", old.ColumnName)
            Dim pre As New HashSet(Of DataRow)
            If Not String.IsNullOrEmpty(filter) Then
                Try
                    pre.UnionWith(dt.Select(filter))
                Catch ex As Exception
                    Log.Error(ex, "选择器的预选条件无法使用：" & filter)
                End Try
            End If
            Dim ordinal = If(old Is Nothing, 0, old.Ordinal)
            Dim was As New Collections.Generic.Dictionary(Of DataRow, Object)
            If old IsNot Nothing Then
                For Each r As DataRow In dt.Rows
                    was(r) = r(old)
                Next
                dt.Columns.Remove(old)
            End If
            Dim col = dt.Columns.Add(name, GetType(Boolean))
            col.SetOrdinal(ordinal)
            For Each r As DataRow In dt.Rows
                Dim v As Object = Nothing
                r(col) = pre.Contains(r) OrElse (was.TryGetValue(r, v) AndAlso InputUtil.ToDbl(v) <> 0)
            Next
            Return name
        End Function

        Private Sub Layout_(caps As String(), widths As String())
            Dim i = 0
            For Each c As DataGridViewColumn In Grid.Columns
                If c.DataPropertyName = IndexColumn Then
                    c.Visible = False
                    Continue For
                End If
                c.ReadOnly = Not m_Multi
                If i < caps.Length Then
                    If caps(i) = "" Then c.Visible = False Else c.HeaderText = caps(i)
                End If
                If i < widths.Length AndAlso IsNumeric(widths(i)) Then
                    Dim tw = CInt(widths(i))
                    If tw <= 0 Then c.Visible = False Else c.Width = Math.Max(30, Twip.ToPixel(tw))
                End If
                i += 1
            Next
        End Sub

        ''' <summary>The row as a dictionary (column name to value, DBNull as Nothing), without the window's own columns.</summary>
        Public Shared Function RowToDict(r As DataRow) As Dictionary
            Dim d As New Dictionary
            For Each c As DataColumn In r.Table.Columns
                If c.ColumnName = IndexColumn Then Continue For
                d(c.ColumnName) = If(TypeOf r(c) Is DBNull, Nothing, r(c))
            Next
            Return d
        End Function
    End Class

End Namespace
