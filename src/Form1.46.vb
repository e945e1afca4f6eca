' Loads core-photo records from a COREPIC.XML and lays them out in batches, and lists "other
' deliverable" files from a second XML in a clickable grid. Both the XML and the image and data
' files sit in PIC or OTHRS folders directly under root when the opened file is BORING.XML, and
' under root\BORING otherwise. re_coreselect builds one panel per photo node, holding a thumbnail
' and a read-only grid of its fields. It starts at now_i + 1 and, when a batch limit is reached,
' stores the last index in now_i and clears finish_cr so a later call can continue. Every file
' path is checked with IsInFolder against its folder before it is shown, opened or remembered in
' safile.
Imports System.IO
Imports System.Xml


Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    '同フォルダ内(additionally)にあるコア写真表示(複数)
    Private Sub re_coreselect()

        Dim i As Integer
        Dim core_p As Integer, core_c As Integer
        Dim xdoc As New XmlDocument ' XMLドキュメントを生成する
        Dim xpath As String

        '核XML保持
        If Dir(openfile) = "BORING.XML" Then 'ファイル選択による分岐(ボーリングの場合はパスの構成が異なる)
            ' Dir returns only the file name of openfile, so this branch is taken when the opened
            ' file is BORING.XML; root is then taken to be the boring folder itself.
            xpath = root & "\PIC\COREPIC.XML" '核XMLファイルパス
        Else
            xpath = root & "\BORING\PIC\COREPIC.XML" '核XMLファイルパス
        End If
        ' Load throws if the file is missing or is not well-formed XML, and nothing here catches
        ' it, so the exception reaches the caller.
        xdoc.Load(xpath) ' ドキュメントをロードする

        ' Elements come back in document order, and index i into this list is the same index used
        ' for corepne, core, coredata and corethumb, so those arrays must hold at least
        ' nodes.Count entries.
        Dim nodes As XmlNodeList = xdoc.GetElementsByTagName("デジタルコア写真情報") 'テーブルの作成(コア写真情報をセット)

        Dim core_filenam As String

        Dim core_f As String
        'コア写真継続準備
        cancelFlg_cr = False 'フラグを降ろす
        ' Stays True unless the batch limit below stops the loop early, so after the call True
        ' means no further batch is pending.
        finish_cr = True '読み込み全完了フラグ
        core_p = nodes.Count 'コア写真数

        core_c = 0 'コア格納用変数の初期化

        Dim coreper_l As Integer 'コア写真を横に幾つ並べるか変数
        Dim corepel As Double 'コア写真を縦に幾つ並べるか変数(読み込み時は何個読み込むか)
        Dim coremulti As Integer

        ' Panels are 500 wide plus 5+5 margin, giving 510, and 240 high plus margins, giving 250;
        ' for a 1540x600 area this gives 1540 \ 510 = 3 across and Ceiling(2.4) = 3 down.
        coreper_l = TableLayoutPanel10.Width \ 510
        corepel = Math.Ceiling(TableLayoutPanel10.Height / 250)
        coremulti = coreper_l * corepel

        'コア格納用の配列の継続設定
        Dim corenow As Integer = now_i + 1
        ' now_i is the index of the last node placed by the previous call, so it must be -1 for
        ' node 0 to be included; with no nodes, or with now_i already at the end, the loop body
        ' never runs.
        For i = corenow To core_p - 1 'コア写真の数だけループ
            'コア写真のパネル

            now_cou = now_cou + 1
            corepne(i) = New Panel
            With corepne(i) 'PictureBoxをフラットにしてboader色を変更
                .BackColor = Color.White
                ' These dimensions are what the 510 and 250 divisors above assume; changing them
                ' without changing those keeps the column count wrong.
                .Size = New Drawing.Size(500, 240)
                .Padding = New Padding(5, 5, 5, 5)
                .Margin = New Padding(5, 5, 5, 5)
                .BorderStyle = BorderStyle.FixedSingle
            End With

            'コア写真
            core(i) = New PictureBox
            ' The box is 250x190, the same size the thumbnail is drawn at below, so the image
            ' fills it exactly.
            With core(i)
                .BackColor = Color.White
                .Size = New Drawing.Size(250, 190)
                .WaitOnLoad = True
                .BorderStyle = BorderStyle.FixedSingle
                .Location = New Drawing.Size(10, 20)
                .SizeMode = PictureBoxSizeMode.StretchImage
            End With
            corepne(i).Controls.Add(core(i))

            'DataGrid追加
            coredata(i) = New DataGridView
            With coredata(i)
                'データグリッドビューを配置し、サイズを設定する。
                .Location = New Drawing.Size(270, 10)

                ' The grid starts at x=270, right of the 10+250 picture, and its 225 width ends at
                ' 495 inside the 500-wide panel; the 90+115 column widths fit inside that.
                .Size = New Drawing.Size(225, 220)

                'データグリッドビューに列を2列追加する。
                .ColumnCount = 2
                .Columns(0).HeaderText = "項目"
                .Columns(1).HeaderText = "値"


                'データグリッドビューのヘッダーを非表示に設定する。
                .ColumnHeadersVisible = False

                'データグリッドビューのレコード番号欄を非表示（デフォルト値）にする。
                .RowHeadersVisible = False

                .DefaultCellStyle.BackColor = Color.White

                .Columns(1).DefaultCellStyle.SelectionBackColor = Color.White
                .Columns(1).DefaultCellStyle.SelectionForeColor = Color.Black
                'データグリッドビューの列幅を変更する。
                .Columns(0).Width = 90
                .Columns(1).Width = 115
                'データグリッドビューの1列目の表示書式を設定する。
                .Columns(0).DefaultCellStyle.BackColor = Color.LightCyan
                .Columns(0).DefaultCellStyle.SelectionBackColor = Color.LightCyan
                .Columns(0).DefaultCellStyle.SelectionForeColor = Color.Black

                'データグリッドビューのレコード番号欄を非表示に設定する。
                .RowHeadersVisible = False

                'データグリッドビュー背景色をデフォルトの灰色から白に変更
                .BackgroundColor = Color.White

                'データグリッドビューのスタイル設定をする。
                .BorderStyle = BorderStyle.None
                .GridColor = Color.Black
                .AllowUserToAddRows = False
                .AllowUserToDeleteRows = False
                .AllowUserToResizeColumns = False
                .AllowUserToResizeRows = False
                .ReadOnly = True
                .CurrentCell = Nothing
            End With

            ' Every field follows the same pattern: SelectNodes counts the child elements with
            ' that name, and when there are none a "-" row is added; otherwise Item returns the
            ' first such child and its text is shown.
            If nodes.Item(i).SelectNodes("写真ファイル名").Count = 0 Then
                coredata(i).Rows.Add(New String() {"写真ファイル名", "-"})
            Else
                coredata(i).Rows.Add(New String() {"写真ファイル名", nodes.Item(i).Item("写真ファイル名").InnerText})

                ' A file name whose first character is "R" tints both the panel and the grid
                ' background so these records stand out.
                If Strings.Left(nodes.Item(i).Item("写真ファイル名").InnerText, 1) = "R" Then '最初の一文字
                    corepne(i).BackColor = Color.BlanchedAlmond
                    coredata(i).BackgroundColor = Color.BlanchedAlmond
                End If

            End If
            If nodes.Item(i).SelectNodes("ボーリング名").Count = 0 Then
                coredata(i).Rows.Add(New String() {"ボーリング名", "-"})
            Else
                coredata(i).Rows.Add(New String() {"ボーリング名", nodes.Item(i).Item("ボーリング名").InnerText})
            End If
            If nodes.Item(i).SelectNodes("ボーリング連番").Count = 0 Then
                coredata(i).Rows.Add(New String() {"ボーリング連番", "-"})
            Else
                coredata(i).Rows.Add(New String() {"ボーリング連番", nodes.Item(i).Item("ボーリング連番").InnerText})
            End If
            If nodes.Item(i).SelectNodes("コア上端深度").Count = 0 Then
                coredata(i).Rows.Add(New String() {"コア上端深度", "-"})
            Else
                ' Depth values get " m" appended for display only; the XML text is not parsed as a
                ' number.
                coredata(i).Rows.Add(New String() {"コア上端深度", nodes.Item(i).Item("コア上端深度").InnerText & " m"})
            End If
            If nodes.Item(i).SelectNodes("コア下端深度").Count = 0 Then
                coredata(i).Rows.Add(New String() {"コア下端深度", "-"})
            Else
                coredata(i).Rows.Add(New String() {"コア下端深度", nodes.Item(i).Item("コア下端深度").InnerText & " m"})
            End If
            If nodes.Item(i).SelectNodes("撮影年月日").Count = 0 Then
                coredata(i).Rows.Add(New String() {"撮影年月日", "-"})
            Else
                coredata(i).Rows.Add(New String() {"撮影年月日", nodes.Item(i).Item("撮影年月日").InnerText})
            End If
            If nodes.Item(i).SelectNodes("撮影時間").Count = 0 Then
                coredata(i).Rows.Add(New String() {"撮影時間", "-"})
            Else
                coredata(i).Rows.Add(New String() {"撮影時間", nodes.Item(i).Item("撮影時間").InnerText})
            End If
            If nodes.Item(i).SelectNodes("撮影日天候").Count = 0 Then
                coredata(i).Rows.Add(New String() {"撮影日天候", "-"})
            Else
                coredata(i).Rows.Add(New String() {"撮影日天候", nodes.Item(i).Item("撮影日天候").InnerText})
            End If
            If nodes.Item(i).SelectNodes("撮影箇所").Count = 0 Then
                coredata(i).Rows.Add(New String() {"撮影箇所", "-"})
            Else
                coredata(i).Rows.Add(New String() {"撮影箇所", nodes.Item(i).Item("撮影箇所").InnerText})
            End If
            ' Unlike the other fields, a missing comment adds no row at all, so grids can have 9
            ' or 10 rows.
            If nodes.Item(i).SelectNodes("コア写真コメント").Count = 0 Then
            Else 'コア写真コメント
                coredata(i).Rows.Add(New String() {"コア写真コメント", nodes.Item(i).Item("コア写真コメント").InnerText})

            End If
            ' Each handler is attached to a newly created control, so each control gets exactly
            ' one handler per call.
            AddHandler core(i).DoubleClick, AddressOf core_DoubleClick
            AddHandler core(i).Click, AddressOf core_Click
            AddHandler corepne(i).Click, AddressOf corepne_Click
            corepne(i).Controls.Add(coredata(i))

            'DataGrid追加終了以下イメージ取り込み

            If nodes.Item(i).SelectNodes("写真ファイル名").Count = 0 Then
                ' An empty name makes core_f the PIC folder path itself, which File.Exists
                ' rejects, so the record falls to the NoFile branch.
                core_filenam = ""
            Else
                core_filenam = nodes.Item(i).Item("写真ファイル名").InnerText
            End If

            If Dir(openfile) = "BORING.XML" Then 'ファイル選択による分岐(ボーリングの場合はパスの構成が異なる)
                core_f = root & "\PIC\" & core_filenam
            Else
                core_f = root & "\BORING\PIC\" & core_filenam
            End If

            ' Path.GetDirectoryName(xpath) is the same PIC folder built in core_f, so a file name
            ' that climbs out of that folder is treated like a missing file; Name keeps core_f in
            ' both branches so the double-click handler can report it.
            If IsInFolder(Path.GetDirectoryName(xpath), core_f) AndAlso File.Exists(core_f) Then
                corethumb(i) = core_f
                core(i).Name = core_f
            Else
                corethumb(i) = "NoFile"
                core(i).Name = core_f
            End If

            '以下イメージ読み込み
            Dim gph As Graphics
            Dim img As Image, timg As Image
            Dim navifile As String
            Dim nf As Object
            If corethumb(i) = "NoFile" Or corethumb(i) Is Nothing Then

                navifile = "NoFile"
                ' Missing images get the text NoFile drawn on the Graphics that AutoGraphics
                ' returns for the box, in place of a thumbnail.
                nf = New System.Drawing.Font("HG創英角ｺﾞｼｯｸUB", 40)
                gph = AutoGraphics(core(i))
                gph.DrawString(navifile, nf, Brushes.DarkGray, 5, 50)
                nf.Dispose()
                gph.Dispose()

            Else
                ' The Using block closes the file stream once drawing is done; the image is
                ' decoded without validating its data.
                Using stream_thmb As System.IO.FileStream = System.IO.File.OpenRead(corethumb(i)) 'ファイルストリームを生成(GCで処理)
                    ' ファイルを読み込む
                    img = Image.FromStream(stream_thmb, False, False)
                    ' GetThumbnailImage scales to exactly 250x190 without keeping the aspect
                    ' ratio; the abort callback argument is required by the signature.
                    timg = img.GetThumbnailImage(250, 190, New System.Drawing.Image.GetThumbnailImageAbort(AddressOf dummy), IntPtr.Zero)
                    gph = AutoGraphics(core(i))
                    ''重ね書き
                    gph.DrawImage(timg, 0, 0, timg.Width, timg.Height)
                    timg.Dispose()
                    gph.Dispose()
                End Using
            End If


            ' Pending window messages are processed after each panel, so the form repaints while
            ' loading and cancelFlg_cr can change before it is tested below.
            Application.DoEvents()

            corpic_p.Controls.Add(corepne(i))

            'まだ表示してない子で残り選択状況一致するのがあった場合処理終了

            If now_cou >= now_i + (coreper_l * 4) Then 'A→ここは表示数に対して5倍とかにすると手動での切り替えが可能
                ' now_cou counts every panel added so far. With now_cou starting at 0, now_i at -1
                ' and 3 panels across, the limit is -1 + 12 = 11, so nodes 0 to 10 are placed and
                ' now_i becomes 10. The next call starts at 11 and stops at 22. If coreper_l is 0,
                ' the limit equals now_i and each call places one panel.
                now_i = i
                finish_cr = False
                Exit For
            End If

            ' On cancel, now_i is not advanced, so a later call would start again from the same
            ' node.
            If cancelFlg_cr = True Then
                Exit For
            End If
        Next

        ' This forces a full collection and waits for finalizers before focus returns to the
        ' panel.
        GC.Collect()
        GC.WaitForPendingFinalizers()
        cancelFlg_al = False
        corpic_p.Select()
    End Sub

    Private Sub core_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim fileName As String
        Dim picDir As String
        ' Name is read late-bound; the loop above set each thumbnail's Name to its full path, even
        ' when that file was missing.
        fileName = sender.name

        If Dir(openfile) = "BORING.XML" Then 'ファイル選択による分岐(ボーリングの場合はパスの構成が異なる)
            picDir = root & "\PIC"
        Else
            picDir = root & "\BORING\PIC"
        End If

        ' Containment and existence are checked again at click time because the file may have
        ' changed since loading; Process.Start opens the file with its associated program, and any
        ' failure is turned into a message box.
        If IsInFolder(picDir, fileName) AndAlso File.Exists(fileName) Then
            Try
                Process.Start(fileName)
            Catch ex As Exception

                MsgBox("このファイルは開けません。", MsgBoxStyle.Information, "ファイルを開く")

            End Try
        Else
            MsgBox("指定されたファイルが存在しません。", MsgBoxStyle.Information, "ファイルを開く")
        End If

    End Sub

    ''' <summary>
    ''' Clicking a panel or a thumbnail only moves focus to corpic_p.
    ''' </summary>
    Private Sub corepne_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        corpic_p.Select()
    End Sub

    Private Sub core_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        corpic_p.Select()

    End Sub

#Region "その他成果"

    ''' <summary>
    ''' Declared WithEvents, so the Handles clauses below move to whichever grid is assigned; the
    ''' new grid built in othrfls gets these handlers.
    ''' </summary>
    Private WithEvents othrf As DataGridView
    ''' <summary>
    ''' othop is the path of the XML to list. Each call adds a new label and a new grid to othrs_p
    ''' without removing earlier ones.
    ''' </summary>
    Public Sub othrfls(ByVal othop As String) 'その他成果閲覧本隊

        othrf_l = New Label
        With othrf_l
            .Size = New Size(480, 50)
            .Text = "その他成果一覧"
            .Font = New Font(15, 15)
            .Dock = DockStyle.Fill
            .TextAlign = ContentAlignment.MiddleCenter
        End With
        othrs_p.Controls.Add(othrf_l)

        'XML読み込み
        Dim xdoc As New XmlDocument ' XMLドキュメントを生成する
        xdoc.Load(othop) ' ドキュメントをロードする
        Dim nodes_j As XmlNodeList = xdoc.GetElementsByTagName("基礎情報") 'テーブルの作成(工事基礎情報のみセット)
        Dim nodes As XmlNodeList = xdoc.GetElementsByTagName("その他電子情報") 'テーブルの作成(その他成果情報のみセット)

        othrf = New DataGridView
        With othrf
            ' Columns start at zero and are added one by one below, so their order fixes the cell
            ' indexes 0 to 4 used when the rows are filled.
            .ColumnCount = 0

            .ColumnHeadersVisible = True

            '列ヘッダーのスタイル設定をする
            .ColumnHeadersDefaultCellStyle.BackColor = Color.AliceBlue
            .ColumnHeadersDefaultCellStyle.SelectionBackColor = Color.AliceBlue
            .ColumnHeadersDefaultCellStyle.SelectionForeColor = Color.Black
            .ColumnHeadersBorderStyle = DataGridViewHeaderBorderStyle.Single
            .ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.DisableResizing
            '行のスタイル設定をする
            .RowTemplate.Height = 30
            .RowHeadersVisible = False

            '一般的なスタイル設定をする
            .BackgroundColor = Color.LightYellow
            .BorderStyle = BorderStyle.None
            .GridColor = Color.Black
            .AllowUserToAddRows = False
            .AllowUserToDeleteRows = False
            .AllowUserToResizeColumns = True
            .AllowUserToResizeRows = False
            .ReadOnly = True
            .Dock = DockStyle.Fill
            .CurrentCell = Nothing
            .Margin = New Padding(20, 10, 10, 0)
            .RowsDefaultCellStyle.Padding = New Padding(8, 3, 8, 3)
            .ScrollBars = ScrollBars.Both
            'ヘッダーテキスト表示位置を中央にする
            .ColumnHeadersDefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter

            .ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText 'ヘッダーテキストなしでコピー
        End With

        '1列目は数字
        Dim column1 As New DataGridViewTextBoxColumn
        With column1
            .Name = "番号"
            .SortMode = DataGridViewColumnSortMode.NotSortable
            .Width = 45
            .DefaultCellStyle.SelectionBackColor = Color.White
            .DefaultCellStyle.SelectionForeColor = Color.Black
            .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
        End With
        othrf.Columns.Add(column1)

        '2列目はリンク
        Dim column2 As New DataGridViewLinkColumn
        ' The name of this link column is what the click handlers match on, so renaming it
        ' disables opening files and the right-click menu path.
        With column2
            .Name = "ファイル名"
            .Width = 100
            .SortMode = DataGridViewColumnSortMode.NotSortable
            .DefaultCellStyle.SelectionBackColor = Color.White
            .DefaultCellStyle.SelectionForeColor = Color.Black
            .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
        End With
        othrf.Columns.Add(column2)

        '3列目はテキスト
        Dim column3 As New DataGridViewTextBoxColumn
        With column3
            .Name = "作成ソフトウェア名"
            .Width = 120
            .SortMode = DataGridViewColumnSortMode.NotSortable
            .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            .DefaultCellStyle.SelectionBackColor = Color.White
            .DefaultCellStyle.SelectionForeColor = Color.Black
        End With
        othrf.Columns.Add(column3)

        '4列目はテキスト
        Dim column4 As New DataGridViewTextBoxColumn
        With column4
            .Name = "内容"
            .Width = 140
            .SortMode = DataGridViewColumnSortMode.NotSortable
            .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            .DefaultCellStyle.SelectionBackColor = Color.White
            .DefaultCellStyle.SelectionForeColor = Color.Black
        End With
        othrf.Columns.Add(column4)

        '5列目はテキスト
        Dim column5 As New DataGridViewTextBoxColumn
        With column5
            .Name = "その他コメント"
            .Width = 120
            .SortMode = DataGridViewColumnSortMode.NotSortable
            .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            .DefaultCellStyle.SelectionBackColor = Color.White
            .DefaultCellStyle.SelectionForeColor = Color.Black
        End With
        othrf.Columns.Add(column5)


        Dim i As Integer 'ループカウント用の変数宣言
        Dim j As Integer
        ' One row is added per other-information node, numbered from 1 in the first column.
        For i = 0 To nodes.Count - 1 'その他ノード(その他情報毎)分繰り返し

            othrf.Rows.Add() '行の追加

            ' AllowUserToAddRows is False, so there is no trailing new-row placeholder and
            ' RowCount - 1 is the row just added.
            j = othrf.RowCount - 1

            othrf.Rows(j).Cells(0).Value = i + 1

            If nodes.Item(i).SelectNodes("電子データファイル名").Count = 0 Then
                othrf.Rows(j).Cells(1).Value = "-"
            Else
                ' SelectSingleNode returns the first matching child, so only the first file name
                ' is shown when several exist.
                othrf.Rows(j).Cells(1).Value = nodes.Item(i).SelectSingleNode("電子データファイル名").InnerText
            End If

            If nodes.Item(i).SelectNodes("電子データ用ソフトウェア名").Count = 0 Then
                othrf.Rows(j).Cells(2).Value = "-"
            Else
                othrf.Rows(j).Cells(2).Value = nodes.Item(i).SelectSingleNode("電子データ用ソフトウェア名").InnerText
            End If

            If nodes.Item(i).SelectNodes("電子データファイル内容").Count = 0 Then
                othrf.Rows(j).Cells(3).Value = "-"
            Else
                othrf.Rows(j).Cells(3).Value = nodes.Item(i).SelectSingleNode("電子データファイル内容").InnerText
            End If

            If nodes.Item(i).SelectNodes("その他コメント").Count = 0 Then
                othrf.Rows(j).Cells(4).Value = "-"
            Else
                othrf.Rows(j).Cells(4).Value = nodes.Item(i).SelectSingleNode("その他コメント").InnerText
            End If


        Next

        Dim oth_h As Integer = othrf.RowCount
        ' Each row is 30 high from RowTemplate, plus 27 for the header; 4 rows give 4*30+27 = 147.
        othrf.Size = New Size(600, oth_h * 30 + 27)

        othrs_p.Controls.Add(othrf)

    End Sub

    'セルを描画するためのイベント
    Sub othrf_CellPainting(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellPaintingEventArgs) Handles othrf.CellPainting


        'セルを描画する
        If e.ColumnIndex >= 0 And e.RowIndex >= 0 Then
            'e.PaintはPaintPartsプロパティによって、
            '描画する部分が決定される
            '描画する部分から、フォーカス枠を取り除く
            Dim paintParts As DataGridViewPaintParts =
                e.PaintParts And Not DataGridViewPaintParts.Focus

            'セルを描画する
            e.Paint(e.ClipBounds, paintParts)

            '描画が完了したことを知らせる
            e.Handled = True
        End If
    End Sub

    '成果実体のファイルオープンクリック
    Private Sub othrf_CellContentClick(ByVal sender As System.Object, _
        ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles othrf.CellContentClick

        Dim senddgv As DataGridView = DirectCast(sender, DataGridView)
        Dim fileName As String
        Dim datanam As String
        Dim othrsDir As String
        ' Only clicks in the file-name column act; the cell value is the displayed text, so a "-"
        ' placeholder becomes a path that fails the checks and shows the missing-file message.
        If e.RowIndex >= 0 And senddgv.Columns.Item(e.ColumnIndex).Name = "ファイル名" Then
            datanam = senddgv(e.ColumnIndex, e.RowIndex).Value

            If Dir(openfile) = "BORING.XML" Then 'ファイル選択による分岐(ボーリングの場合はパスの構成が異なる)
                othrsDir = root & "\OTHRS"
            Else
                othrsDir = root & "\BORING\OTHRS"
            End If
            ' The cell text is joined directly to the OTHRS folder, and IsInFolder then decides
            ' whether the resulting path may be opened.
            fileName = othrsDir & "\" & datanam

            If IsInFolder(othrsDir, fileName) AndAlso File.Exists(fileName) Then
                Try
                    Process.Start(fileName)
                Catch ex As Exception

                    MsgBox("このファイルは開けません。", MsgBoxStyle.Information, "ファイルを開く")

                End Try
            Else
                MsgBox("指定されたファイルが存在しません。", MsgBoxStyle.Information, "ファイルを開く")
            End If

        End If
        ' Focus moves to TableLayoutPanel10 after any content click, whether or not a file was
        ' opened.
        TableLayoutPanel10.Select()
    End Sub

    '右クリックの場には座標情報が常に返されているので解釈の必要あり
    '現状フォルダオープン機能のみ
    Private Sub othrf_CellMouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellMouseEventArgs) Handles othrf.CellMouseClick
        Dim datanam As String
        ' Cleared on every mouse click, so safile holds a path only after a right-click on a
        ' file-name cell whose path IsInFolder accepts; unlike opening, no existence check is made
        ' here.
        safile = ""

        Dim senddgv As DataGridView = DirectCast(sender, DataGridView)
        If e.Button = Windows.Forms.MouseButtons.Right Then
            If e.RowIndex >= 0 And senddgv.Columns.Item(e.ColumnIndex).Name = "ファイル名" Then
                datanam = senddgv(e.ColumnIndex, e.RowIndex).Value

                Dim othrsDir As String
                If Dir(openfile) = "BORING.XML" Then 'ファイル選択による分岐(ボーリングの場合はパスの構成が異なる)
                    othrsDir = root & "\OTHRS"
                Else
                    othrsDir = root & "\BORING\OTHRS"
                End If
                If IsInFolder(othrsDir, othrsDir & "\" & datanam) Then
                    safile = othrsDir & "\" & datanam
                End If
                ' The menu opens at the screen position of the cursor even when safile was left
                ' empty.
                ContextMenuStrip1.Show(Control.MousePosition)

            End If
        End If
    End Sub

    Private WithEvents testh As DataGridView

#End Region

End Class
