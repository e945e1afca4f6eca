Imports System.Reflection

'報告書、設備図書、完成図書、測量、地質・土質の各ページと、地図・バージョン情報・終了
Public Class JobTests
    'グリッドのセルをユーザーがクリックしたときと同じくイベントを起こす
    Private Shared Sub Click(ByVal g As DataGridView, ByVal column As String, ByVal row As Integer)
        g.GetType().GetMethod("OnCellContentClick", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(g, {New DataGridViewCellEventArgs(g.Columns(column).Index, row)})
        Application.DoEvents()
    End Sub

    '最後に開いた種類 T のフォーム
    Private Shared Function Opened(Of T As Form)() As T
        Return Application.OpenForms.OfType(Of T)().LastOrDefault()
    End Function

    Private Shared Function View(ByVal f As Form, ByVal name As String) As DataGridView
        Return CType(Field(f, name), DataGridView)
    End Function

    Private Shared Function Rows(ByVal g As DataGridView) As List(Of String)
        Dim texts As New List(Of String)
        For Each r As DataGridViewRow In g.Rows
            texts.Add(r.Cells(0).Value & r.Cells(1).Value & "=" & r.Cells(2).Value)
        Next
        Return texts
    End Function

    <Fact>
    Public Sub ReportLinksDetailsAndOriginals()
        Dim f = OpenDeliverable("jobs/REPORT/REPORT.XML")
        Dim g = Grid(f, "report")
        Assert.Equal(1, g.RowCount)
        Dim pdf = Openable("jobs/REPORT/REPORT01.PDF")
        Click(g, "報告書名", 0)
        Assert.Equal(pdf, Helpers.Opened())

        Click(g, "詳細情報表示", 0)
        Dim f3 = Opened(Of Form3)()
        Assert.Contains("受注者説明文=比較検討を含む", Rows(View(f3, "DataGridView2")))
        f3.Close()

        Click(g, "オリジナルで開く", 0)
        Dim f2 = Opened(Of Form2)()
        Assert.Equal("報告書本文", View(f2, "DataGridView1")(0, 0).Value)
        Dim doc = Openable("jobs/REPORT/ORG/REP01_01.DOC")
        Click(View(f2, "DataGridView1"), "Column1", 0)
        Assert.Equal(doc, Helpers.Opened())
        f2.Close()
        f.Close()
    End Sub

    <Fact>
    Public Sub FacilityDetailsAndOriginals()
        Dim f = OpenDeliverable("jobs/FACILITY/FACILITY.XML")
        Dim g = Grid(f, "faci")
        Click(g, "設備図書名称", 0)
        Dim f2 = Opened(Of Form2)()
        Assert.Equal("受変電設備 完成図", ControlText(f2, "Label3"))
        Assert.Equal("単線結線図", View(f2, "DataGridView1")(0, 0).Value)
        f2.Close()
        Click(g, "詳細情報表示", 0)
        Dim f3 = Opened(Of Form3)()
        Assert.Contains("発注者説明文=維持管理用", Rows(View(f3, "DataGridView2")))
        f3.Close()
        f.Close()
    End Sub
    <Fact>
    Public Sub CompletionBooksRadiosLinksAndDetails()
        Dim f = OpenDeliverable("jobs/MC/INDEX_MC.XML")
        Dim tabs = CType(Field(f, "TabControl1"), TabControl)
        tabs.SelectedIndex = TabTexts(f).IndexOf("完成図書")
        CType(Field(f, "kkubun6"), RadioButton).Checked = True
        Assert.True(CType(Field(f, "torisetu_p"), Control).Visible)
        Assert.False(CType(Field(f, "jissi_p"), Control).Visible)
        CType(Field(f, "kkubun1"), RadioButton).Checked = True
        Assert.True(CType(Field(f, "jissi_p"), Control).Visible)

        Dim g = Grid(f, "jissi")
        Click(g, "実施仕様書名称", 0)
        Dim f2 = Opened(Of Form2)()
        Assert.Equal("実施仕様書本文", View(f2, "DataGridView1")(0, 0).Value)
        Dim doc = Openable("jobs/MC/K_BOOK/B_SPC/SPC001_01.DOC")
        Click(View(f2, "DataGridView1"), "Column1", 0)
        Assert.Equal(doc, Helpers.Opened())
        f2.Close()
        Click(g, "詳細情報表示", 0)
        Dim f3 = Opened(Of Form3)()
        Assert.Contains("発注者説明文=仕様の説明", Rows(View(f3, "DataGridView2")))
        f3.Close()
        f.Close()
    End Sub
End Class
