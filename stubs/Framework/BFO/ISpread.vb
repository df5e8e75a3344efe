' Stand-in for the host framework's grid interface BFO.Common.ISpread (the FarPoint grid implements it).
Namespace BFO.Common

    ''' <summary>Reads the grid's current row by field name.</summary>
    Public Interface ISpread
        ReadOnly Property Txt(fld As String) As String
    End Interface

End Namespace
