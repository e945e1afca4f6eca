
'各ページの取りこぼし
Public Class SlipTests
    <Fact>
    Public Sub RegisterOpenedAlonePaints()
        ' REGISTER.XML is opened on its own, not through an index file.
        Dim f = OpenDeliverable("slips/reg/REGISTER.XML")
        Dim g = Grid(f, "ragister")
        Assert.Equal("道路台帳平面図", g(1, 0).Value)
        ' The name cell must actually be painted, not just hold its value.
        Assert.True(InkIn(g, 1, 0) > 0)
        'サブフォルダ名の無いフォルダの台帳も、そのフォルダの詳細を出す
        Click(g, "詳細情報表示", 1)
        Dim f3 = OpenedForm(Of Form3)()
        Assert.Contains("理区分-大分類=橋梁", Cells(SubGrid(f3, "DataGridView2")))
        f3.Close()
        f.Close()
    End Sub

    '途中で切れた管理ファイルは、読めなかったと知らせる
    <Fact>
    Public Sub UnreadableIndexOrRegisterIsReported()
        ' Each truncated management file is opened in turn.
        For Each name In {"INDEX_C", "INDEX_EC", "INDEX_MC", "INDEX_D", "REGISTER"}
            ' Cleared for each file, so any message found belongs to that file.
            Messages.Clear()
            Dim f = OpenDeliverable("slips/broken/" & name & ".XML")
            ' On failure, the assertion text lists every message that was shown.
            Assert.True(Messages.Exists(Function(m) m.EndsWith("管理ファイルを読み込めません。")), name & ".XML: " & String.Join("/", Messages))
            f.Close()
        Next
    End Sub

    <Fact>
    Public Sub EmptyListsLeaveTheLayoutRunning()
        For Each name In {"PLAN", "OTHRS", "REGISTER", "DRAWINGF", "FACILITY"}
            Dim f = OpenDeliverable("slips/empty/" & name & ".XML")
            Dim page = CType(Field(f, "Panel2"), Control)
            ' The page width is taken before the form is widened by 40.
            Dim w As Integer = page.Width
            f.Width += 40
            Application.DoEvents()
            ' Panel2 must follow exactly, for example from 600 to 640, which shows the layout
            ' still responds after loading an empty list.
            Assert.True(w + 40 = page.Width, name & ".XML: 広げてもページの幅が " & page.Width)
            f.Close()
        Next
    End Sub

    <Fact>
    Public Sub SurveyWithPhotoEntriesShowsAllSections()
        Dim f = OpenDeliverable("slips/survey/SURVEY.XML")
        Dim buttons As New List(Of String)
        ' Collects the direct child controls of sentak_s in their order.
        For Each c As Control In CType(Field(f, "sentak_s"), Control).Controls
            buttons.Add(c.Text)
        Next
        Assert.Equal({"測量情報", "基準点", "水準", "地形", "用地"}, buttons)
        For Each name In {"kiten_h2", "suijyun_h2", "youchi_h2"}
            ' Each field holds an array of grids. The first grid's fourth column in row 0 must
            ' read "PHOTO".
            Assert.Equal("PHOTO", CType(Field(f, name), DataGridView())(0)(3, 0).Value)
        Next
        f.Close()
    End Sub

    <Fact>
    Public Sub SurveyWithoutBaseInformationStillShowsItsPage()
        Dim f = OpenDeliverable("slips/nobase/SURVEY.XML")
        ' With no base information, that row shows "-" as its value.
        Assert.Contains("言番号=-", Cells(Grid(f, "survey")))
        f.Close()
    End Sub

    <Fact>
    Public Sub ChikeiSurveyGridRightClickSetsFileToSave()
        Dim f = OpenDeliverable("slips/survey/SURVEY.XML")
        ' chikei_h2 is an array of grids, and the first one holds the file list.
        Dim g = CType(Field(f, "chikei_h2"), DataGridView())(0)
        Dim right As New MouseEventArgs(MouseButtons.Right, 1, 0, 0, 0)
        ' A right click on the file name of row 0.
        Invoke(g, "OnCellMouseClick", New DataGridViewCellMouseEventArgs(g.Columns("成果ファイル名").Index, 0, 0, 0, right))
        Assert.EndsWith("slips/survey/CHIKEI/WORK/GENC_A/CGA_W001.PDF", CStr(Field(f, "safile")).Replace("\", "/"))
        f.Close()
    End Sub

    <Fact>
    Public Sub BoringOthersShowTextAndPointWithoutTestsOpensDetail()
        Dim f = OpenDeliverable("slips/boring/BORING.XML")
        ' bkubun3 brings up the list of other files.
        CType(Field(f, "bkubun3"), RadioButton).Checked = True 'その他
        Application.DoEvents()
        Dim others = Grid(f, "othrf")
        Assert.Equal("OTHR0001.PDF", others("ファイル名", 0).Value)
        ' The file name must be painted in its cell, not only stored.
        Assert.True(InkIn(others, "ファイル名", 0) > 0, "ファイル名のセルに文字が描かれていない")
        Dim g = Grid(f, "testh")
        Click(g, "詳細情報表示", 0)
        Dim f3 = OpenedForm(Of Form3)()
        Dim rows = Cells(SubGrid(f3, "DataGridView2"))
        ' The point's detail includes its height, formatted with two decimals and a unit.
        Assert.Contains("高=5.00 m", rows)
        ' A point without tests shows no test code row.
        Assert.DoesNotContain(rows, Function(r) r.StartsWith("験コード="))
        f3.Close()
        f.Close()
    End Sub
End Class
