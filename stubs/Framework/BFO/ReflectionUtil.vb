' Stand-in for the host framework's ReflectionUtil, which creates the host's template print and
' grid self-settings objects. The print stand-in shows (preview) or writes to the log (print) the
' rows it would print: one bill id, or the rows the user keyed in t_rptnotefilter. The self-settings
' stand-in is a dialog over the list's titles in the local table T_TblListTitle.
Imports BFO.Common

Namespace BFO

    Public NotInheritable Class ReflectionUtil
        Private Sub New()
        End Sub

        Public Shared Function CreateSYNotePrintGRP() As ISYNotePrintGRP
            Return New NotePrintGRP
        End Function

        Public Shared Function CreateTOPGUISelfSet() As ITOPGUISelfSet
            Return New TOPGUISelfSet
        End Function
    End Class

    ''' <summary>The template print stand-in.</summary>
    Public Class NotePrintGRP
        Implements ISYNotePrintGRP

        Private m_Env As Env
        Private m_Para As ISYNotePrintGRP.Para

        Public Sub PrintInit(env As Env, para As ISYNotePrintGRP.Para) Implements ISYNotePrintGRP.PrintInit
            m_Env = env
            m_Para = If(para, New ISYNotePrintGRP.Para)
        End Sub

        ''' <summary>The rows to print: the bill FInterID when given, else this user's rows of t_rptnotefilter.</summary>
        Public Function GetPrintRows() As DataTable
            Dim id = If(m_Para.FInterID, "").Trim
            If id <> "" AndAlso id <> "0" Then
                Dim dt As New DataTable
                dt.Columns.Add("FInterID", GetType(String))
                dt.Rows.Add(id)
                Return dt
            End If
            Dim user = TryCast(m_Env.CurrentUser, Tbl.T_User)
            Return m_Env.oConn.ExecuteTable("select FID,FInt1,FInt2,FFlag from t_rptnotefilter where FUserID=@p0 order by FInt1,FInt2,FID",
                                            True, New Object() {If(user Is Nothing, 0, user.FUserID)})
        End Function

        ''' <summary>Prints (writes each row to the log) or, when not direct, also shows a preview of the rows.</summary>
        Public Sub PrintBill(directPrint As Boolean, Optional copies As Integer = -1, Optional showSetup As Boolean = False) Implements ISYNotePrintGRP.PrintBill
            Dim rows = GetPrintRows()
            Dim head = String.Format("套打 {0}/{1}: {2} 行", m_Para.FClassTypeID, m_Para.FTranType, rows.Rows.Count)
            WriteRows(If(directPrint, "print", "preview"), head, rows)
            If rows.Rows.Count = 0 Then
                Toast.ShowWarning("没有需要打印的数据。")
            ElseIf Not directPrint Then
                ShowRows("套打预览 - " & head, rows)
            End If
        End Sub

        ''' <summary>The template setup: shows which rows the template would receive.</summary>
        Public Sub NoteSetup() Implements ISYNotePrintGRP.NoteSetup
            Dim rows = GetPrintRows()
            Dim head = String.Format("套打设置 {0}/{1}: {2} 行", m_Para.FClassTypeID, m_Para.FTranType, rows.Rows.Count)
            WriteRows("print setup", head, rows)
            ShowRows(head, rows)
        End Sub

        Private Shared Sub WriteRows(kind As String, head As String, rows As DataTable)
            Log.Write(kind, head)
            For Each r As DataRow In rows.Rows
                Log.Write(kind, String.Join(", ", rows.Columns.Cast(Of DataColumn).Select(Function(c) c.ColumnName & "=" & Convert.ToString(r(c)))))
            Next
        End Sub

        Private Shared Sub ShowRows(title As String, rows As DataTable)
            Dim f As New Form With {.Text = title, .Width = 480, .Height = 360, .StartPosition = FormStartPosition.CenterScreen}
            f.Controls.Add(New DataGridView With {.Dock = DockStyle.Fill, .DataSource = rows, .ReadOnly = True,
                                                  .AllowUserToAddRows = False, .RowHeadersVisible = False})
            f.Show()
        End Sub
    End Class

    ''' <summary>The grid self-settings stand-in: caption, width (twips), hidden, order and sum of each column of the list.</summary>
    Public Class TOPGUISelfSet
        Implements ITOPGUISelfSet

        Public Sub ShowGuiSet(env As Env, setType As TGUISetType, FClassTypeID As Integer, Optional page As Integer = 0,
                              Optional flag As Integer = 0, Optional owner As Object = Nothing) Implements ITOPGUISelfSet.ShowGuiSet
            Dim conn = Mdl.GUISet.LocConn(env)
            Dim dt = conn.ExecuteTable("select FRepPage,FRepFld,FRepCap,FRepWid,FRepHide,FRepIndex,FRepSum from T_TblListTitle where FRepKey=@p0 order by FRepPage,FRepIndex",
                                       True, New Object() {CStr(FClassTypeID)})
            dt.AcceptChanges()
            Log.Write("guiset", String.Format("表格设置 {0}: {1} 列", FClassTypeID, dt.Rows.Count))
            Using f As New FrmGuiSet(FClassTypeID, dt)
                If f.ShowDialog() <> DialogResult.OK Then
                    Log.Write("guiset", "取消")
                    Return
                End If
            End Using
            Dim n = 0
            For Each r As DataRow In dt.Rows
                If r.RowState <> DataRowState.Modified Then Continue For
                n += conn.ExecuteNonQuery("update T_TblListTitle set FRepCap=@p0,FRepWid=@p1,FRepHide=@p2,FRepIndex=@p3,FRepSum=@p4 " &
                                          "where FRepKey=@p5 and FRepPage=@p6 and FRepFld=@p7",
                                          r("FRepCap"), r("FRepWid"), r("FRepHide"), r("FRepIndex"), r("FRepSum"),
                                          CStr(FClassTypeID), r("FRepPage"), r("FRepFld"))
            Next
            Log.Write("guiset", String.Format("表格设置 {0}: 保存 {1} 列", FClassTypeID, n))
        End Sub
    End Class

    ''' <summary>The self-settings window: the list's title rows, editable, with OK / Cancel.</summary>
    Public Class FrmGuiSet
        Inherits Form

        Public ReadOnly Grid As New DataGridView With {.Name = "grid", .Dock = DockStyle.Fill, .AllowUserToAddRows = False,
                                                        .AllowUserToDeleteRows = False, .RowHeadersVisible = False}
        Public ReadOnly btnOK As New Button With {.Name = "btnOK", .Text = "确定", .DialogResult = DialogResult.OK}
        Public ReadOnly btnCancel As New Button With {.Name = "btnCancel", .Text = "取消", .DialogResult = DialogResult.Cancel}

        Public Sub New(FClassTypeID As Integer, titles As DataTable)
            Text = "表格设置 - " & FClassTypeID
            StartPosition = FormStartPosition.CenterScreen
            Width = 640
            Height = 480
            Grid.DataSource = titles
            Dim bar As New FlowLayoutPanel With {.Dock = DockStyle.Bottom, .FlowDirection = FlowDirection.RightToLeft, .Height = 36}
            bar.Controls.Add(btnCancel)
            bar.Controls.Add(btnOK)
            Controls.Add(Grid)
            Controls.Add(bar)
            CancelButton = btnCancel
            AddHandler Grid.DataBindingComplete,
                Sub()
                    Dim caps = New Collections.Generic.Dictionary(Of String, String) From {
                        {"FRepPage", "页"}, {"FRepFld", "字段"}, {"FRepCap", "标题"}, {"FRepWid", "宽度(缇)"},
                        {"FRepHide", "隐藏"}, {"FRepIndex", "顺序"}, {"FRepSum", "合计"}}
                    For Each c As DataGridViewColumn In Grid.Columns
                        If caps.ContainsKey(c.DataPropertyName) Then c.HeaderText = caps(c.DataPropertyName)
                        c.ReadOnly = c.DataPropertyName = "FRepPage" OrElse c.DataPropertyName = "FRepFld"
                    Next
                End Sub
            AddHandler btnOK.Click, Sub()
                                        Grid.EndEdit()
                                        CType(BindingContext(titles), CurrencyManager).EndCurrentEdit()
                                    End Sub
        End Sub
    End Class

End Namespace
