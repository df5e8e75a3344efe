' Stand-in for the host framework's result dialog (FrmRlt): a long text (a message, an SQL
' statement) in a read-only box with an OK button; the text is also written to the log.
Namespace BFO

    Public Class FrmRlt
        Inherits Form

        Private ReadOnly m_Text As New TextBox With {.Multiline = True, .ReadOnly = True, .ScrollBars = ScrollBars.Both,
                                                     .Dock = DockStyle.Fill, .WordWrap = True}

        Private Sub New(text As String, topMost As Boolean, icon As MessageBoxIcon)
            Me.Text = If(icon = MessageBoxIcon.None, "信息", icon.ToString)
            Me.Width = 520
            Me.Height = 320
            Me.StartPosition = FormStartPosition.CenterScreen
            Me.TopMost = topMost
            Me.MinimizeBox = False
            ' Turning CRLF into LF and then every LF into CRLF leaves each break as exactly one
            ' CRLF. A multiline TextBox needs CRLF to show a line break and does not break on a
            ' lone LF.
            m_Text.Text = If(text, "").Replace(vbCrLf, vbLf).Replace(vbLf, vbCrLf)
            Dim ok As New Button With {.Text = "确定", .DialogResult = DialogResult.OK, .Dock = DockStyle.Bottom}
            Controls.Add(m_Text)
            Controls.Add(ok)
            AcceptButton = ok
            CancelButton = ok
        End Sub

        ''' <summary>Shows the text modally; the text goes to the log first.</summary>
        Public Shared Shadows Function ShowDialog(text As String, Optional topMost As Boolean = False,
                                                  Optional icon As MessageBoxIcon = MessageBoxIcon.None) As DialogResult
            Log.Write("result", text)
            Using f As New FrmRlt(text, topMost, icon)
                Return f.ShowModal()
            End Using
        End Function

        Private Function ShowModal() As DialogResult
            ' Reaches the instance Form.ShowDialog, which the shared ShowDialog of this class
            ' hides by name.
            Return MyBase.ShowDialog()
        End Function
    End Class

    ''' <summary>Stand-in for the host framework's item dialog (FrmItem): captioned text boxes with OK / Cancel.</summary>
    Public Class FrmItem
        Inherits Form

        Public Enum EButtonGroup
            OK = 0
            OK_Cancel = 1
        End Enum

        ''' <summary>One captioned text box; Value is what the box holds after OK.</summary>
        Public Class ItemTextBox
            Inherits Item(Of String)
            Public Property [ReadOnly] As Boolean

            Public Sub New(label As String, value As String)
                MyBase.New(label, value)
            End Sub
        End Class

        Private ReadOnly m_Boxes As New List(Of KeyValuePair(Of Item(Of String), TextBox))

        Private Sub New(title As String, items As List(Of Item(Of String)), buttons As EButtonGroup)
            Text = title
            StartPosition = FormStartPosition.CenterScreen
            FormBorderStyle = FormBorderStyle.FixedDialog
            MinimizeBox = False
            MaximizeBox = False
            Dim table As New TableLayoutPanel With {.Dock = DockStyle.Fill, .ColumnCount = 2, .AutoSize = True, .Padding = New Padding(8)}
            For Each item In items
                Dim tb As New TextBox With {.Text = item.Value, .Width = 220,
                                            .ReadOnly = TypeOf item Is ItemTextBox AndAlso CType(item, ItemTextBox).ReadOnly}
                table.Controls.Add(New Label With {.Text = item.Label & ":", .AutoSize = True, .Anchor = AnchorStyles.Left})
                table.Controls.Add(tb)
                m_Boxes.Add(New KeyValuePair(Of Item(Of String), TextBox)(item, tb))
            Next
            Dim bar As New FlowLayoutPanel With {.Dock = DockStyle.Bottom, .FlowDirection = FlowDirection.RightToLeft, .Height = 36}
            Dim ok As New Button With {.Text = "确定", .DialogResult = DialogResult.OK}
            If buttons = EButtonGroup.OK_Cancel Then
                Dim cancel As New Button With {.Text = "取消", .DialogResult = DialogResult.Cancel}
                bar.Controls.Add(cancel)
                CancelButton = cancel
            End If
            bar.Controls.Add(ok)
            AcceptButton = ok
            Controls.Add(table)
            Controls.Add(bar)
            Width = 360
            Height = Math.Min(600, 90 + items.Count * 30)
        End Sub

        ''' <summary>Shows the items; after OK each editable item holds its box's text. The answer is logged.</summary>
        Public Shared Shadows Function ShowDialog(title As String, items As List(Of Item(Of String)),
                                                  Optional buttons As EButtonGroup = EButtonGroup.OK_Cancel, Optional flag As Integer = 0) As DialogResult
            Log.Write("dialog", title & ": " & String.Join(", ", items.Select(Function(i) i.Label & "=" & i.Value)))
            Using f As New FrmItem(title, items, buttons)
                Dim r = f.ShowModal()
                If r = DialogResult.OK Then
                    For Each kv In f.m_Boxes
                        If Not kv.Value.ReadOnly Then kv.Key.Value = kv.Value.Text
                    Next
                End If
                Log.Write("dialog", title & ": " & r.ToString)
                Return r
            End Using
        End Function

        Private Function ShowModal() As DialogResult
            Return MyBase.ShowDialog()
        End Function
    End Class

End Namespace
