' Handles the survey-results view of Form1. It paints and answers clicks for the survey
' information grid and the result-file grid, and it builds the document list grid. Clicking a
' survey detail cell reads the matching 測量情報 element from the XML file at survfile and fills a new
' Form3. Clicking or right-clicking a result file name builds a path under root, then opens that
' file or shows ContextMenuStrip1. Each path uses one test: when openfile is named SURVEY.XML the
' folders sit directly under root, otherwise under root\SURVEY. The handlers read values at fixed
' column offsets, so each grid's column order must stay as it is.
Imports System.IO 'ファイル関連のライブラリの読み込み
Imports System.Xml 'xml関連のライブラリ読み込み
Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    '変数宣言 (Form1全体で使用するグローバル変数)

#Region "Formデザイン用"

    ''' <summary>
    ''' Created and filled anew each time doc runs.
    ''' </summary>
    Private WithEvents doc_h As System.Windows.Forms.DataGridView


#End Region

#Region "測量成果概要 情報の表示"

    '測量成果セルのページング時の線の制御
    Private Sub ouyou_h_CellPainting(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellPaintingEventArgs)

        '対象 =でなく= ヘッダー
        If e.ColumnIndex >= 0 And e.RowIndex >= 0 Then

            Dim paintParts As DataGridViewPaintParts
            ' Clearing the Focus flag paints every other part as usual but leaves out the dotted
            ' focus rectangle, so a clicked cell shows no outline.
            paintParts = e.PaintParts And Not DataGridViewPaintParts.Focus

            e.Paint(e.ClipBounds, paintParts)

            ' Handled stops the grid from painting the cell again with its defaults, which would
            ' bring the focus rectangle back. Header cells have index -1, skip this block and keep
            ' the default painting.
            e.Handled = True

        End If

    End Sub

    '測量情報詳細クリック時の表示
    Private Sub ouyou_h_CellClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs)

        '========================
        ' 表示処理
        '========================
        Dim datah As DataGridView = CType(sender, DataGridView)

        ' Row index -1 is the header, so a click there is ignored. The clicked row must hold the
        ' display name four columns to the left and a zero-based element index one column to the
        ' left.
        If e.RowIndex >= 0 And datah.Columns(e.ColumnIndex).Name = "測量情報詳細" Then

            Dim f3 As Form3 = New Form3()

            f3.Label1.Text = "測量情報詳細：" + datah(e.ColumnIndex - 4, e.RowIndex).Value

            Try

                Dim survhead As XmlDocument = New XmlDocument
                ' A non-numeric value here throws when converted to Integer and ends in the catch
                ' below. The number picks an element by position: 0 is the first 測量情報 element and
                ' 2 is the third.
                Dim data1 As Integer = datah(e.ColumnIndex - 1, e.RowIndex).Value

                ' The file is loaded again on every click, so the details always follow what is on
                ' disk.
                survhead.Load(survfile)

                Dim sxml1 As XmlNodeList

                ' GetElementsByTagName searches the whole document, so the index counts 測量情報
                ' elements in document order at any depth.
                sxml1 = survhead.GetElementsByTagName("測量情報")

                Dim c1 As String 'その他データフォルダ
                Dim c2 As String '記録フォルダ
                Dim c3 As String '成果フォルダ
                Dim c6 As String '画像種別・モデル数
                Dim c11 As String '解像度
                Dim c12 As String 'アナログデジタル区分
                Dim c13 As String '新規修正区分
                Dim c14 As String '地図情報レベル・点数
                Dim c15 As String '距離
                Dim c16 As String '面積

                ' Each item becomes a row of three cells: the first character of its label, the
                ' rest of the label, and the value. The three folder rows and the map level row
                ' always appear, with "-" when the element is missing; the items after them are
                ' skipped instead. An index past the last element gives Nothing, and the exception
                ' that follows lands in the catch.
                If sxml1(data1).SelectNodes("測量記録フォルダパス名").Count = 0 Then
                    f3.DataGridView2.Rows.Add("測", "量記録フォルダ", "-")
                Else
                    ' The default indexer returns the first child element with this name, so when
                    ' the element is repeated only its first copy is shown.
                    c2 = sxml1(data1)("測量記録フォルダパス名").InnerText
                    f3.DataGridView2.Rows.Add("測", "量記録フォルダ", c2)
                End If

                If sxml1(data1).SelectNodes("測量成果フォルダパス名").Count = 0 Then
                    f3.DataGridView2.Rows.Add("測", "量成果フォルダ", "-")
                Else
                    c3 = sxml1(data1)("測量成果フォルダパス名").InnerText
                    f3.DataGridView2.Rows.Add("測", "量成果フォルダ", c3)
                End If

                If sxml1(data1).SelectNodes("その他データフォルダパス名").Count = 0 Then
                    f3.DataGridView2.Rows.Add("そ", "の他データフォルダ", "-")
                Else
                    c1 = sxml1(data1)("その他データフォルダパス名").InnerText
                    f3.DataGridView2.Rows.Add("そ", "の他データフォルダ", c1)
                End If

                If sxml1(data1).SelectNodes("等級精度/地図情報レベル").Count = 0 Then
                    f3.DataGridView2.Rows.Add("地", "図情報レベル", "-")
                Else
                    ' A relative XPath that selects 地図情報レベル under a 等級精度 child. Only the first
                    ' match is used.
                    c14 = sxml1(data1).SelectNodes("等級精度/地図情報レベル").Item(0).InnerText

                    f3.DataGridView2.Rows.Add("地", "図情報レベル", c14)
                End If

                If sxml1(data1).SelectNodes("画像種別").Count = 0 Then

                Else
                    c6 = sxml1(data1)("画像種別").InnerText
                    ' Codes 1 and 2 get a text label, so "2" shows as "2 ：カラー". Any other
                    ' non-empty code is shown as it stands, and an empty element adds no row.
                    If c6 = "1" Then
                        f3.DataGridView2.Rows.Add("画", "像種別", c6 + " ：白黒")
                    ElseIf c6 = "2" Then
                        f3.DataGridView2.Rows.Add("画", "像種別", c6 + " ：カラー")
                    ElseIf c6 = "" Then
                        ' 何もしないか'または続行'
                    Else
                        f3.DataGridView2.Rows.Add("画", "像種別", c6)
                    End If
                End If

                If sxml1(data1).SelectNodes("解像度").Count = 0 Then
                Else
                    If sxml1(data1)("解像度").InnerText = "" Then
                        ' 何もしないか'または続行'
                    Else
                        c11 = sxml1(data1)("解像度").InnerText
                        ' The unit is appended as plain text, so 0.5 shows as "0.5 m". The value
                        ' is not parsed or checked.
                        f3.DataGridView2.Rows.Add("解", "像度", c11 + " m")
                    End If
                End If

                If sxml1(data1).SelectNodes("アナログデジタル区分").Count = 0 Then
                Else
                    c12 = sxml1(data1)("アナログデジタル区分").InnerText
                    If c12 = "1" Then
                        f3.DataGridView2.Rows.Add("ア", "ナログデジタル区分", c12 + " ：アナログ")
                    ElseIf c12 = "2" Then
                        f3.DataGridView2.Rows.Add("ア", "ナログデジタル区分", c12 + " ：デジタル")
                    ElseIf c12 = "" Then
                        ' 何もしないか'または'
                    Else
                        f3.DataGridView2.Rows.Add("ア", "ナログデジタル区分", c12)
                    End If
                End If

                If sxml1(data1).SelectNodes("新規修正区分").Count = 0 Then
                Else
                    c13 = sxml1(data1)("新規修正区分").InnerText
                    ' Three codes have labels here, so "3" shows as "3 ：定期測量". Empty text adds no
                    ' row, and any other code is shown as it stands.
                    If c13 = "1" Then
                        f3.DataGridView2.Rows.Add("新", "規修正区分", c13 + " ：新規測量")
                    ElseIf c13 = "2" Then
                        f3.DataGridView2.Rows.Add("新", "規修正区分", c13 + " ：修正測量")
                    ElseIf c13 = "3" Then
                        f3.DataGridView2.Rows.Add("新", "規修正区分", c13 + " ：定期測量")
                    ElseIf c13 = "" Then
                        ' 何もしない'または続行'
                    Else
                        f3.DataGridView2.Rows.Add("新", "規修正区分", c13)
                    End If
                End If

                If sxml1(data1).SelectNodes("面積").Count = 0 Then
                Else
                    If sxml1(data1)("面積").InnerText = "" Then
                        ' 何もしないか'または続行'
                    Else
                        c16 = sxml1(data1)("面積").InnerText
                        f3.DataGridView2.Rows.Add("面", "積", c16 + " km2")
                    End If
                End If

                If sxml1(data1).SelectNodes("距離").Count = 0 Then
                Else
                    If sxml1(data1)("距離").InnerText = "" Then
                        ' 何もしないか'または続行'
                    Else
                        c15 = sxml1(data1)("距離").InnerText
                        f3.DataGridView2.Rows.Add("距", "離", c15 + " km")
                    End If
                End If

                If sxml1(data1).SelectNodes("点数").Count = 0 Then
                Else
                    If sxml1(data1)("点数").InnerText = "" Then
                        ' 何もしないか'または続行'
                    Else
                        ' c14 and c6 are reused only as holders for the text, because their
                        ' earlier values are already in the grid.
                        c14 = sxml1(data1)("点数").InnerText
                        f3.DataGridView2.Rows.Add("点", "数", c14)
                    End If
                End If

                If sxml1(data1).SelectNodes("モデル数").Count = 0 Then
                Else
                    If sxml1(data1)("モデル数").InnerText = "" Then
                        ' 何もしないか'または続行'
                    Else
                        c6 = sxml1(data1)("モデル数").InnerText
                        f3.DataGridView2.Rows.Add("モ", "デル数", c6)
                    End If
                End If

            Catch ex As Exception
                ' Rows added before the failure stay in Form3, and the form is still shown below,
                ' partly filled or empty.
                MsgBox("測量情報を読み込めません。", MsgBoxStyle.Information, "測量情報詳細")
            End Try

            f3.Show()

        End If

    End Sub

    '成果ファイル一覧セルの線の制御
    Private Sub ouyou_h2_CellPainting(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellPaintingEventArgs)

        Dim datah As DataGridView = CType(sender, DataGridView)
        ' Rows.Count is used below to find the last row, which gets its bottom border back.
        Dim rowCount As Integer = datah.Rows.Count

        ' From here on, any statement that raises an error is skipped and the next one runs, so
        ' painting still goes ahead.
        On Error Resume Next

        ' Every cell loses its bottom border, and only a non-empty cell gets the grid's top border
        ' back. A run of blank cells under a filled one therefore reads as one block: values "A",
        ' "", "" show as a single box.
        e.AdvancedBorderStyle.Bottom = DataGridViewAdvancedCellBorderStyle.None

        If e.Value = "" Then
        Else
            e.AdvancedBorderStyle.Top = datah.AdvancedCellBorderStyle.Top
        End If

        ' Only the last row gets its bottom border back to close the final block; with 5 rows that
        ' is index 4.
        If e.RowIndex = rowCount - 1 Then
            e.AdvancedBorderStyle.Bottom = datah.AdvancedCellBorderStyle.Bottom
        End If

        '対象 =でなく= ヘッダー
        If e.ColumnIndex >= 0 And e.RowIndex >= 0 Then

            Dim paintParts As DataGridViewPaintParts
            paintParts = e.PaintParts And Not DataGridViewPaintParts.Focus

            e.Paint(e.ClipBounds, paintParts)

            e.Handled = True

        End If

    End Sub

    ' 成果ファイル名をクリックした時
    Private Sub ouyou_h2_CellClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs)

        Dim datah As DataGridView = CType(sender, DataGridView)

        If e.RowIndex >= 0 And datah.Columns(e.ColumnIndex).Name = "成果ファイル名" Then

            ' 選択行の成果ファイル名を取得する
            Dim data1 As String = datah.Item(e.ColumnIndex, e.RowIndex).Value
            ' The folder part sits six columns right of the file name and is joined to it with no
            ' separator, so it must end with a backslash or be empty. For root C:\w, folder A\ and
            ' file b.pdf, the path is C:\w\SURVEY\OTHRSOYO\A\b.pdf when openfile is not named
            ' SURVEY.XML.
            Dim data2 As String = datah.Item(e.ColumnIndex + 6, e.RowIndex).Value

            Dim fn1 As String

            ' Dir returns only the file name of openfile, or an empty string when that file does
            ' not exist, so any other result, the empty one included, selects the SURVEY
            ' subfolder.
            If Dir(openfile) = "SURVEY.XML" Then
                fn1 = root + "\OTHRSOYO\" + data2 + data1    ' 結合して新しいパス名を求める
            Else
                fn1 = root + "\SURVEY\OTHRSOYO\" + data2 + data1    ' 結合して新しいパス名を求める
            End If

            ' ファイル存在確認
            If File.Exists(fn1) Then

                ' 関連付けされているアプリケーションの起動
                Try
                    ' A missing file association or a refused launch raises an exception, which is
                    ' reported in a message instead of ending the handler.
                    Process.Start(fn1)
                Catch ex As Exception
                    MsgBox("このファイルは開けません。", MsgBoxStyle.Information, "ファイルを開く")
                End Try

            Else
                MsgBox("指定されたファイルが存在しません。", MsgBoxStyle.Information, "ファイルを開く")

            End If

        End If

    End Sub

    ' コンテキストメニューからファイルを開く処理
    Private Sub ouyou_h2_CellMouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellMouseEventArgs)

        ' Cleared on every mouse click, so a click with another button or in another column leaves
        ' safile empty rather than holding an earlier file's path.
        safile = ""

        ' 右クリック時
        Dim datah As DataGridView = CType(sender, DataGridView)
        If e.Button = MouseButtons.Right Then

            If e.RowIndex >= 0 And datah.Columns(e.ColumnIndex).Name = "成果ファイル名" Then

                ' 選択行の成果ファイル名を取得する
                Dim data1 As String = datah.Item(e.ColumnIndex, e.RowIndex).Value
                ' Same offset and joining rule as the left-click handler: the folder part six
                ' columns right, joined straight to the file name.
                Dim data2 As String = datah.Item(e.ColumnIndex + 6, e.RowIndex).Value

                If Dir(openfile) = "SURVEY.XML" Then
                    safile = root + "\OTHRSOYO\" + data2 + data1    ' 結合して新しいパス名を求める
                Else
                    safile = root + "\SURVEY\OTHRSOYO\" + data2 + data1    ' 結合して新しいパス名を求める
                End If

                ' MousePosition is in screen coordinates, which this Show overload takes, so the
                ' menu opens at the cursor. The path built above stays in safile while the menu is
                ' open.
                ContextMenuStrip1.Show(MousePosition)
            End If
        End If
    End Sub

#End Region

#Region "ドキュメント情報の表示"

    ''' <summary>
    ''' Builds the document section from scratch, adding a caption label and a new four-column grid
    ''' to doc_p. The grid gets one row per file in the DOC folder, which follows the same
    ''' SURVEY.XML rule as the result-file paths.
    ''' </summary>
    Public Sub doc()

        Dim testfile3 As String

        Dim dir7 As Integer

        '======ドキュメント=====================================
        doc_l = New Label
        With doc_l
            .Size = New System.Drawing.Size(480, 50)
            .Text = "ドキュメント"
            .Font = New Font(15, 15)
            .Dock = DockStyle.Fill
            .TextAlign = ContentAlignment.MiddleCenter

        End With
        doc_p.Controls.Add(doc_l)

        ' From here to the end, a failing statement is skipped and the next one runs, so a bad
        ' file entry leaves gaps or a missing row instead of stopping the method.
        On Error Resume Next
        doc_h = New DataGridView
        With doc_h
            .ColumnCount = 0
            .ColumnHeadersBorderStyle = DataGridViewHeaderBorderStyle.Single                             '黒い枠線
            .ColumnHeadersDefaultCellStyle.BackColor = System.Drawing.Color.LightCyan                'GridViewのヘッダーの背景色  
            .ColumnHeadersDefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter     '中央寄せ
            .RowTemplate.Height = 30                                                                 '行の高さ
            .RowHeadersVisible = False                                                               '行ヘッダ非表示
            .ColumnHeadersHeight = 25                                                                '列ヘッダー高さ
            .BackgroundColor = System.Drawing.Color.LightYellow                                      '余白部色
            .AlternatingRowsDefaultCellStyle.BackColor = Color.AliceBlue                            '背景色を変えて表示
            .AlternatingRowsDefaultCellStyle.SelectionBackColor = Color.AliceBlue                   '選択時の背景色
            .AlternatingRowsDefaultCellStyle.SelectionForeColor = Color.Black                       '選択時の文字色
            .BorderStyle = BorderStyle.None                                                          '枠線なし
            .GridColor = Color.Black
            .AllowUserToAddRows = False                                                              'デフォルト行追加禁止
            .AllowUserToDeleteRows = False                                                           '行削除禁止
            .AllowUserToResizeColumns = False                                                        '列幅変更不可  
            .AllowUserToResizeRows = False                                                           '行高さ変更不可  
            .ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.DisableResizing
            .ReadOnly = True                                                                         '全体を読み取り専用  
            .Dock = System.Windows.Forms.DockStyle.Fill
            .CurrentCell = Nothing                                                                   '最初のセル選択無し
            .Margin = New System.Windows.Forms.Padding(20, 0, 10, 10)
            .RowsDefaultCellStyle.Padding = New System.Windows.Forms.Padding(8, 3, 8, 3)
            .ScrollBars = ScrollBars.None                                                            'スクロールバー非表示
            .ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText               'ヘッダなしコピー
        End With
        Dim fl1 As DataGridViewLinkColumn = New DataGridViewLinkColumn
        With fl1
            .Name = "ファイル名"
            .Width = 150
            .UseColumnTextForLinkValue = False                                                      '同じリンク対策
            .DefaultCellStyle.SelectionBackColor = Color.White                                      '選択時の背景色
            .DefaultCellStyle.SelectionForeColor = Color.Black                                      '選択時の文字色
            .SortMode = DataGridViewColumnSortMode.NotSortable                                      'ソートしない
        End With
        doc_h.Columns.Add(fl1)                                                                       'DOC_FILE名
        Dim fl2 As DataGridViewTextBoxColumn = New DataGridViewTextBoxColumn
        With fl2
            .Name = "ファイルサイズ"
            .Width = 85
            .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            .DefaultCellStyle.SelectionBackColor = Color.White    '選択時の背景色
            .DefaultCellStyle.SelectionForeColor = Color.Black    '選択時の文字色
            .SortMode = DataGridViewColumnSortMode.NotSortable   'ソートしない
        End With
        doc_h.Columns.Add(fl2)                                 'ファイルサイズ
        Dim fl3 As DataGridViewTextBoxColumn = New DataGridViewTextBoxColumn
        With fl3
            ' A hidden column holding the plain file name; the visible link column shows the built
            ' label instead.
            .Name = "ファイル名"
            .Visible = False
        End With
        doc_h.Columns.Add(fl3)
        Dim fl4 As DataGridViewTextBoxColumn = New DataGridViewTextBoxColumn
        With fl4
            .Name = "ファイル形式"
            .Width = 100
            .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
            .DefaultCellStyle.SelectionBackColor = Color.White    '選択時の背景色
            .DefaultCellStyle.SelectionForeColor = Color.Black    '選択時の文字色
            .SortMode = DataGridViewColumnSortMode.NotSortable   'ソートしない
        End With
        doc_h.Columns.Add(fl4)                                 'ファイル形式の指定

        '以下ドキュメントデータ取得（EDD・SUVRP含む）
        If Dir(openfile) = "SURVEY.XML" Then
            testfile3 = root + "\DOC"
        Else
            testfile3 = root + "\SURVEY\DOC"
        End If

        If Directory.Exists(testfile3) Then

            ' Only files at the top level are counted, and subfolders are ignored. A count of zero
            ' gives one row of dashes, just like a missing folder.
            dir7 = Directory.GetFiles(testfile3, "*", SearchOption.TopDirectoryOnly).Length

            If dir7 <> 0 Then

                Dim flist7() As String = Directory.GetFiles(testfile3, "*", SearchOption.TopDirectoryOnly)
                For Each f7 As String In flist7

                    ' The name is read at fixed positions: characters 1 to 5 give the kind, 6 to 8
                    ' a number, and 10 to 12 the extension. SPECS001.XLS gives the label 特記仕様書001
                    ' and the format EXCEL. A short name gives shorter or empty pieces, not an
                    ' error.
                    Dim f1t1 As String = Strings.Left(Dir(f7), 5)
                    Dim f1n1 As String = Mid(Dir(f7), 6, 3)
                    Dim f1TYPE As String

                    If f1t1 = "SPECS" Then
                        f1TYPE = "特記仕様書"
                    ElseIf f1t1 = "MEETS" Then
                        f1TYPE = "協議書"
                    ElseIf f1t1 = "SUVRP" Then
                        f1TYPE = "実施報告書"
                    Else
                        ' An unknown prefix is shown as it stands, so ABCDE002.PDF gives the label
                        ' ABCDE002.
                        f1TYPE = f1t1
                    End If
                    Dim f1F As String = f1TYPE + f1n1

                    'ファイルサイズの取得
                    Dim fi As New FileInfo(f7)
                    Dim s As Long = fi.Length
                    ' Sizes use 1000 bytes per KB and are rounded with thousands separators. For
                    ' example, 1234567 bytes shows as "1,235 KB". A very small file rounds to zero
                    ' and shows "0 KB".
                    Dim s1 As Double = s / 1000
                    Dim s2 As String = Format(s1, "#,0") + " KB"
                    Dim f1 As String = Path.GetFileName(f7)

                    Dim f1a As String = Mid(Dir(f7), 10, 3)
                    Dim f1K As String

                    Select Case f1a
                        Case "XLS"
                            f1K = "EXCEL"
                        Case "DOC"
                            f1K = "WORD"
                        Case "JTD"
                            f1K = "一太郎"
                        Case Else
                            ' Any extension not listed above is shown as it stands, for example
                            ' PDF.
                            f1K = f1a
                    End Select

                    ' The values are in column order: label, size, hidden file name, format.
                    doc_h.Rows.Add(f1F, s2, f1, f1K)

                Next

            Else

                ' An empty folder gets a single row of dashes, so the grid never appears without
                ' rows.
                doc_h.Rows.Add("-", "-", "-", "-")

            End If

        Else
            doc_h.Rows.Add("-", "-", "-", "-")
        End If

        Dim doc_row As Integer = doc_h.RowCount
        ' The height is sized to fit every row without scroll bars: 30 pixels per row, as in
        ' RowTemplate, plus 27 for the 25-pixel header and its edges. Three rows give 117 pixels.
        ' With Dock set to Fill, the parent's layout decides the final size.
        doc_h.Size = New System.Drawing.Size(340, doc_row * 30 + 27)

        doc_p.Controls.Add(doc_h)

    End Sub

#End Region


End Class
