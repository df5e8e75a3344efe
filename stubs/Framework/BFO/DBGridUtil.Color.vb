' Stand-in for the host framework's grid colours (DBGridUtil.BColor): OLE colour values (R + G*256 + B*65536).
Namespace BFO

    Partial Public Class DBGridUtil

        Public NotInheritable Class BColor
            Private Sub New()
            End Sub

            Public Const Green_6_216_55 As Integer = 6 + 216 * 256 + 55 * 65536
            Public Const Red_255_136_136 As Integer = 255 + 136 * 256 + 136 * 65536
            Public Const Yellow_250_247_12 As Integer = 250 + 247 * 256 + 12 * 65536
            ''' <summary>The grey of deleted rows.</summary>
            Public Const Gray_Deleted As Integer = 192 + 192 * 256 + 192 * 65536
        End Class

    End Class

End Namespace
