' Test helpers: the host's environment, the plug-ins' windows and their controls, and answers to
' modal dialogs (a WinForms timer that finds the open dialog and acts on it).
Imports System.Globalization

Public Module Ui

    ''' <summary>The environment as the host stand-in builds it, in the users' culture.</summary>
    Public Function HostEnvironment(Optional customer As String = Nothing) As BFO.Env
        Threading.Thread.CurrentThread.CurrentCulture = CultureInfo.GetCultureInfo("zh-CN")
        Application.SetUnhandledExceptionMode(UnhandledExceptionMode.ThrowException)
        Return Host.HostEnv.Create(Nothing, customer)
    End Function

    Public Function OpenForm(Of T As Form)() As T
        Application.DoEvents()
        Return Application.OpenForms.OfType(Of T)().LastOrDefault()
    End Function

    Public Function Ctl(Of T As Control)(parent As Control, name As String) As T
        Return DirectCast(parent.Controls.Find(name, True).First(), T)
    End Function

    ''' <summary>A toolbar item by name, in any ToolStrip of the form.</summary>
    Public Function Tool(form As Form, name As String) As ToolStripItem
        For Each ts In AllControls(form).OfType(Of ToolStrip)()
            Dim found = ts.Items.Find(name, True)
            If found.Length > 0 Then Return found(0)
        Next
        Throw New ArgumentException("no tool " & name)
    End Function

    Public Function AllControls(parent As Control) As IEnumerable(Of Control)
        Dim list As New List(Of Control)
        For Each c As Control In parent.Controls
            list.Add(c)
            list.AddRange(AllControls(c))
        Next
        Return list
    End Function

    ''' <summary>Clicks a toolbar item as a user does: the item's Click, then its ToolStrip's ItemClicked.</summary>
    Public Sub ClickTool(form As Form, name As String)
        Dim item = Tool(form, name)
        Dim onItemClicked = GetType(ToolStrip).GetMethod("OnItemClicked", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic)
        item.PerformClick()
        onItemClicked.Invoke(item.Owner, {New ToolStripItemClickedEventArgs(item)})
        Pump(20)
    End Sub

    ''' <summary>Runs act on the next modal dialog that opens while the caller's code runs.</summary>
    Public Sub AnswerDialog(act As Action(Of Form))
        Dim t As New Timer With {.Interval = 200}
        Dim before = Application.OpenForms.Cast(Of Form).ToList()
        AddHandler t.Tick, Sub()
                               Dim dlg = Application.OpenForms.Cast(Of Form).FirstOrDefault(Function(f) f.Modal AndAlso Not before.Contains(f))
                               If dlg IsNot Nothing Then
                                   t.Stop()
                                   t.Dispose()
                                   act(dlg)
                               End If
                           End Sub
        t.Start()
    End Sub

    ''' <summary>Answers a file dialog with a path.</summary>
    Public Sub AnswerFileDialog(path As String)
        AnswerDialog(Sub(dlg)
                         Dim box = AllControls(dlg).OfType(Of ComboBox)().First(Function(c) c.DropDownStyle = ComboBoxStyle.DropDown)
                         box.Text = path
                         AllControls(dlg).OfType(Of Button)().First(Function(b) b.Text.Contains("Open") OrElse b.Text.Contains("打开")).PerformClick()
                     End Sub)
    End Sub

    ''' <summary>Lets the message loop run for a moment (toasts, timers).</summary>
    Public Sub Pump(Optional ms As Integer = 100)
        Dim until = DateTime.Now.AddMilliseconds(ms)
        Do
            Application.DoEvents()
            Threading.Thread.Sleep(10)
        Loop While DateTime.Now < until
    End Sub

    Public Sub CloseAll()
        For Each f In Application.OpenForms.Cast(Of Form).ToList()
            f.Close()
        Next
        Pump(50)
    End Sub

End Module
