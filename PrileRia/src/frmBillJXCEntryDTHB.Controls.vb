' Declares the form's controls and a helper that resolves the active row of a spread grid to an
' icmakeflow record. OpenFJ reads the FBillno cell of the active row and looks up that record's
' finterid with a scalar query on the shared MyEnv.oConn connection. It then hands the id, the
' grid and the row's FGXCode cell to ShowFileA. The grid's Row property is changed along the way,
' so callers see it pointing at the active row afterwards.
Imports AxFPUSpreadADO
Imports JYPublicBase.TOPERP

Partial Friend Class frmBillJXCEntryDTHB
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Every control field is declared WithEvents, so handlers in the partial class can attach to
    ''' them with Handles clauses. Assigning a new instance to one of these fields at run time moves
    ''' those handlers to the new object.
    ''' </summary>
    Private WithEvents picttop2 As System.Windows.Forms.Panel
    Private WithEvents txtscan2 As System.Windows.Forms.TextBox
    Private WithEvents picttop3 As System.Windows.Forms.Panel
    Private WithEvents Label1 As System.Windows.Forms.Label
    Private WithEvents Panel_update3 As System.Windows.Forms.Panel
    Private WithEvents txt_FBLYY3 As System.Windows.Forms.TextBox
    Private WithEvents Label6 As System.Windows.Forms.Label
    Private WithEvents txt_FQtyBLP3 As System.Windows.Forms.TextBox
    Private WithEvents Label5 As System.Windows.Forms.Label
    Private WithEvents lbl_EmpName As System.Windows.Forms.Label
    Private WithEvents lbl_workTime As System.Windows.Forms.Label
    Private WithEvents Timer_pause As System.Windows.Forms.Timer
    Private WithEvents radioBtn_timeMode_night As System.Windows.Forms.RadioButton
    Private WithEvents radioBtn_timeMode_day As System.Windows.Forms.RadioButton
    Private WithEvents PictureBox_time As System.Windows.Forms.PictureBox
    Private WithEvents cmb_gx_label As System.Windows.Forms.Label
    Private WithEvents ToolStrip1 As System.Windows.Forms.ToolStrip
    Private WithEvents mnuexit As System.Windows.Forms.ToolStripButton
    Private WithEvents Panel_dateRight As System.Windows.Forms.Panel
    Private WithEvents Panel_AutoPause As System.Windows.Forms.Panel
    Private WithEvents Panel_timeMode As System.Windows.Forms.Panel
    Private WithEvents Label18 As System.Windows.Forms.Label
    Private WithEvents Panel_update As System.Windows.Forms.Panel
    Private WithEvents Panel2 As System.Windows.Forms.Panel
    Private WithEvents RadioButton1 As System.Windows.Forms.RadioButton
    Private WithEvents RadioButton2 As System.Windows.Forms.RadioButton
    Private WithEvents RadioButton3 As System.Windows.Forms.RadioButton
    Private WithEvents txtprice As System.Windows.Forms.TextBox
    Private WithEvents Label2 As System.Windows.Forms.Label
    Private WithEvents txtwl As System.Windows.Forms.TextBox
    Private WithEvents Label10 As System.Windows.Forms.Label
    Private WithEvents Panel_foot As System.Windows.Forms.Panel
    Private WithEvents btn_delete As System.Windows.Forms.Button
    Private WithEvents Panel_foot2 As System.Windows.Forms.Panel
    Private WithEvents btn_delete2 As System.Windows.Forms.Button
    Private WithEvents Panel_foot3 As System.Windows.Forms.Panel
    Private WithEvents btn_delete3 As System.Windows.Forms.Button
    Private WithEvents textFQtyDD As System.Windows.Forms.TextBox
    Private WithEvents Label3 As System.Windows.Forms.Label
    Private WithEvents Panel1 As System.Windows.Forms.Panel
    Private WithEvents Label11 As System.Windows.Forms.Label
    Private WithEvents Panel3 As System.Windows.Forms.Panel
    Private WithEvents Label9 As System.Windows.Forms.Label
    Private WithEvents Panel4 As System.Windows.Forms.Panel
    Private WithEvents Label8 As System.Windows.Forms.Label
    Private WithEvents txtss As System.Windows.Forms.TextBox
    Private WithEvents Label4 As System.Windows.Forms.Label
    Private WithEvents Button2 As System.Windows.Forms.Button
    Private WithEvents Label7 As System.Windows.Forms.Label
    Private WithEvents Label12 As Label

    ''' <summary>
    ''' The row comes from the grid's active row, not from a parameter, so call this while the
    ''' wanted row is active in vsContent.
    ''' </summary>
    Private Sub OpenFJ(vsContent As AxfpSpread)
        ' Points the grid's current row at the active row so that both following Txt reads take
        ' their cells from the row the user selected.
        vsContent.Row = vsContent.ActiveRow
        ' Single quotes in the FBillno text are doubled so the value stays inside the SQL string
        ' literal, e.g. A'1 becomes A''1. If the scalar comes back as Nothing, CInt yields 0,
        ' while a DBNull or non-numeric value makes CInt throw.
        Dim finterid As Integer = CInt(MyEnv.oConn.ExecuteScalar(String.Format("select finterid from icmakeflow where fbillno='{0}'", vsContent.Txt(vsContent.GetColOrder("FBillno")).Replace("'", "''"))))
        ' The FGXCode cell is read from the same row set above, so the id and this code describe
        ' one grid row.
        ShowFileA(99, finterid, "", vsContent, vsContent.Txt(vsContent.GetColOrder("FGXCode")))
    End Sub
End Class
