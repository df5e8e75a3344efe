' Stand-in for the host framework's Item(Of T): a label with a value, shown by its label in lists.
Namespace BFO

    Public Class Item(Of T)
        Public Property Label As String
        Public Property Value As T

        Public Sub New(label As String, value As T)
            Me.Label = label
            Me.Value = value
        End Sub

        Public Overrides Function ToString() As String
            Return Label
        End Function
    End Class

End Namespace
