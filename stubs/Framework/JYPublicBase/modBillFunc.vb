' Stand-in for the host's shared library JYPublicBase, module modBillFunc: the SQL of a list (from
' its T_TblList row in the local database) and the F6 "source bill of the barcode" lookup of a grid.
Namespace JYPublicBase

    Public Module modBillFunc

        ''' <summary>
        ''' The SQL text kept in column field (e.g. FRepSql) of the list's T_TblList row: listPara when
        ''' given (the row the form loaded), else the row read by FRepKey from the local database.
        ''' Every kind (idaType) and part (sqlType) the plug-in asks for is the whole stored SQL.
        ''' </summary>
        Public Function GetDataSqlByIDA(env As BFO.Env, idaType As BFO.Mdl.EIDAType, FClassTypeID As Integer, field As String,
                                        Optional sqlType As BFO.ESqlType = BFO.ESqlType.gstFull, Optional listPara As BFO.Dictionary = Nothing) As String
            If listPara Is Nothing Then
                Dim v = env.oConnLoc.ExecuteScalar(String.Format("select {0} from T_TblList where FRepKey=@p0", field), CStr(FClassTypeID))
                Return If(v Is Nothing, "", CStr(v))
            End If
            Return listPara.Txt(field)
        End Function

        ''' <summary>
        ''' F6 on a grid cell: the flow card (type 99) the cell's text names, by bill number or by a
        ''' serial number of the card, is opened; otherwise the log says none was found.
        ''' </summary>
        Public Sub SetGridCellF6(sp As AxFPUSpreadADO.AxfpSpread, e As AxFPUSpreadADO.CellKeyEventArgs, Optional field As String = Nothing)
            If sp.ActiveRow < 1 Then Return
            Dim text = If(String.IsNullOrEmpty(field), sp.Txt(sp.ActiveCol, sp.ActiveRow), sp.Txt(field, sp.ActiveRow)).Trim
            If text = "" Then Return
            Dim conn = BFO.Env.Current.oConn
            Dim id = conn.ExecuteScalar("select FInterID from ICMakeFlow where FBillNo=@p0", text)
            If id Is Nothing Then
                id = conn.ExecuteScalar("select FInterID from ICStockBillEntryLotNo where FTranType=99 and FTxt2=@p0 limit 1", text)
            End If
            If id Is Nothing Then
                BFO.Toast.ShowInfo("没有找到条码 " & text & " 的源单")
                Return
            End If
            TOPERP.modNewBillFunc.ShowBillA(sp.FindForm, 99, CInt(id), 0, 0, Nothing, Nothing)
        End Sub

    End Module

End Namespace
