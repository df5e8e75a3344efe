' Stand-in for the host framework's selector definition (local table T_Select): which column of
' a selector's chosen row holds the code.
Namespace BFO.Tbl

    Public Class T_Select
        Inherits TblObject

        Public FSelKey As String
        Public FSelCodeName As String

        Public Sub New(FSelKey As String)
            Me.FSelKey = FSelKey
        End Sub

        ''' <summary>Reads the selector's row from the local database.</summary>
        Public Function LoadLoc(connLoc As ADODB.Connection) As Boolean
            Return LoadByFirstKey(connLoc, "FSelKey,FSelCodeName", "FSelKey")
        End Function
    End Class

End Namespace
