' Test helpers: the host's environment, the plug-ins' windows and their controls, and answers to
' modal dialogs (a WinForms timer that finds the open dialog and acts on it).
Imports System.Globalization

Public Module Ui

    ''' <summary>The environment as the host stand-in builds it, in the users' culture.</summary>
    Public Function HostEnvironment(Optional customer As String = Nothing) As BFO.Env
        Threading.Thread.CurrentThread.CurrentCulture = CultureInfo.GetCultureInfo("zh-CN")
        Application.SetUnhandledExceptionMode(UnhandledExceptionMode.ThrowException)
        ' Each test starts as a new host process does: the previous environment's connection is
        ' closed and the plug-in's process-wide state (compat mode, customer hook, the named steps
        ' 包装/品检/入库 the hooks cache) is cleared.
        If BFO.Env.Current IsNot Nothing Then BFO.Env.Current.oConn.Close()
        Dim flags = Reflection.BindingFlags.Static Or Reflection.BindingFlags.Public Or Reflection.BindingFlags.NonPublic
        Type.GetType("PrileRia.MdlMain, PrileRia").GetField("RightIsCompat", flags).SetValue(Nothing, False)
        Type.GetType("PrileRia.SubFunc, PrileRia").GetField("g_TOPExFunc_SubFunc", flags).SetValue(Nothing, Nothing)
        For Each name In {"_bz", "_pj", "_rk"}
            Type.GetType("PrileRia.Tbl.T_ICItem, PrileRia").GetField(name, flags).SetValue(Nothing, Nothing)
        Next
        Return Host.HostEnv.Create(Nothing, customer)
    End Function

    Public Function OpenForm(Of T As Form)() As T
        Application.DoEvents()
        Return Application.OpenForms.OfType(Of T)().LastOrDefault()
    End Function

    Public Function Ctl(Of T As Control)(parent As Control, name As String) As T
        Return DirectCast(parent.Controls.Find(name, True).First(), T)
    End Function

    ''' <summary>A toolbar or menu item by name, in any ToolStrip of the form, drop-downs included.</summary>
    Public Function Tool(form As Form, name As String) As ToolStripItem
        For Each ts In AllControls(form).OfType(Of ToolStrip)()
            Dim found = FindItem(ts.Items, name)
            If found IsNot Nothing Then Return found
        Next
        Throw New ArgumentException("no tool " & name)
    End Function

    Private Function FindItem(items As ToolStripItemCollection, name As String) As ToolStripItem
        For Each it As ToolStripItem In items
            If it.Name = name Then Return it
            Dim dd = TryCast(it, ToolStripDropDownItem)
            Dim found = If(dd Is Nothing, Nothing, FindItem(dd.DropDownItems, name))
            If found IsNot Nothing Then Return found
        Next
        Return Nothing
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

    Private Const AnyMember As Reflection.BindingFlags = Reflection.BindingFlags.Instance Or Reflection.BindingFlags.Static Or
        Reflection.BindingFlags.Public Or Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.FlattenHierarchy

    ''' <summary>A field or property of a plug-in object, public or not (the forms are Friend classes).</summary>
    Public Function Member(obj As Object, name As String) As Object
        Dim t = obj.GetType()
        Do While t IsNot Nothing
            Dim f = t.GetField(name, AnyMember)
            If f IsNot Nothing Then Return f.GetValue(obj)
            Dim p = t.GetProperty(name, AnyMember)
            If p IsNot Nothing Then Return p.GetValue(obj)
            t = t.BaseType
        Loop
        Throw New MissingMemberException(obj.GetType.Name, name)
    End Function

    ''' <summary>Calls a method of a plug-in object, public or not, by name and argument count.</summary>
    Public Function CallMethod(obj As Object, name As String, ParamArray args As Object()) As Object
        Dim t = obj.GetType()
        Do While t IsNot Nothing
            For Each m In t.GetMethods(AnyMember)
                If m.Name = name AndAlso m.GetParameters().Length = args.Length Then Return m.Invoke(obj, args)
            Next
            t = t.BaseType
        Loop
        Throw New MissingMethodException(obj.GetType.Name, name)
    End Function

    ''' <summary>A key pressed in a control as a user does: KeyDown, KeyPress (Enter, Escape), KeyUp.</summary>
    Public Sub PressKey(c As Control, key As Keys)
        Dim e As New KeyEventArgs(key)
        CallMethod(c, "OnKeyDown", e)
        If Not e.SuppressKeyPress Then
            Dim ch = If(key = Keys.Enter, ChrW(13), If(key = Keys.Escape, ChrW(27), ChrW(0)))
            If ch <> ChrW(0) Then CallMethod(c, "OnKeyPress", New KeyPressEventArgs(ch))
        End If
        CallMethod(c, "OnKeyUp", New KeyEventArgs(key))
        Pump(20)
    End Sub

    ''' <summary>Types text into a box and presses Enter.</summary>
    Public Sub Scan(box As TextBox, text As String)
        box.Focus()
        box.Text = text
        PressKey(box, Keys.Enter)
    End Sub

    ''' <summary>A mouse click on a grid cell (DataGridView or the spread stand-in), 0-based DataGridView indexes.</summary>
    Public Sub ClickCell(grid As DataGridView, colIndex As Integer, rowIndex As Integer, Optional doubleClick As Boolean = False)
        Dim r = grid.GetCellDisplayRectangle(colIndex, rowIndex, False)
        Dim e As New MouseEventArgs(MouseButtons.Left, If(doubleClick, 2, 1), r.X + r.Width \ 2, r.Y + r.Height \ 2, 0)
        CallMethod(grid, "OnMouseDown", e)
        CallMethod(grid, "OnMouseUp", e)
        CallMethod(grid, "OnMouseClick", e)
        If doubleClick Then CallMethod(grid, "OnMouseDoubleClick", e)
        Pump(20)
    End Sub

End Module
