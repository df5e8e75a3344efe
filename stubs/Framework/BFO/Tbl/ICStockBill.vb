' Stand-in for the host framework's stock-bill table classes: the bill head (ICStockBill) and
' the serial numbers of its lines (ICStockBillEntryLotNo).
Namespace BFO.Tbl

    Public Class ICStockBill
        Inherits TblObject

        Public FTranType As Integer
        Public FInterID As Integer

        Public Sub New(FTranType As Integer, FInterID As Integer)
            Me.FTranType = FTranType
            Me.FInterID = FInterID
        End Sub
    End Class

    Public Class ICStockBillEntryLotNo
        Inherits TblObject

        Public FID As Integer
        Public FInterID As Integer
        Public FEntryID As Integer
        Public FItemID As Integer
        Public FTxt2 As String
    End Class

End Namespace
