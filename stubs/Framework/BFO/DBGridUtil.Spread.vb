' Stand-in for the host framework's DBGridUtil members that lay out and fill the FarPoint grid
' (AxFPUSpreadADO.AxfpSpread): columns from list titles, rows from Vectors of Dictionaries keyed by
' DataField, row readers and the header-double-click sorter.
Imports AxFPUSpreadADO
Imports BFO.Tbl

Namespace BFO

    Partial Public Class DBGridUtil

#Region "columns"
        ''' <summary>One column per title, in list order: caption, DataField, width (twips), hidden, cell type
        ''' (FRepType 11 check box, 7 button, numbers right-aligned, dates formatted). Columns already there
        ''' keep their lock; with keepWidths their widths stay too.</summary>
        Public Shared Sub SetGridColsInit(Of T As T_TblListTitle)(sp As AxfpSpread, cols As List(Of T), keepWidths As Boolean)
            If cols Is Nothing Then Return
            sp.Quietly(
                Sub()
                    Dim rows = sp.MaxRows
                    For i = 0 To cols.Count - 1
                        Dim want = ColumnTypeOf(cols(i).FRepType)
                        Dim isNew = False
                        If i >= sp.ColumnCount OrElse sp.Columns(i).GetType IsNot want Then
                            Dim locked = i < sp.ColumnCount AndAlso sp.Columns(i).ReadOnly
                            If i < sp.ColumnCount Then sp.Columns.RemoveAt(i)
                            Dim c = CType(Activator.CreateInstance(want), DataGridViewColumn)
                            If locked Then c.ReadOnly = True
                            sp.AddColumn(c, i)
                            isNew = True
                        End If
                        Dim col = sp.Columns(i)
                        col.DataPropertyName = cols(i).FRepFld
                        col.Name = cols(i).FRepFld
                        col.HeaderText = cols(i).FRepCap
                        col.Visible = cols(i).FRepHide = 0
                        If isNew OrElse Not keepWidths Then col.Width = WidthOf(cols(i).FRepWid)
                        ApplyType(col, cols(i))
                    Next
                    While sp.ColumnCount > cols.Count
                        sp.Columns.RemoveAt(sp.ColumnCount - 1)
                    End While
                    sp.MaxRows = rows
                End Sub)
        End Sub

        ''' <summary>Sets the display type (alignment, format) of the grid's columns named in cols; lays the
        ''' columns out first when the grid has none. fmt may map a field to its own format string.</summary>
        Public Shared Sub SetGridColsType(sp As AxfpSpread, cols As List(Of T_TblListTitle), prop As BaseSysICProp, fmt As Dictionary)
            If cols Is Nothing Then Return
            If sp.ColumnCount = 0 Then SetGridColsInit(sp, cols, False)
            For Each t In cols
                Dim c = sp.GetColOrder(t.FRepFld)
                If c = 0 Then Continue For
                ApplyType(sp.Columns(c - 1), t)
                If fmt IsNot Nothing AndAlso fmt.Txt(t.FRepFld) <> "" Then sp.Columns(c - 1).DefaultCellStyle.Format = fmt.Txt(t.FRepFld)
            Next
        End Sub

        Private Shared Function ColumnTypeOf(FRepType As Integer) As Type
            Select Case FRepType
                Case 11 : Return GetType(DataGridViewCheckBoxColumn)
                Case 7 : Return GetType(DataGridViewButtonColumn)
                Case Else : Return GetType(DataGridViewTextBoxColumn)
            End Select
        End Function

        ''' <summary>Twips to pixels; a width under 100 (a size class, not twips) gets the plain width.</summary>
        Private Shared Function WidthOf(FRepWid As Integer) As Integer
            If FRepWid < 100 Then Return 100
            Return Math.Max(20, FRepWid \ 15)
        End Function

        Private Shared Sub ApplyType(col As DataGridViewColumn, t As T_TblListTitle)
            Dim st = col.DefaultCellStyle
            Select Case t.FRepType
                Case 2, 3, 4, 5, 6, 14, 16, 17, 18, 19, 20, 21, 131, 139
                    st.Alignment = DataGridViewContentAlignment.MiddleRight
                    If t.FDecPlaces >= 0 Then st.Format = "F" & t.FDecPlaces
                Case 133 : st.Format = "yyyy-MM-dd"
                Case 134 : st.Format = "HH:mm:ss"
                Case 135 : st.Format = "yyyy-MM-dd HH:mm:ss"
                Case 11, 7 : st.Alignment = DataGridViewContentAlignment.MiddleCenter
            End Select
            If Not String.IsNullOrEmpty(t.FRepFormat) Then st.Format = t.FRepFormat
        End Sub

        ''' <summary>Row height from the system parameter FGridRowHeight (pixels; none keeps the grid's);
        ''' withHeader sets the header row too, autoFit lets rows grow to their text.</summary>
        Public Shared Sub SetGridRowsHeigh(sp As AxfpSpread, prop As BaseSysICProp, withHeader As Boolean, Optional autoFit As Boolean = False)
            Dim h = If(prop Is Nothing, 0, InputUtil.ToInt(prop("FGridRowHeight")))
            If h > 0 Then
                sp.RowTemplate.Height = h
                For Each r As DataGridViewRow In sp.Rows
                    r.Height = h
                Next
                If withHeader Then
                    sp.ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.DisableResizing
                    sp.ColumnHeadersHeight = h
                End If
            End If
            sp.AutoSizeRowsMode = If(autoFit, DataGridViewAutoSizeRowsMode.AllCells, DataGridViewAutoSizeRowsMode.None)
        End Sub

        Public Shared Sub SetGridRowsHeigh(sp As AxfpSpread, prop As Dictionary, withHeader As Boolean, Optional autoFit As Boolean = False)
            SetGridRowsHeigh(sp, New BaseSysICProp(prop), withHeader, autoFit)
        End Sub
