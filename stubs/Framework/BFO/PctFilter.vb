' Stand-in for the host framework's report filter panel (BFO.PctFilter): a date range and the filter
' items defined for the report in a local table (T_TblFilter: FRepKey, FIndex, FFld = the SQL
' expression, FCap, FType = OleDb code, 135 marking the date field of the range, FOper = "=", "like",
' ">=", ..., FSelKey = a selector for the item's "..." button, FDefault). The chosen values become
' SQL conditions added at the report SQL's "1=1".
Namespace BFO

    Public Class PctFilter
        Inherits UserControl

        ''' <summary>What the "..." button of an item hands to the form: the selector key and the item's box.</summary>
        Public Class TTag
            Public FCtrlSel As String
            Public txtItem As TextBox
        End Class

        Public Event CmdItemButtonClick(sender As Object, e As TTag)
        Public Event OKButtonClick(sender As Object, e As EventArgs)

        Private Class FilterItem
            Public FFld As String
            Public FCap As String
            Public FType As Integer
            Public FOper As String
            Public FSelKey As String
            Public Box As TextBox
        End Class

        Private ReadOnly m_Items As New List(Of FilterItem)
        Private m_DateFld As String
        Private m_UseDate As Boolean
        Private ReadOnly m_Table As New TableLayoutPanel With {.Dock = DockStyle.Fill, .ColumnCount = 3, .AutoScroll = True, .Padding = New Padding(6)}
        Private ReadOnly m_Sep As New Panel With {.Dock = DockStyle.Right, .Width = 2, .BorderStyle = BorderStyle.Fixed3D}
        Private ReadOnly m_Date1 As New DateTimePicker With {.Name = "dtpFDate1", .Format = DateTimePickerFormat.Short, .Width = 150}
        Private ReadOnly m_Date2 As New DateTimePicker With {.Name = "dtpFDate2", .Format = DateTimePickerFormat.Short, .Width = 150}
        Private ReadOnly m_OK As New Button With {.Name = "btnOK", .Text = "确定", .Dock = DockStyle.Bottom, .Height = 30}

        Public Sub New()
            m_Table.ColumnStyles.Add(New ColumnStyle(SizeType.AutoSize))
            m_Table.ColumnStyles.Add(New ColumnStyle(SizeType.Percent, 100))
            m_Table.ColumnStyles.Add(New ColumnStyle(SizeType.AutoSize))
            Controls.Add(m_Table)
            Controls.Add(m_Sep)
            Controls.Add(m_OK)
            AddHandler m_OK.Click, Sub(s As Object, e As EventArgs) RaiseEvent OKButtonClick(Me, e)
        End Sub

        ''' <summary>Hides the separator line at the panel's right edge.</summary>
        Public Property HideSep As Boolean
            Get
                Return Not m_Sep.Visible
            End Get
            Set(value As Boolean)
                m_Sep.Visible = Not value
            End Set
        End Property

        ''' <summary>Shows the date range (today to today); it filters the report's date field (the item of type 135).</summary>
        Public Sub SetUseDate()
            m_UseDate = True
        End Sub

        ''' <summary>Builds the panel from the report's rows in table; values of filter (when given) are put in.</summary>
        Public Sub InitFilter(FClassTypeID As Integer, connLoc As ADODB.Connection, table As String, sysProp As Dictionary,
                              ByRef filter As Dictionary)
            m_Items.Clear()
            m_DateFld = Nothing
            m_Table.Controls.Clear()
            m_Table.RowCount = 0
            Dim dt = connLoc.ExecuteTable("select FFld,FCap,FType,FOper,FSelKey,FDefault from " & table & " where FRepKey=@p0 order by FIndex",
                                          True, New Object() {CStr(FClassTypeID)})
            If m_UseDate Then
                m_Date1.Value = DateTime.Today
                m_Date2.Value = DateTime.Today
                AddRow("开始日期", m_Date1, Nothing)
                AddRow("结束日期", m_Date2, Nothing)
            End If
            For Each r As DataRow In dt.Rows
                Dim it As New FilterItem With {
                    .FFld = TxtOf(r("FFld")), .FCap = TxtOf(r("FCap")), .FType = InputUtil.ToInt(r("FType")),
                    .FOper = If(TxtOf(r("FOper")) = "", "=", TxtOf(r("FOper")).Trim.ToLower), .FSelKey = TxtOf(r("FSelKey"))}
                If it.FType = 135 Then
                    If m_DateFld Is Nothing Then m_DateFld = it.FFld
                    Continue For
                End If
                it.Box = New TextBox With {.Name = "txt" & it.FFld, .Text = TxtOf(r("FDefault")), .Dock = DockStyle.Fill}
                Dim btn As Button = Nothing
                If it.FSelKey <> "" Then
                    btn = New Button With {.Text = "…", .Width = 28}
                    Dim tag As New TTag With {.FCtrlSel = it.FSelKey, .txtItem = it.Box}
                    AddHandler btn.Click, Sub() RaiseEvent CmdItemButtonClick(Me, tag)
                End If
                AddRow(it.FCap, it.Box, btn)
                m_Items.Add(it)
            Next
            If filter IsNot Nothing Then
                If m_UseDate AndAlso filter.Lookup("FDate1") Then m_Date1.Value = filter.DateD("FDate1")
                If m_UseDate AndAlso filter.Lookup("FDate2") Then m_Date2.Value = filter.DateD("FDate2")
                For Each it In m_Items
                    If filter.Lookup(it.FFld) Then it.Box.Text = filter.Txt(it.FFld)
                Next
            End If
        End Sub

        Private Sub AddRow(caption As String, ctl As Control, btn As Control)
            Dim row = m_Table.RowCount
            m_Table.RowCount = row + 1
            m_Table.RowStyles.Add(New RowStyle(SizeType.AutoSize))
            m_Table.Controls.Add(New Label With {.Text = caption & ":", .AutoSize = True, .Anchor = AnchorStyles.Left}, 0, row)
            m_Table.Controls.Add(ctl, 1, row)
            If btn IsNot Nothing Then m_Table.Controls.Add(btn, 2, row)
        End Sub

        ''' <summary>The chosen values (FDate1/FDate2 and each item by its FFld), or Nothing when the range is invalid.</summary>
        Public Function GetFilterData() As Dictionary
            Dim d As New Dictionary
            If m_UseDate Then
                If m_Date1.Value.Date > m_Date2.Value.Date Then
                    Toast.ShowWarning("开始日期不能大于结束日期。")
                    Return Nothing
                End If
                d("FDate1") = m_Date1.Value.Date
                d("FDate2") = m_Date2.Value.Date
            End If
            For Each it In m_Items
                d(it.FFld) = it.Box.Text.Trim
            Next
            Return d
        End Function

        ''' <summary>The SQL with the filter's conditions added at its first "1=1" (or around it when it has none).</summary>
        Public Function ParseSqlCondInfo(filter As Dictionary, sql As String) As String
            If filter Is Nothing Then Return sql
            Dim conds As New List(Of String)
            If m_UseDate AndAlso Not String.IsNullOrEmpty(m_DateFld) AndAlso filter.Lookup("FDate1") Then
                conds.Add(String.Format("{0} >= '{1}' and {0} <= '{2}'", m_DateFld,
                                        DateUtil.GetOneDayStart(filter.DateD("FDate1")), DateUtil.GetOneDayEnd(filter.DateD("FDate2"))))
            End If
            For Each it In m_Items
                Dim v = filter.Txt(it.FFld).Replace("'", "''")
                If v = "" Then Continue For
                If it.FOper = "like" Then
                    conds.Add(String.Format("{0} like '%{1}%'", it.FFld, v))
                Else
                    conds.Add(String.Format("{0} {1} '{2}'", it.FFld, it.FOper, v))
                End If
            Next
            If conds.Count = 0 Then Return sql
            Dim cond = String.Join(" and ", conds)
            Dim i = sql.IndexOf("1=1", StringComparison.Ordinal)
            If i >= 0 Then Return sql.Substring(0, i) & "1=1 and " & cond & sql.Substring(i + 3)
            Return "select * from (" & sql & ") t_flt where " & cond
        End Function

        Private Shared Function TxtOf(v As Object) As String
            Return If(v Is Nothing OrElse TypeOf v Is DBNull, "", CStr(v))
        End Function
    End Class

End Namespace
