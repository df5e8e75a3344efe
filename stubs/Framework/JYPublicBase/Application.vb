' Stand-in for the host's shared library JYPublicBase, class Application: the supervisor
' authorisation dialog. It asks for a user name and password; a name found in the user table
' (t_user) is accepted and written back as FUserName; an unknown name is shown in the dialog,
' which stays open. The user table has no password column, so the password is asked for but not
' checked.
Namespace JYPublicBase

    Public Class Application

        ''' <summary>
        ''' Reads FRightKey (the right asked for, shown in the title) and defaultUserName (the name
        ''' offered) from dict; on OK with a known user sets dict("FUserName"), on Cancel sets nothing.
        ''' </summary>
        Public Sub GetTPUserName(env As BFO.Env, dict As BFO.Dictionary)
            Dim rightKey = dict.Txt("FRightKey")
            BFO.Log.Write("dialog", "supervisor authorisation: " & rightKey)
            Using f As New Form With {.Text = "授权 - " & rightKey, .Name = "frmTPUserName", .Width = 300, .Height = 180,
                                      .FormBorderStyle = FormBorderStyle.FixedDialog, .MaximizeBox = False, .MinimizeBox = False,
                                      .StartPosition = FormStartPosition.CenterScreen}
                Dim txtUser As New TextBox With {.Name = "txtUser", .Left = 90, .Top = 15, .Width = 180, .Text = dict.Txt("defaultUserName")}
                Dim txtPwd As New TextBox With {.Name = "txtPassword", .Left = 90, .Top = 45, .Width = 180, .UseSystemPasswordChar = True}
                Dim btnOK As New Button With {.Name = "btnOK", .Text = "确定", .Left = 90, .Top = 85, .Width = 80}
                Dim btnCancel As New Button With {.Name = "btnCancel", .Text = "取消", .Left = 190, .Top = 85, .Width = 80, .DialogResult = DialogResult.Cancel}
                Dim lblError As New Label With {.Name = "lblError", .Left = 15, .Top = 115, .Width = 260, .ForeColor = Color.Red}
                f.Controls.AddRange(New Control() {
                    New Label With {.Text = "用户名", .Left = 15, .Top = 18, .Width = 70}, txtUser,
                    New Label With {.Text = "密码", .Left = 15, .Top = 48, .Width = 70}, txtPwd, btnOK, btnCancel, lblError})
                f.AcceptButton = btnOK
                f.CancelButton = btnCancel
                AddHandler btnOK.Click,
                    Sub()
                        Dim user = BFO.Tbl.T_User.Load(env.oConn, txtUser.Text.Trim)
                        If user Is Nothing Then
                            lblError.Text = "用户不存在：" & txtUser.Text.Trim
                            BFO.Log.Write("dialog", "supervisor authorisation: " & lblError.Text)
                            Return
                        End If
                        dict("FUserName") = user.FName
                        f.DialogResult = DialogResult.OK
                    End Sub
                If f.ShowDialog() = DialogResult.OK Then
                    BFO.Log.Write("dialog", "supervisor authorisation granted to " & dict.Txt("FUserName"))
                Else
                    BFO.Log.Write("dialog", "supervisor authorisation cancelled")
                End If
            End Using
        End Sub

    End Class

End Namespace
