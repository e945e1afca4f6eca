Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Builds the 地形測量 section in chikei_p. It adds a heading label, then for each 測量情報 whose 測量区分
    ''' is 地形測量 a one-row header table (chikei_h) and a table of its WORK files (chikei_h2). After
    ''' that come one table for all DATA results and one for all OTHRS results from SURV_CHI.XML.
    ''' Controls are added in display order, and each call adds new controls without removing
    ''' earlier ones.
    ''' </summary>
    Public Sub chikei()
        ' The heading label is built fresh on every call and stored in the form-level field
        ' chikei_l, so after a repeat call the field points only at the newest label. Nothing here
        ' removes the earlier label from chikei_p, so calling this method twice shows two headings
        ' and two full sets of tables under them.
        chikei_l = New Label

        With chikei_l
            .Size = New Size(480, 50)

            .Text = "地形測量"
            .Font = New Font(15, 15)
            ' Docking the label to fill its slot, together with MiddleCenter text alignment,
            ' centres the heading text within the area chikei_p gives the label.
            .Dock = DockStyle.Fill
            .TextAlign = ContentAlignment.MiddleCenter
        End With

        ' The heading is added first so it sits above every table that follows.
        chikei_p.Controls.Add(chikei_l)

        ' 画面にテーブルを表示
        Dim rD As New Xml.XmlDocument
        ' survfile is loaded before the SURV_CHI.XML check, so a missing or malformed index throws
        ' even when no table would be built. The heading label is already in chikei_p by then.
        rD.Load(survfile)
        ' rnl lists every 測量情報 element in survfile in document order, at any depth. Its indexes
        ' are the k values stored in each header table's hidden ノード column, so that stored value
        ' is a position in this list rather than anything read from inside the element itself.
        Dim rnl As Xml.XmlNodeList = rD.GetElementsByTagName("測量情報")
        ' m holds the total count of 測量情報 entries and bounds the entry loop, n counts the 地形測量
        ' tables built so far and doubles as the next free array slot, and a only sizes the
        ' arrays. All three are assigned only inside the SURV_CHI.XML branch, so without that file
        ' none of them is used.
        Dim m, n, a As Integer
        ' root2 ends up as the full path of SURV_CHI.XML beneath the form-level root folder. It is
        ' used for the existence check and for loading the result index, and nowhere else in this
        ' method.
        Dim root2 As String
        ' Dir returns just the file name when openfile exists and "" otherwise, so any other name
        ' or a missing file takes the viewer-tool path.
        If Dir(openfile) = "SURVEY.XML" Then
            '帳票から開いた場合のルート
            root2 = root + "\CHIKEI\SURV_CHI.XML"
        Else
            '閲覧ツールから開いた場合のルート
            root2 = root + "\SURVEY\CHIKEI\SURV_CHI.XML"
        End If
        ' Without SURV_CHI.XML only the heading label is shown, and the table arrays are left as
        ' they were.
        If System.IO.File.Exists(root2) = True Then
            ' The result index is loaded into its own document, separate from rD. Survey entries
            ' come from rD and results from sD2, and the two are tied together only by comparing
            ' folder-name text, never by a shared node or an identifier.
            Dim sD2 As New Xml.XmlDocument
            ' A malformed SURV_CHI.XML makes Load throw after the heading label has been added, so
            ' chikei_p is left holding the heading and no tables from this call.
            sD2.Load(root2)
            ' ons_list holds every 測量成果情報 in SURV_CHI.XML in document order. The WORK, DATA and
            ' OTHRS passes all walk this same list by index d, so within each table the rows
            ' follow the file order. A WORK result whose folder name matches several survey
            ' entries is listed in each of their tables.
            Dim ons_list As Xml.XmlNodeList = sD2.GetElementsByTagName("測量成果情報")
            Dim onl_list As Xml.XmlNodeList = sD2.GetElementsByTagName("その他")
            ' ons_count bounds all three result loops. Each result then takes one row per 成果ファイル情報
            ' child, or a single row when it has none, so a table's row count can exceed its
            ' number of results: two results with three and zero file entries give four rows.
            Dim ons_count As Integer = ons_list.Count   '成果数(ファイルの数ではない）

            ' Every 測量情報 is visited, including entries of other survey types; those are passed
            ' over by the 測量区分 test inside the loop and leave n unchanged.
            m = rnl.Count
            ' Used only to size the arrays; the loop below counts its own matches in n.
            a = rD.SelectNodes("//測量区分[text()='地形測量']").Count

            ' ReDim with upper bound a gives a+1 slots, 0 to a. The loop fills slots 0 to n-1 with
            ' the 地形測量 entries, and the slot at n is left for the survey-result table built after
            ' the loop, which the other-data table then reuses. Example: two entries give a = 2;
            ' the entries use slots 0 and 1, and slot 2 takes the extra tables.
            ReDim chikei_h(a)
            ' ReDim without Preserve drops any grids a previous call stored in these arrays. Those
            ' grids stay in chikei_p.Controls with their handlers; only the array references are
            ' replaced. The code after the loop writes slot n, so the array size relies on n never
            ' growing past a.
            ReDim chikei_h2(a)

            ' n advances only when an entry matches, so the per-entry tables fill slots 0 to n-1
            ' with no gaps. Example: entries of types A, 地形測量, B, 地形測量 are visited at k = 0 to 3,
            ' and the two matches land in slots 0 and 1.
            n = 0
            'm = ノード数
            For k As Integer = 0 To m - 1
                ' Exact match on the first 測量区分 of each 測量情報. An entry with no 測量区分 makes Item(0)
                ' Nothing and the InnerText access throws.
                If rnl.Item(k).SelectNodes("測量区分").Item(0).InnerText = "地形測量" Then
                    'DataGridViewの準備
                    chikei_h(n) = New DataGridView
                    With chikei_h(n)
                        ' The grid starts without columns; the five added below fix the cell
                        ' indexes 0 to 4 that the row-filling code writes by position, so adding,
                        ' removing or reordering a column here shifts every Cells(i) reference
                        ' further down.
                        .ColumnCount = 0
                        .ColumnHeadersVisible = True
                        .ColumnHeadersDefaultCellStyle.BackColor = Color.AliceBlue
                        .ColumnHeadersDefaultCellStyle.SelectionBackColor = Color.AliceBlue
                        .ColumnHeadersDefaultCellStyle.SelectionForeColor = Color.Black
                        .ColumnHeadersBorderStyle = DataGridViewHeaderBorderStyle.Single
                        ' With header resizing disabled the header keeps a fixed height, which the
                        ' height set after the row is filled depends on: the row count times 30,
                        ' plus 30 for the header.
                        .ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.DisableResizing

                        ' The template height has to be in place before Rows.Add so that the added
                        ' row takes it; the same 30 is the per-row factor in the height
                        ' calculation further down.
                        .RowTemplate.Height = 30

                        .RowHeadersVisible = False

                        .BackgroundColor = Color.LightYellow
                        .BorderStyle = BorderStyle.None
                        .GridColor = Color.Black

                        ' With no blank new-row line at the bottom, Rows.Count equals the number
                        ' of rows the code itself added, which both the Rows(0) writes and the
                        ' height calculation rely on.
                        .AllowUserToAddRows = False
                        .AllowUserToDeleteRows = False
                        .AllowUserToResizeColumns = True
                        .AllowUserToResizeRows = False

                        ' Cells cannot be edited by the user, so the values written below stay as
                        ' set here unless other code changes them.
                        .ReadOnly = True

                        .Dock = DockStyle.Fill
                        .CurrentCell = Nothing

                        ' The header table has a top margin of 10 and no bottom margin, while its
                        ' file table has none on top and 10 below, so the two are spaced as one
                        ' block, apart from the next entry's pair.
                        .Margin = New Padding(20, 10, 10, 0)
                        ' Every row cell gets 8 pixels of padding left and right and 3 above and
                        ' below, which leaves the text room inside the 30-pixel rows.
                        .RowsDefaultCellStyle.Padding = New Padding(8, 3, 8, 3)
                        .ScrollBars = ScrollBars.Both

                        .ColumnHeadersDefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter

                        ' Copying cells takes only their values, without header text.
                        .ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
                    End With

                    'テーブル列の設定（第1階層）
                    Dim column As New DataGridViewTextBoxColumn
                    With column
                        .Name = "測量細区分"
                        ' With sorting disabled the column header cannot reorder rows. The file
                        ' tables use the same setting, which is what keeps each result's
                        ' continuation rows directly under its first row.
                        .SortMode = DataGridViewColumnSortMode.NotSortable
                        .Width = 100
                        ' White selection colours keep a clicked cell looking unselected in the
                        ' read-only table.
                        .DefaultCellStyle.SelectionBackColor = Color.White
                        .DefaultCellStyle.SelectionForeColor = Color.Black
                    End With
                    ' Column order is 0 測量細区分, 1 場所情報, 2 等級精度, 3 hidden ノード and 4 the detail
                    ' button, and every Rows(0).Cells(i) write below uses these positions.
                    chikei_h(n).Columns.Add(column)

                    Dim column7 As New DataGridViewTextBoxColumn
                    With column7
                        .Name = "場所情報"
                        .Width = 150
                        .SortMode = DataGridViewColumnSortMode.NotSortable
                        .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                        .DefaultCellStyle.SelectionBackColor = Color.White
                        .DefaultCellStyle.SelectionForeColor = Color.Black
                        ' Alignment is set twice; the later MiddleLeft is the one that applies.
                        .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft
                    End With
                    chikei_h(n).Columns.Add(column7)

                    Dim column9 As New DataGridViewTextBoxColumn
                    With column9
                        .Name = "等級精度"
                        .Width = 160
                        .SortMode = DataGridViewColumnSortMode.NotSortable
                        .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                        .DefaultCellStyle.SelectionBackColor = Color.White
                        .DefaultCellStyle.SelectionForeColor = Color.Black
                        ' As above, MiddleLeft replaces the MiddleRight set earlier.
                        .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft
                    End With
                    chikei_h(n).Columns.Add(column9)

                    Dim column8 As New DataGridViewTextBoxColumn
                    With column8
                        .Name = "ノード"
                        ' This column stays hidden but carries the entry's position k in rnl, so
                        ' the row keeps a reference to its 測量情報 element without showing it.
                        .Visible = False
                    End With
                    chikei_h(n).Columns.Add(column8)

                    Dim Column10 As New DataGridViewButtonColumn
                    With Column10
                        .Name = "測量情報詳細"
                        ' Because UseColumnTextForButtonValue is set, each button in this column
                        ' shows the column's Text 詳細情報, and the code never writes a value into
                        ' cell 4.
                        .UseColumnTextForButtonValue = True
                        .Text = "詳細情報"
                        .Width = 85
                        .DefaultCellStyle.SelectionBackColor = Color.White
                        .DefaultCellStyle.SelectionForeColor = Color.Black
                    End With
                    chikei_h(n).Columns.Add(Column10)

                    ' The header table has exactly one row, so every value written below goes into
                    ' Rows(0).
                    chikei_h(n).Rows.Add()

                    ' A missing 測量細区分 shows "-", but a present empty one is copied as is and shows
                    ' a blank cell, unlike the file tables, where empty text also becomes "-".
                    If rnl.Item(k).SelectNodes("測量細区分").Count = 0 Then
                        chikei_h(n).Rows(0).Cells(0).Value = "-"
                    Else
                        ' When an entry holds several 測量細区分 elements, SelectSingleNode returns the
                        ' first in document order and the rest are ignored.
                        chikei_h(n).Rows(0).Cells(0).Value = rnl.Item(k).SelectSingleNode("測量細区分").InnerText
                    End If

                    If rnl.Item(k).SelectNodes("測量区域No").Count = 0 Then
                        chikei_h(n).Rows(0).Cells(1).Value = "-"
                    Else
                        ' a_mozi is the raw 測量区域No text and is compared as text inside the XPath,
                        ' so "03" and "3" do not match the same 測量区域番号.
                        Dim a_mozi As String = rnl.Item(k).SelectSingleNode("測量区域No").InnerText
                        ' a_mozi is placed inside single quotes in the XPath, so a 測量区域No
                        ' containing an apostrophe makes the expression invalid and SelectNodes
                        ' throws. The lookup searches the whole document for a 測量区域名 whose sibling
                        ' 測量区域番号 equals the number.
                        If rD.SelectNodes("//測量区域名[../測量区域番号/text()='" & a_mozi & "']/text()").Count = 0 Then
                            ' When no 測量区域名 matches, the cell shows the bare number, e.g. "3" with
                            ' no colon and no name after it.
                            chikei_h(n).Rows(0).Cells(1).Value = rnl.Item(k).SelectSingleNode("測量区域No").InnerText
                        Else
                            ' SelectSingleNode returns the first match in document order, so if
                            ' several 測量区域名 share one 測量区域番号, the earliest of them supplies the
                            ' name shown.
                            Dim mozi As String = rD.SelectSingleNode("//測量区域名[../測量区域番号/text()='" & a_mozi & "']/text()").Value
                            If mozi Is Nothing Then
                                chikei_h(n).Rows(0).Cells(1).Value = rnl.Item(k).SelectSingleNode("測量区域No").InnerText
                            Else
                                ' Shows the number, a space, a full-width colon and the name, e.g.
                                ' "3 ：name".
                                chikei_h(n).Rows(0).Cells(1).Value = rnl.Item(k).SelectSingleNode("測量区域No").InnerText & " ：" & mozi
                            End If
                        End If
                    End If

                    If rnl.Item(k).SelectNodes("等級精度").Count = 0 Then
                        chikei_h(n).Rows(0).Cells(2).Value = "-"
                    Else
                        If rnl.Item(k).SelectNodes("等級精度/地図情報レベル").Count = 0 Then
                            chikei_h(n).Rows(0).Cells(2).Value = "-"
                        Else
                            ' Level 99 is shown as 未確定; any other value becomes a scale string,
                            ' e.g. 500 gives "1/500". A 等級精度 without 地図情報レベル shows "-".
                            If rnl.Item(k).SelectNodes("等級精度/地図情報レベル").Item(0).InnerText = "99" Then
                                ' The test is on the exact text "99", so a level written as "099"
                                ' or with surrounding spaces is not treated as 未確定 and is shown as
                                ' a scale instead.
                                chikei_h(n).Rows(0).Cells(2).Value = "未確定"
                            Else
                                ' The level text is concatenated without being parsed as a number,
                                ' so 2500 gives "1/2500" and any other text is placed after "1/"
                                ' unchanged.
                                chikei_h(n).Rows(0).Cells(2).Value = "1/" & rnl.Item(k).SelectNodes("等級精度/地図情報レベル").Item(0).InnerText
                            End If
                        End If

                    End If

                    ' The hidden ノード column keeps k, the position of this entry in rnl. n counts
                    ' only 地形測量 entries, so it differs from k whenever entries of another survey
                    ' type come first.
                    chikei_h(n).Rows(0).Cells(3).Value = k

                    'セルの描画時のイベントハンドラを追加
                    AddHandler chikei_h(n).CellPainting, AddressOf chikei_h_CellPainting
                    'セルのクリックイベント処理の定義
                    AddHandler chikei_h(n).CellClick, AddressOf chikei_h_CellClick

                    ' groupcount is 1 here because exactly one row was added, so the header table
                    ' height comes to 1 * 30 + 30 = 60.
                    Dim groupcount As Integer = chikei_h(n).Rows.Count
                    '行数の設定
                    chikei_h(n).Height = (groupcount * 30) + 30

                    ' Adding the header table now, and its file table only at the end of this
                    ' iteration, keeps each header table directly above its own file table in
                    ' chikei_p's control order.
                    chikei_p.Controls.Add(chikei_h(n))

                    'DataGridViewの準備（成果レベル）

                    Dim judge_count As Boolean = False

                    ' The file table for an entry uses the same slot n as its header table, so
                    ' within this loop chikei_h(n) and chikei_h2(n) always describe the same 地形測量
                    ' entry.
                    chikei_h2(n) = New DataGridView
                    With chikei_h2(n)
                        .ColumnCount = 0
                        .ColumnHeadersVisible = True
                        .ColumnHeadersDefaultCellStyle.BackColor = Color.AliceBlue
                        .ColumnHeadersDefaultCellStyle.SelectionBackColor = Color.AliceBlue
                        .ColumnHeadersDefaultCellStyle.SelectionForeColor = Color.Black
                        .ColumnHeadersBorderStyle = DataGridViewHeaderBorderStyle.Single
                        .ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.DisableResizing

                        ' Rows here are 25 high, while the height calculation below allows 28 per
                        ' row plus 25, so a table with four rows is given 4 * 28 + 25 = 137.
                        .RowTemplate.Height = 25

                        .RowHeadersVisible = False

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

                        .Margin = New Padding(20, 0, 10, 10)
                        .RowsDefaultCellStyle.Padding = New Padding(8, 3, 8, 3)
                        .ScrollBars = ScrollBars.Both

                        .ColumnHeadersDefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter

                        ' Starts hidden; it is shown below only when WORK rows exist for this
                        ' entry.
                        .Visible = False

                        .ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
                    End With

                    'テーブル列の設定（第2階層）
                    Dim column1_2 As New DataGridViewTextBoxColumn
                    With column1_2
                        .Name = "測量成果名"
                        .Width = 130
                        .DefaultCellStyle.SelectionBackColor = Color.White
                        .DefaultCellStyle.SelectionForeColor = Color.Black
                        .SortMode = DataGridViewColumnSortMode.NotSortable
                        .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                    End With
                    ' This is column 0 of eight: 0 測量成果名, 1 成果ファイル名 as a link, 2 副題, 3 成果区分, 4
                    ' ファイル形式, 5 作成ソフトウェア, 6 レコードフォーマット and 7 the hidden ファイルパス. The row-filling
                    ' code writes by these indexes.
                    chikei_h2(n).Columns.Add(column1_2)

                    ' The file name is shown in a link column, so its cells render as links;
                    ' clicks on them reach the chikei_h2 handlers attached further down.
                    Dim column2_2 As New DataGridViewLinkColumn
                    With column2_2
                        .Name = "成果ファイル名"
                        .Width = 120
                        .SortMode = DataGridViewColumnSortMode.NotSortable
                        .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                        .DefaultCellStyle.SelectionBackColor = Color.White
                        .DefaultCellStyle.SelectionForeColor = Color.Black
                    End With
                    chikei_h2(n).Columns.Add(column2_2)

                    Dim column3_2 As New DataGridViewTextBoxColumn
                    With column3_2
                        .Name = "副題"
                        .Width = 150
                        .DefaultCellStyle.SelectionBackColor = Color.White
                        .DefaultCellStyle.SelectionForeColor = Color.Black
                        .SortMode = DataGridViewColumnSortMode.NotSortable
                        .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                    End With
                    chikei_h2(n).Columns.Add(column3_2)

                    Dim column7_2 As New DataGridViewTextBoxColumn
                    With column7_2
                        .Name = "成果区分"
                        .Width = 85
                        .DefaultCellStyle.SelectionBackColor = Color.White
                        .DefaultCellStyle.SelectionForeColor = Color.Black
                        .SortMode = DataGridViewColumnSortMode.NotSortable
                        .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                    End With
                    chikei_h2(n).Columns.Add(column7_2)

                    Dim column4_2 As New DataGridViewTextBoxColumn
                    With column4_2
                        .Name = "ファイル形式"
                        .Width = 80
                        .DefaultCellStyle.SelectionBackColor = Color.White
                        .DefaultCellStyle.SelectionForeColor = Color.Black
                        .SortMode = DataGridViewColumnSortMode.NotSortable
                        ' The format column is centred, while the other visible text columns of
                        ' this table are right-aligned.
                        .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
                    End With
                    chikei_h2(n).Columns.Add(column4_2)

                    Dim column5_2 As New DataGridViewTextBoxColumn
                    With column5_2
                        .Name = "作成ソフトウェア"
                        .Width = 100
                        .DefaultCellStyle.SelectionBackColor = Color.White
                        .DefaultCellStyle.SelectionForeColor = Color.Black
                        .SortMode = DataGridViewColumnSortMode.NotSortable
                        .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                    End With
                    chikei_h2(n).Columns.Add(column5_2)

                    Dim column6_2 As New DataGridViewTextBoxColumn
                    With column6_2
                        .Name = "レコードフォーマット"
                        .Width = 100
                        .DefaultCellStyle.SelectionBackColor = Color.White
                        .DefaultCellStyle.SelectionForeColor = Color.Black
                        .SortMode = DataGridViewColumnSortMode.NotSortable
                        .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                    End With
                    chikei_h2(n).Columns.Add(column6_2)

                    Dim Column8_2 As New DataGridViewTextBoxColumn
                    With Column8_2
                        .Name = "ファイルパス"
                        ' The hidden path column holds the relative folder built from the result's
                        ' folder names, kept out of view but stored with each file row.
                        .Visible = False
                    End With
                    chikei_h2(n).Columns.Add(Column8_2)

                    '「測量成果」を表示

                    Dim moji As String
                    ' With h20_sur True, an entry without 測量記録フォルダパス名 falls back to 測量成果フォルダパス名.
                    ' With it False, 測量記録フォルダパス名 is read directly. Whichever element is read must
                    ' exist, or SelectSingleNode returns Nothing and the InnerText access throws.
                    If h20_sur = True Then
                        If rnl.Item(k).SelectNodes("測量記録フォルダパス名").Count = 0 Then
                            ' Mid from position 20 drops the first 19 characters of the folder
                            ' path. The rest is matched below against 測量細区分フォルダ名 to tie results to
                            ' this entry. A path of 19 characters or fewer gives "", which matches
                            ' only an empty 測量細区分フォルダ名.
                            moji = Mid(rnl.Item(k).SelectSingleNode("測量成果フォルダパス名").InnerText, 20)
                        Else
                            moji = Mid(rnl.Item(k).SelectSingleNode("測量記録フォルダパス名").InnerText, 20)
                        End If
                    Else
                        ' Example: a path text of 19 prefix characters followed by "ABC" gives
                        ' moji "ABC", which then matches any WORK result whose 測量細区分フォルダ名 is
                        ' "ABC".
                        moji = Mid(rnl.Item(k).SelectSingleNode("測量記録フォルダパス名").InnerText, 20)
                    End If

                    ' A result lands in this entry's table only if it has both folder-name
                    ' elements, is filed under WORK, and its 測量細区分フォルダ名 equals moji. Everything
                    ' else is skipped here; DATA and OTHRS results are listed after the loop.
                    For d As Integer = 0 To ons_count - 1
                        ' mozi4 is declared afresh for each result and set only when a non-empty
                        ' 測量細区分フォルダ名 is present; it is read only right after being set.
                        Dim mozi4 As String

                        ' A missing element skips the result, but an empty 測量細区分フォルダ名 still goes
                        ' on to the comparison with moji.
                        If ons_list.Item(d).SelectNodes("測量細区分フォルダ名").Count = 0 Then
                            Continue For
                        Else
                            ' A result that has the 細区分 folder element but lacks the 区分 folder
                            ' element is skipped as well, so both must be present before the WORK
                            ' test is reached.
                            If ons_list.Item(d).SelectNodes("測量成果区分フォルダ名").Count = 0 Then
                                Continue For
                            Else
                                ' The comparison is on exact text, so a value with surrounding
                                ' spaces such as " WORK" does not reach this case and adds no row.
                                Select Case ons_list.Item(d).SelectSingleNode("測量成果区分フォルダ名").InnerText
                                    Case "WORK"
                                        Dim mozi2 As String = ons_list.Item(d).SelectSingleNode("測量細区分フォルダ名").InnerText
                                        ' moji stays fixed for the whole result loop, so every
                                        ' result is compared against the same folder name; two
                                        ' entries whose paths give the same moji both list the
                                        ' same WORK results.
                                        If moji = mozi2 Then

                                            ' rowIndex2 is the index of the row just added, since
                                            ' Rows.Add appends at the end.
                                            chikei_h2(n).Rows.Add()
                                            ' judge_count turns True on the first WORK row and is
                                            ' what makes this file table visible after the loop.
                                            judge_count = True
                                            Dim rowIndex2 As Integer = chikei_h2(n).Rows.Count - 1
                                            ' Missing or empty text shows "-" in the visible text
                                            ' cells; the path cell uses "" instead.
                                            If ons_list.Item(d).SelectNodes("測量成果名称").Count = 0 Then
                                                chikei_h2(n).Rows(rowIndex2).Cells(0).Value = "-"
                                            Else
                                                If ons_list.Item(d).SelectSingleNode("測量成果名称").InnerText = "" Then
                                                    chikei_h2(n).Rows(rowIndex2).Cells(0).Value = "-"
                                                Else
                                                    chikei_h2(n).Rows(rowIndex2).Cells(0).Value = ons_list.Item(d).SelectSingleNode("測量成果名称").InnerText
                                                End If
                                            End If

                                            ' Inside the WORK case the folder name is always WORK,
                                            ' so here this cell always gets 測量記録.
                                            If ons_list.Item(d).SelectNodes("測量成果区分フォルダ名").Count = 0 Then
                                                chikei_h2(n).Rows(rowIndex2).Cells(3).Value = "-"
                                            Else
                                                If ons_list.Item(d).SelectSingleNode("測量成果区分フォルダ名").InnerText = "" Then
                                                    chikei_h2(n).Rows(rowIndex2).Cells(3).Value = "-"
                                                Else
                                                    If ons_list.Item(d).SelectSingleNode("測量成果区分フォルダ名").InnerText = "WORK" Then
                                                        chikei_h2(n).Rows(rowIndex2).Cells(3).Value = "測量記録"
                                                    ElseIf ons_list.Item(d).SelectSingleNode("測量成果区分フォルダ名").InnerText = "DATA" Then
                                                        chikei_h2(n).Rows(rowIndex2).Cells(3).Value = "測量成果"
                                                    ElseIf ons_list.Item(d).SelectSingleNode("測量成果区分フォルダ名").InnerText = "OTHRS" Then
                                                        chikei_h2(n).Rows(rowIndex2).Cells(3).Value = "その他データ"
                                                    Else
                                                        chikei_h2(n).Rows(rowIndex2).Cells(3).Value = ons_list.Item(d).SelectSingleNode("測量成果区分フォルダ名").InnerText
                                                    End If
                                                End If
                                            End If

                                            ' Cells 4 to 6 follow the same rule as cell 0: a
                                            ' missing element or empty text shows "-", and any
                                            ' other text is copied unchanged.
                                            If ons_list.Item(d).SelectNodes("測量成果ファイル形式").Count = 0 Then
                                                chikei_h2(n).Rows(rowIndex2).Cells(4).Value = "-"
                                            Else
                                                If ons_list.Item(d).SelectSingleNode("測量成果ファイル形式").InnerText = "" Then
                                                    chikei_h2(n).Rows(rowIndex2).Cells(4).Value = "-"
                                                Else
                                                    chikei_h2(n).Rows(rowIndex2).Cells(4).Value = ons_list.Item(d).SelectSingleNode("測量成果ファイル形式").InnerText
                                                End If
                                            End If

                                            If ons_list.Item(d).SelectNodes("測量成果作成ソフトウェア名").Count = 0 Then
                                                chikei_h2(n).Rows(rowIndex2).Cells(5).Value = "-"
                                            Else
                                                If ons_list.Item(d).SelectSingleNode("測量成果作成ソフトウェア名").InnerText = "" Then
                                                    chikei_h2(n).Rows(rowIndex2).Cells(5).Value = "-"
                                                Else
                                                    chikei_h2(n).Rows(rowIndex2).Cells(5).Value = ons_list.Item(d).SelectSingleNode("測量成果作成ソフトウェア名").InnerText
                                                End If
                                            End If

                                            If ons_list.Item(d).SelectNodes("測量成果レコードフォーマット").Count = 0 Then
                                                chikei_h2(n).Rows(rowIndex2).Cells(6).Value = "-"
                                            Else
                                                If ons_list.Item(d).SelectSingleNode("測量成果レコードフォーマット").InnerText = "" Then
                                                    chikei_h2(n).Rows(rowIndex2).Cells(6).Value = "-"
                                                Else
                                                    chikei_h2(n).Rows(rowIndex2).Cells(6).Value = ons_list.Item(d).SelectSingleNode("測量成果レコードフォーマット").InnerText
                                                End If
                                            End If

                                            ' The count is taken per result from its own 成果ファイル情報
                                            ' children; the inner loop reselects that list by
                                            ' index each time it reads a file entry.
                                            Dim fileinf_count As Integer = ons_list.Item(d).SelectNodes("成果ファイル情報").Count
                                            ' With no 成果ファイル情報 the result still gets its one row,
                                            ' with "-" for file name and subtitle, and the hidden
                                            ' path cell is left unset.
                                            If fileinf_count = 0 Then
                                                ' These "-" values are needed because the file loop
                                                ' below does not run when the count is 0, and
                                                ' nothing else would fill the name and subtitle
                                                ' cells.
                                                chikei_h2(n).Rows(rowIndex2).Cells(1).Value = "-"
                                                chikei_h2(n).Rows(rowIndex2).Cells(2).Value = "-"
                                            End If
                                            ' Each 成果ファイル情報 takes one row. The first shares the
                                            ' result's row; later ones get new rows that fill only
                                            ' the file name, subtitle and hidden path, leaving the
                                            ' other cells empty. Example: a result with 3 file
                                            ' entries adds 3 rows, with name, class, format,
                                            ' software and record format only on the first.
                                            For f As Integer = 0 To fileinf_count - 1
                                                ' The first file entry fills cells 1, 2 and 7 of the
                                                ' row that already holds the result's name, class,
                                                ' format, software and record format.
                                                If f = 0 Then
                                                    '1行目
                                                    If ons_list.Item(d).SelectNodes("成果ファイル情報").Item(f).SelectNodes("測量成果ファイル名").Count = 0 Then
                                                        chikei_h2(n).Rows(rowIndex2).Cells(1).Value = "-"
                                                    Else
                                                        If ons_list.Item(d).SelectNodes("成果ファイル情報").Item(f).SelectSingleNode("測量成果ファイル名").InnerText = "" Then
                                                            chikei_h2(n).Rows(rowIndex2).Cells(1).Value = "-"
                                                        Else
                                                            chikei_h2(n).Rows(rowIndex2).Cells(1).Value = ons_list.Item(d).SelectNodes("成果ファイル情報").Item(f).SelectSingleNode("測量成果ファイル名").InnerText
                                                        End If
                                                    End If
                                                    If ons_list.Item(d).SelectNodes("成果ファイル情報").Item(f).SelectNodes("測量成果ファイル名副題").Count = 0 Then
                                                        chikei_h2(n).Rows(rowIndex2).Cells(2).Value = "-"
                                                    Else
                                                        If ons_list.Item(d).SelectNodes("成果ファイル情報").Item(f).SelectSingleNode("測量成果ファイル名副題").InnerText = "" Then
                                                            chikei_h2(n).Rows(rowIndex2).Cells(2).Value = "-"
                                                        Else
                                                            chikei_h2(n).Rows(rowIndex2).Cells(2).Value = ons_list.Item(d).SelectNodes("成果ファイル情報").Item(f).SelectSingleNode("測量成果ファイル名副題").InnerText
                                                        End If
                                                    End If
                                                    ' Cell 7 is the hidden ファイルパス column. It holds the
                                                    ' 区分 folder, then the 細区分 folder when present, each
                                                    ' followed by a backslash: WORK and X give
                                                    ' "WORK\X\". An empty 区分 gives "" whatever the 細区分
                                                    ' is.
                                                    If ons_list.Item(d).SelectNodes("測量成果区分フォルダ名").Count = 0 Then
                                                        chikei_h2(n).Rows(rowIndex2).Cells(7).Value = ""
                                                    Else
                                                        If ons_list.Item(d).SelectSingleNode("測量成果区分フォルダ名").InnerText = "" Then
                                                            chikei_h2(n).Rows(rowIndex2).Cells(7).Value = ""
                                                        Else
                                                            Dim mozi2_2 As String = ons_list.Item(d).SelectSingleNode("測量成果区分フォルダ名").InnerText
                                                            ' Without a 測量細区分フォルダ名, the path ends after the 区分
                                                            ' folder and its backslash.
                                                            If ons_list.Item(d).SelectNodes("測量細区分フォルダ名").Count = 0 Then
                                                                chikei_h2(n).Rows(rowIndex2).Cells(7).Value = mozi2_2 & "\"
                                                            Else
                                                                If ons_list.Item(d).SelectSingleNode("測量細区分フォルダ名").InnerText = "" Then
                                                                    chikei_h2(n).Rows(rowIndex2).Cells(7).Value = mozi2_2 & "\"
                                                                Else
                                                                    mozi4 = ons_list.Item(d).SelectSingleNode("測量細区分フォルダ名").InnerText
                                                                    chikei_h2(n).Rows(rowIndex2).Cells(7).Value = mozi2_2 & "\" & mozi4 & "\"
                                                                End If
                                                            End If
                                                        End If

                                                    End If
                                                Else
                                                    ' Each further file entry appends a row straight
                                                    ' after the previous one, so all rows of one result
                                                    ' stay together in the table.
                                                    chikei_h2(n).Rows.Add()

                                                    ' rowIndex points at the row just appended, while
                                                    ' rowIndex2 stays on the result's first row.
                                                    Dim rowIndex As Integer = chikei_h2(n).Rows.Count - 1

                                                    If ons_list.Item(d).SelectNodes("成果ファイル情報").Item(f).SelectNodes("測量成果ファイル名").Count = 0 Then
                                                        chikei_h2(n).Rows(rowIndex).Cells(1).Value = "-"
                                                    Else
                                                        If ons_list.Item(d).SelectNodes("成果ファイル情報").Item(f).SelectSingleNode("測量成果ファイル名").InnerText = "" Then
                                                            chikei_h2(n).Rows(rowIndex).Cells(1).Value = "-"
                                                        Else
                                                            chikei_h2(n).Rows(rowIndex).Cells(1).Value = ons_list.Item(d).SelectNodes("成果ファイル情報").Item(f).SelectSingleNode("測量成果ファイル名").InnerText
                                                        End If
                                                    End If
                                                    If ons_list.Item(d).SelectNodes("成果ファイル情報").Item(f).SelectNodes("測量成果ファイル名副題").Count = 0 Then
                                                        chikei_h2(n).Rows(rowIndex).Cells(2).Value = "-"
                                                    Else
                                                        If ons_list.Item(d).SelectNodes("成果ファイル情報").Item(f).SelectSingleNode("測量成果ファイル名副題").InnerText = "" Then
                                                            chikei_h2(n).Rows(rowIndex).Cells(2).Value = "-"
                                                        Else
                                                            chikei_h2(n).Rows(rowIndex).Cells(2).Value = ons_list.Item(d).SelectNodes("成果ファイル情報").Item(f).SelectSingleNode("測量成果ファイル名副題").InnerText
                                                        End If
                                                    End If

                                                    ' Every continuation row gets its own copy of the
                                                    ' folder path, built the same way as on the first
                                                    ' row, so the path cell of any file row can be read
                                                    ' without looking back at the result's first row.
                                                    If ons_list.Item(d).SelectNodes("測量成果区分フォルダ名").Count = 0 Then
                                                        chikei_h2(n).Rows(rowIndex).Cells(7).Value = ""
                                                    Else
                                                        If ons_list.Item(d).SelectSingleNode("測量成果区分フォルダ名").InnerText = "" Then
                                                            chikei_h2(n).Rows(rowIndex).Cells(7).Value = ""
                                                        Else
                                                            Dim mozi2_2 As String = ons_list.Item(d).SelectSingleNode("測量成果区分フォルダ名").InnerText
                                                            If ons_list.Item(d).SelectNodes("測量細区分フォルダ名").Count = 0 Then
                                                                chikei_h2(n).Rows(rowIndex).Cells(7).Value = mozi2_2 & "\"
                                                            Else
                                                                If ons_list.Item(d).SelectSingleNode("測量細区分フォルダ名").InnerText = "" Then
                                                                    chikei_h2(n).Rows(rowIndex).Cells(7).Value = mozi2_2 & "\"
                                                                Else
                                                                    mozi4 = ons_list.Item(d).SelectSingleNode("測量細区分フォルダ名").InnerText
                                                                    chikei_h2(n).Rows(rowIndex).Cells(7).Value = mozi2_2 & "\" & mozi4 & "\"
                                                                End If
                                                            End If
                                                        End If
                                                    End If
                                                End If
                                            Next

                                        End If
                                End Select
                            End If
                        End If
                    Next

                    ' Height follows the row count: a result with three file entries gives 3 * 28
                    ' + 25 = 109. With no rows the height is 25, and the table then stays hidden.
                    Dim groupcount2 As Integer = chikei_h2(n).Rows.Count
                    '行数の設定
                    chikei_h2(n).Height = (groupcount2 * 28) + 25
                    ' The visible columns add up to 765 (130 + 120 + 150 + 85 + 80 + 100 + 100),
                    ' so the fixed 850 width leaves spare room at the right.
                    chikei_h2(n).Width = 850
                    ' The table starts hidden and is shown only when at least one WORK row was
                    ' added, so an entry without records shows only its header table.
                    If groupcount2 = 0 Then
                        chikei_h2(n).Visible = False
                    End If

                    If judge_count = True Then
                        chikei_h2(n).Visible = True
                    End If

                    '背景色
                    If n Mod 2 = 1 Then
                        chikei_h2(n).ColumnHeadersDefaultCellStyle.BackColor = Color.Yellow
                        chikei_h(n).ColumnHeadersDefaultCellStyle.BackColor = Color.Yellow
                    End If

                    'セルの描画時のイベントハンドラを追加
                    AddHandler chikei_h2(n).CellPainting, AddressOf chikei_h2_CellPainting
                    'セルのクリックイベント処理の定義
                    AddHandler chikei_h2(n).CellClick, AddressOf chikei_h2_CellClick
                    ' The same three handlers go onto every file table built by this method,
                    ' including the two whole-file tables after the loop, and each new grid gets
                    ' its own subscriptions.
                    AddHandler chikei_h2(n).CellMouseClick, AddressOf chikei_h2_CellMouseClick

                    ' The file table is added even when hidden, so chikei_p holds a header table
                    ' and a file table for every matching entry.
                    chikei_p.Controls.Add(chikei_h2(n))

                    ' n advances only here, after both tables for the entry are stored and added.
                    n = n + 1
                End If
            Next

            ' judge_str stays False when SURV_CHI.XML holds no DATA result, which leaves the label
            ' and the table hidden but still present in chikei_p.
            Dim judge_str As Boolean = False

            ' n now equals the number of 地形測量 entries, so this uses the spare slot from the ReDim.
            chikei_h2(n) = New DataGridView
            ' The whole-file tables share the look and column layout of the per-entry file tables;
            ' they differ in margins, 5 above and 20 below instead of 0 and 10, and in width.
            With chikei_h2(n)
                .ColumnCount = 0
                .ColumnHeadersVisible = True
                .ColumnHeadersDefaultCellStyle.BackColor = Color.AliceBlue
                .ColumnHeadersDefaultCellStyle.SelectionBackColor = Color.AliceBlue
                .ColumnHeadersDefaultCellStyle.SelectionForeColor = Color.Black
                .ColumnHeadersBorderStyle = DataGridViewHeaderBorderStyle.Single
                .ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.DisableResizing

                .RowTemplate.Height = 25

                .RowHeadersVisible = False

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

                ' The 20-pixel bottom margin separates this table from the その他データ label that is
                ' added after it.
                .Margin = New Padding(20, 5, 10, 20)
                .RowsDefaultCellStyle.Padding = New Padding(8, 3, 8, 3)
                .ScrollBars = ScrollBars.Both

                .ColumnHeadersDefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter

                ' Hidden until the loop below finds a DATA result; then both this table and its
                ' 測量成果 label are shown.
                .Visible = False

                .ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
            End With

            Dim column21_2 As New DataGridViewTextBoxColumn
            With column21_2
                .Name = "測量成果名"
                .Width = 130
                .DefaultCellStyle.SelectionBackColor = Color.White
                .DefaultCellStyle.SelectionForeColor = Color.Black
                .SortMode = DataGridViewColumnSortMode.NotSortable
                .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            End With
            ' The columns repeat the eight-column order of the per-entry file tables, so the
            ' shared handlers see the same indexes in every file table.
            chikei_h2(n).Columns.Add(column21_2)

            Dim column22_2 As New DataGridViewLinkColumn
            With column22_2
                .Name = "成果ファイル名"
                .Width = 120
                .SortMode = DataGridViewColumnSortMode.NotSortable
                .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                .DefaultCellStyle.SelectionBackColor = Color.White
                .DefaultCellStyle.SelectionForeColor = Color.Black
            End With
            chikei_h2(n).Columns.Add(column22_2)

            Dim column23_2 As New DataGridViewTextBoxColumn
            With column23_2
                .Name = "副題"
                .Width = 150
                .DefaultCellStyle.SelectionBackColor = Color.White
                .DefaultCellStyle.SelectionForeColor = Color.Black
                .SortMode = DataGridViewColumnSortMode.NotSortable
                .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            End With
            chikei_h2(n).Columns.Add(column23_2)

            Dim column27_2 As New DataGridViewTextBoxColumn
            With column27_2
                .Name = "成果区分"
                .Width = 85
                .DefaultCellStyle.SelectionBackColor = Color.White
                .DefaultCellStyle.SelectionForeColor = Color.Black
                .SortMode = DataGridViewColumnSortMode.NotSortable
                .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            End With
            chikei_h2(n).Columns.Add(column27_2)

            Dim column24_2 As New DataGridViewTextBoxColumn
            With column24_2
                .Name = "ファイル形式"
                .Width = 80
                .DefaultCellStyle.SelectionBackColor = Color.White
                .DefaultCellStyle.SelectionForeColor = Color.Black
                .SortMode = DataGridViewColumnSortMode.NotSortable
                .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
            End With
            chikei_h2(n).Columns.Add(column24_2)

            Dim column25_2 As New DataGridViewTextBoxColumn
            With column25_2
                .Name = "作成ソフトウェア"
                .Width = 100
                .DefaultCellStyle.SelectionBackColor = Color.White
                .DefaultCellStyle.SelectionForeColor = Color.Black
                .SortMode = DataGridViewColumnSortMode.NotSortable
                .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            End With
            chikei_h2(n).Columns.Add(column25_2)

            Dim column26_2 As New DataGridViewTextBoxColumn
            With column26_2
                .Name = "レコードフォーマット"
                .Width = 100
                .DefaultCellStyle.SelectionBackColor = Color.White
                .DefaultCellStyle.SelectionForeColor = Color.Black
                .SortMode = DataGridViewColumnSortMode.NotSortable
                .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            End With
            chikei_h2(n).Columns.Add(column26_2)

            Dim Column28_2 As New DataGridViewTextBoxColumn
            With Column28_2
                .Name = "ファイルパス"
                .Visible = False
            End With
            chikei_h2(n).Columns.Add(Column28_2)

            ' soth_l is a form-level field; here it becomes the 測量成果 label, which is added to
            ' chikei_p before its table so that it sits above it.
            soth_l = New Label

            With soth_l
                .Size = New Size(200, 40)

                .Text = "測量成果"
                .Font = New Font(10, 10)
                .Dock = DockStyle.Left
                .TextAlign = ContentAlignment.MiddleCenter
                .Visible = False
            End With

            chikei_p.Controls.Add(soth_l)

            For d As Integer = 0 To ons_count - 1
                ' Unlike the WORK loop, this reads 測量成果区分フォルダ名 without checking that it exists, so
                ' every 測量成果情報 must carry that element. A missing one makes SelectSingleNode
                ' return Nothing and the InnerText access throws. DATA results are gathered from
                ' the whole file, not per survey entry, so they all land in this one table.
                If ons_list.Item(d).SelectSingleNode("測量成果区分フォルダ名").InnerText = "DATA" Then

                    ' DATA rows from all survey entries are mixed here in file order, and no cell
                    ' records which survey entry a row came from.
                    chikei_h2(n).Rows.Add()

                    judge_str = True
                    Dim rowIndex2 As Integer = chikei_h2(n).Rows.Count - 1
                    ' Cells 0 and 3 to 6 are filled once per DATA result from the result element
                    ' itself, and only on its first row.
                    If ons_list.Item(d).SelectNodes("測量成果名称").Count = 0 Then
                        chikei_h2(n).Rows(rowIndex2).Cells(0).Value = "-"
                    Else
                        If ons_list.Item(d).SelectSingleNode("測量成果名称").InnerText = "" Then
                            chikei_h2(n).Rows(rowIndex2).Cells(0).Value = "-"
                        Else
                            chikei_h2(n).Rows(rowIndex2).Cells(0).Value = ons_list.Item(d).SelectSingleNode("測量成果名称").InnerText
                        End If
                    End If

                    ' In this pass the folder name is DATA, so cell 3 shows 測量成果.
                    If ons_list.Item(d).SelectNodes("測量成果区分フォルダ名").Count = 0 Then
                        chikei_h2(n).Rows(rowIndex2).Cells(3).Value = "-"
                    Else
                        If ons_list.Item(d).SelectSingleNode("測量成果区分フォルダ名").InnerText = "" Then
                            chikei_h2(n).Rows(rowIndex2).Cells(3).Value = "-"
                        Else
                            If ons_list.Item(d).SelectSingleNode("測量成果区分フォルダ名").InnerText = "WORK" Then
                                chikei_h2(n).Rows(rowIndex2).Cells(3).Value = "測量記録"
                            ElseIf ons_list.Item(d).SelectSingleNode("測量成果区分フォルダ名").InnerText = "DATA" Then
                                chikei_h2(n).Rows(rowIndex2).Cells(3).Value = "測量成果"
                            ElseIf ons_list.Item(d).SelectSingleNode("測量成果区分フォルダ名").InnerText = "OTHRS" Then
                                chikei_h2(n).Rows(rowIndex2).Cells(3).Value = "その他データ"
                            Else
                                chikei_h2(n).Rows(rowIndex2).Cells(3).Value = ons_list.Item(d).SelectSingleNode("測量成果区分フォルダ名").InnerText
                            End If
                        End If
                    End If

                    If ons_list.Item(d).SelectNodes("測量成果ファイル形式").Count = 0 Then
                        chikei_h2(n).Rows(rowIndex2).Cells(4).Value = "-"
                    Else
                        If ons_list.Item(d).SelectSingleNode("測量成果ファイル形式").InnerText = "" Then
                            chikei_h2(n).Rows(rowIndex2).Cells(4).Value = "-"
                        Else
                            chikei_h2(n).Rows(rowIndex2).Cells(4).Value = ons_list.Item(d).SelectSingleNode("測量成果ファイル形式").InnerText
                        End If
                    End If

                    If ons_list.Item(d).SelectNodes("測量成果作成ソフトウェア名").Count = 0 Then
                        chikei_h2(n).Rows(rowIndex2).Cells(5).Value = "-"
                    Else
                        If ons_list.Item(d).SelectSingleNode("測量成果作成ソフトウェア名").InnerText = "" Then
                            chikei_h2(n).Rows(rowIndex2).Cells(5).Value = "-"
                        Else
                            chikei_h2(n).Rows(rowIndex2).Cells(5).Value = ons_list.Item(d).SelectSingleNode("測量成果作成ソフトウェア名").InnerText
                        End If
                    End If

                    If ons_list.Item(d).SelectNodes("測量成果レコードフォーマット").Count = 0 Then
                        chikei_h2(n).Rows(rowIndex2).Cells(6).Value = "-"
                    Else
                        If ons_list.Item(d).SelectSingleNode("測量成果レコードフォーマット").InnerText = "" Then
                            chikei_h2(n).Rows(rowIndex2).Cells(6).Value = "-"
                        Else
                            chikei_h2(n).Rows(rowIndex2).Cells(6).Value = ons_list.Item(d).SelectSingleNode("測量成果レコードフォーマット").InnerText
                        End If
                    End If


                    ' As in the WORK pass, the file count decides how many rows the result takes:
                    ' zero or one file entry gives one row, and N entries give N rows.
                    Dim fileinf_count As Integer = ons_list.Item(d).SelectNodes("成果ファイル情報").Count
                    If fileinf_count = 0 Then
                        chikei_h2(n).Rows(rowIndex2).Cells(1).Value = "-"
                        chikei_h2(n).Rows(rowIndex2).Cells(2).Value = "-"
                    End If
                    ' For f = 0 the result's first row is completed; for every later f a new row
                    ' is appended carrying only the name, subtitle and path.
                    For f As Integer = 0 To fileinf_count - 1
                        If f = 0 Then
                            '1行目
                            If ons_list.Item(d).SelectNodes("成果ファイル情報").Item(f).SelectNodes("測量成果ファイル名").Count = 0 Then
                                chikei_h2(n).Rows(rowIndex2).Cells(1).Value = "-"
                            Else
                                If ons_list.Item(d).SelectNodes("成果ファイル情報").Item(f).SelectSingleNode("測量成果ファイル名").InnerText = "" Then
                                    chikei_h2(n).Rows(rowIndex2).Cells(1).Value = "-"
                                Else
                                    chikei_h2(n).Rows(rowIndex2).Cells(1).Value = ons_list.Item(d).SelectNodes("成果ファイル情報").Item(f).SelectSingleNode("測量成果ファイル名").InnerText
                                End If
                            End If
                            If ons_list.Item(d).SelectNodes("成果ファイル情報").Item(f).SelectNodes("測量成果ファイル名副題").Count = 0 Then
                                chikei_h2(n).Rows(rowIndex2).Cells(2).Value = "-"
                            Else
                                If ons_list.Item(d).SelectNodes("成果ファイル情報").Item(f).SelectSingleNode("測量成果ファイル名副題").InnerText = "" Then
                                    chikei_h2(n).Rows(rowIndex2).Cells(2).Value = "-"
                                Else
                                    chikei_h2(n).Rows(rowIndex2).Cells(2).Value = ons_list.Item(d).SelectNodes("成果ファイル情報").Item(f).SelectSingleNode("測量成果ファイル名副題").InnerText
                                End If
                            End If

                            ' For a DATA result the path cell holds "DATA\" alone or followed by
                            ' the 細区分 folder and a backslash.
                            If ons_list.Item(d).SelectNodes("測量成果区分フォルダ名").Count = 0 Then
                                chikei_h2(n).Rows(rowIndex2).Cells(7).Value = ""
                            Else
                                If ons_list.Item(d).SelectSingleNode("測量成果区分フォルダ名").InnerText = "" Then
                                    chikei_h2(n).Rows(rowIndex2).Cells(7).Value = ""
                                Else
                                    Dim mozi2_2 As String = ons_list.Item(d).SelectSingleNode("測量成果区分フォルダ名").InnerText
                                    ' The 細区分 folder is optional for DATA results; without it, or
                                    ' with it empty, the path stops at the 区分 folder.
                                    If ons_list.Item(d).SelectNodes("測量細区分フォルダ名").Count = 0 Then
                                        chikei_h2(n).Rows(rowIndex2).Cells(7).Value = mozi2_2 & "\"
                                    Else
                                        If ons_list.Item(d).SelectSingleNode("測量細区分フォルダ名").InnerText = "" Then
                                            chikei_h2(n).Rows(rowIndex2).Cells(7).Value = mozi2_2 & "\"
                                        Else
                                            Dim mozi4 As String = ons_list.Item(d).SelectSingleNode("測量細区分フォルダ名").InnerText
                                            chikei_h2(n).Rows(rowIndex2).Cells(7).Value = mozi2_2 & "\" & mozi4 & "\"
                                        End If
                                    End If
                                End If

                            End If

                        Else
                            ' Continuation rows for a DATA result follow its first row directly,
                            ' since no other result is handled until this result's file loop ends.
                            chikei_h2(n).Rows.Add()

                            Dim rowIndex As Integer = chikei_h2(n).Rows.Count - 1

                            If ons_list.Item(d).SelectNodes("成果ファイル情報").Item(f).SelectNodes("測量成果ファイル名").Count = 0 Then
                                chikei_h2(n).Rows(rowIndex).Cells(1).Value = "-"
                            Else
                                If ons_list.Item(d).SelectNodes("成果ファイル情報").Item(f).SelectSingleNode("測量成果ファイル名").InnerText = "" Then
                                    chikei_h2(n).Rows(rowIndex).Cells(1).Value = "-"
                                Else
                                    chikei_h2(n).Rows(rowIndex).Cells(1).Value = ons_list.Item(d).SelectNodes("成果ファイル情報").Item(f).SelectSingleNode("測量成果ファイル名").InnerText
                                End If
                            End If
                            If ons_list.Item(d).SelectNodes("成果ファイル情報").Item(f).SelectNodes("測量成果ファイル名副題").Count = 0 Then
                                chikei_h2(n).Rows(rowIndex).Cells(2).Value = "-"
                            Else
                                If ons_list.Item(d).SelectNodes("成果ファイル情報").Item(f).SelectSingleNode("測量成果ファイル名副題").InnerText = "" Then
                                    chikei_h2(n).Rows(rowIndex).Cells(2).Value = "-"
                                Else
                                    chikei_h2(n).Rows(rowIndex).Cells(2).Value = ons_list.Item(d).SelectNodes("成果ファイル情報").Item(f).SelectSingleNode("測量成果ファイル名副題").InnerText
                                End If
                            End If

                            If ons_list.Item(d).SelectNodes("測量成果区分フォルダ名").Count = 0 Then
                                chikei_h2(n).Rows(rowIndex).Cells(7).Value = ""
                            Else
                                If ons_list.Item(d).SelectSingleNode("測量成果区分フォルダ名").InnerText = "" Then
                                    chikei_h2(n).Rows(rowIndex).Cells(7).Value = ""
                                Else
                                    Dim mozi2_2 As String = ons_list.Item(d).SelectSingleNode("測量成果区分フォルダ名").InnerText
                                    If ons_list.Item(d).SelectNodes("測量細区分フォルダ名").Count = 0 Then
                                        chikei_h2(n).Rows(rowIndex).Cells(7).Value = mozi2_2 & "\"
                                    Else
                                        If ons_list.Item(d).SelectSingleNode("測量細区分フォルダ名").InnerText = "" Then
                                            chikei_h2(n).Rows(rowIndex).Cells(7).Value = mozi2_2 & "\"
                                        Else
                                            Dim mozi4 As String = ons_list.Item(d).SelectSingleNode("測量細区分フォルダ名").InnerText
                                            chikei_h2(n).Rows(rowIndex).Cells(7).Value = mozi2_2 & "\" & mozi4 & "\"
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    Next


                Else
                    ' Results with any other folder name are passed over without a row.
                    Continue For
                End If
            Next

            ' Example: two DATA results with one and two file entries give three rows, so the
            ' height is 3 * 28 + 25 = 109.
            Dim groupcount22 As Integer = chikei_h2(n).Rows.Count
            '行数の設定
            chikei_h2(n).Height = (groupcount22 * 28) + 25
            ' The two whole-file tables are 900 wide, against 850 for the per-entry tables.
            chikei_h2(n).Width = 900

            ' Visibility is only switched on here; with judge_str False the label and table keep
            ' the hidden state they were created with.
            If judge_str = True Then
                soth_l.Visible = True
                chikei_h2(n).Visible = True
            End If

            'セルの描画時のイベントハンドラを追加
            AddHandler chikei_h2(n).CellPainting, AddressOf chikei_h2_CellPainting
            'セルのクリックイベント処理の定義
            AddHandler chikei_h2(n).CellClick, AddressOf chikei_h2_CellClick

            ' These handlers are attached while chikei_h2(n) still refers to the 測量成果 table;
            ' attaching them after the slot is reused would bind them to the other-data table
            ' instead.
            AddHandler chikei_h2(n).CellMouseClick, AddressOf chikei_h2_CellMouseClick

            ' Adding the 測量成果 table after its label places it below the label in chikei_p.
            chikei_p.Controls.Add(chikei_h2(n))


            'その他データ

            Dim judge_s As Boolean = False

            ' This replaces the survey-result table in slot n. That table keeps its handlers and
            ' stays in chikei_p.Controls because both were attached above. From here on
            ' chikei_h2(n) refers only to the other-data table, so any work on the survey-result
            ' table has to happen before this line.
            chikei_h2(n) = New DataGridView
            ' The other-data table is configured exactly like the 測量成果 table, margins included;
            ' only the rows it receives differ.
            With chikei_h2(n)
                .ColumnCount = 0
                .ColumnHeadersVisible = True
                .ColumnHeadersDefaultCellStyle.BackColor = Color.AliceBlue
                .ColumnHeadersDefaultCellStyle.SelectionBackColor = Color.AliceBlue
                .ColumnHeadersDefaultCellStyle.SelectionForeColor = Color.Black
                .ColumnHeadersBorderStyle = DataGridViewHeaderBorderStyle.Single
                .ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.DisableResizing

                .RowTemplate.Height = 25

                .RowHeadersVisible = False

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

                .Margin = New Padding(20, 5, 10, 20)
                .RowsDefaultCellStyle.Padding = New Padding(8, 3, 8, 3)
                .ScrollBars = ScrollBars.Both

                .ColumnHeadersDefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter

                .Visible = False

                .ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
            End With

            Dim column31_2 As New DataGridViewTextBoxColumn
            With column31_2
                .Name = "測量成果名"
                .Width = 130
                .DefaultCellStyle.SelectionBackColor = Color.White
                .DefaultCellStyle.SelectionForeColor = Color.Black
                .SortMode = DataGridViewColumnSortMode.NotSortable
                .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            End With
            chikei_h2(n).Columns.Add(column31_2)

            Dim column32_2 As New DataGridViewLinkColumn
            With column32_2
                .Name = "成果ファイル名"
                .Width = 120
                .SortMode = DataGridViewColumnSortMode.NotSortable
                .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                .DefaultCellStyle.SelectionBackColor = Color.White
                .DefaultCellStyle.SelectionForeColor = Color.Black
            End With
            chikei_h2(n).Columns.Add(column32_2)

            Dim column33_2 As New DataGridViewTextBoxColumn
            With column33_2
                .Name = "副題"
                .Width = 150
                .DefaultCellStyle.SelectionBackColor = Color.White
                .DefaultCellStyle.SelectionForeColor = Color.Black
                .SortMode = DataGridViewColumnSortMode.NotSortable
                .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            End With
            chikei_h2(n).Columns.Add(column33_2)

            Dim column37_2 As New DataGridViewTextBoxColumn
            With column37_2
                .Name = "成果区分"
                .Width = 85
                .DefaultCellStyle.SelectionBackColor = Color.White
                .DefaultCellStyle.SelectionForeColor = Color.Black
                .SortMode = DataGridViewColumnSortMode.NotSortable
                .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            End With
            chikei_h2(n).Columns.Add(column37_2)

            Dim column34_2 As New DataGridViewTextBoxColumn
            With column34_2
                .Name = "ファイル形式"
                .Width = 80
                .DefaultCellStyle.SelectionBackColor = Color.White
                .DefaultCellStyle.SelectionForeColor = Color.Black
                .SortMode = DataGridViewColumnSortMode.NotSortable
                .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
            End With
            chikei_h2(n).Columns.Add(column34_2)

            Dim column35_2 As New DataGridViewTextBoxColumn
            With column35_2
                .Name = "作成ソフトウェア"
                .Width = 100
                .DefaultCellStyle.SelectionBackColor = Color.White
                .DefaultCellStyle.SelectionForeColor = Color.Black
                .SortMode = DataGridViewColumnSortMode.NotSortable
                .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            End With
            chikei_h2(n).Columns.Add(column35_2)

            Dim column36_2 As New DataGridViewTextBoxColumn
            With column36_2
                .Name = "レコードフォーマット"
                .Width = 100
                .DefaultCellStyle.SelectionBackColor = Color.White
                .DefaultCellStyle.SelectionForeColor = Color.Black
                .SortMode = DataGridViewColumnSortMode.NotSortable
                .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            End With
            chikei_h2(n).Columns.Add(column36_2)

            Dim Column38_2 As New DataGridViewTextBoxColumn
            With Column38_2
                .Name = "ファイルパス"
                .Visible = False
            End With
            ' Column 7 is the hidden path column here as well, so the eight-column layout matches
            ' every other file table.
            chikei_h2(n).Columns.Add(Column38_2)

            ' soth_l now refers to a new label. The 測量成果 label was already added to chikei_p and
            ' had its visibility set above, so that setting has to stay before this reassignment.
            soth_l = New Label


            ' The second label uses the same size, font, docking and hidden start as the 測量成果
            ' label; only the text differs.
            With soth_l
                .Size = New Size(200, 40)

                .Text = "その他データ"
                .Font = New Font(10, 10)
                .Dock = DockStyle.Left
                .TextAlign = ContentAlignment.MiddleCenter
                .Visible = False
            End With

            ' The その他データ label is added before its table, so it appears between the 測量成果 table and
            ' the other-data table.
            chikei_p.Controls.Add(soth_l)

            ' An entry without 測量成果区分フォルダ名 is skipped. All OTHRS results from the file go into
            ' this single table.
            For d As Integer = 0 To ons_count - 1
                If ons_list.Item(d).SelectNodes("測量成果区分フォルダ名").Count > 0 AndAlso ons_list.Item(d).SelectSingleNode("測量成果区分フォルダ名").InnerText = "OTHRS" Then

                    ' Each OTHRS result adds its first row here; further file entries append rows
                    ' right below it, as in the DATA pass.
                    chikei_h2(n).Rows.Add()

                    judge_s = True
                    Dim rowIndex2 As Integer = chikei_h2(n).Rows.Count - 1
                    If ons_list.Item(d).SelectNodes("測量成果名称").Count = 0 Then
                        chikei_h2(n).Rows(rowIndex2).Cells(0).Value = "-"
                    Else
                        If ons_list.Item(d).SelectSingleNode("測量成果名称").InnerText = "" Then
                            chikei_h2(n).Rows(rowIndex2).Cells(0).Value = "-"
                        Else
                            chikei_h2(n).Rows(rowIndex2).Cells(0).Value = ons_list.Item(d).SelectSingleNode("測量成果名称").InnerText
                        End If
                    End If

                    ' Only OTHRS results reach this point, so cell 3 shows その他データ.
                    If ons_list.Item(d).SelectNodes("測量成果区分フォルダ名").Count = 0 Then
                        chikei_h2(n).Rows(rowIndex2).Cells(3).Value = "-"
                    Else
                        If ons_list.Item(d).SelectSingleNode("測量成果区分フォルダ名").InnerText = "" Then
                            chikei_h2(n).Rows(rowIndex2).Cells(3).Value = "-"
                        Else
                            If ons_list.Item(d).SelectSingleNode("測量成果区分フォルダ名").InnerText = "WORK" Then
                                chikei_h2(n).Rows(rowIndex2).Cells(3).Value = "測量記録"
                            ElseIf ons_list.Item(d).SelectSingleNode("測量成果区分フォルダ名").InnerText = "DATA" Then
                                chikei_h2(n).Rows(rowIndex2).Cells(3).Value = "測量成果"
                            ElseIf ons_list.Item(d).SelectSingleNode("測量成果区分フォルダ名").InnerText = "OTHRS" Then
                                chikei_h2(n).Rows(rowIndex2).Cells(3).Value = "その他データ"
                            Else
                                chikei_h2(n).Rows(rowIndex2).Cells(3).Value = ons_list.Item(d).SelectSingleNode("測量成果区分フォルダ名").InnerText
                            End If
                        End If
                    End If

                    If ons_list.Item(d).SelectNodes("測量成果ファイル形式").Count = 0 Then
                        chikei_h2(n).Rows(rowIndex2).Cells(4).Value = "-"
                    Else
                        If ons_list.Item(d).SelectSingleNode("測量成果ファイル形式").InnerText = "" Then
                            chikei_h2(n).Rows(rowIndex2).Cells(4).Value = "-"
                        Else
                            chikei_h2(n).Rows(rowIndex2).Cells(4).Value = ons_list.Item(d).SelectSingleNode("測量成果ファイル形式").InnerText
                        End If
                    End If

                    If ons_list.Item(d).SelectNodes("測量成果作成ソフトウェア名").Count = 0 Then
                        chikei_h2(n).Rows(rowIndex2).Cells(5).Value = "-"
                    Else
                        If ons_list.Item(d).SelectSingleNode("測量成果作成ソフトウェア名").InnerText = "" Then
                            chikei_h2(n).Rows(rowIndex2).Cells(5).Value = "-"
                        Else
                            chikei_h2(n).Rows(rowIndex2).Cells(5).Value = ons_list.Item(d).SelectSingleNode("測量成果作成ソフトウェア名").InnerText
                        End If
                    End If

                    If ons_list.Item(d).SelectNodes("測量成果レコードフォーマット").Count = 0 Then
                        chikei_h2(n).Rows(rowIndex2).Cells(6).Value = "-"
                    Else
                        If ons_list.Item(d).SelectSingleNode("測量成果レコードフォーマット").InnerText = "" Then
                            chikei_h2(n).Rows(rowIndex2).Cells(6).Value = "-"
                        Else
                            chikei_h2(n).Rows(rowIndex2).Cells(6).Value = ons_list.Item(d).SelectSingleNode("測量成果レコードフォーマット").InnerText
                        End If
                    End If


                    Dim fileinf_count As Integer = ons_list.Item(d).SelectNodes("成果ファイル情報").Count
                    If fileinf_count = 0 Then
                        chikei_h2(n).Rows(rowIndex2).Cells(1).Value = "-"
                        chikei_h2(n).Rows(rowIndex2).Cells(2).Value = "-"
                    End If
                    ' The file loop works as in the DATA pass: the first entry completes the
                    ' result's first row, and later entries each add a row.
                    For f As Integer = 0 To fileinf_count - 1
                        If f = 0 Then
                            '1行目
                            If ons_list.Item(d).SelectNodes("成果ファイル情報").Item(f).SelectNodes("測量成果ファイル名").Count = 0 Then
                                chikei_h2(n).Rows(rowIndex2).Cells(1).Value = "-"
                            Else
                                If ons_list.Item(d).SelectNodes("成果ファイル情報").Item(f).SelectSingleNode("測量成果ファイル名").InnerText = "" Then
                                    chikei_h2(n).Rows(rowIndex2).Cells(1).Value = "-"
                                Else
                                    chikei_h2(n).Rows(rowIndex2).Cells(1).Value = ons_list.Item(d).SelectNodes("成果ファイル情報").Item(f).SelectSingleNode("測量成果ファイル名").InnerText
                                End If
                            End If
                            If ons_list.Item(d).SelectNodes("成果ファイル情報").Item(f).SelectNodes("測量成果ファイル名副題").Count = 0 Then
                                chikei_h2(n).Rows(rowIndex2).Cells(2).Value = "-"
                            Else
                                If ons_list.Item(d).SelectNodes("成果ファイル情報").Item(f).SelectSingleNode("測量成果ファイル名副題").InnerText = "" Then
                                    chikei_h2(n).Rows(rowIndex2).Cells(2).Value = "-"
                                Else
                                    chikei_h2(n).Rows(rowIndex2).Cells(2).Value = ons_list.Item(d).SelectNodes("成果ファイル情報").Item(f).SelectSingleNode("測量成果ファイル名副題").InnerText
                                End If
                            End If

                            ' For an OTHRS result the path cell holds "OTHRS\" alone or followed
                            ' by the 細区分 folder and a backslash.
                            If ons_list.Item(d).SelectNodes("測量成果区分フォルダ名").Count = 0 Then
                                chikei_h2(n).Rows(rowIndex2).Cells(7).Value = ""
                            Else
                                If ons_list.Item(d).SelectSingleNode("測量成果区分フォルダ名").InnerText = "" Then
                                    chikei_h2(n).Rows(rowIndex2).Cells(7).Value = ""
                                Else
                                    Dim mozi2_2 As String = ons_list.Item(d).SelectSingleNode("測量成果区分フォルダ名").InnerText
                                    If ons_list.Item(d).SelectNodes("測量細区分フォルダ名").Count = 0 Then
                                        chikei_h2(n).Rows(rowIndex2).Cells(7).Value = mozi2_2 & "\"
                                    Else
                                        If ons_list.Item(d).SelectSingleNode("測量細区分フォルダ名").InnerText = "" Then
                                            chikei_h2(n).Rows(rowIndex2).Cells(7).Value = mozi2_2 & "\"
                                        Else
                                            Dim mozi4 As String = ons_list.Item(d).SelectSingleNode("測量細区分フォルダ名").InnerText
                                            chikei_h2(n).Rows(rowIndex2).Cells(7).Value = mozi2_2 & "\" & mozi4 & "\"
                                        End If
                                    End If
                                End If
                            End If

                        Else
                            chikei_h2(n).Rows.Add()

                            Dim rowIndex As Integer = chikei_h2(n).Rows.Count - 1

                            If ons_list.Item(d).SelectNodes("成果ファイル情報").Item(f).SelectNodes("測量成果ファイル名").Count = 0 Then
                                chikei_h2(n).Rows(rowIndex).Cells(1).Value = "-"
                            Else
                                If ons_list.Item(d).SelectNodes("成果ファイル情報").Item(f).SelectSingleNode("測量成果ファイル名").InnerText = "" Then
                                    chikei_h2(n).Rows(rowIndex).Cells(1).Value = "-"
                                Else
                                    chikei_h2(n).Rows(rowIndex).Cells(1).Value = ons_list.Item(d).SelectNodes("成果ファイル情報").Item(f).SelectSingleNode("測量成果ファイル名").InnerText
                                End If
                            End If
                            If ons_list.Item(d).SelectNodes("成果ファイル情報").Item(f).SelectNodes("測量成果ファイル名副題").Count = 0 Then
                                chikei_h2(n).Rows(rowIndex).Cells(2).Value = "-"
                            Else
                                If ons_list.Item(d).SelectNodes("成果ファイル情報").Item(f).SelectSingleNode("測量成果ファイル名副題").InnerText = "" Then
                                    chikei_h2(n).Rows(rowIndex).Cells(2).Value = "-"
                                Else
                                    chikei_h2(n).Rows(rowIndex).Cells(2).Value = ons_list.Item(d).SelectNodes("成果ファイル情報").Item(f).SelectSingleNode("測量成果ファイル名副題").InnerText
                                End If
                            End If

                            If ons_list.Item(d).SelectNodes("測量成果区分フォルダ名").Count = 0 Then
                                chikei_h2(n).Rows(rowIndex).Cells(7).Value = ""
                            Else
                                If ons_list.Item(d).SelectSingleNode("測量成果区分フォルダ名").InnerText = "" Then
                                    chikei_h2(n).Rows(rowIndex).Cells(7).Value = ""
                                Else
                                    Dim mozi2_2 As String = ons_list.Item(d).SelectSingleNode("測量成果区分フォルダ名").InnerText
                                    If ons_list.Item(d).SelectNodes("測量細区分フォルダ名").Count = 0 Then
                                        chikei_h2(n).Rows(rowIndex).Cells(7).Value = mozi2_2 & "\"
                                    Else
                                        If ons_list.Item(d).SelectSingleNode("測量細区分フォルダ名").InnerText = "" Then
                                            chikei_h2(n).Rows(rowIndex).Cells(7).Value = mozi2_2 & "\"
                                        Else
                                            Dim mozi4 As String = ons_list.Item(d).SelectSingleNode("測量細区分フォルダ名").InnerText
                                            chikei_h2(n).Rows(rowIndex).Cells(7).Value = mozi2_2 & "\" & mozi4 & "\"
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    Next


                Else
                    ' Results whose folder name is missing or is not OTHRS are passed over without
                    ' a row.
                    Continue For
                End If
            Next

            ' The count includes continuation rows; zero rows give a height of 25 for a table that
            ' then stays hidden.
            Dim groupcount33 As Integer = chikei_h2(n).Rows.Count
            '行数の設定
            chikei_h2(n).Height = (groupcount33 * 28) + 25
            ' This table has the same 900 width as the 測量成果 table; its visible columns total 765,
            ' as in every file table.
            chikei_h2(n).Width = 900

            ' The other-data label and table are shown only when at least one OTHRS result was
            ' found.
            If judge_s = True Then
                soth_l.Visible = True
                chikei_h2(n).Visible = True
            End If

            'セルの描画時のイベントハンドラを追加
            AddHandler chikei_h2(n).CellPainting, AddressOf chikei_h2_CellPainting
            'セルのクリックイベント処理の定義
            AddHandler chikei_h2(n).CellClick, AddressOf chikei_h2_CellClick

            ' As with the 測量成果 table, the handlers are attached before the table joins chikei_p.
            AddHandler chikei_h2(n).CellMouseClick, AddressOf chikei_h2_CellMouseClick

            ' This is the last control added: chikei_p ends with the heading, a header table and a
            ' file table per 地形測量 entry, the 測量成果 label and table, then the その他データ label and
            ' table.
            chikei_p.Controls.Add(chikei_h2(n))
        End If

    End Sub

End Class
