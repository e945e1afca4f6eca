Imports System.IO

'索引ページ、コード表の名前、フォルダを開くボタンが指すフォルダ
Public Class IndexTests
    'タブを選ぶと、フォルダを開くボタンが使う actcon が変わる(選択の処理はその場で走るので描画は待たない)
    Private Function FolderAfterSelecting(ByVal f As Form1, ByVal caption As String) As String
        Dim tc = CType(Field(f, "TabControl1"), TabControl)
        ' First throws when no tab has that caption, failing the test.
        tc.SelectedTab = tc.TabPages.Cast(Of TabPage).First(Function(p) p.Text = caption)
        ' actcon is switched to "/" before its directory is taken, and the result is switched
        ' again, so EndsWith always compares "/" separators.
        Return Path.GetDirectoryName(CStr(Field(f, "actcon")).Replace("\", "/")).Replace("\", "/")
    End Function

    <Fact>
    Public Sub AddressCodesShowTheirNamesAndUnknownCodesShowBare()
        ' No tables argument is passed, so code tables are read from the runner folder.
        Dim f = OpenDeliverable("index/c/INDEX_C.XML")
        Dim addr = Cells(Grid(f, "hyoukouji")).Where(Function(t) t.StartsWith("住所コード=")).ToList()
        ' A code found in the code table is shown as "code ： name". An unknown code such as 99999
        ' is shown alone.
        Assert.Equal({"住所コード=13101 ： 東京都千代田区", "住所コード=99999"}, addr)
        f.Close()
    End Sub

    <Fact>
    Public Sub DrawingWorkTypesShowTableNameAddedTypeOrBareCode()
        ' Each pair holds a file and the grid field it fills. Both files must produce the same
        ' column.
        For Each pair In {({"index/draw/DRAWING.XML", "zumen"}), ({"index/draw/DRAWINGF.XML", "kanzu"})}
            Dim f = OpenDeliverable(pair(0), "index/tables")
            Dim g = Grid(f, pair(1))
            Dim kinds As New List(Of String)
            For Each r As DataGridViewRow In g.Rows
                kinds.Add(CStr(r.Cells(5).Value))
            Next
            ' Column 5 shows the work type in three forms: the name from the table, an added type
            ' after "：", or the bare code when neither is known.
            Assert.Equal({"101 試験用工種", "951 追加工種：除塵設備改造", "952"}, kinds)
            f.Close()
        Next
    End Sub

    <Fact>
    Public Sub IndexCShowsDrawingsWithoutSpecFolderAndEachTabNamesItsOwnFolder()
        Dim f = OpenDeliverable("index/c/INDEX_C.XML")
        '台帳のグリッドは描かれると落ちることがあるので、失敗しても必ず閉じる
        Try
            Assert.Contains("発注図面", TabTexts(f))
            Assert.Equal("位置図", Grid(f, "zumen").Rows(0).Cells(1).Value)
            ' Each tab points actcon at its own subfolder of index/c.
            Assert.EndsWith("index/c/BORING", FolderAfterSelecting(f, "地質・土質"))
            Assert.EndsWith("index/c/REGISTER", FolderAfterSelecting(f, "台帳"))
        Finally
            f.Close()
        End Try
    End Sub

    <Fact>
    Public Sub IndexEcAndMcShowDrawingsAndLatitudeCaptions()
        For Each name In {"index/ec/INDEX_EC.XML", "index/mc/INDEX_MC.XML"}
            Dim f = OpenDeliverable(name)
            Assert.Contains("発注図面", TabTexts(f))
            Dim texts = Cells(Grid(f, "hyoukouji"))
            ' Both latitude rows are expected to show "-" as their value.
            Assert.Contains("北側境界座標緯度=-", texts)
            Assert.Contains("南側境界座標緯度=-", texts)
            f.Close()
        Next
    End Sub

    <Fact>
    Public Sub IndexDPhotoTabNamesPhotoFolder()
        Dim f = OpenDeliverable("index/d/INDEX_D.XML")
        ' Selecting the photo tab points the folder at the PHOTO folder of index/d.
        Assert.EndsWith("index/d/PHOTO", FolderAfterSelecting(f, "写真"))
        f.Close()
    End Sub
End Class
