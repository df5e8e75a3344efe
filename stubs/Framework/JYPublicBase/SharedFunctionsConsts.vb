' Stand-in for the host's shared library JYPublicBase, module SharedFunctionsConsts: the bill
' type codes (FTranType of ICStockBill) the plug-in names.
Namespace JYPublicBase

    Public Module SharedFunctionsConsts
        Public Enum BillTypes
            ''' <summary>Product stock-in bill (ICStockBill.FTranType 2).</summary>
            bt_rkd_生产入库单 = 2
        End Enum
    End Module

End Namespace
