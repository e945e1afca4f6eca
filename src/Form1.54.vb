' Shows specification and calculation-sheet data read from XML files under the folder held in
' root. bc builds the keisan grid from BC.XML with one row per 計算書情報 element, and stores each
' element's zero-based position in hidden cell 4. jissi_CellContentClick reads the same kind of
' hidden position from a clicked jissi row, reloads BS.XML and uses that position to index
' 実施仕様書情報. It then fills either a file list on Form2 or a detail table on Form3.
' keisan_CellPainting removes the focus rectangle from the keisan grid's data cells.
Imports System.Xml

Partial Public Class Form1
    Inherits Form

    ''' <summary>
    ''' WithEvents lets the Handles clause on keisan_CellPainting attach to whichever grid bc
    ''' assigns here, and each new assignment moves the handler to the new grid.
    ''' </summary>
    Private WithEvents keisan As DataGridView

    ''' <summary>
    ''' Reacts to two columns of the jissi grid; clicks elsewhere only move focus at the end. Both
    ''' branches reload BS.XML on every click, so changes to the file show up on the next click.
    ''' </summary>
    Private Sub jissi_CellContentClick(sender As Object, e As DataGridViewCellEventArgs) Handles jissi.CellContentClick
        ' While this is in force, any failing statement, such as a missing BS.XML or an absent
        ' child element, jumps to the message at the end of the handler. The form is then not
        ' opened.
        On Error GoTo CellClickFailed
        Dim dgv As DataGridView = DirectCast(sender, DataGridView)
        ' Form2 is created on every call but is only filled and shown by the link-column branch.
        Dim Form As New Form2

        ' And evaluates both operands, so the column name is looked up even when RowIndex is -1.
        If e.RowIndex >= 0 And dgv.Columns(e.ColumnIndex).Name = "実施仕様書名称" Then
            'リンクセルがクリックされたとき

            Form.Label3.Text = dgv.Item(e.ColumnIndex, e.RowIndex).Value

            '共通フォルダの場所
            Dim KOUTU_XML_PATH As String
            ' The path is built by plain concatenation, so root is expected without a trailing
            ' backslash.
            KOUTU_XML_PATH = root & "\K_BOOK\B_SPC\BS.XML"

            Dim root_s As XmlDocument = New XmlDocument()
            root_s.Load(KOUTU_XML_PATH)
            ' GetElementsByTagName returns matches in document order, which is what lets the
            ' hidden position in cell 4 pick the right element.
            Dim sanko As XmlNodeList = root_s.GetElementsByTagName("実施仕様書情報")
            Dim i, v As Integer

            Dim path, kind, name_t, ext As String
            ' Cell 4 holds a zero-based position into sanko; a value past the last element gives
            ' Nothing, and the next line then fails into CellClickFailed.
            v = jissi.Rows(e.RowIndex).Cells(4).Value
            ' With no file entries, a single placeholder row is shown instead of an empty list.
            If sanko(v).SelectNodes("オリジナルファイル情報").Count = 0 Then
                Form.DataGridView1.Rows.Add("オリジナルファイル情報がありません", "", "")
            Else
                For i = 0 To sanko(v).SelectNodes("オリジナルファイル情報").Count - 1


                    ' The display name falls back to the plain file name when the Japanese-name
                    ' element is missing or empty; for example, A.XLS with an empty Japanese name
                    ' is listed as A.XLS.
                    If sanko(v).SelectNodes("オリジナルファイル情報").Item(i).SelectNodes("実施仕様書オリジナルファイル日本語名").Count = 0 Then
                        ' If the file-name element itself is missing, Item(0) is Nothing and
                        ' reading InnerText sends control to CellClickFailed.
                        name_t = sanko(v).SelectNodes("オリジナルファイル情報").Item(i).SelectNodes("実施仕様書オリジナルファイル名").Item(0).InnerText
                    Else
                        If sanko(v).SelectNodes("オリジナルファイル情報").Item(i).SelectNodes("実施仕様書オリジナルファイル日本語名").Item(0).InnerText = "" Then
                            name_t = sanko(v).SelectNodes("オリジナルファイル情報").Item(i).SelectNodes("実施仕様書オリジナルファイル名").Item(0).InnerText
                        Else
                            name_t = sanko(v).SelectNodes("オリジナルファイル情報").Item(i).SelectNodes("実施仕様書オリジナルファイル日本語名").Item(0).InnerText
                        End If
                    End If

                    path = sanko(v).SelectNodes("オリジナルファイル情報").Item(i).SelectNodes("実施仕様書オリジナルファイル名").Item(0).InnerText
                    ' Takes the last three characters of the stored file name. The match below is
                    ' case-sensitive, so A.XLS gives EXCEL while a.xls shows xls, and A.DOCX
                    ' yields OCX.
                    ext = Strings.Right(path, 3)
                    Select Case ext
                        Case "XLS"
                            kind = "EXCEL"
                        Case "DOC"
                            kind = "WORD"
                        Case "JTD"
                            kind = "一太郎"
                        Case Else
                            kind = ext
                    End Select

                    ' The third column gets the full location under root\K_BOOK\B_SPC, while the
                    ' type was taken from the bare file name above.
                    path = root & "\K_BOOK\B_SPC\" & path
                    Form.DataGridView1.Rows.Add(name_t, kind, path)
                Next
            End If
            ' Show is non-modal, so each click opens another Form2 window.
            Form.Show()
        End If
        If e.RowIndex >= 0 And dgv.Columns(e.ColumnIndex).Name = "詳細情報表示" Then
            Dim Form3 As New Form3()
            ' The title comes from the cell just left of the button column; in the layout bc
            ' builds, that is the name link column.
            Form3.Label1.Text = dgv.Item(e.ColumnIndex - 1, e.RowIndex).Value

            '共通フォルダの場所
            Dim KOUTU_XML_PATH As String
            KOUTU_XML_PATH = root & "\K_BOOK\B_SPC\BS.XML"

            Dim root_s As XmlDocument = New XmlDocument()
            root_s.Load(KOUTU_XML_PATH)
            Dim sanko As XmlNodeList = root_s.GetElementsByTagName("実施仕様書情報")
            Dim k, v, f As Integer
            v = jissi.Rows(e.RowIndex).Cells(4).Value

            ' Form3's table has two sections, その他 and then オリジナルファイル情報, and each starts with a
            ' SeaShell header row. A section whose element is absent gets no header at all.
            If sanko(v).SelectNodes("その他").Count = 0 Then
                '何もない場合の処理
            Else
                ' Labels are split across the first two cells, with the first character in column
                ' 0 and the rest in column 1, so the header reads その他 across the row.
                Form3.DataGridView2.Rows.Add("そ", "の他", "")
                Dim rows As Integer
                ' rows - 1 is used as the index of the row just added, so the styling lands on the
                ' header.
                rows = Form3.DataGridView2.RowCount
                With Form3.DataGridView2
                    .Rows(rows - 1).DefaultCellStyle.BackColor = Color.SeaShell
                    .Rows(rows - 1).DefaultCellStyle.SelectionBackColor = Color.SeaShell
                    .Rows(rows - 1).DefaultCellStyle.SelectionForeColor = Color.Black
                End With

                ' Only the first その他 element is read, and each description row appears only when
                ' its element exists.
                If sanko(v).SelectNodes("その他").Item(0).SelectNodes("請負者説明文").Count = 0 Then
                    '解説文がない場合の処理
                Else
                    ' The row label reads 受注者説明文, while the element read is 請負者説明文.
                    Form3.DataGridView2.Rows.Add("受", "注者説明文", sanko(v).SelectNodes("その他").Item(0).SelectNodes("請負者説明文").Item(0).InnerText)
                End If

                If sanko(v).SelectNodes("その他").Item(0).SelectNodes("発注者説明文").Count = 0 Then
                    '解説文がない場合の処理
                Else
                    Form3.DataGridView2.Rows.Add("発", "注者説明文", sanko(v).SelectNodes("その他").Item(0).SelectNodes("発注者説明文").Item(0).InnerText)
                End If

                If sanko(v).SelectNodes("その他").Item(0).SelectNodes("予備").Count = 0 Then
                    '何もない場合の処理
                Else
                    ' Every 予備 child gets its own row, in document order.
                    For k = 0 To sanko(v).SelectNodes("その他").Item(0).SelectNodes("予備").Count - 1
                        Form3.DataGridView2.Rows.Add("予", "備", sanko(v).SelectNodes("その他").Item(0).SelectNodes("予備").Item(k).InnerText)
                    Next
                End If
            End If
            If sanko(v).SelectNodes("オリジナルファイル情報").Count = 0 Then
                '何もない場合の処理
            Else
                Dim f1 As Integer
                Dim oo As String
                Form3.DataGridView2.Rows.Add("オ", "リジナルファイル情報", "")
                Dim rows As Integer
                rows = Form3.DataGridView2.RowCount
                With Form3.DataGridView2
                    .Rows(rows - 1).DefaultCellStyle.BackColor = Color.SeaShell
                    .Rows(rows - 1).DefaultCellStyle.SelectionBackColor = Color.SeaShell
                    .Rows(rows - 1).DefaultCellStyle.SelectionForeColor = Color.Black
                End With

                ' Each file gets a numbered subheader counting from 1 (k = 0 gives オリジナルファイル 1)
                ' with its third cell in LightYellow. Its field rows follow, with the label cell
                ' in Orange.
                For k = 0 To sanko(v).SelectNodes("オリジナルファイル情報").Count - 1

                    f1 = k + 1
                    oo = f1.ToString
                    Form3.DataGridView2.Rows.Add("オ", "リジナルファイル" & " " & oo, "")

                    rows = Form3.DataGridView2.RowCount
                    Form3.DataGridView2(2, rows - 1).Style.BackColor = Color.LightYellow
                    Form3.DataGridView2(2, rows - 1).Style.SelectionBackColor = Color.LightYellow

                    ' Missing file-name, software, content and facility-code fields show "-",
                    ' while the Japanese-name row is simply left out when absent.
                    If sanko(v).SelectNodes("オリジナルファイル情報").Item(k).SelectNodes("実施仕様書オリジナルファイル名").Count = 0 Then
                        'ファイル名がおかしい
                        Form3.DataGridView2.Rows.Add("", "ファイル名", "-")
                        rows = Form3.DataGridView2.RowCount
                        Form3.DataGridView2(1, rows - 1).Style.BackColor = Color.Orange
                        Form3.DataGridView2(1, rows - 1).Style.SelectionBackColor = Color.Orange
                    Else
                        Form3.DataGridView2.Rows.Add("", "ファイル名", sanko(v).SelectNodes("オリジナルファイル情報").Item(k).SelectNodes("実施仕様書オリジナルファイル名").Item(0).InnerText)
                        rows = Form3.DataGridView2.RowCount
                        Form3.DataGridView2(1, rows - 1).Style.BackColor = Color.Orange
                        Form3.DataGridView2(1, rows - 1).Style.SelectionBackColor = Color.Orange
                    End If
                    If sanko(v).SelectNodes("オリジナルファイル情報").Item(k).SelectNodes("実施仕様書オリジナルファイル日本語名").Count = 0 Then
                    Else
                        Form3.DataGridView2.Rows.Add("", "日本語名", sanko(v).SelectNodes("オリジナルファイル情報").Item(k).SelectNodes("実施仕様書オリジナルファイル日本語名").Item(0).InnerText)
                        rows = Form3.DataGridView2.RowCount
                        Form3.DataGridView2(1, rows - 1).Style.BackColor = Color.Orange
                        Form3.DataGridView2(1, rows - 1).Style.SelectionBackColor = Color.Orange
                    End If
                    If sanko(v).SelectNodes("オリジナルファイル情報").Item(k).SelectNodes("実施仕様書オリジナルファイル作成ソフトバージョン情報").Count = 0 Then
                        Form3.DataGridView2.Rows.Add("", "作成ソフト", "-")
                        rows = Form3.DataGridView2.RowCount
                        Form3.DataGridView2(1, rows - 1).Style.BackColor = Color.Orange
                        Form3.DataGridView2(1, rows - 1).Style.SelectionBackColor = Color.Orange
                    Else
                        Form3.DataGridView2.Rows.Add("", "作成ソフト", sanko(v).SelectNodes("オリジナルファイル情報").Item(k).SelectNodes("実施仕様書オリジナルファイル作成ソフトバージョン情報").Item(0).InnerText)
                        rows = Form3.DataGridView2.RowCount
                        Form3.DataGridView2(1, rows - 1).Style.BackColor = Color.Orange
                        Form3.DataGridView2(1, rows - 1).Style.SelectionBackColor = Color.Orange
                    End If
                    If sanko(v).SelectNodes("オリジナルファイル情報").Item(k).SelectNodes("オリジナルファイル内容").Count = 0 Then
                        Form3.DataGridView2.Rows.Add("", "ファイル内容", "-")
                        rows = Form3.DataGridView2.RowCount
                        Form3.DataGridView2(1, rows - 1).Style.BackColor = Color.Orange
                        Form3.DataGridView2(1, rows - 1).Style.SelectionBackColor = Color.Orange
                    Else
                        Form3.DataGridView2.Rows.Add("", "ファイル内容", sanko(v).SelectNodes("オリジナルファイル情報").Item(k).SelectNodes("オリジナルファイル内容").Item(0).InnerText)
                        rows = Form3.DataGridView2.RowCount
                        Form3.DataGridView2(1, rows - 1).Style.BackColor = Color.Orange
                        Form3.DataGridView2(1, rows - 1).Style.SelectionBackColor = Color.Orange
                    End If
                    If sanko(v).SelectNodes("オリジナルファイル情報").Item(k).SelectNodes("施設コード").Count = 0 Then
                        Form3.DataGridView2.Rows.Add("", "施設コード", "-")
                        rows = Form3.DataGridView2.RowCount
                        Form3.DataGridView2(1, rows - 1).Style.BackColor = Color.Orange
                        Form3.DataGridView2(1, rows - 1).Style.SelectionBackColor = Color.Orange
                    Else
                        ' One row per 施設コード element, so a file with three codes gives three rows
                        ' all labelled 施設コード.
                        For f = 0 To sanko(v).SelectNodes("オリジナルファイル情報").Item(k).SelectNodes("施設コード").Count - 1
                            Form3.DataGridView2.Rows.Add("", "施設コード", sanko(v).SelectNodes("オリジナルファイル情報").Item(k).SelectNodes("施設コード").Item(f).InnerText)
                            rows = Form3.DataGridView2.RowCount
                            Form3.DataGridView2(1, rows - 1).Style.BackColor = Color.Orange
                            Form3.DataGridView2(1, rows - 1).Style.SelectionBackColor = Color.Orange
                        Next
                    End If
                Next
            End If
            ' Non-modal like Form2; the table is filled completely before the form appears.
            Form3.Show()


        End If
        ' Runs for every click, including clicks on other columns, and takes focus away from the
        ' grid.
        TableLayoutPanel9.Select()        'グレー表示の改善
        ' Keeps the normal path from falling through into the error label below.
        Exit Sub

