Partial Friend Class frmBillJXCEntryDTZT
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The column titles a grid was laid out from (InitForm): the start grid with its button
    ''' column, the pause grid with the plain list, the complete grid with its button column.
    ''' </summary>
    Private Function GetColSet_vsContent(vs As AxFPUSpreadADO.AxfpSpread) As List(Of BFO.Tbl.T_TblListTitle)
        Select Case GetState_vsContent(vs)
            Case EGxState.Start : Return _customSet.startColSet
            Case EGxState.Complete : Return _customSet.endColSet
        End Select
        Return m_ColSet
    End Function

    ''' <summary>A column moved by the user is saved in the list's layout, as in the sister forms.</summary>
    Private Sub vsContent_BeforeColMove(ByVal eventSender As System.Object, ByVal eventArgs As AxFPUSpreadADO._DSpreadEvents_BeforeColMoveEvent) Handles vsContent.BeforeColMove, vsContent2.BeforeColMove, vsContent3.BeforeColMove
        Dim vs As AxFPUSpreadADO.AxfpSpread = DirectCast(eventSender, AxFPUSpreadADO.AxfpSpread)
        modGUISet.SetTblListGuiColMove(vs, m_FClassTypeID, GetColSet_vsContent(vs), eventArgs)
    End Sub

    ''' <summary>A column width changed by the user is saved in the list's layout, as in the sister forms.</summary>
    Private Sub vsContent_ColWidthChange(ByVal eventSender As System.Object, ByVal eventArgs As AxFPUSpreadADO._DSpreadEvents_ColWidthChangeEvent) Handles vsContent.ColWidthChange, vsContent2.ColWidthChange, vsContent3.ColWidthChange
        Dim vs As AxFPUSpreadADO.AxfpSpread = DirectCast(eventSender, AxFPUSpreadADO.AxfpSpread)
        modGUISet.SetTblListGuiColWidth(vs, m_FClassTypeID, GetColSet_vsContent(vs), eventArgs)
    End Sub

End Class
