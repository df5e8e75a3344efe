' PeldeLix skin editor, driven as the host drives it: AppPlugin.Show / ClientStartUp.
Imports System.IO
Imports PeldeLix

Public Class PeldeLixTests
    Implements IDisposable

    Private ReadOnly env As BFO.Env
    ''' <summary>
    ''' Theme files are written under the startup folder's Themes directory. The desktop shortcut is
    ''' the file the icon tests read.
    ''' </summary>
    Private ReadOnly themes As String = Path.Combine(Application.StartupPath, "Themes")
    Private ReadOnly shortcutFile As String = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.DesktopDirectory), "ERP V1.lnk")

    Public Sub New()
        env = HostEnvironment()
        ' Each test starts with no attachments, stored version 0, no Themes folder and no
        ' shortcut, so the file-existence checks reflect only that test.
        env.oConn.ExecuteNonQuery("delete from t_attachfile")
        SaveSetting("PeldeLix", "FrmSkin", "SkinVersion", "0")
        If Directory.Exists(themes) Then Directory.Delete(themes, True)
        If File.Exists(shortcutFile) Then File.Delete(shortcutFile)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        CloseAll()
    End Sub

    Private Shared Function PngFile(color As Color) As String
        ' The file is named by colour, so red, blue and green images are separate files.
        Dim p = Path.Combine(Path.GetTempPath(), $"skin_{color.Name}.png")
        Using bmp As New Bitmap(8, 8)
            Using g = Graphics.FromImage(bmp)
                g.Clear(color)
            End Using
            bmp.Save(p, Imaging.ImageFormat.Png)
        End Using
        Return p
    End Function

    ''' <summary>A 1x1 32-bit icon file.</summary>
    Private Shared Function IcoFile() As String
        ' The same fixed path and bytes are used on every call, so the ico test can compare the
        ' imported copy with a fresh call.
        Dim p = Path.Combine(Path.GetTempPath(), "skin.ico")
        Dim data As New List(Of Byte)
        data.AddRange({0, 0, 1, 0, 1, 0, 1, 1, 0, 0, 1, 0, 32, 0})
        data.AddRange(BitConverter.GetBytes(40 + 4 + 4))
        data.AddRange(BitConverter.GetBytes(22))
        data.AddRange(BitConverter.GetBytes(40)) : data.AddRange(BitConverter.GetBytes(1)) : data.AddRange(BitConverter.GetBytes(2))
        data.AddRange({1, 0, 32, 0}) : data.AddRange(New Byte(23) {})
        data.AddRange({0, 0, 255, 255}) : data.AddRange(New Byte(3) {})
        File.WriteAllBytes(p, data.ToArray)
        Return p
    End Function

    Private Function OpenEditor() As Form
        Dim plugin As New AppPlugin
        plugin.Show(env)
        ' Show opens the editor, and OpenForm finds the FrmSkin instance.
        Return OpenForm(Of FrmSkin)()
    End Function

    Private Shared Function Grid(f As Form) As DataGridView
        Return Ctl(Of DataGridView)(f, "vsContent")
    End Function

    Private Shared Sub SelectSlot(f As Form, index As Integer)
        Dim g = Grid(f)
        ' The row is found by its FIndex value rather than by position. Making its cell current
        ' drives the preview.
        Dim row = g.Rows.Cast(Of DataGridViewRow).First(Function(r) CInt(r.Cells("FIndex").Value) = index)
        g.CurrentCell = row.Cells("FIndex")
        Pump(20)
    End Sub

    Private Sub Import(f As Form, index As Integer, file As String)
        SelectSlot(f, index)
        ' The dialog answer is registered before mnuimport opens the file dialog.
        AnswerFileDialog(file)
        ClickTool(f, "mnuimport")
        Pump(50)
    End Sub

    Private Function Version() As String
        ' The FIndex 1 row's FDesc holds the skin version as text.
        Return CStr(env.oConn.ExecuteScalar("select FDesc from t_attachfile where FIndex=1"))
    End Function

    <Fact>
    Public Sub Open_lists_the_eleven_slots_and_previews_the_entered_row()
        Dim bytes = File.ReadAllBytes(PngFile(Color.Red))
        env.oConn.ExecuteNonQuery("insert into t_attachfile(FTypeID,FInterID,FIndex,FName,FDesc,FFile) values(1,0,3,'a.png','',@p0)", bytes)
        Dim f = OpenEditor()
        Dim g = Grid(f)
        ' All eleven slots 1 to 11 are listed even though only slot 3 has a stored row. Row 2 is
        ' slot 3.
        Assert.Equal(Enumerable.Range(1, 11), g.Rows.Cast(Of DataGridViewRow).Select(Function(r) CInt(r.Cells("FIndex").Value)))
        Assert.Equal("登录页背景", g.Rows(2).Cells("FName").Value)
        SelectSlot(f, 3)
        Assert.NotNull(Ctl(Of PictureBox)(f, "pic_Preview").Image)
        SelectSlot(f, 4)
        Assert.Null(Ctl(Of PictureBox)(f, "pic_Preview").Image)
    End Sub

    <Fact>
    Public Sub LoadData_places_rows_by_FIndex_and_lists_unknown_indexes_after_the_slots()
        ' One stored version, one FIndex 12 row beyond the slots, and one FTypeID 2 row. Twelve
        ' rows result: the type 2 row is not listed, and the extra row follows the slots.
        env.oConn.ExecuteNonQuery("insert into t_attachfile(FTypeID,FInterID,FIndex,FName,FDesc) values(1,0,1,'v','7'),(1,0,12,'extra','x'),(2,0,3,'other skin','')")
        Dim g = Grid(OpenEditor())
        Assert.Equal(12, g.Rows.Count)
        Assert.Equal("7", g.Rows(0).Cells("FDesc").Value)
        Assert.Equal(12, CInt(g.Rows(11).Cells("FIndex").Value))
        Assert.Equal("extra", g.Rows(11).Cells("FName").Value)
    End Sub

    <Fact>
    Public Sub Import_png_stores_the_file_and_raises_the_version()
        Dim f = OpenEditor()
        Import(f, 5, PngFile(Color.Blue))
        ' count(*) comes back as a Long, hence 1L.
        Assert.Equal(1L, env.oConn.ExecuteScalar("select count(*) from t_attachfile where FIndex=5 and FFile is not null"))
        ' An import raises the version from none to 1.
        Assert.Equal("1", Version())
        Assert.NotNull(Ctl(Of PictureBox)(f, "pic_Preview").Image)
    End Sub

    <Fact>
    Public Sub Import_ico_into_slot_2_writes_desktop_ico_and_the_shortcut()
        Dim f = OpenEditor()
        Import(f, 2, IcoFile())
        ' An icon in slot 2 is copied to Themes\desktop.ico, and the shortcut's IconLocation
        ' points at it.
        Dim ico = Path.Combine(My.Application.Info.DirectoryPath, "Themes", "desktop.ico")
        Assert.Equal(File.ReadAllBytes(IcoFile()), File.ReadAllBytes(ico))
        Assert.Contains("IconLocation=" & ico, File.ReadAllText(shortcutFile))
        Assert.Equal("1", Version())
    End Sub

    <Fact>
    Public Sub Clear_deletes_the_file_and_keeps_the_empty_slot_and_the_version()
        Dim f = OpenEditor()
        Import(f, 3, PngFile(Color.Green))
        SelectSlot(f, 3)
        ClickTool(f, "mnudelete")
        ' Clearing deletes the slot's row, but the slot stays listed and the version stays at the
        ' import's 1.
        Assert.Equal(0L, env.oConn.ExecuteScalar("select count(*) from t_attachfile where FIndex=3"))
        Assert.Equal(11, Grid(f).Rows.Count)
        Assert.Equal("1", Version())
    End Sub

    <Fact>
    Public Sub Refresh_reloads_from_the_database_and_exit_closes()
        Dim f = OpenEditor()
        ' The row is inserted after the editor opened, so only mnurefresh can show it.
        env.oConn.ExecuteNonQuery("insert into t_attachfile(FTypeID,FInterID,FIndex,FName,FDesc) values(1,0,1,'v','5')")
        ClickTool(f, "mnurefresh")
        Assert.Equal("5", Grid(f).Rows(0).Cells("FDesc").Value)
        ClickTool(f, "mnuexit")
        Pump(50)
        Assert.Null(OpenForm(Of FrmSkin)())
    End Sub

    <Fact>
    Public Sub Publish_raises_the_version_and_writes_the_theme_files()
        Dim f = OpenEditor()
        Import(f, 3, PngFile(Color.Red))
        Import(f, 7, PngFile(Color.Blue))
        ClickTool(f, "mnuStart")
        ' Each import raises the version and so does publishing: 1, 2, then 3. Slot 3 is written
        ' as TOPLOGIN.png and slot 7 as WEBLogo.png, and the local SkinVersion setting follows.
        Assert.Equal("3", Version())
        Assert.True(File.Exists(Path.Combine(themes, "TOPLOGIN.png")))
        Assert.True(File.Exists(Path.Combine(themes, "WEBLogo.png")))
        Assert.Equal("3", GetSetting("PeldeLix", "FrmSkin", "SkinVersion"))
        ' a slot cleared before the next version loses its file
        SelectSlot(f, 7)
        ClickTool(f, "mnudelete")
        ClickTool(f, "mnuStart")
        Assert.True(File.Exists(Path.Combine(themes, "TOPLOGIN.png")))
        Assert.False(File.Exists(Path.Combine(themes, "WEBLogo.png")))
    End Sub

    <Fact>
    Public Sub Cancel_sets_version_0_deletes_every_theme_file_and_rebuilds_the_shortcut()
        Dim f = OpenEditor()
        Import(f, 3, PngFile(Color.Red))
        Import(f, 7, PngFile(Color.Blue))
        ClickTool(f, "mnuStart")
        ' Cancelling sets the version to 0, removes the theme files and points the shortcut back
        ' at the executable.
        ClickTool(f, "mnuCancel")
        Assert.Equal("0", Version())
        Assert.False(File.Exists(Path.Combine(themes, "TOPLOGIN.png")))
        Assert.False(File.Exists(Path.Combine(themes, "WEBLogo.png")))
        Assert.Contains("IconLocation=" & Application.ExecutablePath, File.ReadAllText(shortcutFile))
    End Sub

    <Fact>
    Public Sub Startup_sync_applies_a_published_version_only_when_it_differs()
        ' Published version 4 with a file in slot 4. The local setting of 4 matches, so startup
        ' writes nothing.
        env.oConn.ExecuteNonQuery("insert into t_attachfile(FTypeID,FInterID,FIndex,FName,FDesc) values(1,0,1,'v','4')")
        env.oConn.ExecuteNonQuery("insert into t_attachfile(FTypeID,FInterID,FIndex,FName,FDesc,FFile) values(1,0,4,'l.png','',@p0)", File.ReadAllBytes(PngFile(Color.Red)))
        SaveSetting("PeldeLix", "FrmSkin", "SkinVersion", "4")
        Dim plugin As New AppPlugin
        plugin.ClientStartUp(env)
        Assert.False(File.Exists(Path.Combine(themes, "TITLE_LEFT.png")))

        ' A local version of 2 differs from 4, so startup writes slot 4 as TITLE_LEFT.png and
        ' stores 4 locally.
        SaveSetting("PeldeLix", "FrmSkin", "SkinVersion", "2")
        plugin.ClientStartUp(env)
        Assert.True(File.Exists(Path.Combine(themes, "TITLE_LEFT.png")))
        Assert.Equal("4", GetSetting("PeldeLix", "FrmSkin", "SkinVersion"))
    End Sub

    <Fact>
    Public Sub Version_bump_counts_a_missing_or_text_version_as_0()
        ' The text version 'abc' counts as 0, so one import gives 1. The FIndex 1 row is updated
        ' in place, not duplicated.
        env.oConn.ExecuteNonQuery("insert into t_attachfile(FTypeID,FInterID,FIndex,FName,FDesc) values(1,0,1,'v','abc')")
        Dim f = OpenEditor()
        Import(f, 6, PngFile(Color.Red))
        Assert.Equal("1", Version())
        Assert.Equal(1L, env.oConn.ExecuteScalar("select count(*) from t_attachfile where FIndex=1"))
    End Sub

End Class
