' Shows 施工図 entries and builds the 機器図 grid from XML index files under root's K_BOOK folder. A
' click on a 施工図 name opens Form2 listing that entry's original files. A click on its detail
' button opens Form3 with its その他 and original-file fields. Each click reloads BI.XML and picks
' the 施工図情報 element by the index stored in the row's fifth cell. bd builds the 機器図 panel from
' BD.XML's 機器図情報 elements, storing each row's zero-based element position in that same fifth
' column, and kiki_CellPainting then draws that grid's cells without a selection background.
Imports System.IO
Imports System.ComponentModel
Imports System.Xml


Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    '2022/12/01　機器図、施工図の切り替え対応　修正開始　↓↓↓
    Private WithEvents kiki As DataGridView
    '2022/12/01　機器図、施工図の切り替え対応　修正終了　↑↑↑


    '"施工図"ボタンでアクティブとする画面を設定する
    Private Sub sekouzu_CellContentClick(ByVal sender As Object, ByVal e As DataGridViewCellEventArgs) Handles sekouzu.CellContentClick

        ' A failing statement, such as a missing element or file, ends the handler with an error
        ' message, and no window opens with fewer rows.
        On Error GoTo CellClickFailed

        ' The handler has two independent If blocks, one for the name link column and one for the
        ' detail button column; a cell belongs to one column, so a click opens at most one window.
        Dim sdr As DataGridView = CType(sender, DataGridView) '呼び出し元のグリッドビュー
        Dim childForm As New Form2()
        Dim Path As String  'Path作成
        Dim elm As XmlNodeList
        Dim i As Integer


        ' Header-row clicks (RowIndex -1) go no further; And evaluates both operands, so the
        ' column name is still looked up for them.
        If e.RowIndex >= 0 And sdr.Columns(e.ColumnIndex).Name = "施工図名称" Then

            childForm.Label3.Text = sdr.Item(e.ColumnIndex, e.RowIndex).Value 'タイトル

            ' BI.XML is read afresh on every click, so changes to the file show on the next click
            ' without rebuilding the grid.
            Path = root & "\K_BOOK\B_INST\" & "BI.XML"

            Dim doc As New Xml.XmlDocument
            doc.Load(Path)
            ' GetElementsByTagName returns 施工図情報 elements at any depth in document order, and the
            ' hidden index in cell 4 must count in that same order.
            elm = doc.GetElementsByTagName("施工図情報")

            'オリジナルファイル情報

            Dim oriidx As Integer = 0
            Dim oridocName As String      'オリジナルファイルパスのオリジナルファイル名を生成
            Dim oriname As String
            Dim oritype As String
            Dim oripath As String
            Dim oriFile As String

            ' Cell 4 holds the zero-based position of the row's 施工図情報 element and is converted to
            ' Integer implicitly; an index past the end of the list makes elm(oriidx) Nothing, so
            ' the next line fails and jumps to CellClickFailed.
            oriidx = sekouzu.Rows(e.RowIndex).Cells(4).Value
            ' With no オリジナルファイル情報 children, Form2 still opens, showing a single message row
            ' instead of an empty grid.
            If elm(oriidx).SelectNodes("オリジナルファイル情報").Count = 0 Then
                childForm.DataGridView1.Rows.Add("オリジナルファイル情報がありません", "", "")

            Else
                ' Adds one Form2 row per オリジナルファイル情報 child, in document order.
                For i = 0 To elm(oriidx).SelectNodes("オリジナルファイル情報").Count - 1
                    oriname = ""
                    oridocName = ""
                    '日本語名はオリジナルファイル情報の第1階層⼦要素 
                    If elm(oriidx).SelectNodes("オリジナルファイル情報").Item(i).SelectNodes("施工図オリジナルファイル日本語名").Count = 0 Then
                        ' The display name falls back to the real file name when the Japanese-name
                        ' element is missing (here) or empty (below); a missing 施工図オリジナルファイル名
                        ' makes Item(0) Nothing and takes the error path.
                        oriname = elm(oriidx).SelectNodes("オリジナルファイル情報").Item(i).SelectNodes("施工図オリジナルファイル名").Item(0).InnerText

                    Else
                        If elm(oriidx).SelectNodes("オリジナルファイル情報").Item(i).SelectNodes("施工図オリジナルファイル日本語名").Item(0).InnerText = "" Then
                            oriname = elm(oriidx).SelectNodes("オリジナルファイル情報").Item(i).SelectNodes("施工図オリジナルファイル名").Item(0).InnerText
                        Else
                            oriname = elm(oriidx).SelectNodes("オリジナルファイル情報").Item(i).SelectNodes("施工図オリジナルファイル日本語名").Item(0).InnerText
                        End If
                    End If
                    '案内のオリジナルファイル情報の第1階層⼦要素集合の併⽤
                    '保存先パス. オリジナルファイル相対ファイルパス-オリジナルファイル名（実ファイル名）
                    oridocName = elm(oriidx).SelectNodes("オリジナルファイル情報").Item(i).SelectNodes("施工図オリジナルファイル名").Item(0).InnerText
                    '種別はオリジナルファイル情報の属性（実ファイルの拡張⼦）
                    oritype = Strings.Right(oridocName, 3)
                    ' The type is the file name's last three characters, compared
                    ' case-sensitively: "PLAN.XLS" gives EXCEL, "plan.xls" stays "xls", "A.PDF"
                    ' stays "PDF", and a four-letter extension such as "A.DOCX" yields "OCX".
                    Select Case oritype
                        Case "XLS"
                            oritype = "EXCEL"
                        Case "DOC"
                            oritype = "WORD"
                        Case "JTD"
                            oritype = "一太郎"
                        Case Else
                            oritype = oritype
                    End Select

                    ' The stored file name is treated as relative to B_INST, so a value such as
                    ' "ORG\A.XLS" becomes root\K_BOOK\B_INST\ORG\A.XLS.
                    oripath = root & "\K_BOOK\B_INST\" & oridocName
                    oriFile = oriname 'プロパティ
                    ' Form2's grid is filled by position: display name, type, full path.
                    childForm.DataGridView1.Rows.Add(oriFile, oritype, oripath)

                Next
            End If


            ' Show is modeless, so each click opens another window and the handler returns at
            ' once.
            childForm.Show() 'ポップアップ

        End If


        ' The title comes from the column immediately left of the button, so the name column must
        ' stay directly before the button column.
        If e.RowIndex >= 0 And sdr.Columns(e.ColumnIndex).Name = "詳細情報表示" Then

            Dim childForm2 As New Form3() '詳細情報
            childForm2.Label1.Text = sdr.Item(e.ColumnIndex - 1, e.RowIndex).Value

            Dim Path2 As String  'Path作成
            Path2 = root & "\K_BOOK\B_INST\" & "BI.XML"

            ' This block reloads and searches BI.XML on its own, independent of the block above.
            Dim doc As New Xml.XmlDocument
            doc.Load(Path2)
            Dim elm2 As XmlNodeList
            elm2 = doc.GetElementsByTagName("施工図情報")

            Dim n As Integer
            Dim p As Integer
            Dim idx2 As Integer = 0

            ' Uses the same hidden zero-based index in cell 4 as the link branch.
            idx2 = sekouzu.Rows(e.RowIndex).Cells(4).Value

            'その他情報
            If elm2(idx2).SelectNodes("その他").Count = 0 Then
            Else
                ' Section headings split their caption across the first two cells, so the two
                ' cells together read as one word, and keep a SeaShell background even when
                ' selected; n is re-read after each add so the styling targets the row just
                ' appended.
                childForm2.DataGridView2.Rows.Add("そ", "の他", "")
                n = childForm2.DataGridView2.RowCount
                With childForm2.DataGridView2
                    .Rows(n - 1).DefaultCellStyle.BackColor = Color.SeaShell
                    .Rows(n - 1).DefaultCellStyle.SelectionBackColor = Color.SeaShell
                    .Rows(n - 1).DefaultCellStyle.SelectionForeColor = Color.Black
                End With
                ' Only the first その他 element is read, and its 請負者説明文 value is shown under the
                ' caption 受注者説明文; absent optional elements add no row.
                If elm2(idx2).SelectNodes("その他").Item(0).SelectNodes("請負者説明文").Count = 0 Then
                Else
                    childForm2.DataGridView2.Rows.Add("受", "注者説明文", elm2(idx2).SelectNodes("その他").Item(0).SelectNodes("請負者説明文").Item(0).InnerText)

                End If
                If elm2(idx2).SelectNodes("その他").Item(0).SelectNodes("発注者説明文").Count = 0 Then
                Else
                    childForm2.DataGridView2.Rows.Add("発", "注者説明文", elm2(idx2).SelectNodes("その他").Item(0).SelectNodes("発注者説明文").Item(0).InnerText)
                End If
                If elm2(idx2).SelectNodes("その他").Item(0).SelectNodes("予備").Count = 0 Then
                Else
                    ' Each 予備 child gets its own row, in document order.
                    For p = 0 To elm2(idx2).SelectNodes("その他").Item(0).SelectNodes("予備").Count - 1
                        childForm2.DataGridView2.Rows.Add("予", "備", elm2(idx2).SelectNodes("その他").Item(0).SelectNodes("予備").Item(p).InnerText)

                    Next

                End If
            End If

            'オリジナルファイル
            If elm2(idx2).SelectNodes("オリジナルファイル情報").Count = 0 Then
            Else
                childForm2.DataGridView2.Rows.Add("オ", "リジナルファイル情報", "")
                n = childForm2.DataGridView2.RowCount
                With childForm2.DataGridView2
                    .Rows(n - 1).DefaultCellStyle.BackColor = Color.SeaShell
                    .Rows(n - 1).DefaultCellStyle.SelectionBackColor = Color.SeaShell
                    .Rows(n - 1).DefaultCellStyle.SelectionForeColor = Color.Black
                End With

                Dim oriNo As String
                For p = 0 To elm2(idx2).SelectNodes("オリジナルファイル情報").Count - 1
                    ' File headings are numbered from one, so the first reads オリジナルファイル 1.
                    oriNo = CType((p + 1), String)
                    childForm2.DataGridView2.Rows.Add("オ", "リジナルファイル " & oriNo, "")
                    n = childForm2.DataGridView2.RowCount
                    childForm2.DataGridView2(2, n - 1).Style.BackColor = Color.LightYellow
                    childForm2.DataGridView2(2, n - 1).Style.SelectionBackColor = Color.LightYellow

                    ' File name, 作成ソフト, ファイル内容 and 施設コード show "-" when absent, while 日本語名 is left
                    ' out entirely; the caption cell is orange in every case.
                    If elm2(idx2).SelectNodes("オリジナルファイル情報").Item(p).SelectNodes("施工図オリジナルファイル名").Count = 0 Then
                        childForm2.DataGridView2.Rows.Add("", "ファイル名", "-")
                        n = childForm2.DataGridView2.RowCount
                        childForm2.DataGridView2(1, n - 1).Style.BackColor = Color.Orange
                        childForm2.DataGridView2(1, n - 1).Style.SelectionBackColor = Color.Orange
                    Else
                        childForm2.DataGridView2.Rows.Add("", "ファイル名", elm2(idx2).SelectNodes("オリジナルファイル情報").Item(p).SelectNodes("施工図オリジナルファイル名").Item(0).InnerText)
                        n = childForm2.DataGridView2.RowCount
                        childForm2.DataGridView2(1, n - 1).Style.BackColor = Color.Orange
                        childForm2.DataGridView2(1, n - 1).Style.SelectionBackColor = Color.Orange
                    End If

                    If elm2(idx2).SelectNodes("オリジナルファイル情報").Item(p).SelectNodes("施工図オリジナルファイル日本語名").Count = 0 Then
                    Else
                        childForm2.DataGridView2.Rows.Add("", "日本語名", elm2(idx2).SelectNodes("オリジナルファイル情報").Item(p).SelectNodes("施工図オリジナルファイル日本語名").Item(0).InnerText)
                        n = childForm2.DataGridView2.RowCount
                        childForm2.DataGridView2(1, n - 1).Style.BackColor = Color.Orange
                        childForm2.DataGridView2(1, n - 1).Style.SelectionBackColor = Color.Orange
                    End If

                    If elm2(idx2).SelectNodes("オリジナルファイル情報").Item(p).SelectNodes("施工図オリジナルファイル作成ソフトバージョン情報").Count = 0 Then
                        childForm2.DataGridView2.Rows.Add("", "作成ソフト", "-")
                        n = childForm2.DataGridView2.RowCount
                        childForm2.DataGridView2(1, n - 1).Style.BackColor = Color.Orange
                        childForm2.DataGridView2(1, n - 1).Style.SelectionBackColor = Color.Orange
                    Else
                        childForm2.DataGridView2.Rows.Add("", "作成ソフト", elm2(idx2).SelectNodes("オリジナルファイル情報").Item(p).SelectNodes("施工図オリジナルファイル作成ソフトバージョン情報").Item(0).InnerText)
                        n = childForm2.DataGridView2.RowCount
                        childForm2.DataGridView2(1, n - 1).Style.BackColor = Color.Orange
                        childForm2.DataGridView2(1, n - 1).Style.SelectionBackColor = Color.Orange
                    End If

                    If elm2(idx2).SelectNodes("オリジナルファイル情報").Item(p).SelectNodes("オリジナルファイル内容").Count = 0 Then
                        childForm2.DataGridView2.Rows.Add("", "ファイル内容", "-")
                        n = childForm2.DataGridView2.RowCount
                        childForm2.DataGridView2(1, n - 1).Style.BackColor = Color.Orange
                        childForm2.DataGridView2(1, n - 1).Style.SelectionBackColor = Color.Orange
                    Else
                        childForm2.DataGridView2.Rows.Add("", "ファイル内容", elm2(idx2).SelectNodes("オリジナルファイル情報").Item(p).SelectNodes("オリジナルファイル内容").Item(0).InnerText)
                        n = childForm2.DataGridView2.RowCount
                        childForm2.DataGridView2(1, n - 1).Style.BackColor = Color.Orange
                        childForm2.DataGridView2(1, n - 1).Style.SelectionBackColor = Color.Orange
                    End If


                    If elm2(idx2).SelectNodes("オリジナルファイル情報").Item(p).SelectNodes("施設コード").Count = 0 Then

                        childForm2.DataGridView2.Rows.Add("", "施設コード", "-")
                        n = childForm2.DataGridView2.RowCount
                        childForm2.DataGridView2(1, n - 1).Style.BackColor = Color.Orange
                        childForm2.DataGridView2(1, n - 1).Style.SelectionBackColor = Color.Orange
                    Else
                        ' Each 施設コード child gets its own row, so one file can list several codes.
                        For q = 0 To elm2(idx2).SelectNodes("オリジナルファイル情報").Item(p).SelectNodes("施設コード").Count - 1
                            childForm2.DataGridView2.Rows.Add("", "施設コード", elm2(idx2).SelectNodes("オリジナルファイル情報").Item(p).SelectNodes("施設コード").Item(q).InnerText)
                            n = childForm2.DataGridView2.RowCount
                            childForm2.DataGridView2(1, n - 1).Style.BackColor = Color.Orange
                            childForm2.DataGridView2(1, n - 1).Style.SelectionBackColor = Color.Orange
                        Next
                    End If



                Next

            End If


            ' Form3 opens modelessly, like Form2.
            childForm2.Show()


        End If

        ' Focus moves off the grid after every click that completes, including clicks on other
        ' columns.
        TableLayoutPanel9.Select()
        ' Exit Sub keeps the normal path from running into the error message below.
        Exit Sub
