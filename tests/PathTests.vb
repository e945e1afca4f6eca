Imports System.IO

'INDEX_D 経由の図面・写真と、そのファイルやフォルダのパス
Public Class PathTests
    <Fact>
    Public Sub IndexDShowsDrawingAndPhotoTabs()
        Dim f = OpenDeliverable("paths/D/INDEX_D.XML")
        ' Exactly these three tabs, in this order.
        Assert.Equal({"業務情報", "図面", "写真"}, TabTexts(f).ToArray())
        Assert.Equal(2, Grid(f, "zumen").RowCount)
        f.Close()
    End Sub

    '図 面 名 をクリック：中のファイルは Process.Start に届き、"..\" で成果品の外を指す名前は断られる
    <Fact>
    Public Sub DrawingClickOpensFileInsideAndRefusesOutside()
        ' Both files become small scripts before loading, so the listing sees them. OUT.P21 lies
        ' outside the D folder.
        Openable("paths/OUT.P21")
        Openable("paths/D/DRAWING/D0PL001Z.P21")
        Dim f = OpenDeliverable("paths/D/INDEX_D.XML")
        Dim g = Grid(f, "zumen")
        '500 バイトに満たないファイルも数字付きで
        Assert.Equal("0 KB", g(2, 0).Value)
        Click(g, "図 面 名", 0)
        Assert.EndsWith("/data/paths/D/DRAWING/D0PL001Z.P21", Opened())
        ' The log is removed so the next Opened can only see a new open.
        File.Delete(OpenedLog)
        Messages.Clear()
        Click(g, "図 面 名", 1)
        ' Row 1 points outside through "..\". Nothing is started even though OUT.P21 exists, and
        ' the missing-file message is shown instead.
        Assert.Equal("", Opened())
        Assert.Contains("指定されたファイルが存在しません。", Messages)
        f.Close()
    End Sub
End Class
