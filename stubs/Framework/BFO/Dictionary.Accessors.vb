' Stand-in for the accessor-method forms of the host framework's Dictionary that plug-in code calls
' directly (dict.set_Item(key, value), dict.get_Int(key)). They are extension methods in the global
' namespace, so every file sees them without an Imports line.
Imports System.Runtime.CompilerServices

Public Module BFODictionaryAccessors

    <Extension>
    Public Sub set_Item(d As BFO.Dictionary, key As String, value As Object)
        d(key) = value
    End Sub

    <Extension>
    Public Function get_Int(d As BFO.Dictionary, key As String) As Integer
        Return d.Int(key)
    End Function

End Module
