' Stand-in for the host framework's ControlUtil: tells event handlers whether a form is still being
' built (its change events are then ignored) and which tool-strip clicks only open a menu.
Namespace BFO

    Public NotInheritable Class ControlUtil

        Private Shared ReadOnly s_Loaded As New Runtime.CompilerServices.ConditionalWeakTable(Of Form, Object)

        Private Sub New()
        End Sub

        ''' <summary>Called from the form's Load: from now on its change events are real user changes.</summary>
        Public Shared Sub InitForm(form As Form)
            If form Is Nothing Then Return
            s_Loaded.Remove(form)
            s_Loaded.Add(form, True)
        End Sub

        ''' <summary>True while the form has not finished loading (InitForm not yet called) or is closing down.</summary>
        Public Shared Function IsFormIgnoreChange(form As Form) As Boolean
            If form Is Nothing OrElse form.IsDisposed OrElse form.Disposing Then Return True
            Dim v As Object = Nothing
            Return Not s_Loaded.TryGetValue(form, v)
        End Function

        ''' <summary>True for a click that only opens a drop-down, hits a separator or a disabled item
        ''' (a split button's own part is a click).</summary>
        Public Shared Function IsMenuIgnoreItemClicked(e As ToolStripItemClickedEventArgs) As Boolean
            Dim item = If(e Is Nothing, Nothing, e.ClickedItem)
            If item Is Nothing OrElse TypeOf item Is ToolStripSeparator OrElse Not item.Enabled Then Return True
            Dim dd = TryCast(item, ToolStripDropDownItem)
            Return dd IsNot Nothing AndAlso dd.HasDropDownItems AndAlso Not TypeOf item Is ToolStripSplitButton
        End Function
    End Class

    ''' <summary>Stand-in for the host's twip conversions (1440 twips to the inch, 96 pixels to the inch).</summary>
    Public NotInheritable Class Twip
        Private Sub New()
        End Sub

        Public Shared Function ToPixel(twips As Integer) As Integer
            Return CInt(Math.Round(twips * 96.0 / 1440.0))
        End Function
    End Class

    ''' <summary>Stand-in for the host's ThreadUtil: runs work on a control's UI thread, or later.</summary>
    Public NotInheritable Class ThreadUtil
        Private Sub New()
        End Sub

        ''' <summary>Runs the action on the thread that owns the control (at once when already on it).</summary>
        Public Shared Sub Invoke(ctrl As Control, action As Action)
            If ctrl IsNot Nothing AndAlso ctrl.IsHandleCreated AndAlso ctrl.InvokeRequired Then
                ctrl.Invoke(action)
            Else
                action()
            End If
        End Sub

        ''' <summary>Runs the action once, ms milliseconds from now, on the current UI thread.</summary>
        Public Shared Sub InvokeDelay(action As Action, ms As Integer)
            Dim t As New Timer With {.Interval = Math.Max(ms, 1)}
            AddHandler t.Tick, Sub()
                                   t.Stop()
                                   t.Dispose()
                                   action()
                               End Sub
            t.Start()
        End Sub
    End Class

    ''' <summary>Stand-in for the host's KeyUtil: key filters for text boxes.</summary>
    Public NotInheritable Class KeyUtil
        Private Sub New()
        End Sub

        ''' <summary>True when the key may go into a box holding a decimal number (digits, one point, a leading minus, control keys).</summary>
        Public Shared Function KeyPressOnlyFloat(tb As TextBox, e As KeyPressEventArgs) As Boolean
            Dim c = e.KeyChar
            If Char.IsControl(c) OrElse Char.IsDigit(c) Then Return True
            Dim rest = tb.Text.Remove(tb.SelectionStart, tb.SelectionLength)
            If c = "."c Then Return Not rest.Contains(".")
            If c = "-"c Then Return tb.SelectionStart = 0 AndAlso Not rest.Contains("-")
            Return False
        End Function
    End Class

    ''' <summary>Stand-in for the host's MathUtil.</summary>
    Public NotInheritable Class MathUtil
        Private Sub New()
        End Sub

        ''' <summary>The byte as two hex digits, e.g. 10 gives "0A".</summary>
        Public Shared Function DecToHex(b As Byte) As String
            Return b.ToString("X2")
        End Function
    End Class

    ''' <summary>Stand-in for the host's NetLocal: facts about this machine.</summary>
    Public Class NetLocal
        Public Function GetMachineName() As String
            Return Environment.MachineName
        End Function
    End Class

    ''' <summary>Stand-in for the host's ErrUtil: reports a VB error with its line.</summary>
    Public NotInheritable Class ErrUtil
        Private Sub New()
        End Sub

        Public Shared Sub MsgBoxAndLine(err As ErrObject, description As String)
            Dim text = description & If(err IsNot Nothing AndAlso err.Erl > 0, " (行 " & err.Erl & ")", "")
            Log.Write("error", text)
            System.Windows.Forms.MessageBox.Show(text, "错误", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Sub
    End Class

    ''' <summary>Stand-in for the host's system-parameter reader: the parameters the host loaded (key to text).</summary>
    Public Class BaseSysICProp
        Private ReadOnly m_Dict As Dictionary

        Public Sub New(dict As Dictionary)
            m_Dict = If(dict, New Dictionary)
        End Sub

        Default Public Property Item(key As String) As Object
            Get
                Return m_Dict(key)
            End Get
            Set(value As Object)
                m_Dict(key) = value
            End Set
        End Property
    End Class

End Namespace

Namespace BFO.Ex

    ''' <summary>An error meant for the user (shown as its message, not as a crash).</summary>
    Public Class CustomerException
        Inherits Exception

        ''' <summary>logIt (whether the host also logs it) does not change how the message is shown.</summary>
        Public Sub New(message As String, Optional logIt As Boolean = False)
            MyBase.New(message)
        End Sub
    End Class

End Namespace
