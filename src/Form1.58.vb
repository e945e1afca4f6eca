' Builds an instruction-manual table from BM.XML and, when cells of the kiroku grid are clicked,
' shows details of construction-record entries read from BE.XML. The torisetu grid exists only
' after bm runs. bm creates two heading labels and the grid inside torisetu_p, then fills one row
' per 取扱説明書情報 element and keeps each element's zero-based position in a hidden column.
' kiroku_CellContentClick reads column 4 of the clicked kiroku row as a position into the
' 施工管理記録書情報 elements, then fills and shows either a Form2 file list or a Form3 detail list.
' torisetu_CellPainting removes the focus rectangle from torisetu's data cells.
Imports System.IO             'File Class
Imports System.Drawing.Drawing2D
Imports System.Xml

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Because this field is WithEvents, torisetu_CellPainting follows whatever grid the field
    ''' holds, so it stays attached when bm assigns a newly built grid here.
    ''' </summary>
    Private WithEvents torisetu As System.Windows.Forms.DataGridView

    ''' <summary>
    ''' Each call adds new labels and a new grid to torisetu_p, and a failed XML load throws to the
    ''' caller because there is no error handling here.
    ''' </summary>
    Public Sub bm()                               ' function を作ります
        torisetu_l = New System.Windows.Forms.Label
        With torisetu_l
            .Size = New Size(480, 50)
            .Text = "取扱説明書"
            .Font = New Font(15, 15)
            .Dock = DockStyle.Fill
            .TextAlign = ContentAlignment.MiddleCenter
        End With
        torisetu_p.Controls.Add(torisetu_l)                                          'Load時で作成
        '注意書き
        tyu1 = New System.Windows.Forms.Label
        With tyu1
            .Size = New Size(480, 15)
            .Text = "<詳細>に星印が表示されている場合　☆：その他特記事項有り"
            .Font = New Font(9, 9)
            .Dock = DockStyle.Fill
            .TextAlign = ContentAlignment.MiddleLeft
        End With
        torisetu_p.Controls.Add(tyu1)                                          'Load時で作成
        ' (まず)最初にXMLドキュメント本体を組み立て
        Dim oXmlDoc As System.Xml.XmlDocument
        ' The path depends on root, so root must already hold the base folder before bm is called.
        Dim strFilePas As String = root & "\K_BOOK\B_MANUAL\BM.XML"
        oXmlDoc = New System.Xml.XmlDocument()
        ' With no resolver, loading does not fetch external resources such as DTDs or external
        ' entities.
        oXmlDoc.XmlResolver = Nothing
        oXmlDoc.Load(strFilePas)
        Dim oNodeList As XmlNodeList
        ' GetElementsByTagName matches at any depth in document order, and a match's position in
        ' this list is the number later stored in the hidden column.
        oNodeList = oXmlDoc.GetElementsByTagName("取扱説明書情報")
        '*******************DataGridView1（取扱説明書）
        torisetu = New DataGridView
        With torisetu
        ' Starting with one column makes the numbering column index 0, so the Columns.Add calls
        ' below place the link at 1, the button at 2, the star at 3 and the hidden index at 4; the
        ' row loop writes cells by these indexes.
        .ColumnCount = 1                                                        ' 列数設定
        .Columns(0).HeaderText = "番号"                                         ' 見出し設定
        .ColumnHeadersBorderStyle = DataGridViewHeaderBorderStyle.Single        '見出し罫線
        .ColumnHeadersDefaultCellStyle.BackColor = Color.LightCyan              '見出し色
        .ColumnHeadersDefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter    '見出し位置
        .Columns(0).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter        '番号位置
        .Columns(0).DefaultCellStyle.SelectionBackColor = Color.White           'カラム番号選択色
        .Columns(0).DefaultCellStyle.SelectionForeColor = Color.Black           '選択色（明るく）
        .Columns(0).Width = 50                                                  'カラムサイズ
        .RowTemplate.Height = 30                                                '行　縦幅
        .RowHeadersVisible = False                                              '行番号カラムCELLなし
        .ColumnHeadersHeight = 25
        .BackgroundColor = Color.LightYellow                                    '表　背景
        .AlternatingRowsDefaultCellStyle.BackColor = Color.AliceBlue            '交互色（選択行以外）
        .AlternatingRowsDefaultCellStyle.SelectionBackColor = Color.AliceBlue   '選択行　背景色
        .AlternatingRowsDefaultCellStyle.SelectionForeColor = Color.Black       '選択行　文字色（黒色）
        .BorderStyle = BorderStyle.None                                         '外枠
        .GridColor = Color.Black                                                '枠
        .AllowUserToAddRows = False                                             '行追加
        .AllowUserToDeleteRows = False                                          '行削除
        .AllowUserToResizeColumns = False                                       '列サイズ
        .AllowUserToResizeRows = False                                          '行サイズ
        .ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.DisableResizing
        .ReadOnly = True                                                        '編集不可
        .Dock = DockStyle.Fill                                                  ' 位置
        .CurrentCell = Nothing                                                  '起動時選択なし（白【色が解除】）
        .Margin = New Padding(20, 0, 10, 10)                                     ' 周辺位置（前左-上-右-後下）
        .RowsDefaultCellStyle.Padding = New Padding(8, 3, 8, 3)                 ' cell内文字(高-横)
        .ScrollBars = ScrollBars.Both                                           ' 縦横スクロールバー
        .ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText ' コピー時ヘッダーはコピーしない


        End With
        'ボタン1(リンク)
        Dim t_kign_bk As New DataGridViewLinkColumn
        With t_kign_bk
            .Name = "取扱説明書名称"
            .SortMode = DataGridViewColumnSortMode.NotSortable 'ソートしない
            .AutoSizeMode = DataGridViewAutoSizeColumnMode.AllCells
            ' With False, each link shows its own cell value, which is the manual name written by
            ' the row loop, instead of one shared column text.
            .UseColumnTextForLinkValue = False
            .DefaultCellStyle.SelectionBackColor = Color.White
            .DefaultCellStyle.SelectionForeColor = Color.Black
        End With
        torisetu.Columns.Add(t_kign_bk)
        'ボタン２(Button)
        Dim c As New DataGridViewButtonColumn
        With c
            .Name = "詳細情報表示"
            ' The shared column text is shown in every row, so the row loop never writes cell 2.
            .UseColumnTextForButtonValue = True ' trueでボタンに文字を表示
            .Text = "詳細情報"
            .Width = 85
            .DefaultCellStyle.SelectionBackColor = Color.White
            .DefaultCellStyle.SelectionForeColor = Color.Black
        End With
        torisetu.Columns.Add(c)

        'テキストボックス1（その他フラグ）
        Dim sonota_flg As New DataGridViewTextBoxColumn
        With sonota_flg
            .Name = "詳細"
            .Width = 50
            .SortMode = DataGridViewColumnSortMode.NotSortable 'ソートしない
            .DefaultCellStyle.SelectionBackColor = Color.White
            .DefaultCellStyle.SelectionForeColor = Color.Black
        End With
        torisetu.Columns.Add(sonota_flg)

        'テキストボックス2（行番号）
        Dim line_no As New DataGridViewTextBoxColumn
        With line_no
            .Name = "番号"
            ' The hidden column keeps the zero-based position in oNodeList, while column 0 shows
            ' position plus one; for the third element, column 0 shows 3 and column 4 holds 2.
            .Visible = False
        End With
        torisetu.Columns.Add(line_no)


        Dim t_no As Integer
        ' With no matching elements the sub returns before the grid is added to torisetu_p, so
        ' only the two labels appear.
        If oNodeList.Count = 0 Then
            Exit Sub
        Else
            For t_no = 0 To oNodeList.Count - 1
                torisetu.Rows.Add()
                torisetu.Rows(t_no).Cells(0).Value = t_no + 1
                ' A bare name in SelectNodes matches direct children only; when there is none the
                ' name cell shows "-".
                If oNodeList(t_no).SelectNodes("取扱説明書名称").Count = 0 Then
                    torisetu.Rows(t_no).Cells(1).Value = "-"
                Else
                    ' The element indexer returns the first child with that name, so when there
                    ' are several, only the first one's text is shown.
                    torisetu.Rows(t_no).Cells(1).Value = oNodeList(t_no)("取扱説明書名称").InnerText
                End If
                ' Only the presence of その他 is checked here; its contents are not read, and the
                ' star matches the note in tyu1.
                If Not (oNodeList(t_no).SelectNodes("その他").Count = 0) Then
                    torisetu.Rows(t_no).Cells(3).Value = "☆"
                Else
                    torisetu.Rows(t_no).Cells(3).Value = ""
                End If
                torisetu.Rows(t_no).Cells(4).Value = t_no
            Next
            ' The grid is added once, after every row has been filled.
            torisetu_p.Controls.Add(torisetu)                                          'Load時で作成
        End If
    End Sub
	
	    '**************************************************************************************●ｚ施工管理記録書Excelボタン
    Private Sub kiroku_CellContentClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles kiroku.CellContentClick
        ' Any failing statement, such as a missing BE.XML, an out-of-range index or an absent
        ' child element, ends the handler without opening the window. The error is shown to the
        ' user.
        On Error GoTo CellClickFailed
        Dim sendgrid As DataGridView = DirectCast(sender, DataGridView)         '押されたセルのコントロールを指定
        ' A Form2 is created on every click, but it is shown only when the clicked column is the
        ' record-name column.
        Dim kiroku_form As New Form2()                                           ' 別の宣言が無いのでここで追加
        '************** 詳細情報（施工管理記録）ボタンが押されたとき処理
        If e.RowIndex >= 0 And sendgrid.Columns(e.ColumnIndex).Name = "施工管理記録書名称" Then
            ' The grid indexer takes column first, then row, and the cell value is converted
            ' implicitly to the label text.
            kiroku_form.Label3.Text = sendgrid(e.ColumnIndex, e.RowIndex).Value        ' Form2のラベルに表題
            ' BE.XML is loaded again on each click, so changes to the file appear on the next
            ' click.
            Dim filePath As String = root & "\K_BOOK\B_EXAM\BE.XML"
            Dim oXmlDoc = New System.Xml.XmlDocument()
            oXmlDoc.XmlResolver = Nothing
            oXmlDoc.Load(filePath)
            Dim oNodeList As XmlNodeList = oXmlDoc.GetElementsByTagName("施工管理記録書情報")     ' (次に)指定した要素を含むリストを作る
            Dim g_no As Integer                          ' XMLの表データ番号
            ' Column 4 of the clicked kiroku row is used as the position of the matching element
            ' in oNodeList.
            g_no = kiroku.Rows(e.RowIndex).Cells(4).Value
            '*************** オリジナルファイル情報事項設定
            Dim t_file As Integer                         ' データ個数
            If oNodeList.Item(g_no).SelectNodes("オリジナルファイル情報").Count = 0 Then
                ' When the entry has no file information, a single placeholder row with empty kind
                ' and path cells is added.
                kiroku_form.DataGridView1.Rows.Add({"オリジナルファイル情報がありません", "", ""})
            Else
                For t_file = 0 To oNodeList.Item(g_no).SelectNodes("オリジナルファイル情報").Count - 1  ' データ件数分設定
                    Dim t_siryo_name As String                                                                'データ番号の事項名称
                    ' The Japanese name is used only when that element exists and its text is not
                    ' empty; otherwise the file name is shown. An entry with an empty 日本語名 and
                    ' file name REC01.XLS is listed as REC01.XLS.
                    If oNodeList.Item(g_no).SelectNodes("オリジナルファイル情報").Item(t_file).SelectNodes("施工管理記録書オリジナルファイル日本語名").Count = 0 Then
                        t_siryo_name = oNodeList.Item(g_no).SelectNodes("オリジナルファイル情報").Item(t_file).SelectNodes("施工管理記録書オリジナルファイル名").Item(0).InnerText
                    Else
                        If oNodeList.Item(g_no).SelectNodes("オリジナルファイル情報").Item(t_file).SelectNodes("施工管理記録書オリジナルファイル日本語名").Item(0).InnerText = "" Then
                            t_siryo_name = oNodeList.Item(g_no).SelectNodes("オリジナルファイル情報").Item(t_file).SelectNodes("施工管理記録書オリジナルファイル名").Item(0).InnerText
                        Else
                            t_siryo_name = oNodeList.Item(g_no).SelectNodes("オリジナルファイル情報").Item(t_file).SelectNodes("施工管理記録書オリジナルファイル日本語名").Item(0).InnerText
                        End If
                    End If
                    ' The path is always built from the file name, even when the Japanese name is
                    ' the one displayed.
                    Dim t_file_kensaku As String = oNodeList.Item(g_no).SelectNodes("オリジナルファイル情報").Item(t_file).SelectNodes("施工管理記録書オリジナルファイル名").Item(0).InnerText
                    Dim t_fileurl As String = root & "\K_BOOK\B_EXAM\" & t_file_kensaku
                    ' The kind is taken from the last three characters, and the match below is
                    ' case-sensitive. REC01.XLS gives XLS and shows EXCEL, rec01.xls gives xls and
                    ' falls to Case Else, and a.xlsx gives lsx.
                    Dim t_filep As String = Microsoft.VisualBasic.Right(t_file_kensaku, 3)

                    'ファイル種類(付記ひとまず定型ファイル（??）)
                    Select Case t_filep
                        Case "XLS"
                            Dim t_filekind As String = "EXCEL"
                            kiroku_form.DataGridView1.Rows.Add({t_siryo_name, t_filekind, t_fileurl})
                        Case "DOC"
                            Dim t_filekind As String = "WORD"
                            kiroku_form.DataGridView1.Rows.Add({t_siryo_name, t_filekind, t_fileurl})
                        Case "JTD"
                            Dim t_filekind As String = "一太郎"
                            kiroku_form.DataGridView1.Rows.Add({t_siryo_name, t_filekind, t_fileurl})
                        Case Else
                            ' Unrecognized endings show their three raw characters as the kind.
                            Dim t_filekind As String = t_filep
                            kiroku_form.DataGridView1.Rows.Add({t_siryo_name, t_filekind, t_fileurl})
                    End Select
                Next
            End If
            ' Show is not modal, so the handler goes on to move focus while the window stays open.
            kiroku_form.Show()
        End If
        '******** 詳細表示ボタンが押されたとき
        If e.RowIndex >= 0 And sendgrid.Columns(e.ColumnIndex).Name = "詳細情報表示" Then
            Dim data_no As New Form3()
            ' The title is read from the column to the left of the button column rather than from
            ' the button cell itself.
            data_no.Label1.Text = sendgrid(e.ColumnIndex - 1, e.RowIndex).Value         ' Form3のラベルに表題
            Dim filePath As String = root & "\K_BOOK\B_EXAM\BE.XML"
            Dim oXmlDoc = New System.Xml.XmlDocument()
            oXmlDoc.XmlResolver = Nothing
            oXmlDoc.Load(filePath)
            Dim oNodeList As XmlNodeList = oXmlDoc.GetElementsByTagName("施工管理記録書情報")     ' (次に)指定した要素を含むリストを作る
            Dim g_no As Integer                          ' XMLの表データ番号
            g_no = kiroku.Rows(e.RowIndex).Cells(4).Value 'Ｅｘｃｅｌから開いた行番号（前のForm1）

            ' After each Add, line is set to RowCount, so line minus one is the index of the row
            ' just added. This holds only while DataGridView2 has no new-row placeholder at its
            ' end.
            Dim line As Integer                                         ' ★GridView用序列番号データ番号
            'その他の部分＊＊＊＊＊＊＊＊＊＊＊＊＊＊＊＊＊＊＊＊＊＊＊＊
            If oNodeList.Item(g_no).SelectNodes("その他").Count = 0 Then
            Else
                ' Section headings split their text across the first two cells and use SeaShell
                ' for both normal and selected states, so selecting a heading does not change how
                ' it looks.
                data_no.DataGridView2.Rows.Add({"そ", "の他", ""})
                line = data_no.DataGridView2.RowCount
                With data_no.DataGridView2
                    .Rows((line) - 1).DefaultCellStyle.BackColor = Color.SeaShell
                    .Rows((line) - 1).DefaultCellStyle.SelectionBackColor = Color.SeaShell  'SelectionBackColor
                    .Rows((line) - 1).DefaultCellStyle.SelectionForeColor = Color.Black
                End With
                ' Only the first その他 element is read, and its 請負者説明文 text is shown under the label
                ' 受注者説明文.
                If oNodeList.Item(g_no).SelectNodes("その他").Item(0).SelectNodes("請負者説明文").Count = 0 Then
                Else
                    data_no.DataGridView2.Rows.Add({"受", "注者説明文", oNodeList.Item(g_no).SelectNodes("その他").Item(0).SelectNodes("請負者説明文").Item(0).InnerText})
                End If
                If oNodeList.Item(g_no).SelectNodes("その他").Item(0).SelectNodes("発注者説明文").Count = 0 Then
                Else
                    data_no.DataGridView2.Rows.Add({"発", "注者説明文", oNodeList.Item(g_no).SelectNodes("その他").Item(0).SelectNodes("発注者説明文").Item(0).InnerText})
                End If
                If oNodeList.Item(g_no).SelectNodes("その他").Item(0).SelectNodes("予備").Count = 0 Then
                Else
                    Dim yobi As Integer                                 ' XML上のデータ番号
                    ' Each 予備 element gets its own row, in document order.
                    For yobi = 0 To oNodeList.Item(g_no).SelectNodes("その他").Item(0).SelectNodes("予備").Count - 1
                        data_no.DataGridView2.Rows.Add({"予", "備", oNodeList.Item(g_no).SelectNodes("その他").Item(0).SelectNodes("予備").Item(yobi).InnerText})
                    Next
                End If
            End If
            'オリジナルファイル情報部***************************************************************
            If oNodeList.Item(g_no).SelectNodes("オリジナルファイル情報").Count = 0 Then
            Else
                data_no.DataGridView2.Rows.Add({"オ", "リジナルファイル情報", ""})
                line = data_no.DataGridView2.RowCount
                With data_no.DataGridView2
                    .Rows((line) - 1).DefaultCellStyle.BackColor = Color.SeaShell
                    .Rows((line) - 1).DefaultCellStyle.SelectionBackColor = Color.SeaShell
                    .Rows((line) - 1).DefaultCellStyle.SelectionForeColor = Color.Black
                End With
                Dim f_no As Integer                                 ' XML上のデータ番号
                For f_no = 0 To oNodeList.Item(g_no).SelectNodes("オリジナルファイル情報").Count - 1
                    ' The number is converted to text for the sub-heading, so f_no 0 gives
                    ' "オリジナルファイル 1".
                    Dim no2 As String = f_no + 1
                    data_no.DataGridView2.Rows.Add({"オ", "リジナルファイル " & no2, ""})
                    line = data_no.DataGridView2.RowCount
                    ' The value cell of each file sub-heading is light yellow, and the item cells
                    ' of the rows under it are orange.
                    data_no.DataGridView2(2, (line) - 1).Style.BackColor = Color.LightYellow
                    data_no.DataGridView2(2, (line) - 1).Style.SelectionBackColor = Color.LightYellow
                    ' When ファイル名, 作成ソフト, ファイル内容, 施設コード or 機器コード is missing, its row still appears
                    ' with "-" as the value.
                    If oNodeList.Item(g_no).SelectNodes("オリジナルファイル情報").Item(f_no).SelectNodes("施工管理記録書オリジナルファイル名").Count = 0 Then
                        data_no.DataGridView2.Rows.Add({"", "ファイル名", "-"})
                        line = data_no.DataGridView2.RowCount
                        data_no.DataGridView2(1, (line) - 1).Style.BackColor = Color.Orange
                        data_no.DataGridView2(1, (line) - 1).Style.SelectionBackColor = Color.Orange
                    Else
                        data_no.DataGridView2.Rows.Add({"", "ファイル名", oNodeList.Item(g_no).SelectNodes("オリジナルファイル情報").Item(f_no).SelectNodes("施工管理記録書オリジナルファイル名").Item(0).InnerText})
                        line = data_no.DataGridView2.RowCount
                        data_no.DataGridView2(1, (line) - 1).Style.BackColor = Color.Orange
                        data_no.DataGridView2(1, (line) - 1).Style.SelectionBackColor = Color.Orange
                    End If
                    ' Unlike the other items, 日本語名 gets no row at all when the element is missing.
                    If oNodeList.Item(g_no).SelectNodes("オリジナルファイル情報").Item(f_no).SelectNodes("施工管理記録書オリジナルファイル日本語名").Count = 0 Then
                    Else
                        data_no.DataGridView2.Rows.Add({"", "日本語名", oNodeList.Item(g_no).SelectNodes("オリジナルファイル情報").Item(f_no).SelectNodes("施工管理記録書オリジナルファイル日本語名").Item(0).InnerText})
                        line = data_no.DataGridView2.RowCount
                        data_no.DataGridView2(1, (line) - 1).Style.BackColor = Color.Orange
                        data_no.DataGridView2(1, (line) - 1).Style.SelectionBackColor = Color.Orange
                    End If
                    If oNodeList.Item(g_no).SelectNodes("オリジナルファイル情報").Item(f_no).SelectNodes("施工管理記録書オリジナルファイル作成ソフトバージョン情報").Count = 0 Then
                        data_no.DataGridView2.Rows.Add({"", "作成ソフト", "-"})
                        line = data_no.DataGridView2.RowCount
                        data_no.DataGridView2(1, (line) - 1).Style.BackColor = Color.Orange
                        data_no.DataGridView2(1, (line) - 1).Style.SelectionBackColor = Color.Orange
                    Else
                        data_no.DataGridView2.Rows.Add({"", "作成ソフト", oNodeList.Item(g_no).SelectNodes("オリジナルファイル情報").Item(f_no).SelectNodes("施工管理記録書オリジナルファイル作成ソフトバージョン情報").Item(0).InnerText})
                        line = data_no.DataGridView2.RowCount
                        data_no.DataGridView2(1, (line) - 1).Style.BackColor = Color.Orange
                        data_no.DataGridView2(1, (line) - 1).Style.SelectionBackColor = Color.Orange
                    End If
                    If oNodeList.Item(g_no).SelectNodes("オリジナルファイル情報").Item(f_no).SelectNodes("オリジナルファイル内容").Count = 0 Then
                        data_no.DataGridView2.Rows.Add({"", "ファイル内容", "-"})
                        line = data_no.DataGridView2.RowCount
                        data_no.DataGridView2(1, (line) - 1).Style.BackColor = Color.Orange
                        data_no.DataGridView2(1, (line) - 1).Style.SelectionBackColor = Color.Orange
                    Else
                        data_no.DataGridView2.Rows.Add({"", "ファイル内容", oNodeList.Item(g_no).SelectNodes("オリジナルファイル情報").Item(f_no).SelectNodes("オリジナルファイル内容").Item(0).InnerText})
                        line = data_no.DataGridView2.RowCount
                        data_no.DataGridView2(1, (line) - 1).Style.BackColor = Color.Orange
                        data_no.DataGridView2(1, (line) - 1).Style.SelectionBackColor = Color.Orange
                    End If
                    If oNodeList.Item(g_no).SelectNodes("オリジナルファイル情報").Item(f_no).SelectNodes("施設コード").Count = 0 Then
                        data_no.DataGridView2.Rows.Add({"", "施設コード", "-"})
                        line = data_no.DataGridView2.RowCount
                        data_no.DataGridView2(1, (line) - 1).Style.BackColor = Color.Orange
                        data_no.DataGridView2(1, (line) - 1).Style.SelectionBackColor = Color.Orange
                    Else
                        Dim n As Integer                                 ' XML上のデータ番号
                        ' Each 施設コード element gets its own row, so a file with two codes shows two
                        ' 施設コード rows.
                        For n = 0 To oNodeList.Item(g_no).SelectNodes("オリジナルファイル情報").Item(f_no).SelectNodes("施設コード").Count - 1
                            data_no.DataGridView2.Rows.Add({"", "施設コード", oNodeList.Item(g_no).SelectNodes("オリジナルファイル情報").Item(f_no).SelectNodes("施設コード").Item(n).InnerText})
                            line = data_no.DataGridView2.RowCount
                            data_no.DataGridView2(1, (line) - 1).Style.BackColor = Color.Orange
                            data_no.DataGridView2(1, (line) - 1).Style.SelectionBackColor = Color.Orange
                        Next
                    End If
                    If oNodeList.Item(g_no).SelectNodes("オリジナルファイル情報").Item(f_no).SelectNodes("機器コード").Count = 0 Then
                        data_no.DataGridView2.Rows.Add({"", "機器コード", "-"})
                        line = data_no.DataGridView2.RowCount
                        data_no.DataGridView2(1, (line) - 1).Style.BackColor = Color.Orange
                        data_no.DataGridView2(1, (line) - 1).Style.SelectionBackColor = Color.Orange
                    Else
                        Dim n As Integer                                 ' XML上のデータ番号
                        For n = 0 To oNodeList.Item(g_no).SelectNodes("オリジナルファイル情報").Item(f_no).SelectNodes("機器コード").Count - 1
                            data_no.DataGridView2.Rows.Add({"", "機器コード", oNodeList.Item(g_no).SelectNodes("オリジナルファイル情報").Item(f_no).SelectNodes("機器コード").Item(n).InnerText})
                            line = data_no.DataGridView2.RowCount
                            data_no.DataGridView2(1, (line) - 1).Style.BackColor = Color.Orange
                            data_no.DataGridView2(1, (line) - 1).Style.SelectionBackColor = Color.Orange
                        Next
                    End If
                Next
            End If
            ' The detail window is shown only after all of its rows are filled.
            data_no.Show()
        End If
        ' Focus moves to TableLayoutPanel9 after every click, whether or not a window opened; the
        ' error path does the same.
        Me.TableLayoutPanel9.Select()
        ' Exit Sub keeps the success path from running into the error label below.
        Exit Sub
CellClickFailed:
        ' Err.Description shows the message of whatever statement failed. The window for that
        ' branch is never shown, because Show is its last step.
        MessageBox.Show(Err.Description)
        Me.TableLayoutPanel9.Select()
    End Sub

    Public Sub torisetu_CellPainting(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellPaintingEventArgs) Handles torisetu.CellPainting
        ' Header cells have index -1, so they skip this block and keep their default painting.
        If e.ColumnIndex >= 0 And e.RowIndex >= 0 Then
            ' The Focus bit is cleared from the requested parts; a request for all parts paints
            ' everything except the dotted focus rectangle.
            Dim paintParts As DataGridViewPaintParts = e.PaintParts And Not DataGridViewPaintParts.Focus
            e.Paint(e.ClipBounds, paintParts)
            ' Setting Handled stops the grid's default painting, which would otherwise draw the
            ' focus rectangle again.
            e.Handled = True
        End If
    End Sub


End Class
