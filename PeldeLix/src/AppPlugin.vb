''' <summary>
''' The plug-in's entry class that the host calls. Show opens the skin editor; ClientStartUp is the
''' host's start-up call that brings this client's theme files up to the published version.
''' </summary>
Public Class AppPlugin
    Implements BFO.Common.IBridgeShow

    Friend Shared m_oConn As ADODB.Connection

    Public Sub Show(ByVal env As BFO.Env) Implements BFO.Common.IBridgeShow.Show
        m_oConn = env.oConn
        Dim fSkin As New FrmSkin
        fSkin.InitData()
        fSkin.Show()
    End Sub

    Public Sub ClientStartUp(ByVal env As BFO.Env)
        m_oConn = env.oConn
        Using fSkin As New FrmSkin
            fSkin.ClientUpdateData()
        End Using
    End Sub

End Class
