' Turns vectors of row dictionaries into spreadsheet grid content, and builds grouped reports from
' them. SetGridData loads a vector into a grid, while GetColOrder and GetSplitString are small
' lookups. The two Package functions walk rows that must already be sorted by a key field. Each
' run of equal keys is followed by a subtotal row tagged FSumSort 102, and one grand total row
' tagged FSumSort 101 closes the result. PackageRecordsetByVect adds date bucketing, a running
' balance, ratio checks and sales rates, while PackageRecordsetByGrid reads its rows from the grid
' itself and only sums.
Option Strict Off
Option Explicit On

Imports BFO.Common
Imports BFO.Tbl

Module MdlBase
    ''' <summary>
    ''' Replaces the grid's contents with the rows of oVect, using oColSet as the column
    ''' definitions. The steps run in this order: clear the rows, set the column types, set the row
    ''' heights, then fill in the data.
    ''' </summary>
    Public Sub SetGridData(ByVal oSpread As AxFPUSpreadADO.AxfpSpread, ByVal oVect As BFO.Vector, ByVal oColSet As List(Of T_TblListTitle))
        '设置Grid的数据

        '先清空内容
        BFO.DBGridUtil.ClearRows(oSpread)

        ' One property object, built from the global MdlMain.gDictSysICProp, feeds both the
        ' column-type call and the row-height call.
        Dim oProp As New BFO.BaseSysICProp(MdlMain.gDictSysICProp)

        '设置列类型.
        BFO.DBGridUtil.SetGridColsType(oSpread, oColSet, oProp, Nothing)

        '设置行高
        BFO.DBGridUtil.SetGridRowsHeigh(oSpread, oProp, False, False)

        '设置行数据
        BFO.DBGridUtil.SetGridRowsData(oSpread, oVect, True)
    End Sub
    ''' <summary>
    ''' Passes straight through to the grid control's own GetColOrder for the column named sName.
    ''' </summary>
    Public Function GetColOrder(ByVal vsContent As AxFPUSpreadADO.AxfpSpread, ByVal sName As String) As Integer
        GetColOrder = vsContent.GetColOrder(sName)
    End Function

    '功能描述:    根据FLAG分解字符串
    '参数说明: strMain为需要分解的字符串,strFlag为分解标记,intPos为需要获取的子数组位置
    '返回值:      获取的子数组值
    Public Function GetSplitString(ByRef strMain As String, ByRef strFlag As String, ByRef intPos As Short) As String
        Dim strArray() As String
        strArray = Split(strMain, strFlag)
        '超出范围则返回空值
        If intPos > UBound(strArray) Then
            GetSplitString = ""
        Else
            GetSplitString = strArray(intPos)
        End If

    End Function
    ''' <summary>
    ''' Builds the grouped report from oVect: detail rows (unless lngXJOnly is non-zero), a subtotal
    ''' after each run of equal FDataField keys, and a final grand total. strSumFld lists the fields
    ''' to add up, and sBalFld, when given, receives a running balance. FClassTypeID 1017 adds
    ''' gross-rate and unit-price fields, and sDateFlag 按日/按月/按年 chooses how a date key is bucketed.
    ''' </summary>
    Public Function PackageRecordsetByVect(ByRef oVect As BFO.Vector, FDataField As String, lngXJOnly As Integer, strSumFld As List(Of String), Optional sBalFld As String = "", Optional FClassTypeID As Integer = 0, Optional sDateFlag As String = "") As BFO.Vector
        On Error GoTo errPackageRecordsetByVect
        Dim oVectReturn As New BFO.Vector
        Dim oDict As New BFO.Dictionary
        Dim oDict1 As New BFO.Dictionary
        Dim strFld As String

        Dim i As Integer
        Dim J As Integer

        Dim strOptFld() As String '客户需求
        Dim PriSumFld() As Double
        Dim TotalSumFld() As Double

        Dim strOptSelFlds As String
        Dim strOptSelFldsOpt As String
        Dim strOptSelFldsFef As String
        Dim strOptSelFldsJBFW As String
        Dim strOptSelFldsDZW As String
        Dim strDateF As String
        Dim DbTypeBal As Double
        ' The ratio checks below read PriSumFld(0) and PriSumFld(1), so strSumFld needs at least
        ' two entries. With fewer, the index error lands in the handler and an empty vector comes
        ' back.
        strOptFld = strSumFld.ToArray

        ' PriSumFld holds the current group's subtotals and TotalSumFld holds the grand totals,
        ' one slot per entry of strSumFld in the same order.
        ReDim PriSumFld(UBound(strOptFld))
        ReDim TotalSumFld(UBound(strOptFld))

        ' With no key field there is nothing to group by, so an empty vector is returned without
        ' even a total row.
        If FDataField = "" Then
            PackageRecordsetByVect = New BFO.Vector
            Exit Function
        End If
        ' Rows are grouped only while consecutive rows share the same key, so the input must
        ' already be ordered by FDataField. A key that comes back after another key starts a
        ' second subtotal.
        For i = 1 To oVect.UBound
            oDict = oVect(i)
            ' Rows already carrying FSumSort are summary rows, such as those this function emits.
            ' They are skipped, so they are neither counted nor copied.
            If Not oDict.Lookup("FSumSort") Then
                ' Blank keys become "NA", so consecutive blank rows form one group labelled "NA
                ' 小计".
                If oDict.Txt(FDataField) = "" Then
                    oDict.Item(FDataField) = "NA"
                End If
                Select Case sDateFlag
                    Case "按日"
                        strDateF = oDict.Txt(FDataField)
                    ' Month bucketing uses only the month number, so the same month of two
                    ' different years gives the same key, e.g. "3月", and the two merge when the
                    ' rows are adjacent. A value that is not a full date keeps its text as the
                    ' key.
                    Case "按月"

                        If BFO.DateUtil.IsDate_Full(oDict.Item(FDataField)) Then
                            strDateF = Month(oDict.DateD(FDataField)) & "月"
                        Else
                            strDateF = oDict.Txt(FDataField)
                        End If
                    Case "按年"
                        If BFO.DateUtil.IsDate_Full(oDict.Item(FDataField)) Then
                            strDateF = Year(oDict.DateD(FDataField)) & "年"
                        Else
                            strDateF = oDict.Txt(FDataField)
                        End If
                    Case Else
                        strDateF = oDict.Txt(FDataField)
                End Select
                ' strFld is empty only before the first counted row, so this branch opens the very
                ' first group.
                If strFld = "" Then
                    strFld = strDateF
                    ' When grouping by item number, the descriptive fields shown on the subtotal
                    ' come from the group's first row. FUPC values from every row are joined with
                    ' a leading comma, e.g. ",A,B", which Mid(...,2) later trims to "A,B".
                    If UCase(FDataField) = UCase("FItemIDNumber") Then
                        If oDict.Lookup("FItemIDName") Then strOptSelFlds = oDict.Txt("FItemIDName")
                        If oDict.Lookup("FModel") Then strOptSelFldsOpt = oDict.Txt("FModel")
                        If oDict.Lookup("FParentIDName") Then strOptSelFldsFef = oDict.Txt("FParentIDName")
                        If oDict.Lookup("FUPC") Then strOptSelFldsJBFW = strOptSelFldsJBFW & "," & oDict.Txt("FUPC")
                        If oDict.Lookup("FSupplyIDName") Then strOptSelFldsDZW = oDict.Txt("FSupplyIDName")
                    End If


                    '开始记录总计数据
                    For J = 0 To UBound(strOptFld)
                        If oDict.Lookup(strOptFld(J)) Then PriSumFld(J) = Val(oDict.Item(strOptFld(J)))
                    Next
                Else
                    If strDateF = strFld Then
                        If oDict.Lookup("FUPC") Then strOptSelFldsJBFW = strOptSelFldsJBFW & "," & oDict.Txt("FUPC")
                        '累加小计的值.
                        For J = 0 To UBound(strOptFld)
                            If oDict.Lookup(strOptFld(J)) Then PriSumFld(J) = PriSumFld(J) + Val(oDict.Item(strOptFld(J)))
                        Next
                    Else
                        ' The key has changed, so the previous group is closed. Its subtotal row
                        ' is built and appended before the current row, which then opens the next
                        ' group.
                        Dim nSumOne As Double, nSumTotal As Double
                        oDict1 = New BFO.Dictionary

                        oDict1.Item("FSumSort") = 102
                        oDict1.Item(FDataField) = strFld + " 小计"

                        ' fbfb is the second summed field divided by the first. If either subtotal
                        ' is zero, it shows 0% and the row is flagged 异常.
                        If Val(PriSumFld(1)) <> 0 And Val(PriSumFld(0)) <> 0 Then
                            nSumOne = PriSumFld(1)
                            nSumTotal = PriSumFld(0)

                            oDict1.Item("fbfb") = BFO.InputUtil.FormatPercent(nSumOne / nSumTotal)
                            ' The normal band excludes both ends: 99 over 100 gives 0.99 and 正常,
                            ' while 98 over 100 (0.98) or 110 over 100 (1.1) gives 异常.
                            If (Val(Val(PriSumFld(1)) / Val(PriSumFld(0)))) > 0.98 And (Val(Val(PriSumFld(1)) / Val(PriSumFld(0)))) < 1.05 Then
                                oDict1.Item("fnote") = "正常"
                            Else
                                oDict1.Item("fnote") = "异常"
                            End If

                        Else
                            oDict1.Item("fbfb") = "0%"
                            oDict1.Item("fnote") = "异常"

                        End If
                        oDict1.Item("fzcfw") = "0.98-1.05"


                        If UCase(FDataField) = UCase("FItemIDNumber") Then
                            oDict1.Item("FItemIDName") = strOptSelFlds
                            oDict1.Item("FModel") = strOptSelFldsOpt
                            oDict1.Item("FParentIDName") = strOptSelFldsFef
                            ' Dropping the first character removes the leading comma. The
                            ' collector is then cleared so the next group's FUPC list starts
                            ' fresh.
                            oDict1.Item("FUPC") = Mid(strOptSelFldsJBFW, 2)
                            oDict1.Item("FSupplyIDName") = strOptSelFldsDZW
                            strOptSelFldsJBFW = ""
                        End If
                        For J = 0 To UBound(strOptFld)
                            oDict1.Item(strOptFld(J)) = PriSumFld(J)
                        Next

                        ' DbTypeBal is cumulative over all rows so far, not per group, so the
                        ' subtotal shows the balance as of the group's last row.
                        If sBalFld <> "" Then oDict1.Item(sBalFld) = DbTypeBal


                        ' For class 1017, a missing FAmount is first set to 0, and fgrossrate is
                        ' FGross over FAmount only when FAmount is non-zero. The unit prices are
                        ' written only when both fields exist and the quantity is non-zero; for
                        ' example, FAmount 500 over FQty 20 gives FPrice 25.
                        Select Case FClassTypeID
                            Case 1017 '销售.
                                '加码率处理
                                If Not oDict1.Lookup("FAmount") Then oDict1.Item("FAmount") = 0

                                If Val(oDict1.Item("FAmount")) <> 0 Then
                                    oDict1.Item("fgrossrate") = Val(oDict1.Item("FGross")) / Val(oDict1.Item("FAmount"))
                                    oDict1.Item("FGrossPer") = BFO.InputUtil.FormatPercent(Val(oDict1.Item("fgrossrate")))
                                Else
                                    oDict1.Item("fgrossrate") = 0
                                    oDict1.Item("FGrossPer") = ""
                                End If


                                'Query FBOS
                                If oDict1.Lookup("FBOSQty") And oDict1.Lookup("FAmount") Then
                                    If Val(oDict1.Item("FBOSQty")) <> 0 Then
                                        oDict1.Item("FBOSPrice") = Val(oDict1.Item("FAmount")) / Val(oDict1.Item("FBOSQty"))
                                    End If
                                End If
                                If oDict1.Lookup("FBOSQty") And oDict1.Lookup("FCostAmount") Then
                                    If Val(oDict1.Item("FBOSQty")) <> 0 Then
                                        oDict1.Item("FBOSCostPrice") = Val(oDict1.Item("FCostAmount")) / Val(oDict1.Item("FBOSQty"))
                                    End If
                                End If

                                'Query
                                If oDict1.Lookup("FQty") And oDict1.Lookup("FAmount") Then
                                    If Val(oDict1.Item("FQty")) <> 0 Then
                                        oDict1.Item("FPrice") = Val(oDict1.Item("FAmount")) / Val(oDict1.Item("FQty"))
                                    End If
                                End If


                        End Select
                        Call oVectReturn.Add(oDict1)

                        ' The current row becomes the first row of the new group: its key,
                        ' descriptive fields and sums restart the subtotal.
                        strFld = strDateF
                        If UCase(FDataField) = UCase("FItemIDNumber") Then
                            If oDict.Lookup("FItemIDName") Then strOptSelFlds = oDict.Txt("FItemIDName")
                            If oDict.Lookup("FParentIDName") Then strOptSelFldsFef = oDict.Txt("FParentIDName")
                            If oDict.Lookup("FModel") Then strOptSelFldsOpt = oDict.Txt("FModel")

                            If oDict.Lookup("FUPC") Then strOptSelFldsJBFW = strOptSelFldsJBFW & "," & oDict.Txt("FUPC")
                            If oDict.Lookup("FSupplyIDName") Then strOptSelFldsDZW = oDict.Txt("FSupplyIDName")
                        End If
                        '开始记录总计数据
                        For J = 0 To UBound(strOptFld)
                            If oDict.Lookup(strOptFld(J)) Then PriSumFld(J) = Val(oDict.Item(strOptFld(J)))
                        Next
                    End If

                End If

                '开始记录总计数据
                For J = 0 To UBound(strOptFld)
                    ' Grand totals add every counted row, whatever group it belongs to.
                    If oDict.Lookup(strOptFld(J)) Then TotalSumFld(J) = TotalSumFld(J) + Val(oDict.Item(strOptFld(J)))
                Next

                ' Each detail row's balance field is overwritten with the cumulative sum up to and
                ' including that row; values 10, -3 and 5 become 10, 7 and 12.
                If sBalFld <> "" Then
                    DbTypeBal = Val(DbTypeBal) + Val(oDict.Item(sBalFld))
                    oDict.Item(sBalFld) = Val(DbTypeBal)
                End If
                ' The detail row is appended after any subtotal emitted above, so each group's
                ' subtotal follows its own rows.
                If lngXJOnly = 0 Then
                    Call oVectReturn.Add(oDict)
                End If
            End If
        Next

        '添加最后一行小计
        If strDateF <> "" Then
            oDict1 = New BFO.Dictionary

            Dim dbl1 As Double
            Dim dbl2 As Double
            oDict1.Item("FSumSort") = 102
            oDict1.Item(FDataField) = strFld + " 小计"


            ' The same ratio and normal-band rule as the in-loop subtotal is applied here to the
            ' last group.
            If Val(PriSumFld(1)) <> 0 And Val(PriSumFld(0)) <> 0 Then
                dbl1 = PriSumFld(1)
                dbl2 = PriSumFld(0)

                oDict1.Item("fbfb") = BFO.InputUtil.FormatPercent(dbl1 / dbl2)
                If (Val(Val(PriSumFld(1)) / Val(PriSumFld(0)))) > 0.98 And (Val(Val(PriSumFld(1)) / Val(PriSumFld(0)))) < 1.05 Then
                    oDict1.Item("fnote") = "正常"
                Else
                    oDict1.Item("fnote") = "异常"
                End If

            Else
                oDict1.Item("fbfb") = "0%"
                oDict1.Item("fnote") = "异常"
            End If
            oDict1.Item("fzcfw") = "0.98-1.05"

            If UCase(FDataField) = UCase("FItemIDNumber") Then
                oDict1.Item("FItemIDName") = strOptSelFlds
                oDict1.Item("FParentIDName") = strOptSelFldsFef
                oDict1.Item("FModel") = strOptSelFldsOpt
                oDict1.Item("FUPC") = Mid(strOptSelFldsJBFW, 2)
                oDict1.Item("FSupplyIDName") = strOptSelFldsDZW
                strOptSelFldsJBFW = ""
            End If

            For J = 0 To UBound(strOptFld)
                oDict1.Item(strOptFld(J)) = PriSumFld(J)
            Next

            If sBalFld <> "" Then oDict1.Item(sBalFld) = DbTypeBal

            Select Case FClassTypeID
                Case 1017 '销售.

                    '加码率处理
                    If Not oDict1.Lookup("FAmount") Then oDict1.Item("FAmount") = 0

                    If Val(oDict1.Item("FAmount")) <> 0 Then
                        oDict1.Item("fgrossrate") = Val(oDict1.Item("FGross")) / Val(oDict1.Item("FAmount"))
                        oDict1.Item("FGrossPer") = BFO.InputUtil.FormatPercent(Val(oDict1.Item("fgrossrate")))
                    Else
                        oDict1.Item("fgrossrate") = 0
                        oDict1.Item("FGrossPer") = ""
                    End If


                    'Query FBOS
                    If oDict1.Lookup("FBOSQty") And oDict1.Lookup("FAmount") Then
                        If Val(oDict1.Item("FBOSQty")) <> 0 Then
                            oDict1.Item("FBOSPrice") = Val(oDict1.Item("FAmount")) / Val(oDict1.Item("FBOSQty"))
                        End If
                    End If
                    If oDict1.Lookup("FBOSQty") And oDict1.Lookup("FCostAmount") Then
                        If Val(oDict1.Item("FBOSQty")) <> 0 Then
                            oDict1.Item("FBOSCostPrice") = Val(oDict1.Item("FCostAmount")) / Val(oDict1.Item("FBOSQty"))
                        End If
                    End If

                    'Query
                    If oDict1.Lookup("FQty") And oDict1.Lookup("FAmount") Then
                        If Val(oDict1.Item("FQty")) <> 0 Then
                            oDict1.Item("FPrice") = Val(oDict1.Item("FAmount")) / Val(oDict1.Item("FQty"))
                        End If
                    End If

            End Select

            Call oVectReturn.Add(oDict1)

        End If

        '添加合计数据行
        oDict = New BFO.Dictionary
        oDict.Item("FSumSort") = 101
        oDict.Item(FDataField) = "合计"

        For J = 0 To UBound(strOptFld)
            oDict.Item(strOptFld(J)) = TotalSumFld(J)
        Next
        If sBalFld <> "" Then oDict.Item(sBalFld) = DbTypeBal


        Select Case FClassTypeID
            Case 1017 '销售.

                '加码率处理
                If Not oDict.Lookup("FAmount") Then oDict.Item("FAmount") = 0

                If Val(oDict.Item("FAmount")) <> 0 Then
                    oDict.Item("fgrossrate") = Val(oDict.Item("FGross")) / Val(oDict.Item("FAmount"))
                    oDict.Item("FGrossPer") = BFO.InputUtil.FormatPercent(Val(oDict.Item("fgrossrate")))
                Else
                    oDict.Item("fgrossrate") = 0
                    oDict.Item("FGrossPer") = ""
                End If


        End Select

        Call oVectReturn.Add(oDict)

        PackageRecordsetByVect = oVectReturn
        Exit Function
