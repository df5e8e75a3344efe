' Stand-in for the host framework's scan-log table class (t_gxtime): one row per start, pause or
' completion of a process step.
Namespace BFO.Tbl

    Public Class T_GxTime
        Inherits TblObject

        Public FID As Integer
        Public FIDWG As Integer
        ''' <summary>1 start, 2 pause, 3 completion (an Integer: callers format it into SQL).</summary>
        Public FAction As Integer
        Public FBillNo As String
        Public FGXCode As String
        Public FJTNumber As String
        Public FEmpCode As String
        Public FActionTime As DateTime
        Public FQtyJH As Decimal
        Public FQtyLP As Decimal
        Public JZFQTY As Decimal
        Public FIsLast As Integer
        Public FJJR As String
        Public FPauseYY As String
    End Class

End Namespace
