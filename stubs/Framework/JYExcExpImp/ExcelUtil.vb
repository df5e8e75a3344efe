' Stand-in for the host's Excel export/import library JYExcExpImp: a grid is written to, or read
' from, a CSV file (UTF-8 with BOM, so Excel opens it with its Chinese text), which the user picks
' in a file dialog. Only the shown columns are written; a read matches columns by their titles.
Namespace JYExcExpImp

    Public Class ExcelUtil

        ''' <summary>Writes the grid's shown columns (titles, then every row's shown text) to a CSV file.</summary>
        Public Shared Sub Export(grid As DataGridView, title As String, Optional oColSet As Object = Nothing, Optional oPara As Object = Nothing)
            Dim path As String
            Using dlg As New SaveFileDialog With {.Filter = "CSV (*.csv)|*.csv", .FileName = If(String.IsNullOrEmpty(title), "export", title) & ".csv", .Title = "导出"}
                If dlg.ShowDialog(grid.FindForm) <> DialogResult.OK Then Return
                path = dlg.FileName
            End Using
            Dim cols = grid.Columns.Cast(Of DataGridViewColumn).Where(Function(c) c.Visible).OrderBy(Function(c) c.DisplayIndex).ToList
            Dim sb As New Text.StringBuilder
            sb.AppendLine(String.Join(",", cols.Select(Function(c) Quote(c.HeaderText))))
            Dim n = 0
            For Each r As DataGridViewRow In grid.Rows
                If r.IsNewRow Then Continue For
                n += 1
                sb.AppendLine(String.Join(",", cols.Select(Function(c) Quote(CStr(If(r.Cells(c.Index).FormattedValue, ""))))))
            Next
            IO.File.WriteAllText(path, sb.ToString, New Text.UTF8Encoding(True))
            BFO.Log.Write("excel", String.Format("export {0} rows to {1}", n, path))
        End Sub

        ''' <summary>Appends the rows of a CSV file to the grid, each value in the column whose title heads it.</summary>
        Public Shared Sub Import(grid As DataGridView, Optional oColSet As Object = Nothing, Optional oPara As Object = Nothing)
            Dim path As String
            Using dlg As New OpenFileDialog With {.Filter = "CSV (*.csv)|*.csv|*.*|*.*", .Title = "导入"}
                If dlg.ShowDialog(grid.FindForm) <> DialogResult.OK Then Return
                path = dlg.FileName
            End Using
            Dim lines = ParseCsv(IO.File.ReadAllText(path))
            If lines.Count = 0 Then Return
            Dim target As New List(Of DataGridViewColumn)
            For Each caption In lines(0)
                target.Add(grid.Columns.Cast(Of DataGridViewColumn).FirstOrDefault(
                           Function(c) String.Equals(c.HeaderText, caption, StringComparison.OrdinalIgnoreCase) OrElse
                                       String.Equals(c.Name, caption, StringComparison.OrdinalIgnoreCase)))
            Next
            For i = 1 To lines.Count - 1
                Dim r = grid.Rows(grid.Rows.Add())
                For j = 0 To Math.Min(target.Count, lines(i).Count) - 1
                    If target(j) IsNot Nothing Then r.Cells(target(j).Index).Value = lines(i)(j)
                Next
            Next
            BFO.Log.Write("excel", String.Format("import {0} rows from {1}", lines.Count - 1, path))
        End Sub

        Private Shared Function Quote(s As String) As String
            If s.IndexOfAny({","c, """"c, ControlChars.Cr, ControlChars.Lf}) < 0 Then Return s
            Return """" & s.Replace("""", """""") & """"
        End Function

        ''' <summary>The records of CSV text: quoted values may hold commas, quotes ("") and line breaks.</summary>
        Private Shared Function ParseCsv(text As String) As List(Of List(Of String))
            Dim records As New List(Of List(Of String)), record As New List(Of String), field As New Text.StringBuilder
            Dim quoted = False, i = 0
            If text.Length > 0 AndAlso text(0) = ChrW(&HFEFF) Then i = 1
            Do While i < text.Length
                Dim ch = text(i)
                If quoted Then
                    If ch = """"c Then
                        If i + 1 < text.Length AndAlso text(i + 1) = """"c Then
                            field.Append(""""c) : i += 1
                        Else
                            quoted = False
                        End If
                    Else
                        field.Append(ch)
                    End If
                ElseIf ch = """"c Then
                    quoted = True
                ElseIf ch = ","c Then
                    record.Add(field.ToString) : field.Clear()
                ElseIf ch = ControlChars.Cr OrElse ch = ControlChars.Lf Then
                    If ch = ControlChars.Cr AndAlso i + 1 < text.Length AndAlso text(i + 1) = ControlChars.Lf Then i += 1
                    record.Add(field.ToString) : field.Clear()
                    records.Add(record) : record = New List(Of String)
                Else
                    field.Append(ch)
                End If
                i += 1
            Loop
            If field.Length > 0 OrElse record.Count > 0 Then
                record.Add(field.ToString)
                records.Add(record)
            End If
            Return records
        End Function

    End Class

End Namespace
