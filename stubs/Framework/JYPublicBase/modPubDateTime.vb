' Stand-in for the host's shared library JYPublicBase, module modPubDateTime: the bill kinds a
' flow card (type 99) can generate. Balance is the stock-in of the finished balance, the same
' bill type as SharedFunctionsConsts.BillTypes.bt_rkd_生产入库单 (the sister form DTHB passes that
' one where DTZT passes Balance).
Namespace JYPublicBase

    Public Module modPubDateTime
        Public Enum ESourceBillDict
            Balance = 2
        End Enum
    End Module

End Namespace
