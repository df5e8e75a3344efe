' Stand-in for the host's bill, list, attachment and material screens that JYPublicBase.TOPERP
' opens: a non-modal window showing the rows the screen would show, and a log line naming it;
' with the reads and inserts the host's bill work shares.
Namespace JYPublicBase.TOPERP

    Friend Module HostWindow

        ''' <summary>The rows of sql (values as @p0, @p1...).</summary>
        Friend Function ReadRows(conn As ADODB.Connection, sql As String, ParamArray params() As Object) As DataTable
            Return conn.ExecuteTable(sql, True, params)
        End Function

        ''' <summary>Runs an insert (values as @p0, @p1...) and returns the AUTO_INCREMENT id it made.</summary>
        Friend Function InsertRow(conn As ADODB.Connection, sql As String, ParamArray params() As Object) As Integer
            Using cmd = conn.CreateCommand(sql, params)
                cmd.ExecuteNonQuery()
                Return CInt(cmd.LastInsertedId)
            End Using
        End Function

        ''' <summary>
        ''' Inserts into table the values whose keys are columns of the table (names without case),
        ''' and returns the AUTO_INCREMENT id it made.
        ''' </summary>
        Friend Function InsertColumns(conn As ADODB.Connection, table As String, values As BFO.Dictionary) As Integer
            Dim cols As New List(Of String), params As New List(Of Object)
            For Each c As DataColumn In ReadRows(conn, "select * from " & table & " where 1=0").Columns
                If values.ContainsKey(c.ColumnName) Then
                    cols.Add(c.ColumnName)
                    params.Add(If(values(c.ColumnName), DBNull.Value))
                End If
            Next
            Dim marks = Enumerable.Range(0, cols.Count).Select(Function(i) "@p" & i)
            Return InsertRow(conn, String.Format("insert into {0} ({1}) values ({2})", table, String.Join(",", cols), String.Join(",", marks)), params.ToArray)
        End Function

        Friend Sub ShowRows(owner As Control, title As String, conn As ADODB.Connection, sql As String, ParamArray params() As Object)
            Dim dt = ReadRows(conn, sql, params)
            BFO.Log.Write("window", String.Format("{0} ({1} rows)", title, dt.Rows.Count))
            Dim f As New Form With {.Text = title, .Name = "frmHostWindow", .Width = 800, .Height = 400, .StartPosition = FormStartPosition.CenterScreen}
            f.Controls.Add(New DataGridView With {.Name = "grid", .Dock = DockStyle.Fill, .ReadOnly = True, .AllowUserToAddRows = False, .DataSource = dt})
            Dim ownerForm = If(owner Is Nothing, Nothing, owner.FindForm)
            If ownerForm IsNot Nothing Then
                f.Show(ownerForm)
            Else
                f.Show()
            End If
        End Sub

    End Module

End Namespace
