' Stand-in for the relay board on the HB form's serial port (a device): a pseudo-terminal made by
' socat and linked under the port's name (e.g. /dev/ttyUSB-relay), which the form lists among the
' serial ports. Every frame the form sends is written to the log as hex, e.g.
' "[relay] /dev/ttyUSB-relay A0 01 01 A2". The host starts it when ERP_RELAY names the port.
Imports System.Runtime.InteropServices

Public Class RelayBoard
    Implements IDisposable

    Private ReadOnly port As String
    Private ReadOnly socat As Process

    <DllImport("libc", SetLastError:=True)>
    Private Shared Function prctl(opt As Integer, arg2 As IntPtr, arg3 As IntPtr, arg4 As IntPtr, arg5 As IntPtr) As Integer
    End Function

    ''' <summary>Starts the board on port; the calling thread, which opens the port, gets its modem lines.</summary>
    Public Sub New(port As String)
        Me.port = port
        socat = Process.Start(New ProcessStartInfo("socat", $"-u pty,raw,echo=0,link={port} STDOUT") With {
                              .UseShellExecute = False, .RedirectStandardOutput = True})
        Dim reader As New Threading.Thread(AddressOf Record) With {.IsBackground = True}
        reader.Start()
        Dim until = DateTime.Now.AddSeconds(5)
        Do Until IO.File.Exists(port) OrElse DateTime.Now > until
            Threading.Thread.Sleep(50)
        Loop
        ModemLinesOnThisThread()
    End Sub

    ''' <summary>Writes each piece the board receives to the log, as hex bytes.</summary>
    Private Sub Record()
        Dim buf(255) As Byte
        Dim s = socat.StandardOutput.BaseStream
        Do
            Dim n = s.Read(buf, 0, buf.Length)
            If n <= 0 Then Exit Do
            BFO.Log.Write("relay", port & " " & String.Join(" ", buf.Take(n).Select(Function(b) b.ToString("X2"))))
        Loop
    End Sub

    ''' <summary>
    ''' A pseudo-terminal has no modem lines: ioctl TIOCMGET/TIOCMSET fail on it (ENOTTY), and Mono's
    ''' SerialPort.Open, which sets DTR through them, fails there. A seccomp filter on the calling
    ''' thread makes just these two ioctls succeed, as on a serial port; nothing else changes.
    ''' </summary>
    Private Shared Sub ModemLinesOnThisThread()
        Dim prog As UInteger(,) = {
            {&H20, 0, 0, 0},                ' ld syscall nr
            {&H15, 0, 2, 16},               ' ioctl on x86-64?
            {&H20, 0, 0, 4},                ' ld arch
            {&H15, 3, 6, &HC000003EUI},     ' x86-64, else allow
            {&H15, 0, 5, 29},               ' ioctl on aarch64?, else allow
            {&H20, 0, 0, 4},                ' ld arch
            {&H15, 0, 3, &HC00000B7UI},     ' aarch64, else allow
            {&H20, 0, 0, 24},               ' ld request (args[1])
            {&H15, 2, 0, &H5415},           ' TIOCMGET -> succeed
            {&H15, 1, 0, &H5418},           ' TIOCMSET -> succeed
            {&H6, 0, 0, &H7FFF0000UI},      ' allow
            {&H6, 0, 0, &H50000}}           ' errno 0: return 0 without running
        Dim n = prog.GetLength(0)
        Dim filter(n * 8 - 1) As Byte
        For i = 0 To n - 1
            BitConverter.GetBytes(CUShort(prog(i, 0))).CopyTo(filter, i * 8)
            filter(i * 8 + 2) = CByte(prog(i, 1))
            filter(i * 8 + 3) = CByte(prog(i, 2))
            BitConverter.GetBytes(prog(i, 3)).CopyTo(filter, i * 8 + 4)
        Next
        Dim hFilter = GCHandle.Alloc(filter, GCHandleType.Pinned)
        Dim fprog(15) As Byte
        BitConverter.GetBytes(CUShort(n)).CopyTo(fprog, 0)
        BitConverter.GetBytes(hFilter.AddrOfPinnedObject().ToInt64()).CopyTo(fprog, 8)
        Dim hProg = GCHandle.Alloc(fprog, GCHandleType.Pinned)
        Try
            If prctl(38, New IntPtr(1), IntPtr.Zero, IntPtr.Zero, IntPtr.Zero) <> 0 OrElse             ' PR_SET_NO_NEW_PRIVS
               prctl(22, New IntPtr(2), hProg.AddrOfPinnedObject(), IntPtr.Zero, IntPtr.Zero) <> 0 Then ' PR_SET_SECCOMP, filter
                BFO.Log.Write("relay", "modem lines not set: error " & Marshal.GetLastWin32Error())
            End If
        Finally
            hProg.Free()
            hFilter.Free()
        End Try
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        If Not socat.HasExited Then socat.Kill()
        socat.WaitForExit(2000)
        socat.Dispose()
        If IO.File.Exists(port) Then IO.File.Delete(port)
    End Sub
End Class
