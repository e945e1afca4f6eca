Imports System.IO
Imports System.Reflection

'写真(PHOTO.XML、INDEX_D の写真タブ)と写真詳細画面 Form4
Public Class PhotoTests
    'Form4 は既定インスタンスの Form1.photo を読むので、起動時と同じく既定インスタンスで開く
    Private Function OpenAsMainForm(ByVal relative As String) As Form1
        CloseMessageBoxes()
        ' The My.Forms default instances are reached by reflection: MyProject.Forms is a
        ' non-public shared property.
        Dim myProject = GetType(Form1).Assembly.GetType("電子納品閲覧ツール.My.MyProject")
        Dim forms = myProject.GetProperty("Forms", BindingFlags.Static Or BindingFlags.NonPublic).GetValue(Nothing)
        ' The Form1 property returns the default instance, which is the one Form4 reads from.
        Dim f = CType(forms.GetType().GetProperty("Form1").GetValue(forms), Form1)
        f.Show()
        SetField(f, "openfile", Path.Combine(DataDir, relative))
        Invoke(f, "xmlload")
        ' Thumbnails are gathered in the background, so the tests wait before looking at the photo
        ' views.
        WaitThumbnails(f)
        Return f
    End Function

    'bgWorker がサムネイルのパスを集め終わるまで待つ(最長 10 秒)
    Private Sub WaitThumbnails(ByVal f As Form1)
        Dim worker = CType(Field(f, "bgWorker"), ComponentModel.BackgroundWorker)
        ' The wait gives up after 10 seconds even if the worker is still busy.
        Dim limit = Date.Now.AddSeconds(10)
        Do
            ' DoEvents lets the worker's events, which run on the UI thread, be handled while
            ' waiting.
            Application.DoEvents()
            Threading.Thread.Sleep(10)
        Loop While worker.IsBusy AndAlso Date.Now < limit
        ' One more pump after the worker stops makes sure its completion handler has run.
        Application.DoEvents()
    End Sub

    ''' <summary>
    ''' A depth-first search over the whole tree. It returns the first node with that text, or
    ''' Nothing.
    ''' </summary>
    Private Function FindNode(ByVal nodes As TreeNodeCollection, ByVal text As String) As TreeNode
        For Each n As TreeNode In nodes
            If n.Text = text Then Return n
            Dim found = FindNode(n.Nodes, text)
            If found IsNot Nothing Then Return found
        Next
        Return Nothing
    End Function

    Private Function VisibleTitles(ByVal g As DataGridView) As String
        Dim titles As New List(Of String)
        For Each r As DataGridViewRow In g.Rows
            ' Filtering hides rows rather than removing them, so only visible rows are collected.
            If r.Visible Then titles.Add(CStr(r.Cells(1).Value))
        Next
        Return String.Join(",", titles)
    End Function

    <Fact>
    Public Sub PhotoXmlShowsListTreeFilterAndThumbnails()
        Dim f = OpenAsMainForm("photo/p/PHOTO.XML")
        Dim g = Grid(f, "photo")
        ' All four photos are visible before a node is selected.
        Assert.Equal("掘削状況,護岸状況,別媒体,検査状況", VisibleTitles(g))
        Dim tree = CType(Field(f, "syatree"), TreeView)
        ' The node text carries a photo count; "(2)" matches the two titles left below.
        tree.SelectedNode = FindNode(tree.Nodes, "護岸工 (2)")
        Assert.Equal("護岸状況,別媒体", VisibleTitles(g))
        CType(Field(f, "pkubun2"), RadioButton).Checked = True
        Dim thum = CType(Field(f, "thum"), FlowLayoutPanel)
        ' The thumbnail view holds tiles only for the two selected photos.
        Assert.Equal(2, thum.Controls.Count)
        f.Close()
    End Sub

    '写真一覧・アルバムを作っている途中でツリーを選んでも、残るのは選んだ分のタイルだけ
    <Fact>
    Public Sub TreeSelectedWhileTilesFillKeepsOnlyItsTiles()
        ' Each entry pairs a radio field with the panel field it fills, split on ":".
        For Each view In {"pkubun2:thum", "pkubun3:album"}
            Dim f = OpenAsMainForm("photo/p/PHOTO.XML")
            Dim tree = CType(Field(f, "syatree"), TreeView)
            ' BeginInvoke queues the selection, so it runs the next time messages are pumped:
            ' either while the view chosen below is being filled, or at the DoEvents after it.
            f.BeginInvoke(Sub() tree.SelectedNode = FindNode(tree.Nodes, "護岸工 (2)"))
            CType(Field(f, view.Split(":"c)(0)), RadioButton).Checked = True
            Application.DoEvents()
            Assert.Equal(2, CType(Field(f, view.Split(":"c)(1)), FlowLayoutPanel).Controls.Count)
            f.Close()
        Next
    End Sub

    <Fact>
    Public Sub SecondPhotoXmlBuildsFullTree()
        Dim f = OpenAsMainForm("photo/p/PHOTO.XML")
        ' The same file is loaded a second time on the same form, and the trees must then be
        ' complete.
        Invoke(f, "xmlload")
        WaitThumbnails(f)
        Dim tree = CType(Field(f, "syatree"), TreeView)
        Assert.NotNull(FindNode(tree.Nodes, "護岸工 (2)"))
        Assert.NotNull(FindNode(tree.Nodes, "掘削工 (1)"))
        '八つの区分に無い写真区分も、提出頻度写真のツリーに工種ごと載る
        Dim kind = FindNode(CType(Field(f, "syatrees"), TreeView).Nodes, "検査写真 (1)")
        ' The first child under that kind node is the work type with its count.
        Assert.Equal("植栽工 (1)", kind.Nodes(0).Text)
        f.Close()
    End Sub

    <Fact>
    Public Sub DoubleClickOpensViewerThatSteps()
        Dim f = OpenAsMainForm("photo/p/PHOTO.XML")
        ' The handler is called directly for row 0, column 1.
        Invoke(f, "hyou_DoubleClick", Grid(f, "photo"), New DataGridViewCellEventArgs(1, 0))
        ' Single requires exactly one viewer to be open.
        Dim v = Application.OpenForms.OfType(Of Form4)().Single()
        Application.DoEvents()
        Assert.Equal("掘削状況", ControlText(v, "Label1"))
        ' The size label changes with each photo, from 8×6 here to 6×8 for the next.
        Assert.Equal("画像の大きさ：8×6", ControlText(v, "Label3"))
        ' Button7 steps to the next photo in the list.
        CType(Field(v, "Button7"), Button).PerformClick()
        Assert.Equal("護岸状況", ControlText(v, "Label1"))
        Assert.Equal("画像の大きさ：6×8", ControlText(v, "Label3"))
        '別媒体の写真はファイルが無いので、ディスク番号を描き、拡大や参考図の入れ替えで前の写真に戻らない
        CType(Field(v, "Button7"), Button).PerformClick()
        Assert.Equal("別媒体", ControlText(v, "Label1"))
        Assert.Equal("DISC2", Field(v, "dis_number"))
        ' The shown image is kept to compare by reference after the two actions.
        Dim shown = CType(Field(v, "PictureBox1"), PictureBox).Image
        CType(Field(v, "Button1"), Button).PerformClick()
        Invoke(v, "PB2_DoubleClick", Field(v, "PictureBox2"), EventArgs.Empty)
        ' The same instance means neither the enlarge button nor the reference double-click
        ' brought back an earlier photo.
        Assert.Same(shown, CType(Field(v, "PictureBox1"), PictureBox).Image)
        v.Close()
        f.Close()
    End Sub

    <Fact>
    Public Sub IndexDPhotoTabOffersSaveOnRightClick()
        Dim f = OpenDeliverable("photo/d/INDEX_D.XML")
        ' The wait is needed here too, because this tab also builds thumbnails in the background.
        WaitThumbnails(f)
        CType(Field(f, "TabControl1"), TabControl).SelectedIndex = TabTexts(f).IndexOf("写真")
        Application.DoEvents()
        Dim g = Grid(f, "photo")
        ' A right click on row 0, column 1 of the photo list.
        Invoke(g, "OnCellMouseClick", New DataGridViewCellMouseEventArgs(1, 0, 5, 5, New MouseEventArgs(MouseButtons.Right, 1, 5, 5, 0)))
        Dim menu = CType(Field(f, "ContextMenuStrip1"), ContextMenuStrip)
        Assert.True(menu.Visible)
        Assert.Equal("保存", menu.Items(0).Text)
        ' safile points at that row's picture file.
        Assert.EndsWith("PHOTO/PIC/P0000001.JPG", CStr(Field(f, "safile")).Replace("\", "/"))
        ' The menu is closed so it is not left showing after the form closes.
        menu.Close()
        f.Close()
    End Sub
End Class
