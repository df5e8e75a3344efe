' Stand-in for the host's shared library JYPublicBase: the typed view of the system parameters
' (Env.oDictSysICProp), of which the plug-in uses the last executed SQL (key "FLastExeSql").
Namespace JYPublicBase

    Public Class SysICProp
        Private ReadOnly m_Dict As BFO.Dictionary

        Public Sub New(dict As BFO.Dictionary)
            m_Dict = dict
        End Sub

        ''' <summary>The SQL a list ran last (shown on F2); kept in the parameter dictionary itself.</summary>
        Public Property FLastExeSql As String
            Get
                Return m_Dict.Txt("FLastExeSql")
            End Get
            Set(value As String)
                m_Dict("FLastExeSql") = value
            End Set
        End Property
    End Class

End Namespace
