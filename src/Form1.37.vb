' Builds the river-survey (河川測量) page inside kasen_p from two XML files: the survey index loaded
' from survfile, and SURV_KSN.XML found under root. Each 測量情報 whose first 測量区分 is 河川測量 gets a
' one-row header grid in kasen_h and a detail grid in kasen_h2 at the same page index. The detail
' rows are the 測量成果情報 entries whose 測量細区分フォルダ名 equals that survey's folder name. After the loop,
' one more kasen_h2 slot gathers every OTHRS entry under a その他データ label. Cells show "-" for
' missing or empty values, and hidden columns hold the entry index and a relative folder path.
Imports System.IO
Imports System.Drawing.Drawing2D
Imports System.Xml

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Reads survfile, openfile, root and h20_sur and adds controls to kasen_p, so those must be
    ''' set before the call. The kasen_h and kasen_h2 arrays are resized only when SURV_KSN.XML
    ''' exists, so only then do they hold grids from this call alone.
    ''' </summary>
    Sub kasen()

        ' The title label is added to kasen_p before any grid, so it comes first among the
        ' controls this method adds.
        kasen_l = New Label
        With kasen_l
            .Size = New Size(480, 50)
            .Text = "河川測量"
            .Font = New Font(15, 15)
            .Dock = DockStyle.Fill
            .TextAlign = ContentAlignment.MiddleCenter
        End With
        kasen_p.Controls.Add(kasen_l)

        '   xmlファイルを開く
        Dim survfile_n As New XmlDocument
        ' Load reads the whole survey index at once; a missing or malformed file throws here,
        ' after the title label is already on the panel and before any grid is built.
        survfile_n.Load(survfile)

        ' surv_n holds every 測量情報 element at any depth, in document order; a position in this list
        ' is what each header grid later stores in its hidden ノード column.
        Dim surv_n As XmlNodeList = survfile_n.GetElementsByTagName("測量情報") '   測量情報データの数を抽出
        Dim surv_f_n, sonota_n As XmlNodeList
        Dim rowcount_n As Integer
        Dim surv_kasen_n As String
        Dim research_survfile_n As Boolean
        Dim survfile_n_n As XmlDocument
        ' page_n counts the river-survey entries accepted so far and doubles as the index into
        ' kasen_h and kasen_h2; after the loop it points at the slot used by the その他 grid.
        Dim page_n As Integer = 0

        '   SURVEY.XMLのある場合の処理
        If Dir(openfile) = "SURVEY.XML" Then
            ' Dir returns the bare file name when openfile exists, so an opened SURVEY.XML means
            ' KASEN is looked up directly under root; any other opened file puts it under
            ' SURVEY\KASEN. For root "D:\X" the two candidates are D:\X\KASEN\SURV_KSN.XML and
            ' D:\X\SURVEY\KASEN\SURV_KSN.XML.
            surv_kasen_n = root & "\KASEN\SURV_KSN.XML"
        Else
            surv_kasen_n = root & "\SURVEY\KASEN\SURV_KSN.XML"
        End If
        research_survfile_n = File.Exists(surv_kasen_n)

        ' Without SURV_KSN.XML no header, detail or その他 grids are built in this branch and the
        ' arrays are not resized.
        If research_survfile_n Then
            survfile_n_n = New XmlDocument
            survfile_n_n.Load(surv_kasen_n)
            ' surv_f_n lists every 測量成果情報 in SURV_KSN.XML. Both the page loop and the その他 loop
            ' scan this whole list, so an OTHRS entry whose folder matches a page appears on that
            ' page and again in the その他 grid.
            surv_f_n = survfile_n_n.GetElementsByTagName("測量成果情報")
            sonota_n = survfile_n_n.GetElementsByTagName("その他")
            ' rowcount_n fixes the scan length for both loops over surv_f_n, and setsury_n does
            ' the same for the outer loop over surv_n.
            rowcount_n = surv_f_n.Count
            Dim setsury_n As Integer = surv_n.Count
            Dim kasen_r As Integer
            ' kannri_r counts 測量区分 elements whose text is 河川測量 anywhere in the index. ReDim
            ' (kannri_r) gives kannri_r + 1 slots, indices 0 to kannri_r: with 3 matches the page
            ' grids use slots 0, 1 and 2, and slot 3 is left for the その他 grid built after the
            ' loop.
            Dim kannri_r As Integer = survfile_n.SelectNodes("//測量区分[text()='河川測量']").Count
            ReDim kasen_h(kannri_r)
            ReDim kasen_h2(kannri_r)

            For i = 0 To setsury_n - 1
                ' Only the first 測量区分 child of each 測量情報 decides whether it gets a page. page_n
                ' advances only for entries that pass, so page indices stay dense even when other
                ' survey kinds sit between them in the index.
                If surv_n(i).SelectNodes("測量区分").Item(0).InnerText = "河川測量" Then
                    ' Header grid for this page: a single summary row with column headers and no
                    ' row headers. Its row height of 30 matches the height formula applied further
                    ' down.
                    kasen_h(page_n) = New DataGridView
                    With kasen_h(page_n)
                        .ColumnCount = 0
                        .ColumnHeadersVisible = True
                        .ColumnHeadersDefaultCellStyle.BackColor = Color.AliceBlue
                        .ColumnHeadersDefaultCellStyle.SelectionBackColor = Color.AliceBlue
                        .ColumnHeadersDefaultCellStyle.SelectionForeColor = Color.Black
                        .ColumnHeadersBorderStyle = DataGridViewHeaderBorderStyle.Single
                        .ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.DisableResizing
                        .RowTemplate.Height = 30
                        .RowHeadersVisible = False
                        .BackgroundColor = Color.LightYellow
                        .BorderStyle = BorderStyle.None
                        .GridColor = Color.Black
                        .AllowUserToAddRows = False
                        .AllowUserToDeleteRows = False
                        .AllowUserToResizeColumns = True
                        .AllowUserToResizeRows = False
                        ' ReadOnly plus the disabled add, delete and row-resize options keep the
                        ' rows exactly as built here; the user can only change column widths.
                        .ReadOnly = True
                        .Dock = DockStyle.Fill
                        .CurrentCell = Nothing
                        .Margin = New Padding(20, 10, 10, 0)
                        .RowsDefaultCellStyle.Padding = New Padding(8, 3, 8, 3)
                        .ScrollBars = ScrollBars.Both
                        .ColumnHeadersDefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
                        ' Copying selected cells to the clipboard gives their text without the
                        ' column header names.
                        .ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
                    End With

                    ' Columns are added in a fixed order and later addressed by position: 0 測量細区分,
                    ' 1 場所情報, 2 等級精度, 3 the hidden ノード, 4 the 詳細情報 button. Inserting or reordering
                    ' a column shifts every Cells(n) write below.
                    Dim ok_col_n As New DataGridViewTextBoxColumn
                    With ok_col_n
                        .Name = "測量細区分"
                        .SortMode = DataGridViewColumnSortMode.NotSortable
                        .Width = 100
                        ' Selection colours are white background and black text, so on a default
                        ' white cell a selection does not visibly recolour it.
                        .DefaultCellStyle.SelectionBackColor = Color.White
                        .DefaultCellStyle.SelectionForeColor = Color.Black
                    End With
                    kasen_h(page_n).Columns.Add(ok_col_n)

                    Dim y_j_col_n As New DataGridViewTextBoxColumn
                    With y_j_col_n
                        .Name = "場所情報"
                        .Width = 150
                        .SortMode = DataGridViewColumnSortMode.NotSortable
                        .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                        .DefaultCellStyle.SelectionBackColor = Color.White
                        .DefaultCellStyle.SelectionForeColor = Color.Black
                        .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft
                    End With
                    kasen_h(page_n).Columns.Add(y_j_col_n)

                    Dim t_j_col_n As New DataGridViewTextBoxColumn
                    With t_j_col_n
                        .Name = "等級精度"
                        .Width = 160
                        .SortMode = DataGridViewColumnSortMode.NotSortable
                        .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                        .DefaultCellStyle.SelectionBackColor = Color.White
                        .DefaultCellStyle.SelectionForeColor = Color.Black
                        .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft
                    End With
                    kasen_h(page_n).Columns.Add(t_j_col_n)

                    Dim d_n_col_n As New DataGridViewTextBoxColumn
                    With d_n_col_n
                        .Name = "ノード"
                        ' ノード stays hidden; it carries the integer index i rather than display
                        ' text.
                        .Visible = False
                    End With
                    kasen_h(page_n).Columns.Add(d_n_col_n)

                    ' UseColumnTextForButtonValue makes every button show the column Text 詳細情報, so
                    ' the button cell needs no value of its own.
                    Dim preview_col_n As New DataGridViewButtonColumn
                    With preview_col_n
                        .Name = "測量情報詳細"
                        .UseColumnTextForButtonValue = True
                        .Text = "詳細情報"
                        .Width = 85
                        .DefaultCellStyle.SelectionBackColor = Color.White
                        .DefaultCellStyle.SelectionForeColor = Color.Black
                    End With
                    kasen_h(page_n).Columns.Add(preview_col_n)

                    ' The single row must exist before the Cells writes below, which all address
                    ' Rows(0).
                    kasen_h(page_n).Rows.Add()

                    '   ヘッダー1ー1　測量細区分
                    If surv_n(i).SelectNodes("測量細区分").Count = 0 Then
                        kasen_h(page_n).Rows(0).Cells(0).Value = "-"
                    Else
                        kasen_h(page_n).Rows(0).Cells(0).Value = surv_n(i).SelectSingleNode("測量細区分").InnerText
                    End If

                    '   ヘッダー1ー2　場所情報
                    If surv_n(i).SelectNodes("測量区域No").Count = 0 Then
                        kasen_h(page_n).Rows(0).Cells(1).Value = "-"
                    Else
                        Dim kasen_num_n As String = surv_n(i).SelectSingleNode("測量区域No").InnerText
                        If survfile_n.SelectNodes("//測量区域名[../測量区域番号/text()='" & kasen_num_n & "']/text()").Count = 0 Then
                            kasen_h(page_n).Rows(0).Cells(1).Value = surv_n(i).SelectSingleNode("測量区域No").InnerText
                        Else

                            ' The first matching text node supplies the name; the Nothing branch
                            ' keeps the bare number.
                            Dim v7_n As String = survfile_n.SelectSingleNode("//測量区域名[../測量区域番号/text()='" & kasen_num_n & "']/text()").Value
                            If v7_n Is Nothing Then
                                kasen_h(page_n).Rows(0).Cells(1).Value = surv_n(i).SelectSingleNode("測量区域No").InnerText
                            Else
                                kasen_h(page_n).Rows(0).Cells(1).Value = surv_n(i).SelectSingleNode("測量区域No").InnerText & " ：" & v7_n
                            End If
                        End If
                    End If

                    '   ヘッダー1ー3　等級精度
                    If surv_n(i).SelectNodes("等級精度").Count = 0 Then
                        kasen_h(page_n).Rows(0).Cells(2).Value = "-"
                    Else
                        If surv_n(i).SelectNodes("等級精度/地図情報レベル").Count = 0 Then
                            kasen_h(page_n).Rows(0).Cells(2).Value = "-"
                        Else
                            If surv_n(i).SelectNodes("等級精度/地図情報レベル").Item(0).InnerText = "99" Then
                                kasen_h(page_n).Rows(0).Cells(2).Value = "未確定"
                            Else
                                kasen_h(page_n).Rows(0).Cells(2).Value = "1/" & surv_n(i).SelectNodes("等級精度/地図情報レベル").Item(0).InnerText
                            End If
                        End If
                    End If

                    '   ノード
                    kasen_h(page_n).Rows(0).Cells(3).Value = i

                    ' Just above, Cells(3) receives i, the position of this 測量情報 in surv_n. Every
                    ' header grid is wired to the same two handler methods.
                    AddHandler kasen_h(page_n).CellPainting, AddressOf kasen_h_CellPainting
                    AddHandler kasen_h(page_n).CellClick, AddressOf kasen_h_CellClick

                    '   DataGridView2の設定
                    Dim 行数_n As Integer = kasen_h(page_n).Rows.Count
                    ' Height is 30 per row plus 30 for the header; the header grid always has one
                    ' row here, giving 60.
                    kasen_h(page_n).Height = 30 * 行数_n + 30
                    kasen_p.Controls.Add(kasen_h(page_n))

                    ' sigen_n holds the folder name that selects this page's detail rows from
                    ' SURV_KSN.XML.
                    Dim sigen_n As String

                    ' Detail grid for the same page index: one row per matched result file, row
                    ' height 25. The header grid has no bottom margin and this grid no top margin,
                    ' so where the panel applies margins the two sit flush as one block.
                    kasen_h2(page_n) = New DataGridView
                    With kasen_h2(page_n)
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
                        .Margin = New Padding(20, 0, 10, 10)
                        .RowsDefaultCellStyle.Padding = New Padding(8, 3, 8, 3)
                        .ScrollBars = ScrollBars.Both
                        .ColumnHeadersDefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
                        .ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
                    End With

                    ' Detail columns are also addressed by position: 0 成果名, 1 成果ファイル名, 2 副題, 3
                    ' 成果区分, 4 ファイル形式, 5 作成ソフトウェア, 6 レコードフォーマット, 7 the hidden ファイルパス. The その他 grid
                    ' below repeats this layout column for column, so a change here has to be
                    ' mirrored there.
                    Dim s_7_col_n As New DataGridViewTextBoxColumn
                    With s_7_col_n
                        .Name = "測量成果名"
                        .Width = 130
                        .DefaultCellStyle.SelectionBackColor = Color.White
                        .DefaultCellStyle.SelectionForeColor = Color.Black
                        .SortMode = DataGridViewColumnSortMode.NotSortable
                        .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                    End With
                    kasen_h2(page_n).Columns.Add(s_7_col_n)

                    ' 成果ファイル名 is a link column, so file names render as links; the click handlers
                    ' for this grid are attached near the end of the page loop.
                    Dim fn_n As New DataGridViewLinkColumn
                    With fn_n
                        .Name = "成果ファイル名"
                        .Width = 120
                        .SortMode = DataGridViewColumnSortMode.NotSortable
                        .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                        .DefaultCellStyle.SelectionBackColor = Color.White
                        .DefaultCellStyle.SelectionForeColor = Color.Black
                    End With
                    kasen_h2(page_n).Columns.Add(fn_n)

                    Dim s7_col_n As New DataGridViewTextBoxColumn
                    With s7_col_n
                        .Name = "副題"
                        .Width = 150
                        .DefaultCellStyle.SelectionBackColor = Color.White
                        .DefaultCellStyle.SelectionForeColor = Color.Black
                        .SortMode = DataGridViewColumnSortMode.NotSortable
                        .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                    End With
                    kasen_h2(page_n).Columns.Add(s7_col_n)

                    Dim m14_n As New DataGridViewTextBoxColumn
                    With m14_n
                        .Name = "成果区分"
                        .Width = 85
                        .DefaultCellStyle.SelectionBackColor = Color.White
                        .DefaultCellStyle.SelectionForeColor = Color.Black
                        .SortMode = DataGridViewColumnSortMode.NotSortable
                        .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                    End With
                    kasen_h2(page_n).Columns.Add(m14_n)

                    Dim m4_n As New DataGridViewTextBoxColumn
                    With m4_n
                        .Name = "ファイル形式"
                        .Width = 80
                        .DefaultCellStyle.SelectionBackColor = Color.White
                        .DefaultCellStyle.SelectionForeColor = Color.Black
                        .SortMode = DataGridViewColumnSortMode.NotSortable
                        .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
                    End With
                    kasen_h2(page_n).Columns.Add(m4_n)

                    Dim m11_n As New DataGridViewTextBoxColumn
                    With m11_n
                        .Name = "作成ソフトウェア"
                        .Width = 100
                        .DefaultCellStyle.SelectionBackColor = Color.White
                        .DefaultCellStyle.SelectionForeColor = Color.Black
                        .SortMode = DataGridViewColumnSortMode.NotSortable
                        .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                    End With
                    kasen_h2(page_n).Columns.Add(m11_n)

                    Dim m9_n As New DataGridViewTextBoxColumn
                    With m9_n
                        .Name = "レコードフォーマット"
                        .Width = 100
                        .DefaultCellStyle.SelectionBackColor = Color.White
                        .DefaultCellStyle.SelectionForeColor = Color.Black
                        .SortMode = DataGridViewColumnSortMode.NotSortable
                        .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                    End With
                    kasen_h2(page_n).Columns.Add(m9_n)

                    ' ファイルパス is never shown; it holds, for each file row, the relative folder
                    ' built from 測量成果区分フォルダ名 and 測量細区分フォルダ名.
                    Dim p_f_col_n As New DataGridViewTextBoxColumn
                    With p_f_col_n
                        .Name = "ファイルパス"
                        .Visible = False
                    End With
                    kasen_h2(page_n).Columns.Add(p_f_col_n)

                    ' With h20_sur set, 測量記録フォルダパス名 is used when present and 測量成果フォルダパス名
                    ' otherwise; with it clear, 測量記録フォルダパス名 is read without a check. Mid(..., 19)
                    ' keeps the text from the 19th character on, dropping the first 18, and a path
                    ' of 18 characters or fewer yields an empty string.
                    If h20_sur = True Then
                        If surv_n(i).SelectNodes("測量記録フォルダパス名").Count = 0 Then
                            sigen_n = Mid(surv_n(i).SelectSingleNode("測量成果フォルダパス名").InnerText, 19)
                        Else
                            sigen_n = Mid(surv_n(i).SelectSingleNode("測量記録フォルダパス名").InnerText, 19)
                        End If
                    Else
                        sigen_n = Mid(surv_n(i).SelectSingleNode("測量記録フォルダパス名").InnerText, 19)
                    End If

                    ' Every 測量成果情報 is scanned for each page, so the work grows with pages times
                    ' entries; matched rows keep SURV_KSN.XML order.
                    For j = 0 To rowcount_n - 1
                        ' The empty Then branch skips entries with no 測量細区分フォルダ名; such entries can
                        ' only show up in the その他 grid.
                        If surv_f_n(j).SelectNodes("測量細区分フォルダ名").Count = 0 Then
                        Else
                            Dim sigen_hantei_n As String = surv_f_n(j).SelectSingleNode("測量細区分フォルダ名").InnerText
                            ' Only a match of the whole folder name against sigen_n adds rows for
                            ' this entry.
                            If sigen_n = sigen_hantei_n Then

                                ' The entry's first row is added here and kasen_r remembers its
                                ' index for the metadata writes; rows for further files are
                                ' appended inside the k loop.
                                kasen_h2(page_n).Rows.Add()
                                kasen_r = kasen_h2(page_n).Rows.Count - 1

                                ' Text fields use a two-step fallback: "-" when the element is
                                ' missing and also when it is present but empty.
                                If surv_f_n(j).SelectNodes("測量成果名称").Count = 0 Then
                                    kasen_h2(page_n).Rows(kasen_r).Cells(0).Value = "-"
                                Else
                                    If surv_f_n(j).SelectSingleNode("測量成果名称").InnerText = "" Then
                                        kasen_h2(page_n).Rows(kasen_r).Cells(0).Value = "-"
                                    Else
                                        kasen_h2(page_n).Rows(kasen_r).Cells(0).Value = surv_f_n(j).SelectSingleNode("測量成果名称").InnerText
                                    End If
                                End If

                                ' 成果区分 maps folder codes to labels: WORK to 測量記録, DATA to 測量成果,
                                ' OTHRS to その他データ; any other non-empty code is shown as it stands.
                                If surv_f_n(j).SelectNodes("測量成果区分フォルダ名").Count = 0 Then
                                    kasen_h2(page_n).Rows(kasen_r).Cells(3).Value = "-"
                                Else
                                    If surv_f_n(j).SelectSingleNode("測量成果区分フォルダ名").InnerText = "" Then
                                        kasen_h2(page_n).Rows(kasen_r).Cells(3).Value = "-"
                                    Else
                                        If surv_f_n(j).SelectSingleNode("測量成果区分フォルダ名").InnerText = "WORK" Then
                                            kasen_h2(page_n).Rows(kasen_r).Cells(3).Value = "測量記録"
                                        Else
                                            If surv_f_n(j).SelectSingleNode("測量成果区分フォルダ名").InnerText = "DATA" Then
                                                kasen_h2(page_n).Rows(kasen_r).Cells(3).Value = "測量成果"
                                            Else
                                                If surv_f_n(j).SelectSingleNode("測量成果区分フォルダ名").InnerText = "OTHRS" Then
                                                    kasen_h2(page_n).Rows(kasen_r).Cells(3).Value = "その他データ"
                                                Else
                                                    kasen_h2(page_n).Rows(kasen_r).Cells(3).Value = surv_f_n(j).SelectSingleNode("測量成果区分フォルダ名").InnerText
                                                End If
                                            End If
                                        End If
                                    End If
                                End If

                                If surv_f_n(j).SelectNodes("測量成果ファイル形式").Count = 0 Then
                                    kasen_h2(page_n).Rows(kasen_r).Cells(4).Value = "-"
                                Else
                                    If surv_f_n(j).SelectSingleNode("測量成果ファイル形式").InnerText = "" Then
                                        kasen_h2(page_n).Rows(kasen_r).Cells(4).Value = "-"
                                    Else
                                        kasen_h2(page_n).Rows(kasen_r).Cells(4).Value = surv_f_n(j).SelectSingleNode("測量成果ファイル形式").InnerText
                                    End If

                                End If

                                If surv_f_n(j).SelectNodes("測量成果作成ソフトウェア名").Count = 0 Then
                                    kasen_h2(page_n).Rows(kasen_r).Cells(5).Value = "-"

                                Else
                                    If surv_f_n(j).SelectSingleNode("測量成果作成ソフトウェア名").InnerText = "" Then
                                        kasen_h2(page_n).Rows(kasen_r).Cells(5).Value = "-"
                                    Else
                                        kasen_h2(page_n).Rows(kasen_r).Cells(5).Value = surv_f_n(j).SelectSingleNode("測量成果作成ソフトウェア名").InnerText
                                    End If
                                End If

                                If surv_f_n(j).SelectNodes("測量成果レコードフォーマット").Count = 0 Then
                                    kasen_h2(page_n).Rows(kasen_r).Cells(6).Value = "-"
                                Else
                                    If surv_f_n(j).SelectSingleNode("測量成果レコードフォーマット").InnerText = "" Then
                                        kasen_h2(page_n).Rows(kasen_r).Cells(6).Value = "-"
                                    Else
                                        kasen_h2(page_n).Rows(kasen_r).Cells(6).Value = surv_f_n(j).SelectSingleNode("測量成果レコードフォーマット").InnerText
                                    End If
                                End If

                                '   測量ファイル情報の取得
                                Dim h_naisetsu As Integer = surv_f_n(j).SelectNodes("成果ファイル情報").Count
                                ' An entry with no 成果ファイル情報 still keeps its one row, with "-" for
                                ' file name and subtitle. The k loop then does not run, so its
                                ' ファイルパス cell stays empty.
                                If h_naisetsu = 0 Then
                                    kasen_h2(page_n).Rows(kasen_r).Cells(1).Value = "-"
                                    kasen_h2(page_n).Rows(kasen_r).Cells(2).Value = "-"
                                End If


                                Dim gazou_n As String
                                Dim survey_n As String

                                ' File k = 0 fills the entry's own row; each later file gets a new
                                ' row holding only file name, subtitle and path, with the metadata
                                ' columns blank. An entry with three 成果ファイル情報 therefore yields
                                ' three rows, the first complete and the next two file-only.
                                For k = 0 To h_naisetsu - 1
                                    If k = 0 Then
                                        If surv_f_n(j).SelectNodes("成果ファイル情報").Item(k).SelectNodes("測量成果ファイル名").Count = 0 Then
                                            kasen_h2(page_n).Rows(kasen_r).Cells(1).Value = "-"
                                        Else
                                            If surv_f_n(j).SelectNodes("成果ファイル情報").Item(k).SelectSingleNode("測量成果ファイル名").InnerText = "" Then
                                                kasen_h2(page_n).Rows(kasen_r).Cells(1).Value = "-"
                                            Else
                                                kasen_h2(page_n).Rows(kasen_r).Cells(1).Value = surv_f_n(j).SelectNodes("成果ファイル情報").Item(k).SelectSingleNode("測量成果ファイル名").InnerText
                                            End If
                                        End If

                                        ' 副題 follows the same missing-or-empty rule, read from the
                                        ' same 成果ファイル情報 element as the file name.
                                        If surv_f_n(j).SelectNodes("成果ファイル情報").Item(k).SelectNodes("測量成果ファイル名副題").Count = 0 Then
                                            kasen_h2(page_n).Rows(kasen_r).Cells(2).Value = "-"
                                        Else
                                            If surv_f_n(j).SelectNodes("成果ファイル情報").Item(k).SelectSingleNode("測量成果ファイル名副題").InnerText = "" Then
                                                kasen_h2(page_n).Rows(kasen_r).Cells(2).Value = "-"
                                            Else
                                                kasen_h2(page_n).Rows(kasen_r).Cells(2).Value = surv_f_n(j).SelectNodes("成果ファイル情報").Item(k).SelectSingleNode("測量成果ファイル名副題").InnerText
                                            End If
                                        End If

                                        ' The path is the 区分 folder and the 細区分 folder, each
                                        ' followed by a backslash: DATA and SUB give "DATA\SUB\".
                                        ' A missing or empty 細区分 gives "DATA\", and a missing or
                                        ' empty 区分 gives "". Here the entry already matched
                                        ' sigen_n, so the short form occurs only when sigen_n is
                                        ' empty.
                                        If surv_f_n(j).SelectNodes("測量成果区分フォルダ名").Count = 0 Then
                                            kasen_h2(page_n).Rows(kasen_r).Cells(7).Value = ""

                                        Else
                                            If surv_f_n(j).SelectSingleNode("測量成果区分フォルダ名").InnerText = "" Then
                                                kasen_h2(page_n).Rows(kasen_r).Cells(7).Value = ""
                                            Else
                                                gazou_n = surv_f_n(j).SelectSingleNode("測量成果区分フォルダ名").InnerText
                                                If surv_f_n(j).SelectNodes("測量細区分フォルダ名").Count = 0 Then
                                                    kasen_h2(page_n).Rows(kasen_r).Cells(7).Value = gazou_n & "\"
                                                Else
                                                    If surv_f_n(j).SelectSingleNode("測量細区分フォルダ名").InnerText = "" Then
                                                        kasen_h2(page_n).Rows(kasen_r).Cells(7).Value = gazou_n & "\"
                                                    Else
                                                        survey_n = surv_f_n(j).SelectSingleNode("測量細区分フォルダ名").InnerText
                                                        kasen_h2(page_n).Rows(kasen_r).Cells(7).Value = gazou_n & "\" & survey_n & "\"
                                                    End If
                                                End If
                                            End If
                                        End If

                                    Else

                                        ' Rows.Add appends at the end, so row2_n is the new last
                                        ' row. The k loop finishes before the next entry is
                                        ' examined, so an entry's file rows stay together directly
                                        ' under its first row.
                                        kasen_h2(page_n).Rows.Add()
                                        Dim row2_n As Integer = kasen_h2(page_n).Rows.Count - 1
                                        ' Same fallbacks as for the first file, written to row2_n
                                        ' instead of kasen_r.
                                        If surv_f_n(j).SelectNodes("成果ファイル情報").Item(k).SelectNodes("測量成果ファイル名").Count = 0 Then
                                            kasen_h2(page_n).Rows(row2_n).Cells(1).Value = "-"
                                        Else
                                            If surv_f_n(j).SelectNodes("成果ファイル情報").Item(k).SelectSingleNode("測量成果ファイル名").InnerText = "" Then
                                                kasen_h2(page_n).Rows(row2_n).Cells(1).Value = "-"
                                            Else
                                                kasen_h2(page_n).Rows(row2_n).Cells(1).Value = surv_f_n(j).SelectNodes("成果ファイル情報").Item(k).SelectSingleNode("測量成果ファイル名").InnerText
                                            End If
                                        End If

                                        If surv_f_n(j).SelectNodes("成果ファイル情報").Item(k).SelectNodes("測量成果ファイル名副題").Count = 0 Then
                                            kasen_h2(page_n).Rows(row2_n).Cells(2).Value = "-"
                                        Else
                                            If surv_f_n(j).SelectNodes("成果ファイル情報").Item(k).SelectSingleNode("測量成果ファイル名副題").InnerText = "" Then
                                                kasen_h2(page_n).Rows(row2_n).Cells(2).Value = "-"
                                            Else
                                                kasen_h2(page_n).Rows(row2_n).Cells(2).Value = surv_f_n(j).SelectNodes("成果ファイル情報").Item(k).SelectSingleNode("測量成果ファイル名副題").InnerText
                                            End If
                                        End If

                                        ' The path is rebuilt from the same entry for each row, so
                                        ' every row of one entry carries the same ファイルパス value.
                                        If surv_f_n(j).SelectNodes("測量成果区分フォルダ名").Count = 0 Then
                                            kasen_h2(page_n).Rows(row2_n).Cells(7).Value = ""
                                        Else
                                            If surv_f_n(j).SelectSingleNode("測量成果区分フォルダ名").InnerText = "" Then
                                                kasen_h2(page_n).Rows(row2_n).Cells(7).Value = ""
                                            Else
                                                gazou_n = surv_f_n(j).SelectSingleNode("測量成果区分フォルダ名").InnerText
                                                If surv_f_n(j).SelectNodes("測量細区分フォルダ名").Count = 0 Then
                                                    kasen_h2(page_n).Rows(row2_n).Cells(7).Value = gazou_n & "\"
                                                Else
                                                    If surv_f_n(j).SelectSingleNode("測量細区分フォルダ名").InnerText = "" Then
                                                        kasen_h2(page_n).Rows(row2_n).Cells(7).Value = gazou_n & "\"
                                                    Else
                                                        survey_n = surv_f_n(j).SelectSingleNode("測量細区分フォルダ名").InnerText
                                                        kasen_h2(page_n).Rows(row2_n).Cells(7).Value = gazou_n & "\" & survey_n & "\"
                                                    End If
                                                End If
                                            End If
                                        End If
                                    End If
                                Next
                            End If
                        End If
                    Next

                    Dim 行数2_n As Integer = kasen_h2(page_n).Rows.Count

                    ' Height is 28 per row plus 25 for the header, so 4 rows give 137; width is
                    ' fixed at 850.
                    kasen_h2(page_n).Height = 28 * 行数2_n + 25
                    kasen_h2(page_n).Width = 850

                    ' A page with no matching entries hides its detail grid, but the grid is still
                    ' added to kasen_p and the header grid stays visible.
                    If 行数2_n = 0 Then
                        kasen_h2(page_n).Visible = False
                    Else
                    End If

                    ' Odd page indices get yellow headers on both grids of the page, so from page
                    ' 0 the pages alternate AliceBlue, Yellow, AliceBlue.
                    If page_n Mod 2 = 1 Then
                        kasen_h2(page_n).ColumnHeadersDefaultCellStyle.BackColor = Color.Yellow
                        kasen_h(page_n).ColumnHeadersDefaultCellStyle.BackColor = Color.Yellow
                    End If

                    ' Every detail grid, including the その他 grid wired at the end, shares these
                    ' three handler methods.
                    AddHandler kasen_h2(page_n).CellPainting, AddressOf kasen_h2_CellPainting
                    AddHandler kasen_h2(page_n).CellClick, AddressOf kasen_h2_CellClick
                    AddHandler kasen_h2(page_n).CellMouseClick, AddressOf kasen_h2_CellMouseClick

                    ' The detail grid is added right after its header grid, so each page's pair
                    ' stays adjacent in kasen_p. page_n moves on only after both grids are fully
                    ' built and added.
                    kasen_p.Controls.Add(kasen_h2(page_n))
                    page_n = page_n + 1
                End If
            Next

            ' koth_n records whether any OTHRS entry was found; it alone decides whether the その他
            ' label and grid become visible.
            Dim koth_n As Boolean = False

            ' The その他 grid takes slot page_n, one past the last page grid, or slot 0 when no page
            ' was built. It starts hidden, has a larger bottom margin, and reuses the detail
            ' column layout.
            kasen_h2(page_n) = New DataGridView
            With kasen_h2(page_n)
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

            Dim s_7_col_n_k As New DataGridViewTextBoxColumn
            With s_7_col_n_k
                .Name = "測量成果名"
                .Width = 130
                .DefaultCellStyle.SelectionBackColor = Color.White
                .DefaultCellStyle.SelectionForeColor = Color.Black
                .SortMode = DataGridViewColumnSortMode.NotSortable
                .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            End With
            kasen_h2(page_n).Columns.Add(s_7_col_n_k)

            Dim fn_n_k As New DataGridViewLinkColumn
            With fn_n_k
                .Name = "成果ファイル名"
                .Width = 120
                .SortMode = DataGridViewColumnSortMode.NotSortable
                .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                .DefaultCellStyle.SelectionBackColor = Color.White
                .DefaultCellStyle.SelectionForeColor = Color.Black
            End With
            kasen_h2(page_n).Columns.Add(fn_n_k)

            Dim s7_col_n_k As New DataGridViewTextBoxColumn
            With s7_col_n_k
                .Name = "副題"
                .Width = 150
                .DefaultCellStyle.SelectionBackColor = Color.White
                .DefaultCellStyle.SelectionForeColor = Color.Black
                .SortMode = DataGridViewColumnSortMode.NotSortable
                .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            End With
            kasen_h2(page_n).Columns.Add(s7_col_n_k)

            Dim m14_n_k As New DataGridViewTextBoxColumn
            With m14_n_k
                .Name = "成果区分"
                .Width = 85
                .DefaultCellStyle.SelectionBackColor = Color.White
                .DefaultCellStyle.SelectionForeColor = Color.Black
                .SortMode = DataGridViewColumnSortMode.NotSortable
                .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            End With
            kasen_h2(page_n).Columns.Add(m14_n_k)

            Dim m4_n_k As New DataGridViewTextBoxColumn
            With m4_n_k
                .Name = "ファイル形式"
                .Width = 80
                .DefaultCellStyle.SelectionBackColor = Color.White
                .DefaultCellStyle.SelectionForeColor = Color.Black
                .SortMode = DataGridViewColumnSortMode.NotSortable
                .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
            End With
            kasen_h2(page_n).Columns.Add(m4_n_k)

            Dim m11_n_k As New DataGridViewTextBoxColumn
            With m11_n_k
                .Name = "作成ソフトウェア"
                .Width = 100
                .DefaultCellStyle.SelectionBackColor = Color.White
                .DefaultCellStyle.SelectionForeColor = Color.Black
                .SortMode = DataGridViewColumnSortMode.NotSortable
                .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            End With
            kasen_h2(page_n).Columns.Add(m11_n_k)

            Dim m9_n_k As New DataGridViewTextBoxColumn
            With m9_n_k
                .Name = "レコードフォーマット"
                .Width = 100
                .DefaultCellStyle.SelectionBackColor = Color.White
                .DefaultCellStyle.SelectionForeColor = Color.Black
                .SortMode = DataGridViewColumnSortMode.NotSortable
                .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            End With
            kasen_h2(page_n).Columns.Add(m9_n_k)

            Dim p_f_col_n_k As New DataGridViewTextBoxColumn
            With p_f_col_n_k
                .Name = "ファイルパス"
                .Visible = False
            End With
            kasen_h2(page_n).Columns.Add(p_f_col_n_k)

            ' koth_l is created hidden and added before the その他 grid, so it precedes that grid in
            ' kasen_p.
            koth_l = New Label
            With koth_l
                .Size = New Size(200, 40)
                .Text = "その他データ"
                .Font = New Font(10, 10)
                .Dock = DockStyle.Left
                .TextAlign = ContentAlignment.MiddleCenter
                .Visible = False
            End With

            kasen_p.Controls.Add(koth_l)

            ' Unlike the page loop, this scan ignores 測量細区分フォルダ名 and takes every OTHRS entry from
            ' the whole of SURV_KSN.XML, in file order.
            For md = 0 To rowcount_n - 1
                ' Like the field reads below, this checks the Count of 測量成果区分フォルダ名 first. An
                ' entry lacking it is not treated as OTHRS.
                If surv_f_n(md).SelectNodes("測量成果区分フォルダ名").Count > 0 AndAlso surv_f_n(md).SelectSingleNode("測量成果区分フォルダ名").InnerText = "OTHRS" Then

                    ' Setting koth_n here means that even a single OTHRS entry with no file
                    ' information reveals the section.
                    kasen_h2(page_n).Rows.Add()
                    koth_n = True
                    Dim row3_n As Integer = kasen_h2(page_n).Rows.Count - 1
                    If surv_f_n(md).SelectNodes("測量成果名称").Count = 0 Then
                        kasen_h2(page_n).Rows(row3_n).Cells(0).Value = "-"
                    Else
                        If surv_f_n(md).SelectSingleNode("測量成果名称").InnerText = "" Then
                            kasen_h2(page_n).Rows(row3_n).Cells(0).Value = "-"
                        Else
                            kasen_h2(page_n).Rows(row3_n).Cells(0).Value = surv_f_n(md).SelectSingleNode("測量成果名称").InnerText
                        End If
                    End If

                    ' The condition above guarantees a non-empty OTHRS code, so this chain always
                    ' ends at その他データ; its other branches are not reached from this loop.
                    If surv_f_n(md).SelectNodes("測量成果区分フォルダ名").Count = 0 Then
                        kasen_h2(page_n).Rows(row3_n).Cells(3).Value = "-"
                    Else
                        If surv_f_n(md).SelectSingleNode("測量成果区分フォルダ名").InnerText = "" Then
                            kasen_h2(page_n).Rows(row3_n).Cells(3).Value = "-"
                        Else
                            If surv_f_n(md).SelectSingleNode("測量成果区分フォルダ名").InnerText = "WORK" Then
                                kasen_h2(page_n).Rows(row3_n).Cells(3).Value = "測量記録"
                            Else
                                If surv_f_n(md).SelectSingleNode("測量成果区分フォルダ名").InnerText = "DATA" Then
                                    kasen_h2(page_n).Rows(row3_n).Cells(3).Value = "測量成果"
                                Else
                                    If surv_f_n(md).SelectSingleNode("測量成果区分フォルダ名").InnerText = "OTHRS" Then
                                        kasen_h2(page_n).Rows(row3_n).Cells(3).Value = "その他データ"
                                    Else
                                        kasen_h2(page_n).Rows(row3_n).Cells(3).Value = surv_f_n(md).SelectSingleNode("測量成果区分フォルダ名").InnerText
                                    End If
                                End If
                            End If
                        End If
                    End If

                    If surv_f_n(md).SelectNodes("測量成果ファイル形式").Count = 0 Then
                        kasen_h2(page_n).Rows(row3_n).Cells(4).Value = "-"
                    Else
                        If surv_f_n(md).SelectSingleNode("測量成果ファイル形式").InnerText = "" Then
                            kasen_h2(page_n).Rows(row3_n).Cells(4).Value = "-"
                        Else
                            kasen_h2(page_n).Rows(row3_n).Cells(4).Value = surv_f_n(md).SelectSingleNode("測量成果ファイル形式").InnerText
                        End If

                    End If

                    If surv_f_n(md).SelectNodes("測量成果作成ソフトウェア名").Count = 0 Then
                        kasen_h2(page_n).Rows(row3_n).Cells(5).Value = "-"

                    Else
                        If surv_f_n(md).SelectSingleNode("測量成果作成ソフトウェア名").InnerText = "" Then
                            kasen_h2(page_n).Rows(row3_n).Cells(5).Value = "-"
                        Else
                            kasen_h2(page_n).Rows(row3_n).Cells(5).Value = surv_f_n(md).SelectSingleNode("測量成果作成ソフトウェア名").InnerText
                        End If
                    End If

                    If surv_f_n(md).SelectNodes("測量成果レコードフォーマット").Count = 0 Then
                        kasen_h2(page_n).Rows(row3_n).Cells(6).Value = "-"
                    Else
                        If surv_f_n(md).SelectSingleNode("測量成果レコードフォーマット").InnerText = "" Then
                            kasen_h2(page_n).Rows(row3_n).Cells(6).Value = "-"
                        Else
                            kasen_h2(page_n).Rows(row3_n).Cells(6).Value = surv_f_n(md).SelectSingleNode("測量成果レコードフォーマット").InnerText
                        End If
                    End If

                    '   測量ファイル情報の取得
                    Dim h_naisetsu As Integer = surv_f_n(md).SelectNodes("成果ファイル情報").Count
                    ' As in the page loop, an entry with no 成果ファイル情報 keeps one row with "-" for
                    ' file name and subtitle and an empty path.
                    If h_naisetsu = 0 Then
                        kasen_h2(page_n).Rows(row3_n).Cells(1).Value = "-"
                        kasen_h2(page_n).Rows(row3_n).Cells(2).Value = "-"
                    End If


                    Dim gazou_n As String
                    Dim survey_n As String

                    For k = 0 To h_naisetsu - 1
                        If k = 0 Then
                            If surv_f_n(md).SelectNodes("成果ファイル情報").Item(k).SelectNodes("測量成果ファイル名").Count = 0 Then
                                kasen_h2(page_n).Rows(row3_n).Cells(1).Value = "-"
                            Else
                                If surv_f_n(md).SelectNodes("成果ファイル情報").Item(k).SelectSingleNode("測量成果ファイル名").InnerText = "" Then
                                    kasen_h2(page_n).Rows(row3_n).Cells(1).Value = "-"
                                Else
                                    kasen_h2(page_n).Rows(row3_n).Cells(1).Value = surv_f_n(md).SelectNodes("成果ファイル情報").Item(k).SelectSingleNode("測量成果ファイル名").InnerText
                                End If
                            End If
                            If surv_f_n(md).SelectNodes("成果ファイル情報").Item(k).SelectNodes("測量成果ファイル名副題").Count = 0 Then
                                kasen_h2(page_n).Rows(row3_n).Cells(2).Value = "-"
                            Else
                                If surv_f_n(md).SelectNodes("成果ファイル情報").Item(k).SelectSingleNode("測量成果ファイル名副題").InnerText = "" Then
                                    kasen_h2(page_n).Rows(row3_n).Cells(2).Value = "-"
                                Else
                                    kasen_h2(page_n).Rows(row3_n).Cells(2).Value = surv_f_n(md).SelectNodes("成果ファイル情報").Item(k).SelectSingleNode("測量成果ファイル名副題").InnerText
                                End If
                            End If
                            ' Because the 区分 here is OTHRS, the path is "OTHRS\", with the 細区分
                            ' folder and a backslash appended when that folder is present and
                            ' non-empty, for example "OTHRS\SUB\".
                            If surv_f_n(md).SelectNodes("測量成果区分フォルダ名").Count = 0 Then
                                kasen_h2(page_n).Rows(row3_n).Cells(7).Value = ""

                            Else
                                If surv_f_n(md).SelectSingleNode("測量成果区分フォルダ名").InnerText = "" Then
                                    kasen_h2(page_n).Rows(row3_n).Cells(7).Value = ""
                                Else
                                    gazou_n = surv_f_n(md).SelectSingleNode("測量成果区分フォルダ名").InnerText
                                    If surv_f_n(md).SelectNodes("測量細区分フォルダ名").Count = 0 Then
                                        kasen_h2(page_n).Rows(row3_n).Cells(7).Value = gazou_n & "\"
                                    Else
                                        If surv_f_n(md).SelectSingleNode("測量細区分フォルダ名").InnerText = "" Then
                                            kasen_h2(page_n).Rows(row3_n).Cells(7).Value = gazou_n & "\"
                                        Else
                                            survey_n = surv_f_n(md).SelectSingleNode("測量細区分フォルダ名").InnerText
                                            kasen_h2(page_n).Rows(row3_n).Cells(7).Value = gazou_n & "\" & survey_n & "\"
                                        End If
                                    End If
                                End If
                            End If

                        Else

                            ' Further files of an OTHRS entry add file-only rows, exactly as in
                            ' the page grids.
                            kasen_h2(page_n).Rows.Add()
                            Dim row2_n As Integer = kasen_h2(page_n).Rows.Count - 1
                            If surv_f_n(md).SelectNodes("成果ファイル情報").Item(k).SelectNodes("測量成果ファイル名").Count = 0 Then
                                kasen_h2(page_n).Rows(row2_n).Cells(1).Value = "-"
                            Else
                                If surv_f_n(md).SelectNodes("成果ファイル情報").Item(k).SelectSingleNode("測量成果ファイル名").InnerText = "" Then
                                    kasen_h2(page_n).Rows(row2_n).Cells(1).Value = "-"
                                Else
                                    kasen_h2(page_n).Rows(row2_n).Cells(1).Value = surv_f_n(md).SelectNodes("成果ファイル情報").Item(k).SelectSingleNode("測量成果ファイル名").InnerText
                                End If
                            End If

                            If surv_f_n(md).SelectNodes("成果ファイル情報").Item(k).SelectNodes("測量成果ファイル名副題").Count = 0 Then
                                kasen_h2(page_n).Rows(row2_n).Cells(2).Value = "-"
                            Else
                                If surv_f_n(md).SelectNodes("成果ファイル情報").Item(k).SelectSingleNode("測量成果ファイル名副題").InnerText = "" Then
                                    kasen_h2(page_n).Rows(row2_n).Cells(2).Value = "-"
                                Else
                                    kasen_h2(page_n).Rows(row2_n).Cells(2).Value = surv_f_n(md).SelectNodes("成果ファイル情報").Item(k).SelectSingleNode("測量成果ファイル名副題").InnerText
                                End If
                            End If

                            If surv_f_n(md).SelectNodes("測量成果区分フォルダ名").Count = 0 Then
                                kasen_h2(page_n).Rows(row2_n).Cells(7).Value = ""
                            Else
                                If surv_f_n(md).SelectSingleNode("測量成果区分フォルダ名").InnerText = "" Then
                                    kasen_h2(page_n).Rows(row2_n).Cells(7).Value = ""
                                Else
                                    gazou_n = surv_f_n(md).SelectSingleNode("測量成果区分フォルダ名").InnerText
                                    If surv_f_n(md).SelectNodes("測量細区分フォルダ名").Count = 0 Then
                                        kasen_h2(page_n).Rows(row2_n).Cells(7).Value = gazou_n & "\"
                                    Else
                                        If surv_f_n(md).SelectSingleNode("測量細区分フォルダ名").InnerText = "" Then
                                            kasen_h2(page_n).Rows(row2_n).Cells(7).Value = gazou_n & "\"
                                        Else
                                            survey_n = surv_f_n(md).SelectSingleNode("測量細区分フォルダ名").InnerText
                                            kasen_h2(page_n).Rows(row2_n).Cells(7).Value = gazou_n & "\" & survey_n & "\"
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    Next

                End If
            Next
            Dim 行数2_x As Integer = kasen_h2(page_n).Rows.Count

            ' Same sizing rule as the page grids, 28 per row plus 25, but 900 wide; with no OTHRS
            ' rows the height is 25 and the grid stays hidden.
            kasen_h2(page_n).Height = 28 * 行数2_x + 25
            kasen_h2(page_n).Width = 900

            ' Label and grid are shown together or not at all, based only on whether an OTHRS row
            ' was added.
            If koth_n = True Then

                koth_l.Visible = True
                kasen_h2(page_n).Visible = True
            Else
            End If
        End If
        ' The その他 grid gets the same handlers as the page detail grids and is added after koth_l,
        ' which makes it the last control this method adds to kasen_p.
        AddHandler kasen_h2(page_n).CellPainting, AddressOf kasen_h2_CellPainting
        AddHandler kasen_h2(page_n).CellClick, AddressOf kasen_h2_CellClick
        AddHandler kasen_h2(page_n).CellMouseClick, AddressOf kasen_h2_CellMouseClick
        kasen_p.Controls.Add(kasen_h2(page_n))

    End Sub
End Class
