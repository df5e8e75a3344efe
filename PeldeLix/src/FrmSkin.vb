' Manages a versioned set of skin images kept as attachment rows that share one template's FTypeID
' and FInterID, one slot per FIndex. InitData builds the grid and LoadData merges the stored rows
' into a fixed list of slots; slot 1 holds a version counter in FDesc instead of a file. Import
' and delete act on the selected grid row, each import raises the counter through UpdateVersion,
' and the start button also pushes the new version to this client. ClientUpdateData compares the
' stored version with one saved in the user's settings and, when they differ, clears the local
' theme files, writes them again from the database and refreshes the desktop shortcut. InitData
' must run before the grid actions because it sets m_Template; ClientUpdateData called with -1
' sets it itself.
Imports BFO
Imports System.IO

Public Class FrmSkin

    Public m_FClassTypeID As Integer
    ''' <summary>
    ''' Supplies FTypeID and FInterID to every query and every attachment object here; set by
    ''' InitData and by ClientUpdateData when it is called with -1.
    ''' </summary>
    Dim m_Template As Tbl.T_AttachFile
    Dim m_LastDate As DateTime

    ''' <summary>
    ''' Each value equals the FIndex stored in the table, and LoadData uses value minus one as an
    ''' index into its slot list, so values 1 to 11 must stay contiguous and in the same order as
    ''' that list. None (0) marks any FIndex that matches no slot.
    ''' </summary>
    Private Enum EType As Integer
        None = 0
        Version = 1
        桌面快捷方式 = 2
        登录页背景 = 3
        主页顶部左上图 = 4
        主页顶部中间图 = 5
        主页顶部右上图 = 6
        网页版Logo = 7
        登录页左侧商标 = 8
        登录页左侧欢迎图 = 9
        登录页左下二维码 = 10
        主页左边顶部图 = 11
    End Enum

    ''' <summary>
    ''' One fixed slot: size becomes the FDesc cell (a size hint, or the stored counter for
    ''' Version), and row holds the stored data for the slot, or Nothing when none exists.
    ''' </summary>
    Private Class SItem
        Friend type As EType
        Friend size As String
        Friend row As DataRow
        Sub New(type As EType, size As String)
            Me.type = type
            Me.size = size
        End Sub
    End Class


    ''' <summary>
    ''' The template has to be set first because LoadData's query reads its IDs, and the columns
    ''' have to exist before LoadData fills the grid.
    ''' </summary>
    Public Sub InitData()
        m_Template = New Tbl.T_AttachFile.TemplateSkin
        InitEntry()
        LoadData()
    End Sub

    Private Sub InitEntry()
        Dim list As New List(Of Tbl.T_TblListTitle)
        list.Add(New Tbl.T_TblListTitle("FID", "内码", 3, 0, True, 0))
        list.Add(New Tbl.T_TblListTitle("FIndex", "序号", 3, 0, False, 0))
        list.Add(New Tbl.T_TblListTitle("FName", "文件名称", 200, 200, False, 0))
        list.Add(New Tbl.T_TblListTitle("FDesc", "尺寸", 200, 0, False, 0))
        list.Add(New Tbl.T_TblListTitle("FDate", "修改时间", 135, 0, False, 0))
        ' FFile is not in LoadData's query, so this hidden column starts empty and serves as a
        ' per-row cache that LoadRowFile and ImportData fill with file bytes.
        list.Add(New Tbl.T_TblListTitle("FFile", "文件", 128, 0, True, 0))

        vsContent.Columns.Clear()
        vsContent.ColumnHeadersDefaultCellStyle.WrapMode = DataGridViewTriState.[False]
        For i As Integer = 0 To list.Count - 1
            Dim oRowAtt As Tbl.T_TblListTitle = list(i)
            Dim col As New DataGridViewTextBoxColumn()
            col.Name = oRowAtt.FRepFld
            col.DataPropertyName = oRowAtt.FRepFld
            col.HeaderText = oRowAtt.FRepCap
            Select Case oRowAtt.FRepType
                Case 3 '整数
                    col.ValueType = GetType(Integer)
                ' Date columns always get width 102, whatever width was passed in.
                Case 135 '日期 
                    col.ValueType = GetType(DateTime)
                    oRowAtt.FRepWid = 102
                Case Else
                    col.ValueType = GetType(String)
            End Select
            ' A visible column with width 0 sizes itself to its displayed cells instead.
            If oRowAtt.FRepHide = 0 Then '显示
                If oRowAtt.FRepWid > 0 Then
                    col.Width = oRowAtt.FRepWid  '直接使用设定的宽度
                Else
                    col.AutoSizeMode = DataGridViewAutoSizeColumnMode.DisplayedCells
                End If
            Else '隐藏列
                col.Visible = False
            End If
            vsContent.Columns.Add(col)
        Next
        DBGridUtil.ShowRowHeader(vsContent)
    End Sub

    ''' <summary>
    ''' Rebuilds the grid: stored rows whose FIndex matches a slot are moved into the slot list,
    ''' then every slot is put back at the top in enum order, and rows with unknown FIndex values
    ''' stay below them.
    ''' </summary>
    Private Sub LoadData()
        vsContent.Rows.Clear()
        Dim sql = $"
            select FID,FIndex,FName,FDesc,FDate
              from t_attachfile where FTypeID={m_Template.FTypeID} and FInterID={m_Template.FInterID} order by FIndex"
        Dim dt = DBUtil.GetDataTable(AppPlugin.m_oConn, sql)

        Dim listTitle As New List(Of SItem) From {
            New SItem(EType.Version, ""),
            New SItem(EType.桌面快捷方式, "ico文件，内含多个尺寸"),
            New SItem(EType.登录页背景, "w560 * h376"),
            New SItem(EType.主页顶部左上图, "w373 * h70"),
            New SItem(EType.主页顶部中间图, "w3 * h70"),
            New SItem(EType.主页顶部右上图, "w150 * h70"),
            New SItem(EType.网页版Logo, "w47 * h47"),
            New SItem(EType.登录页左侧商标, "w171 * h38"),
            New SItem(EType.登录页左侧欢迎图, "w163 * h167"),
            New SItem(EType.登录页左下二维码, "w100 * h100"),
            New SItem(EType.主页左边顶部图, "w48 * h48")
        }

        ' The loop runs backwards because rows are removed by position; going forward would skip
        ' the row after each removal. The values are copied into a fresh row so the slot keeps
        ' them once the original is removed.
        For i = dt.Rows.Count - 1 To 0 Step -1
            Dim row = dt.Rows(i)
            Dim FIndex = IntD(row, "FIndex")
            Dim itemType = ValueOf(FIndex)
            If itemType <> EType.None Then
                If itemType = EType.Version Then
                    ' The stored counter replaces the empty size hint so the overwrite of FDesc
                    ' below keeps it; a stored FDesc of "7" shows as 7.
                    listTitle(FIndex - 1).size = TxtD(row, "FDesc")
                End If
                Dim rowNew = dt.NewRow
                For Each col As DataColumn In dt.Columns
                    rowNew(col) = row(col)
                Next
                ' If two stored rows share an FIndex, the one earlier in the result wins, because
                ' the backward walk assigns it last.
                listTitle(FIndex - 1).row = rowNew
                dt.Rows.RemoveAt(i)
            End If
        Next

        ' Walking backward and inserting at position 0 leaves the slots in ascending order: slot
        ' 11 goes in first and ends up last. A slot with no stored row gets a placeholder with FID
        ' 0, which LoadRowFile and DeleteLine treat as having no file.
        For i = listTitle.Count - 1 To 0 Step -1
            Dim item = listTitle(i)
            Dim row = item.row
            If row Is Nothing Then
                row = dt.NewRow
                row("FID") = 0
                row("FIndex") = CInt(item.type)
                row("FName") = item.type.ToString
                row("FDesc") = item.size
            Else
                ' FName is always replaced by the slot's enum name, so the grid shows the slot
                ' rather than the uploaded file name.
                row("FName") = item.type.ToString
                row("FDesc") = item.size
            End If
            dt.Rows.InsertAt(row, 0)
        Next

        DBGridUtil.SetRowsData(vsContent, dt)
        LoadData_Preview()
    End Sub

    ''' <summary>
    ''' -1 means the current row. RowEnter passes its index explicitly because the current row may
    ''' not have changed yet when that event fires.
    ''' </summary>
    Private Sub LoadData_Preview(Optional rowIndex As Integer = -1)
        Dim row As DataGridViewRow
        If rowIndex = -1 Then
            row = vsContent.CurrentRow
        Else
            row = vsContent.Rows(rowIndex)
        End If

        If row IsNot Nothing Then
            Dim bytes = LoadRowFile(row)
            ' The previous image is disposed before it is replaced so its resources are not held.
            If pic_Preview.Image IsNot Nothing Then pic_Preview.Image.Dispose()
            If bytes Is Nothing Then
                pic_Preview.Image = Nothing
            Else
                pic_Preview.Image = StreamUtil.BytesToImage(bytes, Nothing)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Returns Nothing for the Version slot, for placeholders and when a load fails. The database
    ''' is read only when the row is stored (FID &gt; 0) and the cache is empty, and the bytes are
    ''' written back to the FFile cell so later previews of that row skip the query.
    ''' </summary>
    Private Function LoadRowFile(row As DataGridViewRow) As Byte()
        Dim FIndex As Integer = row.Cells("FIndex").Value
        If FIndex = EType.Version Then Return Nothing

        Dim FID As Integer = row.Cells("FID").Value
        Dim bytes As Byte() = row.Cells("FFile").Value
        If FID > 0 AndAlso bytes Is Nothing Then
            Dim attachFile = New Tbl.T_AttachFile(m_Template.FTypeID, m_Template.FInterID, FIndex)
            attachFile.FID = FID
            If attachFile.LoadFile(AppPlugin.m_oConn) Then
                bytes = attachFile.FFile
                row.Cells("FFile").Value = bytes
            End If
        End If
        Return bytes
    End Function

    ''' <summary>
    ''' Returns the enum value only if it is defined; for example 12 or 0 gives None, so such a row
    ''' stays among the extra rows in LoadData.
    ''' </summary>
    Private Function ValueOf(FIndex As Integer) As EType
        For Each v As EType In [Enum].GetValues(GetType(EType))
            If FIndex = v Then Return v
        Next
        Return EType.None
    End Function


    ''' <summary>
    ''' Linear search by FIndex over the grid; returns Nothing when no row has that slot.
    ''' </summary>
    Private Function GetGridRow(type As EType) As DataGridViewRow
        For Each row As DataGridViewRow In vsContent.Rows
            If CInt(row.Cells("FIndex").Value) = type Then
                Return row
            End If
        Next
        Return Nothing
    End Function

    Private Sub ToolStrip1_ItemClicked(sender As Object, e As ToolStripItemClickedEventArgs) Handles ToolStrip1.ItemClicked
        CallButtonClick(e.ClickedItem)
    End Sub

    Private Sub CallButtonClick(tool As ToolStripItem)
        Select Case tool.Name
            Case mnudelete.Name
                DeleteLine()
            Case mnurefresh.Name
                LoadData()
            Case mnuimport.Name
                ImportData()
            Case mnuStart.Name
                ' Passing None makes UpdateVersion apply the new version to this client as well.
                UpdateVersion(EType.None)
                Toast.ShowSuccess("更新成功", 2000, True)
            Case mnuCancel.Name
                CancelVersion()
            Case mnuexit.Name
                Close()
        End Select
    End Sub

    ''' <summary>
    ''' Only a stored row is deleted; it stays in the grid as a placeholder once FID, FFile and
    ''' FDate are cleared. The counter is not changed here, so clients drop the file only after the
    ''' next version bump.
    ''' </summary>
    Private Sub DeleteLine()
        If vsContent.CurrentRow Is Nothing Then Return
        Dim row = vsContent.CurrentRow
        Dim FIndex As Integer = row.Cells("FIndex").Value
        If FIndex = EType.Version Then Return

        Dim FID As Integer = row.Cells("FID").Value
        If FID > 0 Then
            Dim n = AppPlugin.m_oConn.ExecuteNonQuery($"delete from t_attachfile where fid={FID}")
            If n > 0 Then
                row.Cells("FID").Value = 0
                row.Cells("FFile").Value = Nothing
                row.Cells("FDate").Value = Nothing
                LoadData_Preview()
                Return
            End If
        End If
        ' Reached for placeholders and when the delete affects no row.
        Toast.ShowInfo("没有数据", 3000, True)
    End Sub

    Private Sub ImportData()
        If vsContent.CurrentRow Is Nothing Then Return
        Dim row = vsContent.CurrentRow
        Dim FIndex As Integer = row.Cells("FIndex").Value
        If FIndex = EType.Version Then Return

        Dim FID As Integer = row.Cells("FID").Value
        Using dlg As New OpenFileDialog
            ' The 桌面快捷方式 slot takes an .ico file because it becomes desktop.ico and the shortcut
            ' icon; every other slot takes a .png.
            If FIndex = EType.桌面快捷方式 Then
                dlg.Filter = "图标(*.ico)|*.ico"
            Else
                dlg.Filter = "图片(*.png)|*.png"
            End If
            If dlg.ShowDialog() = DialogResult.OK Then
                Dim attachFile = New Tbl.T_AttachFile(m_Template.FTypeID, m_Template.FInterID, FIndex)
                attachFile.FID = FID
                attachFile.FDesc = row.Cells("FDesc").Value
                ' After a successful upload the cells are filled from the attachment object, so
                ' the grid matches the stored row without a reload.
                If attachFile.UploadFile(AppPlugin.m_oConn, dlg.FileName) Then
                    FID = attachFile.FID
                    row.Cells("FID").Value = attachFile.FID
                    row.Cells("FDate").Value = attachFile.FDate
                    row.Cells("FFile").Value = attachFile.FFile
                    Toast.ShowSuccess("上传成功。", 2000, True)
                    ' Clearing the guard lets CreateShortcut run again for the new icon; without
                    ' it only the first icon import in this form would update the shortcut.
                    If FIndex = EType.桌面快捷方式 Then
                        isShortcut = False
                    End If
                    ' Every slot raises the counter, but only the 桌面快捷方式 slot also changes the
                    ' local shortcut.
                    UpdateVersion(FIndex)
                    LoadData_Preview()
                Else
                    Toast.ShowError("上传失败，请重新再试。", 5000, True)
                End If
            End If
        End Using
    End Sub

    Private Sub vsContent_RowEnter(sender As Object, e As DataGridViewCellEventArgs) Handles vsContent.RowEnter
        LoadData_Preview(e.RowIndex)
    End Sub

    ''' <summary>
    ''' The counter is read from the grid, not the database. Empty or non-numeric text parses to 0,
    ''' so the first bump gives 1, and "7" gives 8. The new value is saved through UploadOne and
    ''' then shown in the cell.
    ''' </summary>
    Private Sub UpdateVersion(type As EType)
        Dim verRow = GetGridRow(EType.Version)
        If verRow Is Nothing Then Return

        Dim ver As Integer
        Integer.TryParse(CStr(verRow.Cells("FDesc").Value), ver)
        ver += 1

        Dim attachFile = New Tbl.T_AttachFile(m_Template.FTypeID, m_Template.FInterID, EType.Version)
        attachFile.FDesc = ver
        attachFile.FName = CStr(verRow.Cells("FName").Value)
        attachFile.FDate = DateTime.Now
        attachFile.UploadOne(AppPlugin.m_oConn)

        verRow.Cells("FDesc").Value = ver

        If type = EType.None Then
            ClientUpdateData(ver)
        ElseIf type = EType.桌面快捷方式 Then
            Dim shortcutRow = GetGridRow(EType.桌面快捷方式)
            If shortcutRow IsNot Nothing Then
                CreateShortcut(shortcutRow)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Once a shortcut has been built, it stops CreateShortcut from running again in this form
    ''' until ImportData clears it.
    ''' </summary>
    Dim isShortcut As Boolean

    ''' <summary>
    ''' Writes the icon bytes to Themes\desktop.ico under the program folder, creating the folder if
    ''' needed, and points the main shortcut at that file.
    ''' </summary>
    Private Sub CreateShortcut(row As DataGridViewRow)
        If isShortcut Then Return

        Dim bytes = LoadRowFile(row)
        Dim themedir As String = System.IO.Path.Combine(My.Application.Info.DirectoryPath, "Themes")
        If Not Directory.Exists(themedir) Then Directory.CreateDirectory(themedir)
        Dim icoPath As String = System.IO.Path.Combine(themedir, "desktop.ico")
        StreamUtil.BytesToFile(bytes, icoPath)
        Dim shortcut As New Shortcut
        shortcut.CreateMainShortcut(icoPath)
        isShortcut = True
    End Sub


    ''' <summary>
    ''' Sets the counter to 0. ClientUpdateData(0) then deletes the local theme files and repairs
    ''' the shortcut, unless the saved client version is already 0.
    ''' </summary>
    Private Sub CancelVersion()
        Dim verRow = GetGridRow(EType.Version)

        Dim attachFile = New Tbl.T_AttachFile(m_Template.FTypeID, m_Template.FInterID, EType.Version)
        attachFile.FDesc = 0
        attachFile.FName = CStr(verRow.Cells("FName").Value)
        attachFile.FDate = DateTime.Now
        attachFile.UploadOne(AppPlugin.m_oConn)
        verRow.Cells("FDesc").Value = attachFile.FDesc

        ClientUpdateData(0)
    End Sub

    ''' <summary>
    ''' -1 means the version is read from the database, and m_Template is rebuilt first so the
    ''' method works without InitData. An unparsable value leaves ver at 0. The client version comes
    ''' from the per-user settings under the assembly and form names, with 0 as the default.
    ''' </summary>
    Friend Sub ClientUpdateData(Optional ver As Integer = -1)
        If ver = -1 Then
            m_Template = New Tbl.T_AttachFile.TemplateSkin
            Dim sql = $"select FDesc from t_attachfile where FTypeID={m_Template.FTypeID} and FInterID={m_Template.FInterID} and FIndex={CInt(EType.Version)} order by FIndex"
            Integer.TryParse(DBUtil.GetFieldValue(AppPlugin.m_oConn, sql), ver)
        End If
        Dim clientVer As Integer = CInt(Val(GetSetting(My.Application.Info.AssemblyName, Me.Name, "SkinVersion", 0)))

        ' Equal versions do nothing, so files are rewritten only once per version; the new version
        ' is saved at the end.
        If ver <> clientVer Then
            Dim themedir As String = System.IO.Path.Combine(Application.StartupPath, "Themes")
            ' Checked before the deletes, so the end of the method can tell whether an icon was
            ' removed.
            Dim hadIcon As Boolean = System.IO.File.Exists(System.IO.Path.Combine(themedir, "desktop.ico"))
            ' Every theme file goes first, so a slot cleared since the last version leaves no file
            ' behind; a new version then writes the slots it holds. Each file is removed from both
            ' the Themes folder and the startup folder. Delete errors are ignored so a locked file
            ' does not stop the rest.
            Dim fnDelete As Action(Of String) =
                Sub(shortName As String)
                    Dim targetPath = System.IO.Path.Combine(themedir, shortName)
                    If System.IO.File.Exists(targetPath) Then
                        Try
                            System.IO.File.Delete(targetPath)
                        Catch ex As Exception
                        End Try
                    End If
                    targetPath = System.IO.Path.Combine(Application.StartupPath, shortName)
                    If System.IO.File.Exists(targetPath) Then
                        Try
                            System.IO.File.Delete(targetPath)
                        Catch ex As Exception
                        End Try
                    End If
                End Sub

            fnDelete("TITLE_LEFT.png")
            fnDelete("TITLE_RIGHT.png")
            fnDelete("TITLE_FILL.png")
            fnDelete("TOPLOGIN.png")
            fnDelete("desktop.ico")
            fnDelete("WEBLogo.png")

            fnDelete("TopLoginCompany.png")
            fnDelete("TopLoginWelcome.png")
            fnDelete("TopLoginQrCode.png")
            fnDelete("TopLeftTopLogo.png")
            ' A version of 0 or below leaves the theme files deleted and gives the shortcut the
            ' program's icon back.
            If ver > 0 Then
                If Not Directory.Exists(themedir) Then Directory.CreateDirectory(themedir)
                Dim sql = $"select FID,FIndex from t_attachfile where FTypeID={m_Template.FTypeID} and FInterID={m_Template.FInterID} and FIndex<>{CInt(EType.Version)} order by FIndex"
                ' One attachment object is reused for all rows, and FFile is reset before each
                ' load so bytes from the previous row are not carried over.
                Dim attachFile = New Tbl.T_AttachFile(m_Template.FTypeID, m_Template.FInterID, 0)

                Dim tblAttach = DBUtil.GetDataTable(AppPlugin.m_oConn, sql)
                For Each row As DataRow In tblAttach.Rows
                    attachFile.FID = row("FID")
                    attachFile.FIndex = row("FIndex")
                    If attachFile.FIndex <> EType.Version Then
                        attachFile.FFile = Nothing
                        If attachFile.LoadFile(AppPlugin.m_oConn) Then
                            Dim filePath As String = Nothing
                            ' These file names must match the list deleted above.
                            Select Case attachFile.FIndex
                                Case EType.桌面快捷方式
                                    filePath = System.IO.Path.Combine(themedir, "desktop.ico")
                                Case EType.登录页背景
                                    filePath = System.IO.Path.Combine(themedir, "TOPLOGIN.png")
                                Case EType.主页顶部左上图
                                    filePath = System.IO.Path.Combine(themedir, "TITLE_LEFT.png")
                                Case EType.主页顶部中间图
                                    filePath = System.IO.Path.Combine(themedir, "TITLE_FILL.png")
                                Case EType.主页顶部右上图
                                    filePath = System.IO.Path.Combine(themedir, "TITLE_RIGHT.png")
                                Case EType.网页版Logo
                                    filePath = System.IO.Path.Combine(themedir, "WEBLogo.png")
                                Case EType.登录页左侧商标
                                    filePath = System.IO.Path.Combine(themedir, "TopLoginCompany.png")
                                Case EType.登录页左侧欢迎图
                                    filePath = System.IO.Path.Combine(themedir, "TopLoginWelcome.png")
                                Case EType.登录页左下二维码
                                    filePath = System.IO.Path.Combine(themedir, "TopLoginQrCode.png")
                                Case EType.主页左边顶部图
                                    filePath = System.IO.Path.Combine(themedir, "TopLeftTopLogo.png")
                            End Select
                            ' An FIndex with no known file name leaves filePath as Nothing, and
                            ' that row is skipped.
                            If filePath IsNot Nothing Then
                                StreamUtil.BytesToFile(attachFile.FFile, filePath)
                                If attachFile.FIndex = EType.桌面快捷方式 Then
                                    Dim shortcut As New Shortcut
                                    shortcut.CreateMainShortcut(filePath)
                                End If
                            End If
                        End If
                    End If
                Next
                ' A cleared icon slot gives the shortcut the program's own icon back.
                If hadIcon AndAlso Not System.IO.File.Exists(System.IO.Path.Combine(themedir, "desktop.ico")) Then
                    Dim shortcut As New Shortcut
                    shortcut.RepairMainShortcut()
                End If
            Else
                Dim shortcut As New Shortcut
                shortcut.RepairMainShortcut()
            End If
            ' Saved only after the files are written, so a later call with the same version does
            ' nothing; CancelVersion saves 0 this way.
            SaveSetting(My.Application.Info.AssemblyName, Me.Name, "SkinVersion", ver)
        End If
    End Sub

End Class
