' Stand-in for the host's shared library JYPublicBase.Wms, SoundUtil: the scan sounds. No sound
' device here: the sound's name goes to the log.
Namespace JYPublicBase.Wms

    Public Class SoundUtil
        ''' <summary>Sound 0 follows a rejected scan, 1 a start or pause, 2 a completion.</summary>
        Public Shared Sub PlayWavSound(sysProps As BFO.Dictionary, type As Integer)
            Dim name As String
            Select Case type
                Case 0 : name = "error"
                Case 1 : name = "start"
                Case 2 : name = "complete"
                Case Else : name = "sound " & type
            End Select
            BFO.Log.Write("sound", name)
        End Sub
    End Class

End Namespace