CellClickFailed:
        ' Err.Description carries the message of the failure that jumped here, for example a
        ' missing BI.XML.
        MessageBox.Show(Err.Description)
    End Sub

    '2022/12/01　機器図、施工図の切り替え対応　修正開始　↓↓↓
    Public Sub bd()
        ' bd adds a title label, a note label and then the grid to kiki_p in that order; every
        ' call creates new controls, so calling it twice adds a second set.
        kiki_l = New Label()
        With kiki_l
            .Size = New System.Drawing.Size(480, 50)
            .Text = "機器図"
            .Font = New Font(15, 15)
            .Dock = DockStyle.Fill
            .TextAlign = ContentAlignment.MiddleCenter
        End With
        Me.kiki_p.Controls.Add(Me.kiki_l)


        tyu1 = New Label
        With tyu1
            .Size = New System.Drawing.Size(480, 15)
            ' The note explains the ☆ that the row loop below puts in the 詳細 column.
            .Text = "<詳細>に星印が表示されている場合　☆：その他特記事項有り"
            .Font = New Font(9, 9)
            .Dock = DockStyle.Fill
            .TextAlign = ContentAlignment.MiddleLeft
        End With
        Me.kiki_p.Controls.Add(Me.tyu1)

        Dim Path2 As String  'Path作成
        ' BD.XML is loaded before the grid exists; bd has no error handler, so a missing or
        ' malformed file throws out to the caller with the two labels already added.
        Path2 = root & "\K_BOOK\B_DEVICE\" & "BD.XML"

        Dim xml_doc_re_1 As New Xml.XmlDocument
        xml_doc_re_1.Load(Path2)
        Dim elm2 As XmlNodeList
        ' The document order of the 機器図情報 elements sets the row order.
        elm2 = xml_doc_re_1.GetElementsByTagName("機器図情報")

        ' Assigning to the WithEvents field attaches kiki_CellPainting to this new grid.
        Me.kiki = New DataGridView

        With Me.kiki

            '列数を1に設定する
            .ColumnCount = 1

            'ヘッダーの文字
            .Columns(0).HeaderText = "番号"

            '列ヘッダーの表示スタイル
            'シンプルな単一罫線にする
            .ColumnHeadersBorderStyle = DataGridViewHeaderBorderStyle.Single
            '背景色を指定
            .ColumnHeadersDefaultCellStyle.BackColor = Color.LightCyan
            '列ヘッダーの文字を中央にする
            .ColumnHeadersDefaultCellStyle.Alignment = DataGridViewContentAlignment _
                .MiddleCenter
            'セルの文字を中央にする
            .Columns(0).DefaultCellStyle.Alignment = DataGridViewContentAlignment _
                .MiddleCenter
            'セルの選択色の変更
            .Columns(0).DefaultCellStyle.SelectionBackColor = Color.White
            ' Selection colours match the normal colours (white and black here, AliceBlue and
            ' black for alternate rows), so selecting a cell does not visibly change it.
            .Columns(0).DefaultCellStyle.SelectionForeColor = Color.Black

            .Columns(0).Width = 50
            '行の高さを指定する
            .RowTemplate.Height = 30



            '先頭の行のヘッダーを表示しない
            .RowHeadersVisible = False
            '列ヘッダーの高さを指定する
            .ColumnHeadersHeight = 25
            '背景色の設定
            .BackgroundColor = Color.LightYellow
            '交互の行の背景色変更
            .AlternatingRowsDefaultCellStyle.BackColor = Color.AliceBlue
            'セルの選択色の変更
            .AlternatingRowsDefaultCellStyle.SelectionBackColor = Color.AliceBlue
            .AlternatingRowsDefaultCellStyle.SelectionForeColor = Color.Black
            '一番外側の枠線         
            .BorderStyle = BorderStyle.None
            '間仕切り線の色を変更
            .GridColor = Color.Black
            '新しい行を追加できないようにする
            .AllowUserToAddRows = False
            '行の削除が出来ないようにする
            .AllowUserToDeleteRows = False
            '列の幅を変更できないように設定
            .AllowUserToResizeColumns = False
            '行の高さを変更できないようにする
            .AllowUserToResizeRows = False
            '列ヘッダーの行の高さを変更できないようにする
            .ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode _
                .DisableResizing
            '全てのセルを編集不可に設定
            .ReadOnly = True

            .Dock = DockStyle.Fill
            'フォーカスを無効にする
            .CurrentCell = Nothing

            .Margin = New Padding(20, 0, 10, 10)
            .RowsDefaultCellStyle.Padding = New Padding(8, 3, 8, 3)

            '上下左右スクロールバーを表示する
            .ScrollBars = ScrollBars.Both

            'セルコピー
            .ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText

        End With


        ' Column order fixes the cell indices used in the loop: 0 row number, 1 name link, 2
        ' detail button, 3 star, 4 hidden index.
        Dim TextBoxcol As New DataGridViewLinkColumn
        With TextBoxcol
            '列名を設定する
            .Name = "機器図名称"
            'ソートはできないようにする
            .SortMode = DataGridViewColumnSortMode.NotSortable
            'データの値に合わせてセルの幅を調整し、すべてのセルが表示されるようにする
            .AutoSizeMode = DataGridViewAutoSizeColumnMode.AllCells
            ' Link text comes from each cell's value, which the loop sets per row, not from the
            ' column's Text.
            .UseColumnTextForLinkValue = False
            .DefaultCellStyle.SelectionBackColor = Color.White
            .DefaultCellStyle.SelectionForeColor = Color.Black

        End With

        'DataGridViewにDataGridViewLinkColumnを追加（明示的に指定する）
        Me.kiki.Columns.Add(TextBoxcol)


        '詳細ボタン
        Dim ButtonColumn2 As New DataGridViewButtonColumn()
        With ButtonColumn2
            .Name = "詳細情報表示"
            ' Every button cell shows the column Text "詳細情報", so the loop never sets Cells(2).
            .UseColumnTextForButtonValue = True
            .Text = "詳細情報"
            .Width = 85
            .DefaultCellStyle.SelectionBackColor = Color.White
            .DefaultCellStyle.SelectionForeColor = Color.Black

        End With
        'ボタン列をDataGridViewに追加
        Me.kiki.Columns.Add(ButtonColumn2)


        '4つめの列
        Dim TextBoxcol3 As New DataGridViewTextBoxColumn
        With TextBoxcol3
            .Name = "詳細"
            .Width = 50
            .SortMode = DataGridViewColumnSortMode.NotSortable
            .DefaultCellStyle.SelectionBackColor = Color.White
            .DefaultCellStyle.SelectionForeColor = Color.Black
        End With
        Me.kiki.Columns.Add(TextBoxcol3)

        Dim TextBoxcol4 As New DataGridViewTextBoxColumn


        ' The hidden column carries the element's zero-based index, in the Cells(4) position that
        ' sekouzu_CellContentClick reads from its own grid.
        With TextBoxcol4
            .Name = "番号"
            .Visible = False

        End With
        Me.kiki.Columns.Add(TextBoxcol4)


        ' With no 機器図情報 elements the grid is never added to kiki_p, so only the two labels show.
        If elm2.Count = 0 Then
        Else

            Dim R As Integer
            For R = 0 To elm2.Count - 1
                Me.kiki.Rows.Add()
                ' Row numbers shown to the user start at one, while Cells(4) keeps the zero-based
                ' position: the third element shows 3 and stores 2.
                Me.kiki.Rows(R).Cells(0).Value = R + 1
                If elm2(R).SelectNodes("機器図名称").Count = 0 Then
                    Me.kiki.Rows(R).Cells(1).Value = "-"
                Else

                    ' The default indexer returns the first child element named 機器図名称; the count
                    ' check above keeps it from being Nothing.
                    Me.kiki.Rows(R).Cells(1).Value = elm2(R)("機器図名称").InnerText
                End If

                If elm2(R).SelectNodes("その他").Count = 0 Then
                    Me.kiki.Rows(R).Cells(3).Value = ""
                Else
                    ' ☆ marks rows that have at least one その他 child, as the note label says.
                    Me.kiki.Rows(R).Cells(3).Value = "☆"
                End If
                Me.kiki.Rows(R).Cells(4).Value = R


            Next
            ' The grid is added to the panel only after every row is filled.
            Me.kiki_p.Controls.Add(Me.kiki)

        End If


    End Sub

    ''' <summary>
    ''' The handler runs for every cell of kiki; only data cells are painted here, and header cells,
    ''' whose row or column index is -1, keep the default painting.
    ''' </summary>
    Public Sub kiki_CellPainting(ByVal sender As Object, ByVal e As DataGridViewCellPaintingEventArgs) Handles kiki.CellPainting

        If e.ColumnIndex >= 0 And 0 <= e.RowIndex Then

            ' Clears the SelectionBackground bit from the requested parts, so a selected cell is
            ' drawn with its normal background, content and border.
            Dim paintParts As DataGridViewPaintParts = e.PaintParts And Not DataGridViewPaintParts.SelectionBackground

            e.Paint(e.ClipBounds, paintParts)

            ' Handled = True stops the grid's default painting, which would otherwise draw the
            ' cell again with the selection background.
            e.Handled = True

        End If
    End Sub
    '2022/12/01　機器図、施工図の切り替え対応　修正終了　↑↑↑


End Class
