' Stand-in for the FarPoint Spread ActiveX grid (AxFPUSpreadADO.AxfpSpread), drawn by a DataGridView.
' Rows and columns are 1-based; row 0 / col 0 are the headers; Row and Col pick the cell that Text,
' BackColor and the typed readers use when they get no row (-1).
Namespace AxFPUSpreadADO

    Public Class AxfpSpread
        Inherits DataGridView
        Implements BFO.Common.ISpread

        Private _row As Integer
        Private _col As Integer
        Private _maxRows As Integer          ' rows asked for while the grid has no column yet (added with the columns)
        Private _quiet As Integer            ' >0 while the grid itself changes widths or order
        Private _opMode As FPUSpreadADO.OperationModeConstants
        Private _editPermanent As Boolean
        Private _cellClicked As Boolean      ' the grid raised a cell click for the current mouse press
        Private _dragCol As Integer = -1     ' the column whose title the mouse pressed (Mono's grid drags no titles)

        Public Event ClickEvent(sender As Object, e As _DSpreadEvents_ClickEvent)
        Public Event DblClick(sender As Object, e As _DSpreadEvents_DblClickEvent)
        Public Event ButtonClicked(sender As Object, e As _DSpreadEvents_ButtonClickedEvent)
        Public Event KeyDownEvent(sender As Object, e As CellKeyEventArgs)
        Public Event ColWidthChange(sender As Object, e As _DSpreadEvents_ColWidthChangeEvent)
        Public Event BeforeColMove(sender As Object, e As _DSpreadEvents_BeforeColMoveEvent)

        Public Sub New()
            AllowUserToAddRows = False
            AllowUserToDeleteRows = False
            AllowUserToOrderColumns = True
            MultiSelect = False
            RowHeadersWidth = 30
            EditMode = DataGridViewEditMode.EditOnKeystrokeOrF2
        End Sub

