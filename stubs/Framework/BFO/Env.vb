' Stand-in for the host framework's environment object that the host hands to each plug-in:
' connections, current user, system parameters, selector and customer extension.
Namespace BFO

    Public Class Env
        ''' <summary>The environment the host built last; framework helpers without a connection argument use it.</summary>
        Public Shared Property Current As Env

        Public Property oConn As ADODB.Connection
        Public Property oConnLoc As ADODB.Connection
        Public Property oDictSysICProp As New Dictionary
        Public Property CurrentUser As Object
        Public Property oSel As Common.IReportSelect
        Public Property oTOPExFunc As Common.ITOPExFunc
        Public Property oConnFunc As Object
        ''' <summary>The employee the plug-in last chose for this session.</summary>
        Public Property MyEmp As Object
        ''' <summary>The host's message boxes (shown and written to the log).</summary>
        Public ReadOnly Property MessageBox As New BFO.MessageBox

        ''' <summary>A copy on another local connection; the extension object and connection function are not copied.</summary>
        Public Function Clone(conn As ADODB.Connection, connLoc As ADODB.Connection, copyAll As Boolean) As Env
            Dim e As New Env With {
                .oConn = If(conn, oConn),
                .oConnLoc = If(connLoc, oConnLoc),
                .oDictSysICProp = oDictSysICProp,
                .CurrentUser = CurrentUser,
                .oSel = oSel}
            If copyAll Then
                e.oTOPExFunc = oTOPExFunc
                e.oConnFunc = oConnFunc
            End If
            Return e
        End Function
    End Class

End Namespace

Namespace BFO.Common

    ''' <summary>What the host calls on a plug-in's entry class.</summary>
    Public Interface IBridgeShow
        Sub Show(env As BFO.Env)
    End Interface

End Namespace
