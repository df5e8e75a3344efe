' Stand-in for the host framework's message boxes (BFO.MessageBox, also Env.MessageBox): each shows
' the WinForms box and writes its text and the answer to the log.
Namespace BFO

    Public Class MessageBox

        Public Shared Function Show(text As String, icon As MessageBoxIcon) As DialogResult
            Return Show(text, "信息提示", MessageBoxButtons.OK, icon)
        End Function

        Public Shared Function Show(text As String, caption As String, Optional buttons As MessageBoxButtons = MessageBoxButtons.OK,
                                    Optional icon As MessageBoxIcon = MessageBoxIcon.None,
                                    Optional defaultButton As MessageBoxDefaultButton = MessageBoxDefaultButton.Button1) As DialogResult
            Log.Write("messagebox " & icon.ToString, caption & ": " & text)
            Dim r = System.Windows.Forms.MessageBox.Show(text, caption, buttons, icon, defaultButton)
            If buttons <> MessageBoxButtons.OK Then Log.Write("messagebox", "answer " & r.ToString)
            Return r
        End Function

        ''' <summary>The exception's message as an error box; the whole exception goes to the log.</summary>
        Public Shared Sub ShowError(ex As Exception, Optional owner As Object = Nothing, Optional flag As Integer = 0)
            Log.Error(ex, "")
            System.Windows.Forms.MessageBox.Show(If(ex Is Nothing, "", ex.Message), "错误", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Sub

        ''' <summary>A Yes/No question; key names the question in the log.</summary>
        Public Shared Function Question_YesNo(text As String, key As String, Optional defaultAnswer As Integer = -1) As DialogResult
            Return Show(text, "请确认", MessageBoxButtons.YesNo, MessageBoxIcon.Question,
                        If(defaultAnswer = 0, MessageBoxDefaultButton.Button2, MessageBoxDefaultButton.Button1))
        End Function
    End Class

    ''' <summary>The host's extended message box.</summary>
    Public Class MsgBoxEx
        Public Shared Sub ShowError(text As String, Optional caption As String = "错误", Optional owner As IWin32Window = Nothing)
            Log.Write("messagebox Error", caption & ": " & text)
            System.Windows.Forms.MessageBox.Show(owner, text, caption, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Sub
    End Class

End Namespace