#Region "size and position"
        Public Property MaxRows As Integer
            Get
                Return If(ColumnCount = 0, _maxRows, RowCount)
            End Get
            Set(value As Integer)
                If value < 0 Then value = 0
                _maxRows = value
                If ColumnCount = 0 Then Return
                If IsCurrentCellInEditMode Then EndEdit()
                If value > RowCount Then
                    Rows.Add(value - RowCount)
                Else
                    While RowCount > value
                        Rows.RemoveAt(RowCount - 1)
                    End While
                End If
            End Set
        End Property

        Public ReadOnly Property MaxCols As Integer
            Get
                Return ColumnCount
            End Get
        End Property

        ''' <summary>Adds a column at index (-1: at the end); a header click does not sort, the forms sort themselves.</summary>
        Friend Sub AddColumn(c As DataGridViewColumn, Optional index As Integer = -1)
            c.SortMode = DataGridViewColumnSortMode.NotSortable
            If _opMode = FPUSpreadADO.OperationModeConstants.OperationModeRow AndAlso TypeOf c Is DataGridViewTextBoxColumn Then c.ReadOnly = True
            If index < 0 OrElse index >= ColumnCount Then Columns.Add(c) Else Columns.Insert(index, c)
        End Sub

        ''' <summary>The row that Text, BackColor and the readers use; 0 is the header row.</summary>
        Public Property Row As Integer
            Get
                Return _row
            End Get
            Set(value As Integer)
                _row = value
            End Set
        End Property

        Public Property Col As Integer
            Get
                Return _col
            End Get
            Set(value As Integer)
                _col = value
            End Set
        End Property

        ''' <summary>The row of the cell that has the focus (0 when none).</summary>
        Public ReadOnly Property ActiveRow As Integer
            Get
                Return If(CurrentCell Is Nothing, 0, CurrentCell.RowIndex + 1)
            End Get
        End Property

        Public ReadOnly Property ActiveCol As Integer
            Get
                Return If(CurrentCell Is Nothing, 0, CurrentCell.ColumnIndex + 1)
            End Get
        End Property

        ''' <summary>Moves the focus to a cell (to the first shown column of the row when that column is hidden).</summary>
        Public Sub SetActiveCell(col As Integer, row As Integer)
            If row < 1 OrElse row > RowCount OrElse ColumnCount = 0 Then Return
            Dim c = Math.Max(1, Math.Min(col, ColumnCount)) - 1
            If Not Columns(c).Visible Then
                Dim first = Columns.GetFirstColumn(DataGridViewElementStates.Visible)
                If first Is Nothing Then Return
                c = first.Index
            End If
            CurrentCell = Rows(row - 1).Cells(c)
        End Sub

        ''' <summary>The last row that holds any value.</summary>
        Public ReadOnly Property DataRowCnt As Integer
            Get
                For r = RowCount - 1 To 0 Step -1
                    For Each c As DataGridViewCell In Rows(r).Cells
                        If c.Value IsNot Nothing AndAlso Not TypeOf c.Value Is DBNull AndAlso CStr(c.Value) <> "" Then Return r + 1
                    Next
                Next
                Return 0
            End Get
        End Property
#End Region

#Region "columns"
        ''' <summary>The data field a column is bound to by name (-1 or none = Col).</summary>
        Public Property DataField(Optional col As Integer = -1) As String
            Get
                Dim c = Column(col)
                Return If(c Is Nothing, "", c.DataPropertyName)
            End Get
            Set(value As String)
                Dim c = Column(col)
                If c IsNot Nothing Then c.DataPropertyName = value : c.Name = value
            End Set
        End Property

        ''' <summary>The column whose DataField is fld, 0 when none.</summary>
        Public Function GetColOrder(fld As String) As Integer
            If String.IsNullOrEmpty(fld) Then Return 0
            For Each c As DataGridViewColumn In Columns
                If String.Equals(c.DataPropertyName, fld, StringComparison.OrdinalIgnoreCase) Then Return c.Index + 1
            Next
            Return 0
        End Function

        Public Sub SetColHidden(col As Integer, hidden As Boolean)
            Dim c = Column(col)
            If c IsNot Nothing Then c.Visible = Not hidden
        End Sub

        Public Sub LockColumn(Col As Integer, Lock As Boolean)
            Dim c = Column(Col)
            If c IsNot Nothing Then c.ReadOnly = Lock
        End Sub

        ''' <summary>The caption of the button cells of column Col; Nothing shows each cell's own value.</summary>
        Public WriteOnly Property TypeButtonText As String
            Set(value As String)
                Dim b = TryCast(Column(-1), DataGridViewButtonColumn)
                If b Is Nothing Then Return
                b.Text = value
                b.UseColumnTextForButtonValue = Not String.IsNullOrEmpty(value)
            End Set
        End Property

        Friend Function Column(col As Integer) As DataGridViewColumn
            If col < 0 Then col = _col
            If col < 1 OrElse col > ColumnCount Then Return Nothing
            Return Columns(col - 1)
        End Function
#End Region

#Region "modes"
        ''' <summary>Normal: cells are picked and edited one by one; Row: whole rows are picked, text cells are
        ''' not edited (check boxes and buttons still work).</summary>
        Public Property OperationMode As FPUSpreadADO.OperationModeConstants
            Get
                Return _opMode
            End Get
            Set(value As FPUSpreadADO.OperationModeConstants)
                _opMode = value
                Dim rowMode = value = FPUSpreadADO.OperationModeConstants.OperationModeRow
                SelectionMode = If(rowMode, DataGridViewSelectionMode.FullRowSelect, DataGridViewSelectionMode.CellSelect)
                If rowMode Then
                    For Each c As DataGridViewColumn In Columns
                        If TypeOf c Is DataGridViewTextBoxColumn Then c.ReadOnly = True
                    Next
                End If
            End Set
        End Property

        ''' <summary>True: a cell enters editing as soon as it gets the focus.</summary>
        Public Property EditModePermanent As Boolean
            Get
                Return _editPermanent
            End Get
            Set(value As Boolean)
                _editPermanent = value
                EditMode = If(value, DataGridViewEditMode.EditOnEnter, DataGridViewEditMode.EditOnKeystrokeOrF2)
            End Set
        End Property
#End Region

#Region "rows"
        Public Sub ClearRows()
            MaxRows = 0
        End Sub

        ''' <summary>Adds one row at the end, makes it the current Row and returns its number.</summary>
        Public Function AddDataRow() As Integer
            MaxRows += 1
            _row = MaxRows
            Return _row
        End Function

        ''' <summary>Inserts n empty rows before row; MaxRows stays, the rows pushed past it drop.</summary>
        Public Sub InsertRows(row As Integer, n As Integer)
            If ColumnCount = 0 OrElse row < 1 OrElse row > RowCount OrElse n < 1 Then Return
            Dim keep = RowCount
            Rows.Insert(row - 1, n)
            MaxRows = keep
        End Sub

        ''' <summary>Removes n rows from row on, the rows below move up; MaxRows stays (empty rows at the end).</summary>
        Public Sub DeleteRows(row As Integer, n As Integer)
            If ColumnCount = 0 OrElse row < 1 OrElse row > RowCount OrElse n < 1 Then Return
            Dim keep = RowCount
            For i = 1 To Math.Min(n, RowCount - row + 1)
                Rows.RemoveAt(row - 1)
            Next
            MaxRows = keep
        End Sub

        ''' <summary>Removes one row; MaxRows goes down by one.</summary>
        Public Sub DeleteRow(row As Integer)
            If row < 1 OrElse row > RowCount Then Return
            Rows.RemoveAt(row - 1)
        End Sub

        Public Sub SetRowBackColor(row As Integer, color As Color, allCells As Boolean)
            If row < 1 OrElse row > RowCount Then Return
            Rows(row - 1).DefaultCellStyle.BackColor = color
            If allCells Then
                For Each c As DataGridViewCell In Rows(row - 1).Cells
                    c.Style.BackColor = color
                Next
            End If
        End Sub

        ''' <summary>The values of one row keyed by DataField.</summary>
        Public Function GetRowData(row As Integer) As BFO.Dictionary
            Dim d As New BFO.Dictionary
            For Each c As DataGridViewColumn In Columns
                If c.DataPropertyName <> "" Then d(c.DataPropertyName) = Value(c.Index + 1, row)
            Next
            Return d
        End Function
