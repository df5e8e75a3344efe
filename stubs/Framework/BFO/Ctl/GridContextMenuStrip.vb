' Stand-in for the host framework's grid right-click menu (BFO.Ctl.GridContextMenuStrip): copy the cell,
' keep only the rows with the clicked cell's value, show all rows again. The rows to show go to the
' caller's action, which fills the grid.
Imports AxFPUSpreadADO

Namespace BFO.Ctl

    Public Class GridContextMenuStrip
        Inherits ContextMenuStrip

        Private ReadOnly _sp As AxfpSpread
        Private ReadOnly _setRows As Action(Of Vector)
        Private _all As Vector          ' the rows before the first filter
        Private _col, _row As Integer   ' the cell under the mouse

        ''' <summary>extra: more menu items of the caller (Nothing for none).</summary>
        Public Sub New(sp As AxfpSpread, extra As ToolStripItem(), setRows As Action(Of Vector))
            _sp = sp
            _setRows = setRows
            Items.Add("复制", Nothing, Sub() If _sp.Txt(_col, _row) <> "" Then Clipboard.SetText(_sp.Txt(_col, _row)))
            Items.Add("筛选当前值", Nothing, Sub() Filter())
            Items.Add("显示全部", Nothing, Sub() ShowAll())
            If extra IsNot Nothing Then Items.AddRange(extra)
        End Sub

        ''' <summary>Opens the menu at a point of the grid (client coordinates).</summary>
        Public Shadows Sub Show(x As Integer, y As Integer)
            Dim hit = _sp.HitTest(x, y)
            _col = hit.ColumnIndex + 1
            _row = hit.RowIndex + 1
            If _row < 1 Then _row = _sp.ActiveRow
            If _col < 1 Then _col = _sp.ActiveCol
            Items(0).Enabled = _row > 0 AndAlso _col > 0
            Items(1).Enabled = Items(0).Enabled
            Items(2).Enabled = _all IsNot Nothing
            MyBase.Show(_sp, New Point(x, y))
        End Sub

        Private Sub Filter()
            Dim value = _sp.Txt(_col, _row)
            Dim rows As New Vector
            For r = 1 To _sp.MaxRows
                If _sp.Txt(_col, r) = value Then rows.Add(DBGridUtil.GetGridRowData(_sp, r))
            Next
            If _all Is Nothing Then _all = AllRows()
            _setRows(rows)
        End Sub

        Private Sub ShowAll()
            If _all Is Nothing Then Return
            Dim rows = _all
            _all = Nothing
            _setRows(rows)
        End Sub

        Private Function AllRows() As Vector
            Dim v As New Vector
            For r = 1 To _sp.MaxRows
                v.Add(DBGridUtil.GetGridRowData(_sp, r))
            Next
            Return v
        End Function
    End Class

End Namespace
