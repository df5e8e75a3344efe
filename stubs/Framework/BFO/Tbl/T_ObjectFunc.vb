' Stand-in for the host framework's object-function class: the names of the rights a user can
' be granted on a function.
Namespace BFO.Tbl

    Public Class T_ObjectFunc
        Public Enum EFunc
            每道工序批量 = 1
        End Enum
    End Class

End Namespace