' Any runtime error discards the partial result, returns an empty vector and shows the error text
' in a message box.
errPackageRecordsetByVect:
        PackageRecordsetByVect = New BFO.Vector
        MsgBox(Err.Description, vbOKOnly, "信息提示")
    End Function
    ''' <summary>
    ''' Builds the same detail, subtotal and grand-total layout from the grid's own rows, grouping
    ''' by column CurCol. It has no date bucketing, balance, ratio check or class-specific fields.
    ''' </summary>
    Public Function PackageRecordsetByGrid(ByVal oSpread As AxFPUSpreadADO.AxfpSpread, ByVal CurCol As Integer, lngXJOnly As Integer, strSumFld As List(Of String)) As BFO.Vector
        On Error GoTo errPackageRecordsetByGrid
        Dim oVectReturn As New BFO.Vector
        Dim oDict As New BFO.Dictionary
        Dim strFldData As String
        Dim strFld As String
        Dim strFldName As String
        Dim oDictTmp As New BFO.Dictionary
        Dim i As Integer
        Dim J As Integer

        Dim strOptFld() As String
        Dim PriSumFld() As Double
        Dim TotalSumFld() As Double
        ' Col is set to CurCol before DataField is read, so the key is the data field of that
        ' column.
        oSpread.Col = CurCol
        strFldData = oSpread.DataField(-1)
        strOptFld = strSumFld.ToArray

        ReDim PriSumFld(UBound(strOptFld))
        ReDim TotalSumFld(UBound(strOptFld))

        ' The Select has only Case Else, so in effect it just returns an empty vector when the
        ' column has no data field.
        Select Case strFldData
            Case Else
                If strFldData = "" Then
                    PackageRecordsetByGrid = New BFO.Vector
                    Exit Function
                End If
        End Select


        ' Grid rows are numbered from 1 to MaxRows. Each row is read into a dictionary and, as in
        ' the vector version, the rows must already be ordered by the key.
        For i = 1 To oSpread.MaxRows
            oDictTmp = BFO.DBGridUtil.GetGridRowData(oSpread, i)
            If oDictTmp.Txt(strFldData) = "" Then oDictTmp.Item(strFldData) = "NA"
            strFldName = oDictTmp.Txt(strFldData)

            If strFld = "" Then
                strFld = strFldName
                '开始记录总计数据
                For J = 0 To UBound(strOptFld)
                    PriSumFld(J) = Val(oDictTmp.Item(strOptFld(J)))
                Next
            Else
                If strFldName = strFld Then
                    '累加小计的值.
                    For J = 0 To UBound(strOptFld)
                        PriSumFld(J) = PriSumFld(J) + Val(oDictTmp.Item(strOptFld(J)))
                    Next
                Else
                    oDict = New BFO.Dictionary
                    oDict.Item("FSumSort") = 102
                    oDict.Item(strFldData) = strFld + " 小计"

                    For J = 0 To UBound(strOptFld)
                        oDict.Item(strOptFld(J)) = PriSumFld(J)
                    Next

                    Call oVectReturn.Add(oDict)
                    strFld = strFldName
                    '开始记录总计数据
                    For J = 0 To UBound(strOptFld)
                        PriSumFld(J) = Val(oDictTmp.Item(strOptFld(J)))
                    Next
                End If

            End If

            '开始记录总计数据
            For J = 0 To UBound(strOptFld)
                TotalSumFld(J) = TotalSumFld(J) + Val(oDictTmp.Item(strOptFld(J)))
            Next


            If lngXJOnly = 0 Then
                Call oVectReturn.Add(oDictTmp)
            End If
        Next i
        '添加最后一行小计

        If strFldName <> "" Then

            oDict = New BFO.Dictionary
            oDict.Item("FSumSort") = 102
            oDict.Item(strFldData) = strFld + " 小计"

            For J = 0 To UBound(strOptFld)
                oDict.Item(strOptFld(J)) = PriSumFld(J)
            Next
            Call oVectReturn.Add(oDict)

        End If

        '添加合计数据行
        oDict = New BFO.Dictionary
        oDict.Item("FSumSort") = 101
        oDict.Item(strFldData) = "合计"

        For J = 0 To UBound(strOptFld)
            oDict.Item(strOptFld(J)) = TotalSumFld(J)
        Next

        Call oVectReturn.Add(oDict)

        PackageRecordsetByGrid = oVectReturn
        Exit Function
' On any error the partial result is dropped, an empty vector is returned and the error text is
' shown.
errPackageRecordsetByGrid:
        PackageRecordsetByGrid = New BFO.Vector
        MsgBox(Err.Description, vbOKOnly, "信息提示")
    End Function
End Module
