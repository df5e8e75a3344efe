' Puts a desktop shortcut to the running executable, named from the system name and version
' strings read through SYSystem. Both entry points call one private routine, which removes any
' existing shortcut of that name and then writes a new one through the Windows Script Host shell.
' The entry points differ only in where the icon comes from, and failures are logged and returned
' as False.
Imports System.IO
Imports BFO
Imports BFO.Mdl
Imports IWshRuntimeLibrary

Friend Class Shortcut

#Region "快捷方式"
    ''' <summary> 创建主程序快捷方式 </summary>
    Friend Function CreateMainShortcut(ByVal icoPath As String) As Boolean
        Dim sys As New SYSystem
        Dim sysName = sys.GetSysString("SYSName")
        Dim verName = sys.GetSysString("VerName")
        ' A system name "App" and version "V2" give the file name "App V2.lnk".
        Dim appName = $"{sysName} {verName}"

        Return CreateDesktopShortcut(appName, Application.ExecutablePath, icoPath)
    End Function

    ''' <summary> 修复快捷方式 【用当前程序自己的icon重新生成】临时解决</summary>
    Friend Function RepairMainShortcut() As Boolean
        Dim sys As New SYSystem
        Dim sysName = sys.GetSysString("SYSName")
        Dim verName = sys.GetSysString("VerName")
        Dim appName = $"{sysName} {verName}"

        ' Passing the executable as the icon location makes the shortcut use the program's own
        ' icon.
        Return CreateDesktopShortcut(appName, Application.ExecutablePath, Application.ExecutablePath)
    End Function

    Private Function CreateDesktopShortcut(ByVal appName As String, ByVal exePath As String, ByVal icoPath As String) As Boolean
        ' The existence check and delete use the Desktop path, but the new file is written under
        ' DesktopDirectory.
        Dim shortcutPath As String = System.IO.Path.Combine(System.Environment.GetFolderPath(Environment.SpecialFolder.Desktop), $"{appName}.lnk")
        If IO.File.Exists(shortcutPath) Then
            Try
                IO.File.Delete(shortcutPath)
            Catch ex As Exception
                Log.Error(ex, "删除快捷方式失败。")
            End Try
        End If

        ' If the delete failed, the old file still exists, so no shortcut is written and the
        ' method returns False.
        If Not IO.File.Exists(shortcutPath) Then
            shortcutPath = System.IO.Path.Combine(System.Environment.GetFolderPath(Environment.SpecialFolder.DesktopDirectory), $"{appName}.lnk")



            Try
                Dim shell = New WshShell
                Dim lnk As IWshShortcut = shell.CreateShortcut(shortcutPath)
                ' This is the process's current directory when the call runs, not necessarily the
                ' executable's folder.
                lnk.WorkingDirectory = Environment.CurrentDirectory
                lnk.WindowStyle = 1  '1-普通窗口 3-最大化 7-最小化	    
                lnk.Description = appName
                lnk.IconLocation = icoPath
                lnk.TargetPath = exePath
                lnk.Save()

                Return True
            Catch ex As Exception
                Log.Error(ex, "创建快捷方式失败。")
            End Try
        End If

        ' Reached when the old shortcut could not be removed or when creating the new one threw.
        Return False
    End Function
#End Region
End Class
