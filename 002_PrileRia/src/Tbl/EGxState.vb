Namespace Tbl

    ''' <summary>
    ''' The action of a scan as t_gxtime.FAction stores it, under the names the table classes
    ''' use. The values are those of PrileRia.EGxState, so the two convert into each other.
    ''' </summary>
    Public Enum EGxState
        Start = 1
        Complete = 3
        En_Start = 1
        ''' <summary>A pause.</summary>
        En_OK = 2
        En_End = 3
    End Enum

    ''' <summary>
    ''' The piece-work states that can be undone, valued as PrileRia.EGxStateJJ.
    ''' </summary>
    Public Enum EGxStateJJ
        Starting = 2
        StartComplete = 3
    End Enum

End Namespace
