' Stand-in for the host framework's DBGridUtil: fills grids.
Namespace BFO

    Partial Public Class DBGridUtil

        Public Shared Sub ShowRowHeader(dgv As DataGridView)
            dgv.RowHeadersVisible = True
            AddHandler dgv.RowPostPaint,
                Sub(s As Object, e As DataGridViewRowPostPaintEventArgs)
                    TextRenderer.DrawText(e.Graphics, (e.RowIndex + 1).ToString, dgv.Font,
                                          New Rectangle(e.RowBounds.Left, e.RowBounds.Top, dgv.RowHeadersWidth, e.RowBounds.Height),
                                          dgv.RowHeadersDefaultCellStyle.ForeColor, TextFormatFlags.VerticalCenter Or TextFormatFlags.Right)
                End Sub
        End Sub

        ''' <summary>Adds one unbound row per table row, matched by column name; a column the table lacks stays Nothing.</summary>
        Public Shared Sub SetRowsData(dgv As DataGridView, dt As DataTable)
            For Each r As DataRow In dt.Rows
                Dim i = dgv.Rows.Add()
                For Each c As DataGridViewColumn In dgv.Columns
                    If dt.Columns.Contains(c.Name) AndAlso Not IsDBNull(r(c.Name)) Then
                        dgv.Rows(i).Cells(c.Index).Value = r(c.Name)
                    End If
                Next
            Next
        End Sub

    End Class

End Namespace
