' Stand-in for the host framework's flow-card table classes: the step detail rows
' (ICMakeFlowEntryMX) and the production-order lines (ICMrpEntry).
Namespace BFO.Tbl

    Public Class ICMakeFlowEntryMX
        Inherits TblObject

        Public FID As Integer
        Public FInterID As Integer
        Public FEntryID As Integer
        Public FItemIDNumber As String
        Public FEntryText1 As String
        Public FDateSt As DateTime
        Public FDateEd As DateTime
        Public FQtyLP As Decimal
        Public FQtyBLP As Decimal
        Public FBLYY As String
        Public FHourSJ As Decimal
        Public FHourYC As Decimal
    End Class

    Public Class ICMrpEntry
        Inherits TblObject
    End Class

End Namespace
