' Stand-in for the host framework's StreamUtil: bytes to image or file.
Namespace BFO

    Public Class StreamUtil
        Public Shared Function BytesToImage(bytes As Byte(), defaultImage As Image) As Image
            If bytes Is Nothing OrElse bytes.Length = 0 Then Return defaultImage
            Try
                If bytes.Length > 4 AndAlso bytes(0) = 0 AndAlso bytes(1) = 0 AndAlso bytes(2) = 1 AndAlso bytes(3) = 0 Then
                    Return New Icon(New IO.MemoryStream(bytes)).ToBitmap()
                End If
                Return Image.FromStream(New IO.MemoryStream(bytes))
            Catch ex As Exception
                Log.Error(ex, "图片无法读取。")
                Return defaultImage
            End Try
        End Function

        Public Shared Sub BytesToFile(bytes As Byte(), path As String)
            IO.File.WriteAllBytes(path, If(bytes, New Byte() {}))
        End Sub
    End Class

End Namespace
