' Stand-in for the host framework's selector and customer-extension interfaces (BFO.Common).
Namespace BFO.Common

    ''' <summary>The host's pick-lists.</summary>
    Public Interface IReportSelect
    End Interface

    ''' <summary>The host's customer extension object.</summary>
    Public Interface ITOPExFunc
    End Interface

End Namespace
