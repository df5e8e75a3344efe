' Stand-in for the accessor-method forms (get_Int, get_Txt, get_Dbl, get_DataField) that code written
' against the FarPoint Spread COM wrapper calls; VB cannot call a property's accessor by name, so they
' are extension methods here, in the global namespace so that every file sees them.
Imports System.Runtime.CompilerServices

Public Module AxfpSpreadGetForms

    <Extension>
    Public Function get_Int(sp As AxFPUSpreadADO.AxfpSpread, col As Integer, Optional row As Integer = -1) As Integer
        Return sp.Int(col, row)
    End Function

    <Extension>
    Public Function get_Int(sp As AxFPUSpreadADO.AxfpSpread, fld As String, Optional row As Integer = -1) As Integer
        Return sp.Int(fld, row)
    End Function

    <Extension>
    Public Function get_Txt(sp As AxFPUSpreadADO.AxfpSpread, col As Integer, Optional row As Integer = -1) As String
        Return sp.Txt(col, row)
    End Function

    <Extension>
    Public Function get_Txt(sp As AxFPUSpreadADO.AxfpSpread, fld As String, Optional row As Integer = -1) As String
        Return sp.Txt(fld, row)
    End Function

    <Extension>
    Public Function get_Dbl(sp As AxFPUSpreadADO.AxfpSpread, fld As String, Optional row As Integer = -1) As Double
        Return sp.Dbl(fld, row)
    End Function

    <Extension>
    Public Function get_DataField(sp As AxFPUSpreadADO.AxfpSpread, Optional col As Integer = -1) As String
        Return sp.DataField(col)
    End Function

End Module
