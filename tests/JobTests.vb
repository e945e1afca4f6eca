'報告書、設備図書、施工計画書、その他資料、完成図書、測量、地質・土質の各ページと、地図・バージョン情報・終了
Public Class JobTests
    Private Shared Function GridWith(ByVal panel As Control, ByVal column As String) As DataGridView
        For Each c As Control In panel.Controls
            ' Only the panel's direct children are searched. Nothing is returned when no grid
            ' there has the column.
            If TypeOf c Is DataGridView AndAlso CType(c, DataGridView).Columns.Contains(column) Then Return c
        Next
        Return Nothing
    End Function

    'ファイルダイアログが出たら、ファイル名欄に target を入れて button ("Open"/"Save") を押す
    Private Shared Sub AnswerFileDialog(ByVal button As String, ByVal target As String)
        ' This must be started before the action that opens the dialog, because the modal dialog
        ' blocks the test until it closes. The timer then ticks inside the dialog's own message
        ' loop.
        Dim t As New Timer With {.Interval = 200}
        AddHandler t.Tick, Sub()
                               For Each frm As Form In Application.OpenForms.Cast(Of Form).ToList()
                                   Dim all As New List(Of Control)
                                   ' The walk is recursive, so buttons and combo boxes nested
                                   ' inside the dialog's panels are found too.
                                   Dim walk As Action(Of Control) = Sub(c)
                                                                         all.Add(c)
                                                                         For Each ch As Control In c.Controls
                                                                             walk(ch)
                                                                         Next
                                                                     End Sub
                                   walk(frm)
                                   Dim pressed = all.OfType(Of Button).FirstOrDefault(Function(b) b.Text = button)
                                   If pressed IsNot Nothing Then
                                       ' The timer is stopped before clicking so the same dialog
                                       ' is not answered again on the next tick.
                                       t.Stop()
                                       ' Only controls of exactly type ComboBox are considered,
                                       ' and the last one in the tree is taken as the file name
                                       ' field.
                                       all.Where(Function(c) c.GetType() Is GetType(ComboBox)).Last().Text = target
                                       pressed.PerformClick()
                                   End If
                               Next
                           End Sub
        t.Start()
    End Sub

    <Fact>
    Public Sub ReportLinksDetailsAndOriginals()
        Dim f = OpenDeliverable("jobs/REPORT/REPORT.XML")
        Dim g = Grid(f, "report")
        ' REPORT.XML holds a single report.
        Assert.Equal(1, g.RowCount)
        ' The PDF becomes the recording script before the click, so Opened can report the path
        ' handed to Process.Start.
        Dim pdf = Openable("jobs/REPORT/REPORT01.PDF")
        Click(g, "報告書名", 0)
        Assert.Equal(pdf, Opened())

        Click(g, "詳細情報表示", 0)
        ' The detail column opens Form3. OpenedForm returns the newest one.
        Dim f3 = OpenedForm(Of Form3)()
        Assert.Contains("注者説明文=比較検討を含む", Cells(SubGrid(f3, "DataGridView2")))
        f3.Close()

        Click(g, "オリジナルで開く", 0)
        Dim f2 = OpenedForm(Of Form2)()
        ' Form2 lists the original files, with the file title in the first cell of each row.
        Assert.Equal("報告書本文", SubGrid(f2, "DataGridView1")(0, 0).Value)
        Dim doc = Openable("jobs/REPORT/ORG/REP01_01.DOC")
        ' Clicking the first column makes Form2 open the path held in that row's third column.
        Click(SubGrid(f2, "DataGridView1"), "Column1", 0)
        Assert.Equal(doc, Opened())
        f2.Close()
        f.Close()
    End Sub

    <Fact>
    Public Sub FacilityDetailsAndOriginals()
        Dim f = OpenDeliverable("jobs/FACILITY/FACILITY.XML")
        Dim g = Grid(f, "faci")
        ' On this page, clicking the name opens Form2, and Label3 carries the name of the book
        ' clicked.
        Click(g, "設備図書名称", 0)
        Dim f2 = OpenedForm(Of Form2)()
        Assert.Equal("受変電設備 完成図", ControlText(f2, "Label3"))
        Assert.Equal("単線結線図", SubGrid(f2, "DataGridView1")(0, 0).Value)
        f2.Close()
        Click(g, "詳細情報表示", 0)
        Dim f3 = OpenedForm(Of Form3)()
        Assert.Contains("注者説明文=維持管理用", Cells(SubGrid(f3, "DataGridView2")))
        f3.Close()
        f.Close()
    End Sub

    <Fact>
    Public Sub PlanListsOriginalsOpensOneAndShowsDetails()
        Dim f = OpenDeliverable("jobs/PLAN/PLAN.XML")
        Dim g = Grid(f, "plan")
        Assert.Equal(2, g.RowCount)
        ' Row 1 is the second plan. Its own originals must be listed, not those of row 0.
        Click(g, "施工計画書名称", 1)
        Dim f2 = OpenedForm(Of Form2)()
        Assert.Equal("施工計画書（変更1）", ControlText(f2, "Label3"))
        Dim files = SubGrid(f2, "DataGridView1")
        Assert.Equal({"変更1本文", "工程表"}, files.Rows.Cast(Of DataGridViewRow).Select(Function(r) r.Cells(0).Value))
        ' The second column of the second file row holds "EXCEL".
        Assert.Equal("EXCEL", files(1, 1).Value)
        Dim xls = Openable("jobs/PLAN/ORG/PLAN0021.XLS")
        ' Clicking row 1 must open the second file, PLAN0021.XLS.
        Click(files, "Column1", 1)
        Assert.Equal(xls, Opened())
        f2.Close()

        Click(g, "詳細情報表示", 1)
        Dim f3 = OpenedForm(Of Form3)()
        Assert.Equal("施工計画書（変更1）", ControlText(f3, "Label1"))
        Dim rows = Cells(SubGrid(f3, "DataGridView2"))
        Assert.Contains("注者説明文=第1回変更", rows)
        ' An original with no value still shows as a row ending in "=".
        Assert.Contains("リジナルファイル 2=", rows)
        Assert.Contains("ファイル名=PLAN0021.XLS", rows)
        f3.Close()
        f.Close()
    End Sub

    <Fact>
    Public Sub OthersOpenTheirFolderFilesAndShowDetails()
        Dim f = OpenDeliverable("jobs/OTHRS/OTHRS.XML")
        Dim g = Grid(f, "othrs")
        ' OTHRS.XML has three entries: row 1 lives in subfolder ORG002, and row 2 in a folder
        ' without a subfolder name.
        Assert.Equal(3, g.RowCount)
        Click(g, "資料名", 1)
        Dim f2 = OpenedForm(Of Form2)()
        Assert.Equal("材料試験成績表", ControlText(f2, "Label3"))
        Dim files = SubGrid(f2, "DataGridView1")
        Assert.Equal(1, files.RowCount)
        Assert.Equal("試験結果", files(0, 0).Value)
        ' The path includes the row's ORG002 subfolder.
        Dim xls = Openable("jobs/OTHRS/ORG002/OTHR0020.XLS")
        Click(files, "Column1", 0)
        Assert.Equal(xls, Opened())
        f2.Close()

        Click(g, "詳細情報表示", 1)
        Dim f3 = OpenedForm(Of Form3)()
        ' Label1 shows the folder name followed by its title in parentheses.
        Assert.Equal("ORG002(材料試験)", ControlText(f3, "Label1"))
        Dim rows = Cells(SubGrid(f3, "DataGridView2"))
        Assert.Contains("注者説明文=第2回分", rows)
        Assert.Contains("ファイル名=OTHR0020.XLS", rows)
        f3.Close()
        'サブフォルダ名の無いフォルダの資料も、そのフォルダの詳細を出す
        Click(g, "詳細情報表示", 2)
        f3 = OpenedForm(Of Form3)()
        Assert.Contains("注者説明文=第3回分", Cells(SubGrid(f3, "DataGridView2")))
        f3.Close()
        f.Close()
    End Sub

    <Fact>
    Public Sub CompletionBooksRadiosLinksAndDetails()
        Dim f = OpenDeliverable("jobs/MC/INDEX_MC.XML")
        Dim tabs = CType(Field(f, "TabControl1"), TabControl)
        ' The tab is chosen by its caption's position rather than a fixed index.
        tabs.SelectedIndex = TabTexts(f).IndexOf("完成図書")
        ' The kkubun radio buttons swap the visible panel: kkubun6 shows torisetu_p and hides
        ' jissi_p, and kkubun1 brings jissi_p back.
        CType(Field(f, "kkubun6"), RadioButton).Checked = True
        Assert.True(CType(Field(f, "torisetu_p"), Control).Visible)
        Assert.False(CType(Field(f, "jissi_p"), Control).Visible)
        CType(Field(f, "kkubun1"), RadioButton).Checked = True
        Assert.True(CType(Field(f, "jissi_p"), Control).Visible)

        Dim g = Grid(f, "jissi")
        Click(g, "実施仕様書名称", 0)
        Dim f2 = OpenedForm(Of Form2)()
        Assert.Equal("実施仕様書本文", SubGrid(f2, "DataGridView1")(0, 0).Value)
        ' Originals of this completion book sit under K_BOOK/B_SPC.
        Dim doc = Openable("jobs/MC/K_BOOK/B_SPC/SPC001_01.DOC")
        Click(SubGrid(f2, "DataGridView1"), "Column1", 0)
        Assert.Equal(doc, Opened())
        f2.Close()
        Click(g, "詳細情報表示", 0)
        Dim f3 = OpenedForm(Of Form3)()
        Assert.Contains("注者説明文=仕様の説明", Cells(SubGrid(f3, "DataGridView2")))
        f3.Close()
        f.Close()
    End Sub

    <Fact>
    Public Sub SurveySectionsLinksDetailsAndSave()
        Dim f = OpenDeliverable("jobs/SURVEY/SURVEY.XML")
        ' skubun2 shows kiten_p and hides kihon_p.
        CType(Field(f, "skubun2"), RadioButton).Checked = True
        Dim kiten = CType(Field(f, "kiten_p"), Control)
        Assert.True(kiten.Visible)
        Assert.False(CType(Field(f, "kihon_p"), Control).Visible)

        Dim info = GridWith(kiten, "測量情報詳細")
        ' This grid reacts to CellClick rather than CellContentClick, so OnCellClick is raised.
        Raise(info, "OnCellClick", New DataGridViewCellEventArgs(info.Columns("測量情報詳細").Index, 0))
        Dim f3 = OpenedForm(Of Form3)()
        ' The detail shows the record folder as a path relative to the deliverable.
        Assert.Contains("量記録フォルダ=SURVEY/KITEN/WORK/KIJ_A", Cells(SubGrid(f3, "DataGridView2")))
        f3.Close()

        Dim files = GridWith(kiten, "成果ファイル名")
        Dim col = files.Columns("成果ファイル名").Index
        ' A right click on a file name sets safile to that file's full path. The Right button in
        ' the MouseEventArgs is what makes it a right click.
        Raise(files, "OnCellMouseClick", New DataGridViewCellMouseEventArgs(col, 0, 1, 1, New MouseEventArgs(MouseButtons.Right, 1, 1, 1, 0)))
        Dim pdf = IO.Path.Combine(DataDir, "jobs/SURVEY/KITEN/WORK/KIJ_A/KJA_W001.PDF")
        Assert.Equal(pdf, CStr(Field(f, "safile")).Replace("\", "/"))
        Dim target = IO.Path.Combine(IO.Path.GetTempPath(), "saved.pdf")
        IO.File.Delete(target)
        ' The answer is prepared before the menu click, because the save dialog is modal.
        AnswerFileDialog("Save", target)
        CType(Field(f, "filesave"), ToolStripMenuItem).PerformClick()
        ' The saved copy must have the data file's text.
        Assert.Equal("kiten", IO.File.ReadAllText(target))

        ' The PDF is turned into the recording script only after the save check, because Openable
        ' overwrites the file's content.
        Openable("jobs/SURVEY/KITEN/WORK/KIJ_A/KJA_W001.PDF")
        ' A left click on the same cell opens the file.
        Raise(files, "OnCellClick", New DataGridViewCellEventArgs(col, 0))
        Assert.Equal(pdf, Opened())
        f.Close()
    End Sub
    <Fact>
    Public Sub BoringLogLinkDetailsAndCorePhoto()
        Dim f = OpenDeliverable("jobs/BORING/BORING.XML")
        Dim g = Grid(f, "boring")
        Dim log = Openable("jobs/BORING/LOG/BED0001.PDF")
        ' Clicking 電子柱状図 opens the log PDF of that row.
        Click(g, "電子柱状図", 0)
        Assert.Equal(log, Opened())
        Click(g, "詳細情報表示", 0)
        Dim f3 = OpenedForm(Of Form3)()
        Assert.Contains("ーリングコメント=橋台A1位置", Cells(SubGrid(f3, "DataGridView2")))
        f3.Close()

        ' bkubun2 swaps the boring list for the core photo panel.
        CType(Field(f, "bkubun2"), RadioButton).Checked = True
        Assert.True(CType(Field(f, "corpic_pne"), Control).Visible)
        Assert.False(CType(Field(f, "boring_p"), Control).Visible)
        ' core is an array of picture boxes. The first one shows the first core photo.
        Dim photo = CType(Field(f, "core"), PictureBox())(0)
        Dim jpg = Openable("jobs/BORING/PIC/C0001001.JPG")
        ' Double-clicking the picture opens the photo file.
        Invoke(photo, "OnDoubleClick", EventArgs.Empty)
        Assert.Equal(jpg, Opened())
        f.Close()
    End Sub
    <Fact>
    Public Sub MainWindowAboutAndExit()
        CloseMessageBoxes()
        ' Form1 is shown without xmlload to check its state before any deliverable is opened.
        Dim f As New Form1
        f.Show()
        Dim menu = CType(Field(f, "MenuStrip1"), MenuStrip)
        Assert.Equal({"ファイル", "ヘルプ"}, menu.Items.Cast(Of ToolStripItem).Select(Function(i) i.Text))
        ' With nothing opened, Button2 is hidden and Panel2 is empty.
        Assert.False(CType(Field(f, "Button2"), Control).Visible)
        Assert.Equal(0, CType(Field(f, "Panel2"), Control).Controls.Count)
        ' Cleared so Single sees only the version box.
        Messages.Clear()
        CType(Field(f, "バージョン情報ToolStripMenuItem"), ToolStripMenuItem).PerformClick()
        ' The text has the tool name, whitespace, then "バージョン" and a number of the form
        ' major.minor.
        Assert.Matches("^電子納品閲覧ツール\s+バージョン \d+\.\d+", Messages.Single())
        '終了は Yes/No を尋ね、Yes でなければ続ける
        CType(Field(f, "終了ToolStripMenuItem"), ToolStripMenuItem).PerformClick()
        ' The helper timer closes this box without pressing Yes, so the form must still be visible
        ' afterwards.
        Assert.Equal("電子納品閲覧ツールを終了します", Messages.Last())
        Assert.True(f.Visible)
        f.Close()
    End Sub

    <Fact>
    Public Sub OpenCommandShowsMapButtonThenReplacesTheDeliverable()
        Dim f = OpenDeliverable("c/INDEX_C.XML")
        ' The answer is set up before the menu click opens the modal dialog.
        AnswerFileDialog("Open", IO.Path.Combine(DataDir, "jobs/MAP/INDEX_C.XML"))
        CType(Field(f, "成果品を開くToolStripMenuItem"), ToolStripMenuItem).PerformClick()
        Assert.Equal("見本川護岸工事", ControlText(f, "TextBox1"))
        Assert.True(CType(Field(f, "Button3"), Control).Visible)
        '地図のアドレスは境界座標の中心(度分秒)から作る: 北緯 35°41'30"、東経 139°45'15"
        Assert.Equal("354130", Field(f, "ido"))
        ' The longitude keeps its three-digit degrees: 139, 45 and 15 run together.
        Assert.Equal("1394515", Field(f, "keido"))

        AnswerFileDialog("Open", IO.Path.Combine(DataDir, "jobs/REPORT/REPORT.XML"))
        ' Button1 is a second way to open a deliverable and goes through the same dialog.
        CType(Field(f, "Button1"), Button).PerformClick()
        ' Opening REPORT.XML replaces everything from the previous deliverable: only the report
        ' tab, one page in Panel2, an empty name box and a hidden map button.
        Assert.Equal({"報告書"}, TabTexts(f))
        Assert.Equal(1, CType(Field(f, "Panel2"), Control).Controls.Count)
        Assert.Equal("", ControlText(f, "TextBox1"))
        Assert.False(CType(Field(f, "Button3"), Control).Visible)
        f.Close()
    End Sub
End Class
