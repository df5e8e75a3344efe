' Reads and saves list-grid layout. List parameters come from the local database, while column
' titles, widths and order go through BFO.Mdl.GUISet with the shared environment.
Imports BFO
Imports BFO.Tbl

Module modGUISet

    Public Function GetLocListParam(ByVal FClassTypeID As Integer) As BFO.Dictionary
        Dim strsql As String

        ' The class id is compared as text with FRepKey, and the query result is packed into a
        ' dictionary.
        strsql = String.Format("select * from T_TblList where FRepKey='{0}'", FClassTypeID)
        Return DBUtil.PackageRecord(GetDbConnLoc(), strsql)
    End Function

    Public Function GetTblListGui(ByVal FClassTypeID As Integer) As System.Collections.Generic.List(Of T_TblListTitle)
        ' The last flag is true whenever a launcher has set g_SysGuiType to 1. The same flag is
        ' passed when column widths and column moves are saved.
        Return BFO.Mdl.GUISet.GetTblListTitle(MyEnv, FClassTypeID, g_SysGuiType <> 0, -1, Nothing, Nothing)
    End Function

    Friend Sub SetTblListGuiColWidth(ByVal oSpread As AxFPUSpreadADO.AxfpSpread, ByVal FClassTypeID As Integer, _
                         ByVal oColSet As System.Collections.Generic.List(Of BFO.Tbl.T_TblListTitle), _
                         ByVal e As AxFPUSpreadADO._DSpreadEvents_ColWidthChangeEvent)

        BFO.Mdl.GUISet.SetTblListColWidth(MyEnv, oSpread, FClassTypeID, oColSet, e, g_SysGuiType <> 0)

    End Sub


    Friend Sub SetTblListGuiColMove(ByVal oSpread As AxFPUSpreadADO.AxfpSpread, ByVal FClassTypeID As Integer, _
                                    ByVal oColSet As System.Collections.Generic.List(Of BFO.Tbl.T_TblListTitle), _
                                    ByVal e As AxFPUSpreadADO._DSpreadEvents_BeforeColMoveEvent)

        BFO.Mdl.GUISet.SetTblListColMove(MyEnv, oSpread, FClassTypeID, oColSet, e, g_SysGuiType <> 0)

    End Sub


End Module
