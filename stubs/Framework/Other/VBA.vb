' Stand-in for the VB6 runtime library (COM VBA): the key code constants the plug-in compares
' with KeyEventArgs.KeyCode.
Namespace VBA

    Public Class KeyCodeConstants
        Public Const vbKeyReturn As Integer = 13
    End Class

End Namespace
