' Stand-in for the host framework's log: each line goes to standard error and to the log file
' named by the HOST_LOG setting (default Host.log beside the program), so a run can be read.
Namespace BFO

    Public Class Log
        Public Shared ReadOnly Property FilePath As String
            Get
                Dim p = Environment.GetEnvironmentVariable("HOST_LOG")
                If String.IsNullOrEmpty(p) Then p = IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Host.log")
                Return p
            End Get
        End Property

        Public Shared Sub Write(kind As String, text As String)
            Dim line = $"{DateTime.Now:yyyy-MM-dd HH:mm:ss} [{kind}] {text}"
            Console.Error.WriteLine(line)
            ' One writer at a time: a device stand-in writes from its own thread.
            SyncLock GetType(Log)
                Try
                    IO.File.AppendAllText(FilePath, line & Environment.NewLine)
                Catch
                End Try
            End SyncLock
        End Sub

        Public Shared Sub [Error](ex As Exception, text As String)
            Write("error", text & " " & If(ex Is Nothing, "", ex.ToString))
        End Sub

        Public Shared Sub [Error](text As String)
            Write("error", text)
        End Sub

        Public Shared Sub Trace(text As String)
            Write("trace", text)
        End Sub
    End Class

End Namespace
