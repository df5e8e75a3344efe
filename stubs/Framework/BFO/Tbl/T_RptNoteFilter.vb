' Stand-in for the host framework's print-selection class (t_rptnotefilter: the rows a user
' chose for template printing).
Namespace BFO.Tbl

    Public Class T_RptNoteFilter
        Inherits TblObject
    End Class

End Namespace
