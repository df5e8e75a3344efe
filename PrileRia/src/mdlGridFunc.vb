' Collects whole grid rows by the text in one column: either every row whose text repeats, or the
' first row for each distinct text.
Imports AxFPUSpreadADO
Imports BFO
Imports BFO.Common

Module MdlGridFunc


    Public Function GetDblColTextVect(ByRef oSpread As AxfpSpread, ByVal Col As Integer, _
                                      Optional ByVal iFlag As Integer = 0) As BFO.Vector
        Dim i As Integer
        Dim sTx As String
        ' iFlag =0 取重复数量的, iFlag=1取不重复的
        Dim DblVect As BFO.Vector, DblDict As BFO.Dictionary
        DblVect = New BFO.Vector
        DblDict = New BFO.Dictionary
        Dim vTemp As Object

        Dim lcount As Integer
        ' Keys are the cell text prefixed with "K". Example for column values A, B, A: iFlag 0
        ' counts A twice and B once, then returns rows 1 and 3 in grid order, while any nonzero
        ' iFlag returns rows 1 and 2. An empty grid gives an empty vector.
        If iFlag = 0 Then
            lcount = oSpread.MaxRows
            For i = 1 To lcount
                sTx = oSpread.Txt(Col, i)
                vTemp = Nothing
                If DblDict.Lookup("K" & sTx, vTemp) = False Then
                    DblDict.Item("K" & sTx) = 1
                Else
                    DblDict.Item("K" & sTx) = Val(DblDict.Item("K" & sTx)) + 1
                End If
            Next
            ' A second pass is needed because a row can only be judged once every later occurrence
            ' of its text has been counted.
            lcount = oSpread.MaxRows
            For i = 1 To lcount
                sTx = oSpread.Txt(Col, i)
                If Val(DblDict.Item("K" & sTx)) > 1 Then
                    DblVect.Add(DBGridUtil.GetGridRowData(oSpread, i))
                End If
            Next
        Else
            lcount = oSpread.MaxRows
            For i = 1 To lcount
                sTx = oSpread.Txt(Col, i)
                vTemp = Nothing
                If DblDict.Lookup("K" & sTx, vTemp) = False Then
                    DblVect.Add(DBGridUtil.GetGridRowData(oSpread, i))
                    DblDict.Item("K" & sTx) = 1
                Else
                    DblDict.Item("K" & sTx) = Val(DblDict.Item("K" & sTx)) + 1
                End If
            Next
        End If
        GetDblColTextVect = DblVect
    End Function

End Module
