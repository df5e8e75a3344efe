''' <summary>
''' Dialog that collects a date and a note for batch input. The caller fills it with InitData, where
''' isIn picks the entry or exit time label, shows it, and after OK reads the values back through
''' GetPresetValue.
''' </summary>
Public Class FrmBatchInput

    Friend Class PresetValue
        Public FEntryDate1 As Date
        Public FNote As String

        ''' <summary>
        ''' Defaults to True; GetPresetValue does not change it.
        ''' </summary>
        Friend ResFlag As Boolean = True
    End Class

    Public Sub InitData(isIn As Boolean, FEntryDate1 As Date, FNote As String)
        Me.lbl_FEntryDate1.Text = If(isIn,
            "入炉时间：", "出炉时间：")
        Me.DateTimePicker_FEntryDate1.Value = FEntryDate1
        Me.txt_FNote.Text = FNote
    End Sub

    Private Sub btn_OK_Click(sender As Object, e As EventArgs) Handles btn_OK.Click
        ' Setting DialogResult closes a dialog shown with ShowDialog. The caller then reads
        ' GetPresetValue.
        DialogResult = System.Windows.Forms.DialogResult.OK
    End Sub

    Friend Function GetPresetValue() As PresetValue
        Dim d As New PresetValue
        With d
            .FEntryDate1 = Me.DateTimePicker_FEntryDate1.Value
            .FNote = Me.txt_FNote.Text
        End With
        Return d
    End Function
End Class
