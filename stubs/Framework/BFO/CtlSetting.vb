' Stand-in for the host framework's CtlSetting: remembers, per form, the state the user gave some of
' its controls (a menu item's Checked, a split container's splitter) in a settings file
' (ApplicationData/BFO/CtlSetting/<form class>.txt, one "name=value" a line), and restores it.
Namespace BFO

    Public Class CtlSetting
        Private ReadOnly m_Form As Form
        Private ReadOnly m_Items As New List(Of Object)
        Private ReadOnly m_Values As New Collections.Generic.Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)

        Private Sub New(form As Form)
            m_Form = form
            Dim p = FilePath()
            If IO.File.Exists(p) Then
                For Each line In IO.File.ReadAllLines(p)
                    Dim i = line.IndexOf("="c)
                    If i > 0 Then m_Values(line.Substring(0, i)) = line.Substring(i + 1)
                Next
            End If
        End Sub

        ''' <summary>The settings of the form; each item given gets its saved state back and is saved by Save.</summary>
        Public Shared Function Load(form As Form, ParamArray items() As Object) As CtlSetting
            Dim s As New CtlSetting(form)
            For Each item In items
                s.Add(item)
            Next
            Return s
        End Function

        ''' <summary>Adds more items (restored now, saved by Save).</summary>
        Public Sub Load(ParamArray items() As ToolStripItem)
            For Each item In items
                Add(item)
            Next
        End Sub

        ''' <summary>Writes the state of every item to the form's settings file.</summary>
        Public Sub Save()
            For Each item In m_Items
                Dim v = ValueOf(item)
                If v IsNot Nothing Then m_Values(NameOf_(item)) = v
            Next
            Dim p = FilePath()
            IO.Directory.CreateDirectory(IO.Path.GetDirectoryName(p))
            IO.File.WriteAllLines(p, m_Values.Select(Function(kv) kv.Key & "=" & kv.Value))
        End Sub

        Private Sub Add(item As Object)
            If item Is Nothing Then Return
            m_Items.Add(item)
            Dim v As String = Nothing
            If Not m_Values.TryGetValue(NameOf_(item), v) Then Return
            If TypeOf item Is ToolStripMenuItem Then
                CType(item, ToolStripMenuItem).Checked = (v = "1")
            ElseIf TypeOf item Is SplitContainer Then
                Dim sc = CType(item, SplitContainer)
                Dim d = InputUtil.ToInt(v)
                If d > 0 Then
                    Try
                        sc.SplitterDistance = d
                    Catch ex As InvalidOperationException
                    Catch ex As ArgumentOutOfRangeException
                    End Try
                End If
            End If
        End Sub

        Private Shared Function ValueOf(item As Object) As String
            If TypeOf item Is ToolStripMenuItem Then Return If(CType(item, ToolStripMenuItem).Checked, "1", "0")
            If TypeOf item Is SplitContainer Then Return CStr(CType(item, SplitContainer).SplitterDistance)
            Return Nothing
        End Function

        Private Shared Function NameOf_(item As Object) As String
            If TypeOf item Is ToolStripItem Then Return CType(item, ToolStripItem).Name
            If TypeOf item Is Control Then Return CType(item, Control).Name
            Return item.ToString
        End Function

        Private Function FilePath() As String
            Return IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), "BFO", "CtlSetting",
                                   m_Form.GetType().FullName & ".txt")
        End Function
    End Class

End Namespace
