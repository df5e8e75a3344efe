''' <summary>
''' A panel of four result pickers, each with a note box, that docks into the host form's update
''' panel and reads and writes its values through a dictionary. InitData must run first: it records
''' the host panel, the insertion point and the original widths, and it anchors the panel's lower
''' controls. ShowMx docks the control once and fills the pickers from stored values, and UpdateMx
''' writes them back. HideMx undoes the docking, and the Resize handler widens both text columns
''' evenly.
''' </summary>
Friend Class Discharge_PRINETO
    Dim _form As frmBillJXCEntryDTZT
    Dim _panel As Panel
    Dim leftTop As Point
    Dim originWidth As Integer
    Dim originTxtWidth As Integer
    Public Sub InitData(parent As frmBillJXCEntryDTZT)
        _form = parent
        ' The right edge of txt_zp is the width baseline for Resize, which ignores resizes while
        ' this is still zero before InitData runs.
        originWidth = txt_zp.Left + txt_zp.Width
        originTxtWidth = txt_zp.Width

        Me.Anchor = AnchorStyles.Left + AnchorStyles.Top + AnchorStyles.Right

        _panel = parent.btn_update3.Parent

        ' Starts at btn_update3 and moves left to the leftmost control on or below its row, so the
        ' control is inserted where that row began.
        leftTop = New Point(parent.btn_update3.Left, parent.btn_update3.Top)

        Dim MLTFrameWidth As Integer = _panel.Width / 2

        For Each ctrl As Control In _panel.Controls
            If ctrl.Top >= parent.btn_update3.Top Then
                If leftTop.X > ctrl.Left Then
                    leftTop.X = ctrl.Left
                End If

                ' Controls left of the panel's midpoint stay bottom-left and the rest stay
                ' bottom-right, so they ride down when ShowMx grows the panel.
                If ctrl.Left < MLTFrameWidth Then
                    ctrl.Anchor = AnchorStyles.Left + AnchorStyles.Bottom
                Else
                    ctrl.Anchor = AnchorStyles.Right + AnchorStyles.Bottom
                End If
            End If
        Next

        For Each cmbx As ComboBox In {cmb_bx, cmb_zp, cmb_cc, cmb_wg}
            cmbx.Items.Clear()
        Next


        For Each str As String In {"合格", "放行", "不合格"}
            For Each itm As ComboBox In {cmb_bx, cmb_zp, cmb_cc, cmb_wg}
                itm.Items.Add(str)
            Next

        Next

        For Each cmbx As ComboBox In {cmb_bx, cmb_zp, cmb_cc, cmb_wg}
            cmbx.DropDownStyle = ComboBoxStyle.DropDownList
            cmbx.SelectedIndex = 0
        Next
    End Sub
    Public Sub ShowMx(oDictMx As BFO.Dictionary)
        ' Docking and the height increase happen only on the first call; later calls just refresh
        ' the values.
        If Me.Parent Is Nothing Then
            _panel.Controls.Add(Me)
            Me.Location = leftTop

            _panel.Height += Me.Height
            Me.Width = _form.btn_update3.Left + _form.btn_update3.Width - Me.Left

            _form.stepEnd.Panel_update_Resize(True)

        End If

        ShowBHG(oDictMx.Txt("FEntryText5"), cmb_bx, txt_bx)
        ShowBHG(oDictMx.Txt("FEntryText6"), cmb_zp, txt_zp)
        ShowBHG(oDictMx.Txt("FEntryText7"), cmb_cc, txt_cc)
        ShowBHG(oDictMx.Txt("FEntryText8"), cmb_wg, txt_wg)

    End Sub
    Private Sub ShowBHG(value As String, cmb As ComboBox, txt As TextBox)

        If String.IsNullOrEmpty(value) Then
            Return
        End If

        ' Parses "[choice]note". For "[A]xyz", n = 2, so the picker gets "A" and the note gets
        ' "xyz". A value without a leading "[" is ignored. A value with no "]" selects the third
        ' choice and puts the whole text in the note.
        If value.StartsWith("[") Then
            Dim n As Integer = value.IndexOf("]"c, 1)
            If n > 0 Then
                Dim s0 As String = value.Substring(1, n - 1)
                Dim s1 As String = value.Substring(n + 1)
                cmb.Text = s0
                txt.Text = s1
            Else
                cmb.SelectedIndex = 2
                txt.Text = value
            End If
        End If
    End Sub
    Public Sub HideMx()
        If Me.Parent IsNot Nothing Then
            _panel.Controls.Remove(Me)
            ' Reverses the height added in ShowMx.
            _panel.Height -= Me.Height
            _form.stepEnd.Panel_update_Resize(True)
        End If
    End Sub

    Public Sub UpdateMx(uDict As BFO.Dictionary)
        ' Writes the same "[choice]note" form that ShowBHG parses.
        uDict("FEntryText5") = String.Format("[{0}]{1}", cmb_bx.Text, txt_bx.Text)
        uDict("FEntryText6") = String.Format("[{0}]{1}", cmb_zp.Text, txt_zp.Text)
        uDict("FEntryText7") = String.Format("[{0}]{1}", cmb_cc.Text, txt_cc.Text)
        uDict("FEntryText8") = String.Format("[{0}]{1}", cmb_wg.Text, txt_wg.Text)

    End Sub

    Private Sub Discharge_PRINETO_Resize(sender As Object, e As EventArgs) Handles Me.Resize
        If originWidth = 0 Then
            Return
        End If
        ' Each column gets half the width change. For originWidth 300, Width 400 and
        ' originTxtWidth 100, widthNew is 150, and the right-column controls shift by the
        ' difference from the current txt_bx width.
        Dim xBeiDuZeng As Integer = (Me.Width - originWidth) / 2
        Dim widthNew As Integer = originTxtWidth + xBeiDuZeng
        Dim n As Integer = widthNew - txt_bx.Width

        For Each lbl As Control In {lbl_zp, cmb_zp, txt_zp, lbl_wg, cmb_wg, txt_wg}
            lbl.Left += n
        Next
        For Each txt As TextBox In {txt_bx, txt_zp, txt_cc, txt_wg}
            txt.Width = widthNew
        Next


    End Sub


End Class