#End Region

#Region "cells"
        Friend Function Cell(col As Integer, row As Integer) As DataGridViewCell
            If row < 0 Then row = _row
            If col < 0 Then col = _col
            If row < 1 OrElse row > RowCount OrElse col < 1 OrElse col > ColumnCount Then Return Nothing
            Return Rows(row - 1).Cells(col - 1)
        End Function

        ''' <summary>A cell's value (a check box gives 1/0, empty gives Nothing).</summary>
        Friend Property Value(col As Integer, row As Integer) As Object
            Get
                Dim c = Cell(col, row)
                If c Is Nothing Then Return Nothing
                Dim v = c.Value
                If TypeOf v Is DBNull Then Return Nothing
                If TypeOf v Is Boolean Then Return If(CBool(v), 1, 0)
                If TypeOf v Is CheckState Then Return If(CType(v, CheckState) = CheckState.Checked, 1, 0)
                Return v
            End Get
            Set(v As Object)
                Dim c = Cell(col, row)
                If c Is Nothing Then Return
                If TypeOf v Is DBNull Then v = Nothing
                If TypeOf c Is DataGridViewCheckBoxCell Then
                    v = If(TypeOf v Is String, CStr(v).Equals("true", StringComparison.OrdinalIgnoreCase) OrElse Val(v) <> 0, BFO.InputUtil.ToInt(v) <> 0)
                End If
                c.Value = v
            End Set
        End Property

        ''' <summary>The cell at Row/Col as text; row 0 is the column caption.</summary>
        Public Shadows Property Text As String
            Get
                If _row = 0 Then
                    Dim h = Column(-1)
                    Return If(h Is Nothing, "", h.HeaderText)
                End If
                Return Txt(-1, -1)
            End Get
            Set(value As String)
                If _row = 0 Then
                    Dim h = Column(-1)
                    If h IsNot Nothing Then h.HeaderText = value
                    Return
                End If
                Txt(-1, -1) = value
            End Set
        End Property

        ''' <summary>The back colour of the cell at Row/Col (Col -1: the whole row; Row -1: the whole column).</summary>
        Public Shadows Property BackColor As Color
            Get
                Dim c = Cell(-1, -1)
                Return If(c Is Nothing, MyBase.BackColor, c.InheritedStyle.BackColor)
            End Get
            Set(value As Color)
                If _row = -1 Then
                    Dim h = Column(-1)
                    If h IsNot Nothing Then h.DefaultCellStyle.BackColor = value
                ElseIf _col = -1 Then
                    If _row >= 1 AndAlso _row <= RowCount Then Rows(_row - 1).DefaultCellStyle.BackColor = value
                Else
                    Dim c = Cell(-1, -1)
                    If c IsNot Nothing Then c.Style.BackColor = value
                End If
            End Set
        End Property

        Public Property Txt(col As Integer, Optional row As Integer = -1) As String
            Get
                Return ToText(Value(col, row))
            End Get
            Set(v As String)
                Value(col, row) = v
            End Set
        End Property

        Public Property Txt(fld As String, Optional row As Integer = -1) As String
            Get
                Return Txt(GetColOrder(fld), row)
            End Get
            Set(v As String)
                Txt(GetColOrder(fld), row) = v
            End Set
        End Property

        Public Property Int(col As Integer, Optional row As Integer = -1) As Integer
            Get
                Return BFO.InputUtil.ToInt(Value(col, row))
            End Get
            Set(v As Integer)
                Value(col, row) = v
            End Set
        End Property

        Public Property Int(fld As String, Optional row As Integer = -1) As Integer
            Get
                Return Int(GetColOrder(fld), row)
            End Get
            Set(v As Integer)
                Int(GetColOrder(fld), row) = v
            End Set
        End Property

        Public Property Dbl(col As Integer, Optional row As Integer = -1) As Double
            Get
                Return BFO.InputUtil.ToDbl(Value(col, row))
            End Get
            Set(v As Double)
                Value(col, row) = v
            End Set
        End Property

        Public Property Dbl(fld As String, Optional row As Integer = -1) As Double
            Get
                Return Dbl(GetColOrder(fld), row)
            End Get
            Set(v As Double)
                Dbl(GetColOrder(fld), row) = v
            End Set
        End Property

        Public Property Dec(col As Integer, Optional row As Integer = -1) As Decimal
            Get
                Dim v = Value(col, row)
                If TypeOf v Is Decimal Then Return v
                Return CDec(BFO.InputUtil.ToDbl(v))
            End Get
            Set(v As Decimal)
                Value(col, row) = v
            End Set
        End Property

        Private ReadOnly Property ISpread_Txt(fld As String) As String Implements BFO.Common.ISpread.Txt
            Get
                Return Txt(fld, -1)
            End Get
        End Property

        Friend Shared Function ToText(v As Object) As String
            If v Is Nothing OrElse TypeOf v Is DBNull Then Return ""
            If TypeOf v Is DateTime Then Return CDate(v).ToString("yyyy-MM-dd HH:mm:ss")
            Return CStr(v)
        End Function
#End Region

#Region "events from the user's actions"
        Protected Overrides Sub OnCellClick(e As DataGridViewCellEventArgs)
            MyBase.OnCellClick(e)
            _cellClicked = True
            RaiseEvent ClickEvent(Me, New _DSpreadEvents_ClickEvent(e.ColumnIndex + 1, e.RowIndex + 1))
        End Sub

        Protected Overrides Sub OnMouseDown(e As MouseEventArgs)
            _cellClicked = False
            Dim hit = HitTest(e.X, e.Y)
            _dragCol = If(hit.Type = DataGridViewHitTestType.ColumnHeader AndAlso e.Button = MouseButtons.Left, hit.ColumnIndex, -1)
            MyBase.OnMouseDown(e)
        End Sub

        ''' <summary>
        ''' A column title let go on another column's title moves the column there (BeforeColMove),
        ''' unless the press was on its border and widened it (Mono's grid sets the width on this release);
        ''' a click on a header raises ClickEvent too (row 0 / col 0) when the grid gave no cell click.
        ''' </summary>
        Protected Overrides Sub OnMouseUp(e As MouseEventArgs)
            Dim hit = HitTest(e.X, e.Y)
            MyBase.OnMouseUp(e)
            Dim dragCol = _dragCol
            _dragCol = -1
            If dragCol >= 0 AndAlso hit.Type = DataGridViewHitTestType.ColumnHeader AndAlso hit.ColumnIndex <> dragCol AndAlso AllowUserToOrderColumns Then
                MoveCol(dragCol, Columns(hit.ColumnIndex).DisplayIndex)
                Return
            End If
            If _cellClicked OrElse e.Button <> MouseButtons.Left Then Return
            _cellClicked = True
            Select Case hit.Type
                Case DataGridViewHitTestType.ColumnHeader, DataGridViewHitTestType.RowHeader, DataGridViewHitTestType.TopLeftHeader
                    RaiseEvent ClickEvent(Me, New _DSpreadEvents_ClickEvent(hit.ColumnIndex + 1, hit.RowIndex + 1))
            End Select
        End Sub

        ''' <summary>
        ''' Moves a column to a display position as the spread does: BeforeColMove first, which may
        ''' cancel. Mono's grid puts a column set onto a taken place beside its holder, so each
        ''' column in turn is sent to the end, in the new order.
        ''' </summary>
        Private Sub MoveCol(index As Integer, position As Integer)
            Dim a As New _DSpreadEvents_BeforeColMoveEvent(index + 1, position + 1, False)
            RaiseEvent BeforeColMove(Me, a)
            If a.Cancel Then Return
            Dim order = Columns.Cast(Of DataGridViewColumn).OrderBy(Function(c) c.DisplayIndex).ToList()
            order.Remove(Columns(index))
            order.Insert(position, Columns(index))
            Quietly(Sub()
                        For Each c In order
                            c.DisplayIndex = ColumnCount
                        Next
                    End Sub)
            Invalidate()
        End Sub

        ''' <summary>A click on a button cell raises ButtonClicked; a check box takes its new value at once.</summary>
        Protected Overrides Sub OnCellContentClick(e As DataGridViewCellEventArgs)
            MyBase.OnCellContentClick(e)
            If e.RowIndex < 0 OrElse e.ColumnIndex < 0 Then Return
            If TypeOf Columns(e.ColumnIndex) Is DataGridViewCheckBoxColumn Then EndEdit()
            If TypeOf Columns(e.ColumnIndex) Is DataGridViewButtonColumn Then
                RaiseEvent ButtonClicked(Me, New _DSpreadEvents_ButtonClickedEvent(e.ColumnIndex + 1, e.RowIndex + 1, 0))
            End If
        End Sub

        ''' <summary>A double click on a cell or a header (row 0 / col 0), found from the mouse's point.</summary>
        Protected Overrides Sub OnMouseDoubleClick(e As MouseEventArgs)
            MyBase.OnMouseDoubleClick(e)
            Dim hit = HitTest(e.X, e.Y)
            If hit.Type = DataGridViewHitTestType.None Then Return
            RaiseEvent DblClick(Me, New _DSpreadEvents_DblClickEvent(hit.ColumnIndex + 1, hit.RowIndex + 1))
        End Sub

        Protected Overrides Sub OnKeyDown(e As KeyEventArgs)
            Dim k As New CellKeyEventArgs(e.KeyData, ActiveCol, ActiveRow)
            RaiseEvent KeyDownEvent(Me, k)
            e.Handled = k.Handled
            If Not e.Handled Then MyBase.OnKeyDown(e)
        End Sub

        Protected Overrides Sub OnColumnWidthChanged(e As DataGridViewColumnEventArgs)
            MyBase.OnColumnWidthChanged(e)
            _dragCol = -1   ' a title's border was dragged: the width changes, the column stays
            If _quiet = 0 Then RaiseEvent ColWidthChange(Me, New _DSpreadEvents_ColWidthChangeEvent(e.Column.Index + 1, e.Column.Index + 1))
        End Sub

        Protected Overrides Sub OnColumnDisplayIndexChanged(e As DataGridViewColumnEventArgs)
            MyBase.OnColumnDisplayIndexChanged(e)
            If _quiet > 0 Then Return
            Dim a As New _DSpreadEvents_BeforeColMoveEvent(e.Column.Index + 1, e.Column.DisplayIndex + 1, False)
            RaiseEvent BeforeColMove(Me, a)
            If a.Cancel Then Quietly(Sub() e.Column.DisplayIndex = e.Column.Index)
        End Sub

        ''' <summary>A value the cell cannot show goes to the log, not to a dialog.</summary>
        Protected Overrides Sub OnDataError(displayErrorDialogIfNoHandler As Boolean, e As DataGridViewDataErrorEventArgs)
            BFO.Log.Write("grid", String.Format("{0} ({1},{2}): {3}", Name, e.ColumnIndex + 1, e.RowIndex + 1, e.Exception?.Message))
            MyBase.OnDataError(False, e)
        End Sub

        ''' <summary>Runs a change of the grid's own layout without raising ColWidthChange / BeforeColMove.</summary>
        Friend Sub Quietly(act As Action)
            _quiet += 1
            Try
                act()
            Finally
                _quiet -= 1
            End Try
        End Sub
#End Region

    End Class

End Namespace
