
'打合せ簿(MEET.XML)：一覧と区分ラジオ、詳細情報(Form3)、オリジナルファイル(Form2)
Public Class MeetTests
    <Fact>
    Public Sub MeetListShowsRowsTextAndKubunFilters()
        Dim f = OpenDeliverable("meet/MEET.XML")
        Dim g = Grid(f, "meet")
        ' Both entries show before any filter is applied.
        Assert.Equal(2, g.Rows.Count)
        Assert.Equal("施工計画書の提出", g("打合せ簿名称", 0).Value)
        Assert.Equal("品質管理", g("管理区分", 1).Value)
        ' Checks that the name is actually painted, not just stored as a cell value.
        Assert.True(InkIn(g, "打合せ簿名称", 0) > 0, "名称のセルに文字が描かれていない")
        ' kubun2 leaves only the entry of that category.
        CType(Field(f, "kubun2"), RadioButton).Checked = True '施工計画
        Assert.Equal(1, g.Rows.Count)
        Assert.Equal("施工計画書の提出", g("打合せ簿名称", 0).Value)
        f.Close()
    End Sub

    <Fact>
    Public Sub MeetDetailOpensForm3WithRecordRows()
        Dim f = OpenDeliverable("meet/MEET.XML")
        Dim g = Grid(f, "meet")
        Click(g, "詳細情報表示", 0)
        Dim f3 = OpenedForm(Of Form3)()
        Assert.Equal("施工計画書の提出", ControlText(f3, "Label1"))
        Dim rows = Cells(SubGrid(f3, "DataGridView2"))
        ' The date is shown in year-month-day form with hyphens.
        Assert.Contains("了日付=2011-04-15", rows)
        Assert.Contains("ファイル名=MEET0001.PDF", rows)
        f3.Close()
        f.Close()
    End Sub

    <Fact>
    Public Sub MeetNameOpensForm2AndItsFile()
        Dim f = OpenDeliverable("meet/MEET.XML")
        Dim g = Grid(f, "meet")
        ' The path is not kept, because the check below only needs the opened path to end with the
        ' ORG file.
        Openable("meet/ORG/MEET0001.PDF")
        Click(g, "打合せ簿名称", 0)
        Dim f2 = OpenedForm(Of Form2)()
        Assert.Equal("施工計画書の提出", ControlText(f2, "Label3"))
        Dim files = SubGrid(f2, "DataGridView1")
        Assert.Equal(1, files.Rows.Count)
        Assert.Equal("提出書.pdf", files(0, 0).Value)
        Click(files, "Column1", 0)
        ' Only the tail is compared, since the full path depends on where the tests run.
        Assert.EndsWith("data/meet/ORG/MEET0001.PDF", Opened())
        f2.Close()
        f.Close()
    End Sub
End Class
