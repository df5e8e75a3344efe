' Stand-in for the host framework's toast: a small non-modal window that closes itself, and a log line.
Namespace BFO

    Public Class Toast
        Public Shared Sub ShowSuccess(text As String, Optional ms As Integer = 2000, Optional topMost As Boolean = True)
            Show("success", text, ms)
        End Sub

        Public Shared Sub ShowInfo(text As String, Optional ms As Integer = 2000, Optional topMost As Boolean = True)
            Show("info", text, ms)
        End Sub

        Public Shared Sub ShowError(text As String, Optional ms As Integer = 2000, Optional topMost As Boolean = True)
            Show("error", text, ms)
        End Sub

        Public Shared Sub ShowWarning(text As String, Optional ms As Integer = 2000, Optional topMost As Boolean = True)
            Show("warning", text, ms)
        End Sub

        ''' <summary>The same toasts, shown below a control.</summary>
        Public Shared Sub ShowSuccess(owner As Control, text As String, Optional ms As Integer = 2000, Optional topMost As Boolean = True)
            Show("success", text, ms, owner)
        End Sub

        Public Shared Sub ShowInfo(owner As Control, text As String, Optional ms As Integer = 2000, Optional topMost As Boolean = True)
            Show("info", text, ms, owner)
        End Sub

        Public Shared Sub ShowError(owner As Control, text As String, Optional ms As Integer = 2000, Optional topMost As Boolean = True)
            Show("error", text, ms, owner)
        End Sub

        Public Shared Sub ShowWarning(owner As Control, text As String, Optional ms As Integer = 2000, Optional topMost As Boolean = True)
            Show("warning", text, ms, owner)
        End Sub

        Private Shared Sub Show(kind As String, text As String, ms As Integer, Optional owner As Control = Nothing)
            Log.Write("toast " & kind, text)
            Dim f As New Form With {.Text = kind, .Width = 320, .Height = 90, .ShowInTaskbar = False,
                                    .FormBorderStyle = FormBorderStyle.FixedToolWindow, .StartPosition = FormStartPosition.CenterScreen}
            If owner IsNot Nothing AndAlso owner.IsHandleCreated AndAlso owner.Visible Then
                f.StartPosition = FormStartPosition.Manual
                f.Location = owner.PointToScreen(New Point(0, owner.Height))
            End If
            f.Controls.Add(New Label With {.Text = text, .Dock = DockStyle.Fill, .TextAlign = ContentAlignment.MiddleCenter})
            Dim t As New Timer With {.Interval = Math.Max(ms, 100)}
            AddHandler t.Tick, Sub()
                                   t.Dispose()
                                   f.Close()
                               End Sub
            t.Start()
            f.Show()
        End Sub
    End Class

End Namespace
