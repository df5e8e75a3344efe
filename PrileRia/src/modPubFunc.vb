' Holds the GUI-type flag that launchers set, and plays sounds through SoundUtil using the system
' properties.
Imports JYPublicBase.Wms

Module modPubFunc

    Public Enum PlayWavTag
        撤销 = 0
        铃 = 1
        红包 = 2
    End Enum

    Public g_SysGuiType As Int32

    Sub PlayWavSound(Optional ByVal lType As Integer = 0)
        SoundUtil.PlayWavSound(gDictSysICProp, lType)
    End Sub
 
End Module
