' Stand-in for the Windows Script Host shell object (COM IWshRuntimeLibrary): a shortcut's Save
' writes the shortcut's fields as text to the file it was created for.
Namespace IWshRuntimeLibrary

    Public Interface IWshShortcut
        Property WorkingDirectory As String
        Property WindowStyle As Integer
        Property Description As String
        Property IconLocation As String
        Property TargetPath As String
        Sub Save()
    End Interface

    Public Class WshShell
        Public Function CreateShortcut(path As String) As Object
            Return New Shortcut With {.FullName = path}
        End Function

        Private Class Shortcut
            Implements IWshShortcut
            Public FullName As String
            Public Property WorkingDirectory As String Implements IWshShortcut.WorkingDirectory
            Public Property WindowStyle As Integer Implements IWshShortcut.WindowStyle
            Public Property Description As String Implements IWshShortcut.Description
            Public Property IconLocation As String Implements IWshShortcut.IconLocation
            Public Property TargetPath As String Implements IWshShortcut.TargetPath

            ''' <summary>
            ''' Save writes plain text lines here, unlike Windows Script Host, whose Save writes a
            ''' binary shell link file.
            ''' </summary>
            Public Sub Save() Implements IWshShortcut.Save
                Dim dir = IO.Path.GetDirectoryName(FullName)
                If Not IO.Directory.Exists(dir) Then IO.Directory.CreateDirectory(dir)
                IO.File.WriteAllText(FullName, String.Join(Environment.NewLine, {
                    "TargetPath=" & TargetPath, "IconLocation=" & IconLocation, "Description=" & Description,
                    "WorkingDirectory=" & WorkingDirectory, "WindowStyle=" & WindowStyle}) & Environment.NewLine)
            End Sub
        End Class
    End Class

End Namespace
