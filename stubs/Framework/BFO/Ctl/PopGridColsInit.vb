' Stand-in for the host framework's column set-up of a pop-up dialog's grid (BFO.Ctl.PopGridColsInit):
' the grid gets one column per title of the list, in list order.
Namespace BFO.Ctl

    Public Class PopGridColsInit
        ''' <summary>Lays out the grid's columns from cols (caption, field, width, type, hidden).</summary>
        Public Sub New(sp As AxFPUSpreadADO.AxfpSpread, cols As List(Of Tbl.T_TblListTitle),
                       Optional formats As Dictionary = Nothing, Optional keepWidths As Boolean = False)
            DBGridUtil.SetGridColsInit(sp, cols, False)
        End Sub
    End Class

End Namespace
