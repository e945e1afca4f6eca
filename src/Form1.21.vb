' Builds the photo views from the grid bound to the photo table. A background worker first turns
' each photo element of the XML file into an existing image path or the marker "NoFile". A tree
' selection then turns the selected node's path into a DataView row filter, and picselect or
' albselect fills the thumbnail or album panel with one tile per visible grid row. Each fill draws
' images into bitmaps owned by the PictureBoxes and pumps the message loop after every tile. It
' stops once about a screen of tiles plus a margin exists, leaving finish, now_cou and now_i for
' the resize, scroll and wheel handlers that call re_picselect. fillGen and the two cancel flags
' let a newer selection abandon a fill still running, and DisposeTiles frees old tiles and their
' bitmaps before each refill.
Imports System.IO
Imports System.Xml

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Passed to GetThumbnailImage as its abort callback; it returns False, so it never asks for an
    ''' abort.
    ''' </summary>
    Public Shared Function dummy() As Boolean
        Return False
    End Function

    ' 写真一覧・アルバムの生成ごとに増える番号
    Private fillGen As Integer

    ' パネル内のタイルと描画用ビットマップを破棄
    Private Sub DisposeTiles(ByVal host As Control)
        ' Walks from the last tile to the first because disposing a control also removes it from
        ' its parent's Controls, which would shift the indices still to be visited in a forward
        ' loop; only the direct children of each tile are checked for a PictureBox.
        For i As Integer = host.Controls.Count - 1 To 0 Step -1
            Dim tile As Control = host.Controls(i)
            For Each child As Control In tile.Controls
                Dim pb As PictureBox = TryCast(child, PictureBox)
                ' Detaches the bitmap before disposing it, since disposing the PictureBox along
                ' with its tile does not dispose the Image it shows; the fills give every box its
                ' own bitmap through AutoGraphics, so each refill would otherwise leave them to
                ' the finalizer.
                If pb IsNot Nothing AndAlso pb.Image IsNot Nothing Then
                    Dim img As Image = pb.Image
                    pb.Image = Nothing
                    img.Dispose()
                End If
            Next
            ' Disposing the tile also disposes its picture box, labels or detail grid.
            tile.Dispose()
        Next
    End Sub


    ''' <summary>
    ''' Gives the box a bitmap the size of its client area on first use and returns a Graphics
    ''' drawing into it, so the drawing persists across repaints; the caller must dispose the
    ''' Graphics, an existing image is reused even after a resize, and a zero-width or zero-height
    ''' client area makes the Bitmap constructor throw.
    ''' </summary>
    Public Function AutoGraphics(ByVal picSource As PictureBox) As Graphics
        If picSource.Image Is Nothing Then
            picSource.Image = New Bitmap(picSource.ClientRectangle.Width, _
            picSource.ClientRectangle.Height)
        End If
        Return Graphics.FromImage(picSource.Image)
    End Function
    '変数の定義
    '　開いているファイルのレイアウト
    '　写真一覧を格納するファイル
    '　写真一覧を格納するファイル
    '　現在のルートディレクトリを格納


    '　写真一覧用パネル
    ' アルバム一覧格納用パネル

    '写真一覧内の写真描画用配列
    'アルバム一覧内の写真描画用配列
    'キャンセルフラグ

    '　現在処理中の変数

    'サムネイルパスの一覧
    'サムネイルパスがあるかどうかのフラグをビットで格納


    Private Sub bgWorker_DoWork(ByVal sender As System.Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles bgWorker.DoWork
        'バックグラウンドでパスを確認

        On Error Resume Next
        ' Because of On Error Resume Next, any failing statement in this handler, such as a
        ' missing file or a missing child element, is skipped, execution goes on with the next
        ' one, and e.Result is still set at the end.
        Dim a As Integer = e.Argument
        Dim tcou As Integer
        Dim tnode As XmlNodeList
        Dim i_max As String

        Dim xdoc As New XmlDocument
        xdoc.Load(photfile)

        tnode = xdoc.GetElementsByTagName("写真情報")
        ' The count is kept in a String and converted back implicitly by ReDim and the loop bound.
        i_max = tnode.Count

        ' ReDim with the count gives count+1 slots, so thumbnail is indexed 0 to count in the
        ' document order of the 写真情報 elements; thumbok is resized to match, but this loop fills
        ' only thumbnail.
        ReDim thumbnail(i_max)
        ReDim thumbok(i_max)

        'サムネイルパスの一覧を作成
        For tcou = 0 To i_max - 1
            'ファイル名取得
            Dim imgfile As String
            '画像のあるパス
            Dim thumbpath As String
            ' A photo element without a 写真ファイル名 child gets an empty file name, which produces a
            ' folder path that File.Exists rejects, so that entry ends up as "NoFile".
            If tnode(tcou).SelectSingleNode("写真ファイル情報").SelectNodes("写真ファイル名").Count = 0 Then
                imgfile = ""
            Else
                imgfile = tnode(tcou).SelectSingleNode("写真ファイル情報") _
                    .SelectSingleNode("写真ファイル名").InnerText
            End If

            ' Dir returns just the file name of openfile when it exists, so the image folder
            ' depends on which XML was opened: PHOTO.XML uses root\PIC, the listed INDEX_*.XML
            ' names use root\PHOTO\PIC; e.g. root C:\W, INDEX_D.XML and P0001.JPG give
            ' C:\W\PHOTO\PIC\P0001.JPG. Any other name gives an empty path.
            If Dir(openfile) = "PHOTO.XML" Then
                thumbpath = root + "\PIC\" + imgfile
            ElseIf Dir(openfile) = "INDEX_C.XML" Or Dir(openfile) = "INDEX_D.XML" _
                Or Dir(openfile) = "INDEX_EC.XML" Or Dir(openfile) = "INDEX_ED.XML" _
                Or Dir(openfile) = "INDEX_MD.XML" Or Dir(openfile) = "INDEX_MC.XML" Then
                thumbpath = root + "\PHOTO\PIC\" + imgfile
            Else
                thumbpath = ""
            End If

            ' Only paths that exist right now are stored; everything else becomes "NoFile", which
            ' picselect and albselect test before opening a file.
            If IO.File.Exists(thumbpath) Then
                thumbnail(tcou) = thumbpath
            Else
                thumbnail(tcou) = "NoFile"
            End If
            'xmlファイル内の要素に既存ファイルのパスをセット
        Next

        e.Result = "すべて完了"
    End Sub

    Private Sub bgWorker_ProgressChanged(ByVal sender As System.Object, ByVal e As System.ComponentModel.ProgressChangedEventArgs) Handles bgWorker.ProgressChanged


    End Sub

    Private Sub bgWorker_RunWorkerCompleted(ByVal sender As System.Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles bgWorker.RunWorkerCompleted

    End Sub
    ''' <summary>
    ''' Turns the selected node's position in syatree into a row filter on the DataTable view behind
    ''' the grid, then rebuilds whichever view is chosen.
    ''' </summary>
    Private Sub syatree_AfterSelect(ByVal sender As System.Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles syatree.AfterSelect
        '新しく選択されたノードのノード名を使ってファイルをフィルタ

        cancelFlg_th = True
        ' Raising both flags, together with the fillGen bump in the new fill, makes an older fill
        ' paused inside Application.DoEvents stop at its next check.
        cancelFlg_al = True
        Dim syui As Integer
        '選択されたノード
        Dim selectT As New TreeNode
        Dim tyuu As New TreeNode
        Dim kusa As New TreeNode
        Dim syu As New TreeNode
        Dim koui As New TreeNode
        Dim ooi As New TreeNode
        syui = photo.RowCount
        Dim msg, msg1, msg2, msg3 As String
        Dim tempTable As DataTable = photo.DataSource
        Dim tview As DataView = tempTable.DefaultView
        selectT = syatree.SelectedNode
        ' Strips a trailing " (…)" suffix from node text, e.g. "工種A (12)" becomes "工種A", so only
        ' the category name reaches the filter.
        msg = System.Text.RegularExpressions.Regex.Replace(selectT.Text, " \(.*\)$", "")
        ' The depth of the node picks the columns: a root filters 大分類, and depths 1 to 4 filter
        ' 写真区分, 工種, 種別 and 細別, each adding its ancestors' names as the earlier conditions; a node
        ' deeper than 4 leaves the previous filter in place.
        If selectT.Parent Is Nothing Then
            msg1 = System.Text.RegularExpressions.Regex.Replace(selectT.Text, " \(.*\)$", "")
            ' A root named "全体" removes the filter, so every row shows.
            If msg1 = "全体" Then
                tview.RowFilter = Nothing
            Else
                tview.RowFilter = "大分類= " & "'" & msg1 & "'"
            End If
        Else
            kusa = selectT.Parent
            If kusa.Parent Is Nothing Then
                tview.RowFilter = "写真区分= " & "'" & msg & "'"
            Else
                tyuu = kusa.Parent
                msg1 = System.Text.RegularExpressions.Regex.Replace(kusa.Text, " \(.*\)$", "")
                If tyuu.Parent Is Nothing Then
                    tview.RowFilter = "写真区分= " & "'" & msg1 & "'" & " AND 工種=" & "'" & msg & "'"
                Else
                    syu = tyuu.Parent
                    msg2 = System.Text.RegularExpressions.Regex.Replace(tyuu.Text, " \(.*\)$", "")
                    If syu.Parent Is Nothing Then
                        ' E.g. "種別X (3)" under "工種Y (5)" under "区分Z (8)" under a root gives 写真区分=
                        ' '区分Z' AND 工種='工種Y'AND 種別='種別X'.
                        tview.RowFilter = "写真区分= " & "'" & msg2 & "'" & " AND 工種=" & "'" & msg1 & "'" & "AND 種別=" & "'" & msg & "'"
                    Else
                        koui = syu.Parent
                        msg3 = System.Text.RegularExpressions.Regex.Replace(syu.Text, " \(.*\)$", "")
                        If koui.Parent Is Nothing Then
                            tview.RowFilter = "写真区分= " & "'" & msg3 & "'" & _
                                " AND 工種=" & "'" & msg2 & "'" & _
                                "AND 種別=" & "'" & msg1 & "'" & _
                                "AND 細別=" & "'" & msg & "'"
                        Else
                        End If
                    End If
                End If
            End If
        End If
        ' The filter changes which grid rows exist, so the chosen view is rebuilt from its first
        ' row.
        If pkubun2.Checked Then
            ' DisposeTiles runs before Clear because Clear alone would only detach the tiles
            ' without disposing them or their bitmaps.
            DisposeTiles(thum)
            thum.Controls.Clear()
            thum.Select()
            picselect()
        ElseIf pkubun3.Checked Then
            DisposeTiles(album)
            album.Controls.Clear()
            album.Select()
            albselect()
        End If
        'トラバースのあとはガベコレする
        GC.Collect()
        GC.WaitForPendingFinalizers()
    End Sub
    'システムツリー上でマウスクリックイベント

    Private Sub syatrees_AfterSelect(ByVal sender As System.Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles syatrees.AfterSelect
        '新しく選択されたノードのノード名を使ってファイルをフィルタ

        cancelFlg_th = True
        cancelFlg_al = True
        Dim syui As Integer
        '選択されたノード
        Dim selectT As New TreeNode
        Dim tyuu As New TreeNode
        Dim kusa As New TreeNode
        Dim syu As New TreeNode
        Dim koui As New TreeNode
        Dim ooi As New TreeNode
        syui = photo.RowCount
        Dim msg, msg1, msg2, msg3 As String
        Dim tempTable As DataTable = photo.DataSource
        Dim tview As DataView = tempTable.DefaultView
        ' Same steps as the syatree handler, but for this tree every filter except the "全体" case
        ' also requires 提出頻度写真=1.
        selectT = syatrees.SelectedNode
        msg = System.Text.RegularExpressions.Regex.Replace(selectT.Text, " \(.*\)$", "")
        If selectT.Parent Is Nothing Then
            msg1 = System.Text.RegularExpressions.Regex.Replace(selectT.Text, " \(.*\)$", "")
            ' "全体" here clears the filter entirely, so rows with any 提出頻度写真 value show as well.
            If msg1 = "全体" Then
                tview.RowFilter = Nothing
            Else
                tview.RowFilter = "大分類= " & "'" & msg1 & "'" & "AND 提出頻度写真=1"
            End If
        Else
            kusa = selectT.Parent
            If kusa.Parent Is Nothing Then
                tview.RowFilter = "写真区分= " & "'" & msg & "'" & "AND 提出頻度写真=1"
            Else
                tyuu = kusa.Parent
                msg1 = System.Text.RegularExpressions.Regex.Replace(kusa.Text, " \(.*\)$", "")
                If tyuu.Parent Is Nothing Then
                    tview.RowFilter = "写真区分= " & "'" & msg1 & "'" & " AND 工種=" & "'" & msg & "'" & "AND 提出頻度写真=1"

                Else
                    syu = tyuu.Parent
                    msg2 = System.Text.RegularExpressions.Regex.Replace(tyuu.Text, " \(.*\)$", "")
                    If syu.Parent Is Nothing Then
                        tview.RowFilter = "写真区分= " & "'" & msg2 & "'" & " AND 工種=" & "'" & msg1 & "'" & "AND 種別=" & "'" & msg & "'" & "AND 提出頻度写真=1"
                    Else
                        koui = syu.Parent
                        msg3 = System.Text.RegularExpressions.Regex.Replace(syu.Text, " \(.*\)$", "")
                        If koui.Parent Is Nothing Then
                            tview.RowFilter = "写真区分= " & "'" & msg3 & "'" & _
                                " AND 工種=" & "'" & msg2 & "'" & _
                                "AND 種別=" & "'" & msg1 & "'" & _
                                "AND 細別=" & "'" & msg & "'" & _
                                "AND 提出頻度写真=1"
                        Else
                        End If
                    End If
                End If
            End If
        End If
        'アルバム/写真一覧がラジオボタンとしてチェックされている方を表示
        If pkubun2.Checked Then
            DisposeTiles(thum)
            thum.Controls.Clear()
            thum.Select()
            picselect()
        ElseIf pkubun3.Checked Then
            DisposeTiles(album)
            album.Controls.Clear()
            album.Select()
            albselect()
        End If
        'トラバースのあとはガベコレする
        GC.Collect()
        GC.WaitForPendingFinalizers()
    End Sub

    ''' <summary>
    ''' Fills thum with 200x200 tiles for the visible grid rows in order, stopping after about one
    ''' screen plus one row and recording where it stopped.
    ''' </summary>
    Private Sub picselect()
        ' Each fill takes a new generation number; a fill started while this one is inside
        ' DoEvents raises it, and this one then stops without adding its current tile.
        fillGen += 1
        Dim myGen As Integer = fillGen
        cancelFlg_th = False
        ' finish stays True only if the loop runs past every row or is cancelled; it is set False
        ' just at the page limit, which is what lets the resize, scroll and wheel handlers call
        ' re_picselect.
        finish = True
        now_cou = 0
        last_cou = 0
        now_i = 0

        Dim syumax As Integer
        Dim cou As Integer
        'DataGridView内の要素数をカウント
        syumax = photo.RowCount

        ' These arrays are sized to RowCount+1 and indexed by grid row number, so slots for
        ' invisible rows and rows past the stop point stay Nothing.
        ReDim thumpne(syumax)
        ReDim pic(syumax)
        ReDim picname(syumax)
        ReDim picbasyo(syumax)

        'フローレイアウトパネル内の要素数
        Dim c As Integer = 0
        '一列の要素数
        Dim yoko As Integer
        '一行の要素数
        Dim tate As Double
        '表示できる要素数(一行あたり)
        Dim jousi As Integer


        ' A cell is 200 wide plus 5+5 margin, so 210; columns use integer division and rows round
        ' up to count a partly visible row. E.g. thum 850x640 gives yoko 4, tate ceil(3.05) = 4,
        ' jousi 16.
        yoko = thum.Width \ (200 + 10)
        tate = Math.Ceiling(thum.Height / (200 + 10))
        jousi = yoko * tate

        'DataGridVIew内の要素数(行数)で繰り返し
        For cou = 0 To syumax - 1
            ' Column 11 of each grid row is used as the index into thumbnail, so it must be a
            ' position in the element order DoWork used.
            Dim imgnum As Integer
            'DataGridView内の何行目かをセット
            imgnum = photo.Rows(cou).Cells(11).Value
            ' Rows that are not visible get no tile and do not count toward c.
            If photo.Rows.Item(cou).Visible Then
                c = c + 1

                ' The tile, its picture box and both labels are all named with the grid row index
                ' as text.
                thumpne(cou) = New Panel
                With thumpne(cou)
                    .BackColor = Color.White
                    .Size = New Size(200, 200)
                    .Padding = New Padding(5, 5, 5, 5)
                    .Margin = New Padding(5, 5, 5, 5)
                    .BorderStyle = BorderStyle.FixedSingle
                    '名称のセット
                    .Name = cou
                End With
                ' A row highlighted in the grid is highlighted on its tile too.
                If photo.Rows.Item(cou).DefaultCellStyle.BackColor = Color.BlanchedAlmond Then
                    thumpne(cou).BackColor = Color.BlanchedAlmond
                End If

                'ピクチャーボックスの生成
                pic(cou) = New PictureBox
                With pic(cou)
                    .BackColor = Color.White
                    .Size = New Size(180, 135)

                    'ロードを待つ
                    .WaitOnLoad = True
                    .BorderStyle = BorderStyle.FixedSingle

                    .Location = New Size(10, 5)
                    .SizeMode = PictureBoxSizeMode.StretchImage

                    '名称のセット
                    .Name = cou
                End With
                'パネルに追加
                thumpne(cou).Controls.Add(pic(cou))

                'パネルにラベルを追加
                picname(cou) = New Label
                With picname(cou)
                    .ForeColor = Color.Black
                    .Size = New Size(200, 30)
                    .Location = New Size(0, 140)
                    .TextAlign = ContentAlignment.MiddleCenter
                    .Name = cou
                End With
                'ラベルのテキストを写真タイトルに
                picname(cou).Text = photo.Rows(cou).Cells(1).Value
                'パネルに撮影箇所のラベルを追加
                picbasyo(cou) = New Label
                With picbasyo(cou)
                    .ForeColor = Color.Black
                    .Size = New Size(200, 20)
                    .Location = New Size(0, 170)
                    .TextAlign = ContentAlignment.MiddleCenter
                    .Name = cou
                End With
                'ラベルのテキストを撮影箇所に
                picbasyo(cou).Text = photo.Rows(cou).Cells(8).Value

                'ピクチャーボックスにイベントハンドラを追加
                AddHandler pic(cou).DoubleClick, AddressOf pic_DoubleClick
                AddHandler pic(cou).MouseClick, AddressOf pic_MouseClick
                '画像の下のパネルのクリックイベントにイベントハンドラを追加
                AddHandler thumpne(cou).Click, AddressOf thumpne_Click
                ' ラベルのクリックイベントにもイベントハンドラを追加
                AddHandler picname(cou).Click, AddressOf picname_Click
                AddHandler picbasyo(cou).Click, AddressOf picbasyo_Click
                'パネルにラベルを追加
                thumpne(cou).Controls.Add(picname(cou))
                thumpne(cou).Controls.Add(picbasyo(cou))


                'ファイル名がわからなかった場合は"No File"と表示
                If thumbnail(imgnum) = "NoFile" Or thumbnail(imgnum) Is Nothing Then
                    ' A column 9 value of "-" shows "NoFile"; any other value is appended to
                    ' "DISC", e.g. a value "2" shows "DISC2".
                    Dim inttxt As String
                    If photo.Rows(cou).Cells(9).Value = "-" Then
                        inttxt = "NoFile"
                    Else
                        inttxt = "DISC" + photo.Rows(cou).Cells(9).Value
                    End If
                    '表示するフォントの設定
                    Dim tfont As New Font("HG創英角ｺﾞｼｯｸUB", 40)
                    ' The text is drawn into the box's own bitmap at (5, 50) in a 40-point font.
                    Dim g As Graphics = AutoGraphics(pic(cou))
                    g.DrawString(inttxt, tfont, Brushes.DarkGray, 5, 50)
                    tfont.Dispose()
                    g.Dispose()
                Else
                    'ファイルを開く
                    Using image_data As System.IO.FileStream = IO.File.OpenRead(thumbnail(imgnum))
                        '画像自体の読み込み処理
                        Dim iSource As Image = Image.FromStream(image_data, False, False)
                        ' Decodes without embedded color management or data validation, shrinks to
                        ' 250x190 whatever the aspect ratio, and the result is then stretched to
                        ' the box's size.
                        Dim iDest As Image = iSource.GetThumbnailImage(250, 190, AddressOf dummy, IntPtr.Zero)

                        Dim g As Graphics = AutoGraphics(pic(cou))
                        g.DrawImage(iDest, 0, 0, pic(cou).Width, pic(cou).Height)
                        ' Both images are disposed before the Using block closes the stream, which
                        ' Image.FromStream needs to stay open while the image is in use; the box
                        ' keeps only the bitmap drawn into.
                        iDest.Dispose()
                        iSource.Dispose()
                        g.Dispose()
                    End Using
                End If

                ' Lets the panel repaint and user input run between tiles; that input can start
                ' another fill or reset thumpne, which the next check detects.
                Application.DoEvents()
                If myGen <> fillGen OrElse thumpne Is Nothing Then
                    GoTo owa
                End If

                ' 写真一覧パネルにパネルを追加
                thum.Controls.Add(thumpne(cou))

            Else

            End If
            ' Stops one row past a screenful, e.g. after the 20th visible tile when jousi is 16
            ' and yoko is 4; if thum is narrower than one cell, yoko and jousi are 0 and the loop
            ' stops after its first row.
            If c >= jousi + yoko Then
                now_cou = c
                now_i = cou
                finish = False

                GoTo owa
            End If
            ' The cancel flag is checked only after the current row is finished.
            If cancelFlg_th Then
                GoTo owa
            End If
        Next
' Every exit path reaches here, and the flag is cleared so the next fill is not cancelled at once.
owa:
        GC.Collect()
        GC.WaitForPendingFinalizers()
        cancelFlg_th = False
    End Sub
    ''' <summary>
    ''' Same flow as picselect for album, with 500x230 tiles holding a picture and a read-only
    ''' detail grid.
    ''' </summary>
    Private Sub albselect()
        fillGen += 1
        Dim myGen As Integer = fillGen
        cancelFlg_al = False
        finish = True
        now_cou = 0
        last_cou = 0
        now_i = 0

        Dim syumax As Integer
        Dim cou As Integer
        'DataGridView内の要素数をカウント
        syumax = photo.RowCount

        ' Indexed by grid row number like the thumbnail arrays.
        ReDim albpne(syumax)
        ReDim alb(syumax)
        ReDim albdita(syumax)


        ' フローレイアウトパネル内の要素数
        Dim c As Integer = 0
        '一列の要素数
        Dim yoko As Integer
        '一行の要素数
        Dim tate As Double
        '表示できる要素数(一行あたり)
        Dim jousi As Integer


        ' Cells are 510 wide and 240 high including margins; e.g. album 1100x700 gives yoko 2,
        ' tate ceil(2.92) = 3, jousi 6.
        yoko = album.Width \ (500 + 10)
        tate = Math.Ceiling(album.Height / (230 + 10))
        jousi = yoko * tate

        'DataGridVIew内の要素数(行数)で繰り返し
        For cou = 0 To syumax - 1
            Dim imgnum As Integer
            'DataGridView内の何行目かをセット
            imgnum = photo.Rows(cou).Cells(11).Value
            ' Rows that are not visible get no tile and do not count toward c.
            If photo.Rows.Item(cou).Visible Then
                c = c + 1
                '1個目のアルバムパネルの生成
                albpne(cou) = New Panel
                With albpne(cou)
                    .BackColor = Color.White
                    .Size = New Size(500, 230)
                    .Padding = New Padding(5, 5, 5, 5)
                    .Margin = New Padding(5, 5, 5, 5)
                    .BorderStyle = BorderStyle.FixedSingle
                End With
                'ピクチャーボックスの生成
                alb(cou) = New PictureBox
                With alb(cou)
                    .BackColor = Color.White
                    .Size = New Size(250, 190)
                    'ロードを待つ
                    .WaitOnLoad = True
                    .BorderStyle = BorderStyle.FixedSingle
                    .Location = New Point(10, 20)
                    .SizeMode = PictureBoxSizeMode.StretchImage
                    '名称のセット
                    .Name = cou
                End With
                'パネルに追加
                albpne(cou).Controls.Add(alb(cou))
                ' Two headerless columns with selection colors equal to the normal ones, so a
                ' selected cell looks unchanged; all editing and resizing is off.
                albdita(cou) = New DataGridView
                With albdita(cou)
                    .Location = New Point(270, 10)
                    .Size = New Size(225, 210)
                    .ColumnCount = 2
                    .Columns(0).HeaderText = "項目"
                    .Columns(1).HeaderText = "値"
                    .ColumnHeadersVisible = False
                    .RowHeadersVisible = False
                    .DefaultCellStyle.BackColor = Color.White
                    .Columns(1).DefaultCellStyle.SelectionBackColor = Color.White
                    .Columns(1).DefaultCellStyle.SelectionForeColor = Color.Black
                    .Columns(0).Width = 70
                    .Columns(1).Width = 135
                    .Columns(0).DefaultCellStyle.BackColor = Color.LightCyan
                    .Columns(0).DefaultCellStyle.SelectionBackColor = Color.LightCyan
                    .Columns(0).DefaultCellStyle.SelectionForeColor = Color.Black
                    .RowHeadersVisible = False
                    .BackgroundColor = Color.White
                    .BorderStyle = BorderStyle.None
                    .GridColor = Color.Black
                    .AllowUserToAddRows = False
                    .AllowUserToDeleteRows = False
                    .AllowUserToResizeColumns = False
                    .AllowUserToResizeRows = False
                    .ReadOnly = True
                    .CurrentCell = Nothing
                End With
                ' The highlight is applied to both the tile and the grid background.
                If photo.Rows.Item(cou).DefaultCellStyle.BackColor = Color.BlanchedAlmond Then
                    albpne(cou).BackColor = Color.BlanchedAlmond
                    albdita(cou).BackgroundColor = Color.BlanchedAlmond
                End If
                '詳細の内容をセット
                albdita(cou).Rows.Add("シリアル番号", photo.Rows(cou).Cells(0).Value)
                ' With the row above, grid columns 0 to 8 become nine label and value pairs in
                ' this fixed order.
                albdita(cou).Rows.Add("写真タイトル", photo.Rows(cou).Cells(1).Value)
                albdita(cou).Rows.Add("大分類", photo.Rows(cou).Cells(2).Value)
                albdita(cou).Rows.Add("写真区分", photo.Rows(cou).Cells(3).Value)
                albdita(cou).Rows.Add("工種", photo.Rows(cou).Cells(4).Value)
                albdita(cou).Rows.Add("種別", photo.Rows(cou).Cells(5).Value)
                albdita(cou).Rows.Add("細別", photo.Rows(cou).Cells(6).Value)
                albdita(cou).Rows.Add("撮影日", photo.Rows(cou).Cells(7).Value)
                albdita(cou).Rows.Add("撮影箇所", photo.Rows(cou).Cells(8).Value)

                'ピクチャーボックスにイベントハンドラを追加
                AddHandler alb(cou).DoubleClick, AddressOf pic_DoubleClick
                ' Double-click shares pic_DoubleClick with the thumbnail view, while single clicks
                ' go to album-specific handlers.
                AddHandler alb(cou).MouseClick, AddressOf alb_MouseClick
                '画像の下のパネルのクリックイベントにイベントハンドラを追加
                AddHandler albpne(cou).Click, AddressOf albpne_Click
                ' DataGridViewパネルに追加
                albpne(cou).Controls.Add(albdita(cou))


                'ファイル名がわからなかった場合は"No File"と表示
                If thumbnail(imgnum) = "NoFile" Or thumbnail(imgnum) Is Nothing Then
                    ' Same marker text rule as in picselect.
                    Dim inttxt As String
                    If photo.Rows(cou).Cells(9).Value = "-" Then
                        inttxt = "NoFile"
                    Else
                        inttxt = "DISC" + photo.Rows(cou).Cells(9).Value
                    End If
                    '表示するフォントの設定
                    Dim tfont As New Font("HG創英角ｺﾞｼｯｸUB", 40)
                    Dim g As Graphics = AutoGraphics(alb(cou))
                    g.DrawString(inttxt, tfont, Brushes.DarkGray, 5, 50)
                    tfont.Dispose()
                    g.Dispose()
                Else
                    'ファイルを開く
                    Using image_data As System.IO.FileStream = IO.File.OpenRead(thumbnail(imgnum))
                        '画像自体の読み込み処理
                        Dim iSource As Image = Image.FromStream(image_data, False, False)
                        Dim iDest As Image = iSource.GetThumbnailImage(250, 190, AddressOf dummy, IntPtr.Zero)

                        Dim g As Graphics = AutoGraphics(alb(cou))
                        ' Unlike picselect, the 250x190 thumbnail is drawn at its own size from
                        ' the top-left corner instead of being scaled to the box.
                        g.DrawImage(iDest, 0, 0, iDest.Width, iDest.Height)
                        iDest.Dispose()
                        iSource.Dispose()
                        g.Dispose()
                    End Using
                End If

                ' Same reentrancy check as in picselect.
                Application.DoEvents()
                If myGen <> fillGen OrElse albpne Is Nothing Then
                    GoTo ba
                End If

                ' アルバム一覧パネルにパネルを追加
                album.Controls.Add(albpne(cou))
            Else
            End If

            ' The album view keeps four extra tiles beyond a screen plus a row, e.g. 6 + 2 + 4 =
            ' 12 for the 1100x700 case above.
            If c >= jousi + (yoko + 4) Then
                now_cou = c
                now_i = cou
                finish = False

                GoTo ba
            End If
            ' Checked only after the current row is finished.
            If cancelFlg_al Then
                GoTo ba
            End If
        Next
' Every exit path reaches here, and the album flag is cleared for the next fill.
ba:
        GC.Collect()
        GC.WaitForPendingFinalizers()
        cancelFlg_al = False
    End Sub
    'サイズ変更・スクロールイベントの処理
    Private Sub thum_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles thum.Resize
        '写真一覧が表示されている場合の処理
        If finish Then
            ' finish True means no paused fill is waiting, so a resize has nothing more to load.
            Exit Sub
        Else
            re_picselect()
        End If
    End Sub
    ''' <summary>
    ''' Only a downward vertical scroll continues a paused fill.
    ''' </summary>
    Private Sub thum_Scroll(ByVal sender As Object, ByVal e As System.Windows.Forms.ScrollEventArgs) Handles thum.Scroll
        '写真一覧が表示されている場合の処理
        If e.ScrollOrientation = ScrollOrientation.VerticalScroll Then
            ' A new value below the old one means the view moved up.
            If e.NewValue - e.OldValue < 0 Then
                '上方向へスクロールした時
                Exit Sub
            End If
            If finish Then
                Exit Sub
            End If
            re_picselect()
        End If
    End Sub
    'マウスで操作した時用
    Private Sub thum_MouseWheel(ByVal sender As Object, ByVal e As MouseEventArgs) Handles thum.MouseWheel
        ' A positive Delta is an upward wheel turn and is ignored; zero or negative continues a
        ' paused fill.
        If e.Delta > 0 Then
            Exit Sub
        Else
            If finish Then
                Exit Sub
            End If
            re_picselect()
        End If
    End Sub
End Class