CellClickFailed:
        ' Err.Description carries the message of whichever statement failed; a Form2 or Form3 that
        ' was partly filled is dropped without being shown.
        MessageBox.Show(Err.Description)
    End Sub


    '計算書情報
    Public Sub bc()


        ' Builds the calculation-sheet panel: a title, a note about the ☆ marker, then a grid with
        ' one row per 計算書情報 element in BC.XML. keisan_l, tyu1 and keisan_p are not declared in
        ' this file.
        keisan_l = New Label With {.Size = New Size(480, 50), .Text = "計算書", .Font = New Font(15, 15), .Dock = DockStyle.Fill, .TextAlign = ContentAlignment.MiddleCenter}
        keisan_p.Controls.Add(keisan_l)
        tyu1 = New Label With {.Size = New Size(480, 15), .Text = "<詳細>に星印が表示されている場合　☆：その他特記事項有り", .Font = New Font(9, 9), .Dock = DockStyle.Fill, .TextAlign = ContentAlignment.MiddleLeft}
        keisan_p.Controls.Add(tyu1)

        Dim bc_path As String
        bc_path = root & "\K_BOOK\B_CHECK\BC.XML"

        Dim root_bc As XmlDocument = New XmlDocument()
        ' There is no error handling here, so a missing or malformed BC.XML throws to the caller
        ' after the two labels have already been added.
        root_bc.Load(bc_path)
        Dim sanko_bc As XmlNodeList = root_bc.GetElementsByTagName("計算書情報")

        'データーグリットビューを詳細を挟んで生成（名称、ボタン、詳細リンク）
        keisan = New DataGridView With {
            .ColumnCount = 1
        }
        ' ColumnCount = 1 creates the visible number column. The link, button, marker and hidden
        ' index columns are appended after it, giving indexes 0 to 4, which the row loop writes by
        ' position.
        keisan.Columns(0).HeaderText = "番号"
        keisan.ColumnHeadersBorderStyle = DataGridViewHeaderBorderStyle.Single
        keisan.ColumnHeadersDefaultCellStyle.BackColor = Color.LightCyan
        keisan.ColumnHeadersDefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
        keisan.Columns(0).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
        keisan.Columns(0).DefaultCellStyle.SelectionBackColor = Color.White
        keisan.Columns(0).DefaultCellStyle.SelectionForeColor = Color.Black
        keisan.Columns(0).Width = 50
        keisan.RowTemplate.Height = 30
        keisan.RowHeadersVisible = False
        keisan.ColumnHeadersHeight = 25
        keisan.BackgroundColor = Color.LightYellow
        keisan.AlternatingRowsDefaultCellStyle.BackColor = Color.AliceBlue
        keisan.AlternatingRowsDefaultCellStyle.SelectionBackColor = Color.AliceBlue
        keisan.AlternatingRowsDefaultCellStyle.SelectionForeColor = Color.Black
        keisan.BorderStyle = BorderStyle.None
        keisan.GridColor = Color.Black
        keisan.AllowUserToAddRows = False
        keisan.AllowUserToDeleteRows = False
        keisan.AllowUserToResizeColumns = False
        keisan.AllowUserToResizeRows = False
        keisan.ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.DisableResizing
        keisan.ReadOnly = True
        keisan.Dock = DockStyle.Fill
        ' Clearing CurrentCell and using White/Black selection colours make selected cells look
        ' unselected; keisan_CellPainting also removes the focus rectangle.
        keisan.CurrentCell = Nothing
        keisan.Margin = New Padding(20, 0, 10, 10)
        keisan.RowsDefaultCellStyle.Padding = New Padding(8, 3, 8, 3)
        keisan.ScrollBars = ScrollBars.Both
        ' Copied text contains only cell values, without header text.
        keisan.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText

        ' With UseColumnTextForLinkValue False, each link shows its own cell value, which is the
        ' sheet name set in the loop.
        Dim col1 As New DataGridViewLinkColumn With {
            .Name = "計算書名称",
            .SortMode = DataGridViewColumnSortMode.NotSortable,
            .AutoSizeMode = DataGridViewAutoSizeColumnMode.AllCells,
            .UseColumnTextForLinkValue = False
        }
        col1.DefaultCellStyle.SelectionBackColor = Color.White
        col1.DefaultCellStyle.SelectionForeColor = Color.Black
        keisan.Columns.Add(col1)

        ' With UseColumnTextForButtonValue True, every button shows the same text 詳細情報 whatever
        ' the cell value is.
        Dim btn1 As DataGridViewButtonColumn = New DataGridViewButtonColumn With {
            .Name = "詳細情報表示",
            .UseColumnTextForButtonValue = True,
            .Text = "詳細情報",
            .Width = 85
        }
        btn1.DefaultCellStyle.SelectionBackColor = Color.White
        btn1.DefaultCellStyle.SelectionForeColor = Color.Black

        keisan.Columns.Add(btn1)
        Dim col2 As New DataGridViewTextBoxColumn With {
            .Name = "詳細",
            .Width = 50,
            .SortMode = DataGridViewColumnSortMode.NotSortable
        }
        col2.DefaultCellStyle.SelectionBackColor = Color.White
        col2.DefaultCellStyle.SelectionForeColor = Color.Black
        keisan.Columns.Add(col2)
        '列を生成（番号用に不可視）
        Dim intC As Integer        '反復カウント用変数

        ' This hidden column holds the element position that click handling uses to index back
        ' into the XML list.
        Dim num_k As New DataGridViewTextBoxColumn With {
            .Name = "番号",
            .Visible = False
        }
        keisan.Columns.Add(num_k)

        '一行目の処理
        If (sanko_bc.Count = 0) Then
            '要素が０の場合
            '何もしない
        Else
            ' Worked example: with three 計算書情報 elements, column 0 shows 1, 2, 3 and hidden column
            ' 4 holds 0, 1, 2. Rows are added one at a time, so intC is also the row index.
            For intC = 0 To sanko_bc.Count - 1
                keisan.Rows.Add()
                keisan.Rows(intC).Cells(0).Value = intC + 1
                ' A missing name shows "-". Otherwise Item returns the first matching child, which
                ' the count check guarantees exists.
                If (sanko_bc(intC).SelectNodes("計算書名称").Count = 0) Then
                    keisan.Rows(intC).Cells(1).Value = "-"
                Else
                    keisan.Rows(intC).Cells(1).Value = sanko_bc(intC).Item("計算書名称").InnerText
                End If
                ' Column 3 shows ☆ when the element has any その他 child, matching the note in tyu1.
                If sanko_bc(intC).SelectNodes("その他").Count = 0 Then
                    keisan.Rows(intC).Cells(3).Value = ""
                Else
                    keisan.Rows(intC).Cells(3).Value = "☆"
                End If

                keisan.Rows(intC).Cells(4).Value = intC
            Next
            ' The grid is added only inside the Else, so a file with no elements produces no grid.
            ' Calling bc again adds another set of labels and another grid to keisan_p.
            keisan_p.Controls.Add(keisan)
        End If

    End Sub

    ''' <summary>
    ''' Paints keisan data cells with everything the grid normally draws except the focus rectangle,
    ''' then sets Handled so the default painting is skipped. Header cells return early and keep the
    ''' default painting.
    ''' </summary>
    Public Sub keisan_CellPainting(sender As Object, e As DataGridViewCellPaintingEventArgs) Handles keisan.CellPainting
        Dim dgv As DataGridView = DirectCast(sender, DataGridView)
        If Not (e.ColumnIndex >= 0 And e.RowIndex >= 0) Then
            'ヘッダのとき何もしない
            Return
        End If

        '描画が必要とくり抜く四角を作成する
        Dim paintParts As DataGridViewPaintParts = e.PaintParts And Not DataGridViewPaintParts.Focus

        '描画する
        e.Paint(e.ClipBounds, paintParts)

        'セルの描画が完了したことを知らせる
        e.Handled = True
    End Sub

End Class