#End Region

#Region "rows"
        Public Shared Sub ClearRows(sp As AxfpSpread)
            sp.ClearRows()
        End Sub

        ''' <summary>One row per Dictionary, values by DataField; clear empties the grid first. Each row keeps its
        ''' Dictionary (Tag), so that total lines (FSumSort) are known later.</summary>
        Public Shared Sub SetGridRowsData(sp As AxfpSpread, rows As Vector, clear As Boolean)
            If clear Then sp.ClearRows()
            If rows Is Nothing OrElse sp.ColumnCount = 0 Then Return
            For Each d As Dictionary In rows
                Dim r = sp.AddDataRow()
                SetGridRowData(sp, r, d)
                sp.Rows(r - 1).Tag = d
            Next
        End Sub

        ''' <summary>Writes the values of dict into row, by DataField; columns that dict does not name stay.</summary>
        Public Shared Sub SetGridRowData(sp As AxfpSpread, row As Integer, dict As Dictionary)
            If dict Is Nothing Then Return
            For Each c As DataGridViewColumn In sp.Columns
                If c.DataPropertyName <> "" AndAlso dict.Lookup(c.DataPropertyName) Then sp.Value(c.Index + 1, row) = dict(c.DataPropertyName)
            Next
        End Sub

        ''' <summary>The values of one row keyed by DataField.</summary>
        Public Shared Function GetGridRowData(sp As AxfpSpread, row As Integer) As Dictionary
            Return sp.GetRowData(row)
        End Function

        ''' <summary>Removes the subtotal and total lines (rows filled from a Dictionary with FSumSort).</summary>
        Public Shared Sub RemoveGridSumLine(sp As AxfpSpread)
            For r = sp.RowCount - 1 To 0 Step -1
                If IsSumLine(sp.Rows(r)) Then sp.Rows.RemoveAt(r)
            Next
        End Sub

        Private Shared Function IsSumLine(r As DataGridViewRow) As Boolean
            Dim d = TryCast(r.Tag, Dictionary)
            Return d IsNot Nothing AndAlso d.Int("FSumSort") > 0
        End Function
#End Region

        ''' <summary>Sorts a grid's rows by one column, ascending first and descending on the next call for the
        ''' same grid, column and key; check-box columns are not sorted, total lines stay at the end.</summary>
        Public Class RowSorter
            Private ReadOnly _desc As New Collections.Generic.Dictionary(Of String, Boolean)

            Public Sub Sort(sender As Object, col As Integer, Optional key As Integer = -1)
                Dim sp = TryCast(sender, AxfpSpread)
                If sp Is Nothing OrElse col < 1 OrElse col > sp.ColumnCount OrElse sp.RowCount < 2 Then Return
                If TypeOf sp.Columns(col - 1) Is DataGridViewCheckBoxColumn Then Return
                If sp.IsCurrentCellInEditMode Then sp.EndEdit()
                Dim k = sp.Name & "|" & col & "|" & key
                Dim desc As Boolean = False
                _desc.TryGetValue(k, desc)
                _desc(k) = Not desc

                ' Each row as its values, styles and tag; sorted stably, then written back in place.
                Dim n = sp.ColumnCount
                Dim data As New List(Of Object())
                For Each r As DataGridViewRow In sp.Rows
                    Dim vals(n) As Object
                    For i = 0 To n - 1
                        vals(i) = r.Cells(i).Value
                    Next
                    vals(n) = r
                    data.Add(vals)
                Next
                Dim styles = data.Select(Function(v) CaptureStyles(CType(v(n), DataGridViewRow))).ToList
                Dim idx = Enumerable.Range(0, data.Count).ToList
                Dim body = idx.Where(Function(i) Not IsSumLine(CType(data(i)(n), DataGridViewRow))).ToList
                Dim sums = idx.Except(body).ToList
                Dim cmp As Comparison(Of Integer) = Function(a, b) CompareValues(data(a)(col - 1), data(b)(col - 1))
                body = If(desc, body.OrderByDescending(Function(i) i, Comparer(Of Integer).Create(cmp)),
                                body.OrderBy(Function(i) i, Comparer(Of Integer).Create(cmp))).ToList
                body.AddRange(sums)

                Dim tags = data.Select(Function(v) CType(v(n), DataGridViewRow).Tag).ToList
                For r = 0 To body.Count - 1
                    Dim src = body(r)
                    Dim row = sp.Rows(r)
                    For i = 0 To n - 1
                        row.Cells(i).Value = data(src)(i)
                    Next
                    row.Tag = tags(src)
                    RestoreStyles(row, styles(src))
                Next
            End Sub

            Private Shared Function CaptureStyles(r As DataGridViewRow) As DataGridViewCellStyle()
                Dim s(r.Cells.Count) As DataGridViewCellStyle
                s(0) = New DataGridViewCellStyle(r.DefaultCellStyle)
                For i = 0 To r.Cells.Count - 1
                    s(i + 1) = New DataGridViewCellStyle(r.Cells(i).Style)
                Next
                Return s
            End Function

            Private Shared Sub RestoreStyles(r As DataGridViewRow, s As DataGridViewCellStyle())
                r.DefaultCellStyle = s(0)
                For i = 0 To r.Cells.Count - 1
                    r.Cells(i).Style = s(i + 1)
                Next
            End Sub

            ''' <summary>Numbers and dates by value, the rest as text; empty cells first.</summary>
            Private Shared Function CompareValues(a As Object, b As Object) As Integer
                Dim ea = a Is Nothing OrElse TypeOf a Is DBNull OrElse CStr(a) = ""
                Dim eb = b Is Nothing OrElse TypeOf b Is DBNull OrElse CStr(b) = ""
                If ea OrElse eb Then Return If(ea, 0, 1) - If(eb, 0, 1)
                If TypeOf a Is DateTime AndAlso TypeOf b Is DateTime Then Return CDate(a).CompareTo(CDate(b))
                Dim da, db As Double
                If Double.TryParse(CStr(a), da) AndAlso Double.TryParse(CStr(b), db) Then Return da.CompareTo(db)
                Return String.Compare(CStr(a), CStr(b), StringComparison.CurrentCulture)
            End Function
        End Class

        ''' <summary>Reads one grid row by field name or column (Row -1: the grid's current Row); MkRow makes a
        ''' reader of named fields filled from a DataRow instead.</summary>
        Public Class RowReader
            Private ReadOnly _sp As AxfpSpread
            Private _fields As String()
            Private ReadOnly _values As New Dictionary

            Public Property Row As Integer

            Public Sub New(sp As AxfpSpread, row As Integer)
                _sp = sp
                Me.Row = row
            End Sub

            ''' <summary>A reader of the fields named in fldList (comma-separated), filled by LoadFromDr.</summary>
            Public Shared Function MkRow(sp As AxfpSpread, fldList As String) As RowReader
                Return New RowReader(sp, -1) With {._fields = fldList.Split(","c).Select(Function(f) f.Trim).ToArray}
            End Function

            ''' <summary>Takes the named fields from a DataRow (by name, else by position).</summary>
            Public Sub LoadFromDr(dr As DataRow)
                _values.Clear()
                For i = 0 To _fields.Length - 1
                    Dim v As Object = Nothing
                    If dr.Table.Columns.Contains(_fields(i)) Then
                        v = dr(_fields(i))
                    ElseIf i < dr.Table.Columns.Count Then
                        v = dr(i)
                    End If
                    _values(_fields(i)) = If(TypeOf v Is DBNull, Nothing, v)
                Next
            End Sub

            Public Function GetColOrder(fld As String) As Integer
                Return _sp.GetColOrder(fld)
            End Function

            Private Function Value(col As Integer) As Object
                If _fields IsNot Nothing Then Return If(col >= 0 AndAlso col < _fields.Length, _values(_fields(col)), Nothing)
                Return _sp.Value(col, Row)
            End Function

            Private Function Value(fld As String) As Object
                If _fields IsNot Nothing Then Return _values(fld)
                Return _sp.Value(_sp.GetColOrder(fld), Row)
            End Function

            ''' <summary>The text of a field, or def when it is empty and def is given.</summary>
            Public Function GetText(fld As String, def As String) As String
                Dim s = AxfpSpread.ToText(Value(fld))
                Return If(s = "" AndAlso def IsNot Nothing, def, s)
            End Function

            ''' <summary>The text of a column (for MkRow: of the idx-th named field, from 0).</summary>
            Public Function GetText(idx As Integer, def As String) As String
                Dim s = AxfpSpread.ToText(Value(idx))
                Return If(s = "" AndAlso def IsNot Nothing, def, s)
            End Function

            Public Function Txt(fld As String) As String
                Return GetText(fld, Nothing)
            End Function

            Public Function Txt(col As Integer) As String
                Return GetText(col, Nothing)
            End Function

            Public Function Int(fld As String) As Integer
                Return InputUtil.ToInt(Value(fld))
            End Function
        End Class

    End Class

End Namespace
