' Builds the applied-survey (応用測量) section of the oyo_p panel from two XML documents: the survey
' file in survfile and SURV_OYO.XML. Each 測量情報 element whose 測量区分 is 応用測量 gets a pair of read-only
' grids. The one-row info grid goes into ouyou_h, and a results grid in ouyou_h2 lists the 測量成果情報
' entries whose sub-division folder matches the tail of that survey's folder path. After the loop,
' one extra ouyou_h2 slot holds a grid of every OTHRS result, shown with its label only when at
' least one such row exists. The survey grids are built only when SURV_OYO.XML exists, and both
' arrays are replaced on each call.
Imports System.IO

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    '応用測量成果
    Public Sub ouyou()

        ' k is the next free slot in ouyou_h and ouyou_h2. It advances only when a 応用測量 survey
        ' gets its grids, so after the survey loop it points at the slot kept for the other-data
        ' grid.
        Dim k As Integer
        Dim i As Integer, j As Integer

        ' The title label is created and added before any file is read, so it appears even when
        ' SURV_OYO.XML is missing and no grids follow.
        ouyou_l = New Label
        With ouyou_l
            .Size = New System.Drawing.Size(480, 50)
            .Text = "応用測量"
            .Font = New Font(15, 15)
            .Dock = System.Windows.Forms.DockStyle.Fill
            .TextAlign = ContentAlignment.MiddleCenter
        End With
        ' Controls go into oyo_p in this order: the title, then the info grid and results grid for
        ' each survey, then the other-data label and grid.
        oyo_p.Controls.Add(ouyou_l)

        'XMLファイル読み込み
        Dim x As New Xml.XmlDocument

        ' The survey document supplies the 測量情報 elements, and later the 測量区域名 lookup. It is loaded
        ' before the existence check on SURV_OYO.XML, so a failure here happens even when no grids
        ' would be built.
        x.Load(survfile)

        ' All 測量情報 elements anywhere in the survey document, in document order. Index i into this
        ' list is what the hidden ノード cell records.
        Dim node5 As Xml.XmlNodeList = x.GetElementsByTagName("測量情報")

        'XMLファイル（SURV_OYO.XML）読み込み
        Dim strFile As String
        'SURVEY.XMLファイルのある場所が異なる場合に分岐
        If Dir(openfile) = "SURVEY.XML" Then
            ' If openfile names an existing file called SURVEY.XML, Dir returns that bare name and
            ' root is taken to hold OTHRSOYO directly. Any other result, including an empty string
            ' for a missing file, falls to the SURVEY subfolder layout.
            strFile = root & "\OTHRSOYO\SURV_OYO.XML"
        Else
            strFile = root & "\SURVEY\OTHRSOYO\SURV_OYO.XML"
        End If

        ' Everything down to the matching End If runs only when SURV_OYO.XML is present. Without
        ' it the panel shows just the title label.
        If System.IO.File.Exists(strFile) = True Then
            Dim y As New Xml.XmlDocument
            y.Load(strFile)
            ' Every 測量成果情報 result entry in SURV_OYO.XML. Each survey's results grid and the
            ' other-data grid are filled by scanning this whole list.
            Dim node As Xml.XmlNodeList = y.GetElementsByTagName("測量成果情報")
            Dim node2 As Xml.XmlNodeList = y.GetElementsByTagName("その他")

            ' Both counts are taken once and used as loop bounds. The lists come from documents
            ' already loaded, and this method does not change them.
            Dim noden As Integer = node.Count
            Dim node5n As Integer = node5.Count
            ' Counts 測量区分 elements anywhere whose text is exactly 応用測量. A VB array declared with
            ' bound n has n+1 slots, so sokuryou = 2 gives indexes 0, 1 and 2: one per applied
            ' survey plus the last slot for the other-data grid.
            Dim sokuryou As Integer = x.SelectNodes("//測量区分[text()='応用測量']").Count
            ouyou_h = New DataGridView(sokuryou) {}         '測量情報
            ouyou_h2 = New DataGridView(sokuryou) {}       '測量成果情報
            k = 0

            For i = 0 To node5n - 1
                ' Only the first 測量区分 child of each 測量情報 decides whether it is an applied survey.
                ' Every other category is skipped without using a slot.
                If node5(i).SelectNodes("測量区分").Item(0).InnerText = "応用測量" Then

                    ouyou_h(k) = New DataGridView
                    With ouyou_h(k)
                        ' No automatic columns are generated. The five columns below are added by
                        ' hand, and data code refers to them by position 0 to 4.
                        .ColumnCount = 0
                        .ColumnHeadersVisible = True

                        'ヘッドの設定
                        .ColumnHeadersDefaultCellStyle.BackColor = Color.AliceBlue
                        .ColumnHeadersDefaultCellStyle.SelectionBackColor = Color.AliceBlue
                        .ColumnHeadersDefaultCellStyle.SelectionForeColor = Color.Black
                        .ColumnHeadersBorderStyle = DataGridViewHeaderBorderStyle.Single
                        .ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.DisableResizing

                        'セルの設定
                        .RowTemplate.Height = 30
                        .RowHeadersVisible = False
                        .BackgroundColor = Color.LightYellow
                        .BorderStyle = BorderStyle.None
                        .GridColor = Color.Black

                        '機能の設定
                        .AllowUserToAddRows = False
                        ' With adding disabled there is no placeholder new row, so Rows.Count
                        ' equals the number of data rows. The height calculation below depends on
                        ' that.
                        .AllowUserToDeleteRows = False
                        .AllowUserToResizeColumns = True
                        .AllowUserToResizeRows = False
                        .ReadOnly = True

                        .Dock = DockStyle.Fill
                        ' Clearing the current cell avoids a highlighted first cell, and the white
                        ' selection colours on the columns keep selected cells looking unselected.
                        .CurrentCell = Nothing
                        .Margin = New Padding(20, 10, 10, 0)
                        .RowsDefaultCellStyle.Padding = New Padding(8, 3, 8, 3)
                        .ScrollBars = System.Windows.Forms.ScrollBars.Both
                        .ColumnHeadersDefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
                        ' Copying from the grid puts only the cell values on the clipboard,
                        ' without the column header text.
                        .ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
                    End With

                    ' Column order for the info grid: 0 sub-division (測量細区分), 1 area number and
                    ' name, 2 map level, 3 hidden source index, 4 detail button.
                    Dim c1_1 As New DataGridViewTextBoxColumn
                    With c1_1
                        .Name = "測量細区分"
                        .SortMode = DataGridViewColumnSortMode.NotSortable
                        .Width = 100
                        .DefaultCellStyle.SelectionBackColor = Color.White
                        .DefaultCellStyle.SelectionForeColor = Color.Black
                    End With
                    ouyou_h(k).Columns.Add(c1_1)

                    Dim c5_1 As New DataGridViewTextBoxColumn
                    With c5_1
                        .Name = "場所情報"
                        .Width = 150
                        .SortMode = DataGridViewColumnSortMode.NotSortable

                        .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                        .DefaultCellStyle.SelectionBackColor = Color.White
                        .DefaultCellStyle.SelectionForeColor = Color.Black
                        .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft

                    End With
                    ouyou_h(k).Columns.Add(c5_1)

                    Dim c9_1 As New DataGridViewTextBoxColumn
                    With c9_1
                        .Name = "等級精度"
                        .Width = 160
                        .SortMode = DataGridViewColumnSortMode.NotSortable

                        .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                        .DefaultCellStyle.SelectionBackColor = Color.White
                        .DefaultCellStyle.SelectionForeColor = Color.Black
                        .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft

                    End With
                    ouyou_h(k).Columns.Add(c9_1)


                    ' This column is hidden and holds the position of the source 測量情報 element in
                    ' node5. It is data for code working on the grid, not for display.
                    Dim cn_1 As New DataGridViewTextBoxColumn
                    With cn_1
                        .Name = "ノード"
                        .Visible = False
                    End With
                    ouyou_h(k).Columns.Add(cn_1)

                    ' With UseColumnTextForButtonValue set, every button cell shows the column's
                    ' Text instead of the cell value, so no value is written for column 4.
                    Dim cb_1 As New DataGridViewButtonColumn
                    With cb_1
                        .Name = "測量情報詳細"
                        .UseColumnTextForButtonValue = True     'ボタンの名前
                        .Text = "詳細情報"                      '先に行っておかないと最初のカラムが見えない
                        .Width = 85
                        .DefaultCellStyle.SelectionBackColor = Color.White
                        .DefaultCellStyle.SelectionForeColor = Color.Black
                    End With
                    ouyou_h(k).Columns.Add(cb_1)

                    With ouyou_h(k)
                        ' The info grid always has exactly one row, and each cell is written by
                        ' index into row 0.
                        .Rows.Add()
                        'データを追加
                        If node5(i).SelectNodes("測量細区分").Count = 0 Then
                            ' For this grid, a missing child element shows "-". An element that
                            ' exists but is empty is written as its empty text.
                            .Rows(0).Cells(0).Value = "-"
                        Else
                            .Rows(0).Cells(0).Value = node5(i).SelectSingleNode("測量細区分").InnerText
                        End If

                        If node5(i).SelectNodes("測量区域No").Count = 0 Then
                            .Rows(0).Cells(1).Value = "-"
                        Else
                            ' row holds the area number as text. It is matched against 測量区域番号
                            ' anywhere in the survey document to find the sibling 測量区域名.
                            Dim row As String = node5(i).SelectSingleNode("測量区域No").InnerText

                            ' A match must have a text node. A 測量区域名 that is present but empty
                            ' gives a count of 0 here, so the cell shows the number alone.
                            If x.SelectNodes("//測量区域名[../測量区域番号/text()='" & row & "']/text()").Count = 0 Then
                                .Rows(0).Cells(1).Value = node5(i).SelectSingleNode("測量区域No").InnerText
                            Else
                                ' For example, area number "2" with name "North" is displayed as
                                ' "2 ：North". When several areas share the number, the first match
                                ' in document order supplies the name.
                                Dim sokuryouname As String = x.SelectSingleNode("//測量区域名[../測量区域番号/text()='" & row & "']/text()").Value

                                ' If the selected text node has no value, the number is shown
                                ' alone, just as when no name is found.
                                If sokuryouname Is Nothing Then
                                    .Rows(0).Cells(1).Value = node5(i).SelectSingleNode("測量区域No").InnerText
                                Else
                                    .Rows(0).Cells(1).Value = node5(i).SelectSingleNode("測量区域No").InnerText & " ：" & sokuryouname
                                End If
                            End If
                        End If

                        ' The grade cell needs both 等級精度 and its 地図情報レベル child. If either is
                        ' missing, it shows "-".
                        If node5(i).SelectNodes("等級精度").Count = 0 Then
                            .Rows(0).Cells(2).Value = "-"
                        Else
                            If node5(i).SelectNodes("等級精度/地図情報レベル").Count = 0 Then
                                .Rows(0).Cells(2).Value = "-"
                            Else
                                ' Level "99" is shown as 未確定 (undetermined). Any other value is
                                ' shown as a scale fraction, so "500" becomes "1/500".
                                If node5(i).SelectNodes("等級精度/地図情報レベル").Item(0).InnerText = "99" Then
                                    .Rows(0).Cells(2).Value = "未確定"
                                Else
                                    .Rows(0).Cells(2).Value = "1/" & node5(i).SelectNodes("等級精度/地図情報レベル").Item(0).InnerText
                                End If
                            End If
                        End If


                        ' i is the position among all 測量情報 elements, not among applied ones. If
                        ' element 0 is another category and element 1 is 応用測量, then k is 0 but
                        ' this cell holds 1.
                        .Rows(0).Cells(3).Value = i

                    End With


                    ' Every info grid shares the same two handler methods. Each event's sender
                    ' identifies which grid was painted or clicked.
                    AddHandler ouyou_h(k).CellPainting, New DataGridViewCellPaintingEventHandler(AddressOf ouyou_h_CellPainting)
                    AddHandler ouyou_h(k).CellClick, New DataGridViewCellEventHandler(AddressOf ouyou_h_CellClick)
                    ' One row at template height 30 plus 30 for the header gives a fixed height of
                    ' 60 pixels. The grid is sized to show all rows without scrolling.
                    Dim oyogano As Integer = ouyou_h(k).Rows.Count
                    ouyou_h(k).Height = 30 * oyogano + 30
                    ' The info grid is added before its results grid, so each survey's pair sits
                    ' together in the panel.
                    oyo_p.Controls.Add(ouyou_h(k))


                    ' Each results grid lists the files of one survey. Its row template is shorter
                    ' than the info grid's, 25 instead of 30.
                    ouyou_h2(k) = New DataGridView
                    With ouyou_h2(k)
                        .ColumnCount = 0
                        .ColumnHeadersVisible = True

                        'ヘッドの設定
                        .ColumnHeadersDefaultCellStyle.BackColor = Color.AliceBlue
                        .ColumnHeadersDefaultCellStyle.SelectionBackColor = Color.AliceBlue
                        .ColumnHeadersDefaultCellStyle.SelectionForeColor = Color.Black
                        .ColumnHeadersBorderStyle = DataGridViewHeaderBorderStyle.Single
                        .ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.DisableResizing

                        'セルの設定
                        .RowTemplate.Height = 25
                        .RowHeadersVisible = False
                        .BackgroundColor = Color.LightYellow
                        .BorderStyle = BorderStyle.None
                        .GridColor = Color.Black

                        '機能の設定
                        .AllowUserToAddRows = False
                        .AllowUserToDeleteRows = False
                        .AllowUserToResizeColumns = True
                        .AllowUserToResizeRows = False
                        .ReadOnly = True

                        .Dock = DockStyle.Fill
                        .CurrentCell = Nothing
                        ' The margins mirror the info grid's: 10 top and 0 bottom there, 0 top and
                        ' 10 bottom here, which keeps the pair close together.
                        .Margin = New Padding(20, 0, 10, 10)
                        .RowsDefaultCellStyle.Padding = New Padding(8, 3, 8, 3)
                        .ScrollBars = System.Windows.Forms.ScrollBars.Both
                        .ColumnHeadersDefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
                        .ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
                    End With

                    ' Column order for every results grid: 0 result name, 1 file name link, 2
                    ' subtitle, 3 category label, 4 file format, 5 software, 6 record format, 7
                    ' hidden folder path.
                    Dim c2_2 As New DataGridViewTextBoxColumn
                    With c2_2
                        .Name = "測量成果名"
                        .Width = 130
                        .DefaultCellStyle.SelectionBackColor = Color.White
                        .DefaultCellStyle.SelectionForeColor = Color.Black
                        .SortMode = DataGridViewColumnSortMode.NotSortable
                        .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight

                    End With
                    ouyou_h2(k).Columns.Add(c2_2)


                    ' File names render as links. The CellClick and CellMouseClick handlers
                    ' attached further down receive clicks on these cells.
                    Dim c2_9 As New DataGridViewLinkColumn
                    With c2_9
                        .Name = "成果ファイル名"
                        .Width = 120
                        .SortMode = DataGridViewColumnSortMode.NotSortable
                        .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                        .DefaultCellStyle.SelectionBackColor = Color.White
                        .DefaultCellStyle.SelectionForeColor = Color.Black
                    End With
                    ouyou_h2(k).Columns.Add(c2_9)

                    Dim c2_5 As New DataGridViewTextBoxColumn
                    With c2_5
                        .Name = "副題"
                        .Width = 150
                        .DefaultCellStyle.SelectionBackColor = Color.White
                        .DefaultCellStyle.SelectionForeColor = Color.Black
                        .SortMode = DataGridViewColumnSortMode.NotSortable
                        .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight

                    End With
                    ouyou_h2(k).Columns.Add(c2_5)

                    Dim c4_2 As New DataGridViewTextBoxColumn
                    With c4_2
                        .Name = "成果区分"
                        .Width = 85
                        .DefaultCellStyle.SelectionBackColor = Color.White
                        .DefaultCellStyle.SelectionForeColor = Color.Black
                        .SortMode = DataGridViewColumnSortMode.NotSortable
                        .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                    End With
                    ouyou_h2(k).Columns.Add(c4_2)

                    Dim c6_2 As New DataGridViewTextBoxColumn
                    With c6_2
                        .Name = "ファイル形式"
                        .Width = 80
                        .DefaultCellStyle.SelectionBackColor = Color.White
                        .DefaultCellStyle.SelectionForeColor = Color.Black
                        .SortMode = DataGridViewColumnSortMode.NotSortable
                        .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
                    End With
                    ouyou_h2(k).Columns.Add(c6_2)


                    Dim c7_3 As New DataGridViewTextBoxColumn
                    With c7_3
                        .Name = "作成ソフトウェア"
                        .Width = 100
                        .DefaultCellStyle.SelectionBackColor = Color.White
                        .DefaultCellStyle.SelectionForeColor = Color.Black
                        .SortMode = DataGridViewColumnSortMode.NotSortable
                        .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                    End With
                    ouyou_h2(k).Columns.Add(c7_3)


                    Dim c8_2 As New DataGridViewTextBoxColumn
                    With c8_2
                        .Name = "レコードフォーマット"
                        .Width = 100
                        .DefaultCellStyle.SelectionBackColor = Color.White
                        .DefaultCellStyle.SelectionForeColor = Color.Black
                        .SortMode = DataGridViewColumnSortMode.NotSortable
                        .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                    End With
                    ouyou_h2(k).Columns.Add(c8_2)


                    ' Column 7 is hidden and holds a relative folder such as "DATA\" or
                    ' "DATA\ABC\". It is kept with each file row and is never displayed.
                    Dim c11_1 As New DataGridViewTextBoxColumn
                    With c11_1
                        .Name = "ファイルパス"
                        .Visible = False
                    End With
                    ouyou_h2(k).Columns.Add(c11_1)

                    ' sokusei is the survey's folder path with its first 21 characters dropped, so
                    ' a 24-character path leaves its last 3 characters. Mid returns an empty
                    ' string when the path is 21 characters or shorter.
                    Dim sokusei As String
                    If node5(i).SelectNodes("測量記録フォルダパス名").Count = 0 Then
                        ' 測量記録フォルダパス名 takes priority. 測量成果フォルダパス名 is used only when the record
                        ' path element is absent.
                        sokusei = Mid(node5(i).SelectSingleNode("測量成果フォルダパス名").InnerText, 22)
                    Else
                        sokusei = Mid(node5(i).SelectSingleNode("測量記録フォルダパス名").InnerText, 22)
                    End If

                    ' Every result entry is checked against every applied survey, so one entry can
                    ' appear in several survey grids if their folder tails are equal.
                    For j = 0 To noden - 1
                        Dim sokuryouhokano As Integer
                        ' Results with no 測量細区分フォルダ名 child never join a survey's grid.
                        If node(j).SelectNodes("測量細区分フォルダ名").Count = 0 Then
                            '空白
                        Else
                            Dim sokuryouhoka As String = node(j).SelectSingleNode("測量細区分フォルダ名").InnerText

                            ' This exact text match links a result to the survey: the result's
                            ' sub-division folder name must equal what remains of the survey's
                            ' path.
                            If sokusei = sokuryouhoka Then

                                '行の作成
                                ouyou_h2(k).Rows.Add()
                                ' Count - 1 is the index of the row just added. This holds only
                                ' because AllowUserToAddRows is False, so no blank new row trails
                                ' the data.
                                Dim row As Integer = ouyou_h2(k).Rows.Count - 1
                                ' Unlike the info grid, the results grids show "-" both for a
                                ' missing element and for one with empty text.
                                If node(j).SelectNodes("測量成果名称").Count = 0 Then
                                    ouyou_h2(k).Rows(row).Cells(0).Value = "-"
                                Else
                                    If node(j).SelectSingleNode("測量成果名称").InnerText = "" Then
                                        ouyou_h2(k).Rows(row).Cells(0).Value = "-"
                                    Else
                                        ouyou_h2(k).Rows(row).Cells(0).Value = node(j).SelectSingleNode("測量成果名称").InnerText
                                    End If
                                End If


                                ' Cell 3 translates the folder codes WORK, DATA and OTHRS into
                                ' 測量記録, 測量成果 and その他データ. Any other code is shown as written.
                                If node(j).SelectNodes("測量成果区分フォルダ名").Count = 0 Then
                                    ouyou_h2(k).Rows(row).Cells(3).Value = "-"
                                Else
                                    If node(j).SelectSingleNode("測量成果区分フォルダ名").InnerText = "" Then
                                        ouyou_h2(k).Rows(row).Cells(3).Value = "-"
                                    Else
                                        If node(j).SelectSingleNode("測量成果区分フォルダ名").InnerText = "WORK" Then
                                            ouyou_h2(k).Rows(row).Cells(3).Value = "測量記録"
                                        ElseIf node(j).SelectSingleNode("測量成果区分フォルダ名").InnerText = "DATA" Then
                                            ouyou_h2(k).Rows(row).Cells(3).Value = "測量成果"
                                        ElseIf node(j).SelectSingleNode("測量成果区分フォルダ名").InnerText = "OTHRS" Then
                                            ouyou_h2(k).Rows(row).Cells(3).Value = "その他データ"
                                        Else
                                            ouyou_h2(k).Rows(row).Cells(3).Value = node(j).SelectSingleNode("測量成果区分フォルダ名").InnerText
                                        End If
                                    End If
                                End If

                                ' The same missing-or-empty-to-dash rule applies to the format,
                                ' software and record-format cells 4, 5 and 6.
                                If node(j).SelectNodes("測量成果ファイル形式").Count = 0 Then
                                    ouyou_h2(k).Rows(row).Cells(4).Value = "-"
                                Else
                                    If node(j).SelectSingleNode("測量成果ファイル形式").InnerText = "" Then
                                        ouyou_h2(k).Rows(row).Cells(4).Value = "-"
                                    Else
                                        ouyou_h2(k).Rows(row).Cells(4).Value = node(j).SelectSingleNode("測量成果ファイル形式").InnerText
                                    End If
                                End If


                                If node(j).SelectNodes("測量成果作成ソフトウェア名").Count = 0 Then
                                    ouyou_h2(k).Rows(row).Cells(5).Value = "-"
                                Else
                                    If node(j).SelectSingleNode("測量成果作成ソフトウェア名").InnerText = "" Then
                                        ouyou_h2(k).Rows(row).Cells(5).Value = "-"
                                    Else
                                        ouyou_h2(k).Rows(row).Cells(5).Value = node(j).SelectSingleNode("測量成果作成ソフトウェア名").InnerText
                                    End If
                                End If


                                If node(j).SelectNodes("測量成果レコードフォーマット").Count = 0 Then
                                    ouyou_h2(k).Rows(row).Cells(6).Value = "-"
                                Else
                                    If node(j).SelectSingleNode("測量成果レコードフォーマット").InnerText = "" Then
                                        ouyou_h2(k).Rows(row).Cells(6).Value = "-"
                                    Else
                                        ouyou_h2(k).Rows(row).Cells(6).Value = node(j).SelectSingleNode("測量成果レコードフォーマット").InnerText
                                    End If
                                End If

                                ' Each 成果ファイル情報 child is one file of this result. The count
                                ' decides how many grid rows the result takes.
                                sokuryouhokano = node(j).SelectNodes("成果ファイル情報").Count

                                ' With no file entries, the row still appears with dashes for file
                                ' name and subtitle. Cell 7 is left unset, because the folder path
                                ' is written only inside the loop below.
                                If sokuryouhokano = 0 Then
                                    ouyou_h2(k).Rows(row).Cells(1).Value = "-"
                                    ouyou_h2(k).Rows(row).Cells(2).Value = "-"
                                End If
                                For p = 0 To sokuryouhokano - 1
                                    ' The first file fills the row already holding the result's
                                    ' details. Each later file adds its own row, so a result with
                                    ' 3 files takes 3 rows, and only the first shows name,
                                    ' category, format, software and record format.
                                    If p = 0 Then
                                        If node(j).SelectNodes("成果ファイル情報").Item(p).SelectNodes("測量成果ファイル名").Count = 0 Then
                                            ouyou_h2(k).Rows(row).Cells(1).Value = "-"
                                        Else
                                            If node(j).SelectNodes("成果ファイル情報").Item(p).SelectSingleNode("測量成果ファイル名").InnerText = "" Then
                                                ouyou_h2(k).Rows(row).Cells(1).Value = "-"
                                            Else
                                                ouyou_h2(k).Rows(row).Cells(1).Value = node(j).SelectNodes("成果ファイル情報").Item(p).SelectSingleNode("測量成果ファイル名").InnerText
                                            End If
                                        End If

                                        If node(j).SelectNodes("成果ファイル情報").Item(p).SelectNodes("測量成果ファイル名副題").Count = 0 Then
                                            ouyou_h2(k).Rows(row).Cells(2).Value = "-"
                                        Else
                                            If node(j).SelectNodes("成果ファイル情報").Item(p).SelectSingleNode("測量成果ファイル名副題").InnerText = "" Then
                                                ouyou_h2(k).Rows(row).Cells(2).Value = "-"
                                            Else
                                                ouyou_h2(k).Rows(row).Cells(2).Value = node(j).SelectNodes("成果ファイル情報").Item(p).SelectSingleNode("測量成果ファイル名副題").InnerText
                                            End If
                                        End If

                                        ' The folder path comes from the result, not the file, so
                                        ' every row of one result gets the same cell 7 value.
                                        If node(j).SelectNodes("測量成果区分フォルダ名").Count = 0 Then
                                            ouyou_h2(k).Rows(row).Cells(7).Value = ""
                                        Else
                                            If node(j).SelectSingleNode("測量成果区分フォルダ名").InnerText = "" Then
                                                ouyou_h2(k).Rows(row).Cells(7).Value = ""
                                            Else
                                                ' The category folder comes first and the
                                                ' sub-division folder is appended when present and
                                                ' non-empty. DATA with ABC gives "DATA\ABC\", and
                                                ' DATA alone gives "DATA\".
                                                Dim Sokuryouseikabunya As String = node(j).SelectSingleNode("測量成果区分フォルダ名").InnerText
                                                If node(j).SelectNodes("測量細区分フォルダ名").Count = 0 Then
                                                    ouyou_h2(k).Rows(row).Cells(7).Value = Sokuryouseikabunya & "\"
                                                Else
                                                    If node(j).SelectSingleNode("測量細区分フォルダ名").InnerText = "" Then
                                                        ouyou_h2(k).Rows(row).Cells(7).Value = Sokuryouseikabunya & "\"
                                                    Else
                                                        Dim saikubun As String = node(j).SelectSingleNode("測量細区分フォルダ名").InnerText
                                                        ouyou_h2(k).Rows(row).Cells(7).Value = Sokuryouseikabunya & "\" & saikubun & "\"
                                                    End If
                                                End If
                                            End If
                                        End If


                                    Else

                                        'ファイルパスの作成
                                        ouyou_h2(k).Rows.Add()
                                        ' A continuation row leaves cells 0 and 3 to 6 empty and
                                        ' fills only the file name, subtitle and hidden folder
                                        ' path.
                                        Dim rowhoka As Integer = ouyou_h2(k).Rows.Count - 1

                                        If node(j).SelectNodes("成果ファイル情報").Item(p).SelectNodes("測量成果ファイル名").Count = 0 Then
                                            ouyou_h2(k).Rows(rowhoka).Cells(1).Value = "-"
                                        Else
                                            If node(j).SelectNodes("成果ファイル情報").Item(p).SelectSingleNode("測量成果ファイル名").InnerText = "" Then
                                                ouyou_h2(k).Rows(rowhoka).Cells(1).Value = "-"
                                            Else
                                                ouyou_h2(k).Rows(rowhoka).Cells(1).Value = node(j).SelectNodes("成果ファイル情報").Item(p).SelectSingleNode("測量成果ファイル名").InnerText
                                            End If
                                        End If

                                        If node(j).SelectNodes("成果ファイル情報").Item(p).SelectNodes("測量成果ファイル名副題").Count = 0 Then
                                            ouyou_h2(k).Rows(rowhoka).Cells(2).Value = "-"
                                        Else
                                            If node(j).SelectNodes("成果ファイル情報").Item(p).SelectSingleNode("測量成果ファイル名副題").InnerText = "" Then
                                                ouyou_h2(k).Rows(rowhoka).Cells(2).Value = "-"
                                            Else
                                                ouyou_h2(k).Rows(rowhoka).Cells(2).Value = node(j).SelectNodes("成果ファイル情報").Item(p).SelectSingleNode("測量成果ファイル名副題").InnerText
                                            End If
                                        End If
                                        If node(j).SelectNodes("測量成果区分フォルダ名").Count = 0 Then
                                            ouyou_h2(k).Rows(rowhoka).Cells(7).Value = ""
                                        Else
                                            If node(j).SelectSingleNode("測量成果区分フォルダ名").InnerText = "" Then
                                                ouyou_h2(k).Rows(rowhoka).Cells(7).Value = ""
                                            Else
                                                Dim Sokuryouseikabunya As String = node(j).SelectSingleNode("測量成果区分フォルダ名").InnerText

                                                If node(j).SelectNodes("測量細区分フォルダ名").Count = 0 Then
                                                    ouyou_h2(k).Rows(rowhoka).Cells(7).Value = Sokuryouseikabunya & "\"
                                                Else
                                                    If node(j).SelectSingleNode("測量細区分フォルダ名").InnerText = "" Then
                                                        ouyou_h2(k).Rows(rowhoka).Cells(7).Value = Sokuryouseikabunya & "\"
                                                    Else
                                                        Dim saikubun As String = node(j).SelectSingleNode("測量細区分フォルダ名").InnerText
                                                        ouyou_h2(k).Rows(rowhoka).Cells(7).Value = Sokuryouseikabunya & "\" & saikubun & "\"
                                                    End If
                                                End If
                                            End If
                                        End If
                                    End If
                                Next p
                            End If
                        End If
                    Next j
                    ' The row count includes continuation rows, so a survey with two results of 2
                    ' files each gives 4.
                    Dim oyogano2 As Integer = ouyou_h2(k).Rows.Count
                    ' At 28 pixels per row plus 25, 4 rows give 137 pixels and 0 rows give 25. The
                    ' width is fixed at 850.
                    ouyou_h2(k).Height = 28 * oyogano2 + 25         '行数
                    ouyou_h2(k).Width = 850

                    ' A survey with no matching results keeps its empty grid, hidden but still
                    ' added. k still advances, so ouyou_h(k) and ouyou_h2(k) always belong to the
                    ' same survey.
                    If oyogano2 = 0 Then
                        ouyou_h2(k).Visible = False

                    End If
                    '初期表示を入れ替える
                    If k Mod 2 = 1 Then
                        ' k is zero-based, so the second, fourth and later pairs get yellow
                        ' headers while the others keep AliceBlue. Both grids of a pair share the
                        ' colour.
                        ouyou_h2(k).ColumnHeadersDefaultCellStyle.BackColor = Color.Yellow
                        ouyou_h(k).ColumnHeadersDefaultCellStyle.BackColor = Color.Yellow
                    End If
                    ' All results grids, including the other-data grid below, share these three
                    ' handlers. Each event's sender identifies the grid.
                    AddHandler ouyou_h2(k).CellPainting, New DataGridViewCellPaintingEventHandler(AddressOf ouyou_h2_CellPainting)
                    AddHandler ouyou_h2(k).CellClick, New DataGridViewCellEventHandler(AddressOf ouyou_h2_CellClick)
                    AddHandler ouyou_h2(k).CellMouseClick, New System.Windows.Forms.DataGridViewCellMouseEventHandler(AddressOf ouyou_h2_CellMouseClick)
                    oyo_p.Controls.Add(ouyou_h2(k))
                    ' k moves to the next slot only after both grids of this survey are stored and
                    ' added.
                    k = k + 1

                End If
            Next i

            ' oth turns True when the first OTHRS result gets a row. It alone decides whether the
            ' other-data label and grid become visible.
            Dim oth As Boolean = False

            ' The other-data grid takes the slot after the last survey. It is created even when no
            ' OTHRS result exists, and it stays hidden in that case.
            ouyou_h2(k) = New DataGridView
            With ouyou_h2(k)
                .ColumnCount = 0
                .ColumnHeadersVisible = True

                'ヘッドの設定
                .ColumnHeadersDefaultCellStyle.BackColor = Color.AliceBlue
                .ColumnHeadersDefaultCellStyle.SelectionBackColor = Color.AliceBlue
                .ColumnHeadersDefaultCellStyle.SelectionForeColor = Color.Black
                .ColumnHeadersBorderStyle = DataGridViewHeaderBorderStyle.Single
                .ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.DisableResizing

                'セルの設定
                .RowTemplate.Height = 25
                .RowHeadersVisible = False
                .BackgroundColor = Color.LightYellow
                .BorderStyle = BorderStyle.None
                .GridColor = Color.Black

                '機能の設定
                .AllowUserToAddRows = False
                .AllowUserToDeleteRows = False
                .AllowUserToResizeColumns = True
                .AllowUserToResizeRows = False
                .ReadOnly = True

                .Dock = DockStyle.Fill
                .CurrentCell = Nothing
                ' The larger bottom margin of 20 leaves space after the final grid of the section.
                .Margin = New Padding(20, 5, 10, 20)
                .RowsDefaultCellStyle.Padding = New Padding(8, 3, 8, 3)
                .ScrollBars = System.Windows.Forms.ScrollBars.Both
                .ColumnHeadersDefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
                ' The grid starts hidden and is shown together with its label only after the scan
                ' below finds an OTHRS result.
                .Visible = False
                .ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
            End With

            ' The columns match the survey results grids in order and names, so the shared
            ' handlers can read cell indexes 0 to 7 the same way.
            Dim c2 As New DataGridViewTextBoxColumn
            With c2
                .Name = "測量成果名"
                .Width = 130
                .DefaultCellStyle.SelectionBackColor = Color.White
                .DefaultCellStyle.SelectionForeColor = Color.Black
                .SortMode = DataGridViewColumnSortMode.NotSortable
                .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            End With
            ouyou_h2(k).Columns.Add(c2)


            Dim c9 As New DataGridViewLinkColumn
            With c9
                .Name = "成果ファイル名"
                .Width = 120
                .SortMode = DataGridViewColumnSortMode.NotSortable
                .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                .DefaultCellStyle.SelectionBackColor = Color.White
                .DefaultCellStyle.SelectionForeColor = Color.Black
            End With
            ouyou_h2(k).Columns.Add(c9)

            Dim c5 As New DataGridViewTextBoxColumn
            With c5
                .Name = "副題"
                .Width = 150
                .DefaultCellStyle.SelectionBackColor = Color.White
                .DefaultCellStyle.SelectionForeColor = Color.Black
                .SortMode = DataGridViewColumnSortMode.NotSortable
                .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight

            End With
            ouyou_h2(k).Columns.Add(c5)

            Dim c4 As New DataGridViewTextBoxColumn
            With c4
                .Name = "成果区分"
                .Width = 85
                .DefaultCellStyle.SelectionBackColor = Color.White
                .DefaultCellStyle.SelectionForeColor = Color.Black
                .SortMode = DataGridViewColumnSortMode.NotSortable
                .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            End With
            ouyou_h2(k).Columns.Add(c4)

            Dim c6 As New DataGridViewTextBoxColumn
            With c6
                .Name = "ファイル形式"
                .Width = 80
                .DefaultCellStyle.SelectionBackColor = Color.White
                .DefaultCellStyle.SelectionForeColor = Color.Black
                .SortMode = DataGridViewColumnSortMode.NotSortable
                .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
            End With
            ouyou_h2(k).Columns.Add(c6)

            Dim c7_2 As New DataGridViewTextBoxColumn
            With c7_2
                .Name = "作成ソフトウェア"
                .Width = 100
                .DefaultCellStyle.SelectionBackColor = Color.White
                .DefaultCellStyle.SelectionForeColor = Color.Black
                .SortMode = DataGridViewColumnSortMode.NotSortable
                .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            End With
            ouyou_h2(k).Columns.Add(c7_2)

            Dim c8 As New DataGridViewTextBoxColumn
            With c8
                .Name = "レコードフォーマット"
                .Width = 100
                .DefaultCellStyle.SelectionBackColor = Color.White
                .DefaultCellStyle.SelectionForeColor = Color.Black
                .SortMode = DataGridViewColumnSortMode.NotSortable
                .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            End With
            ouyou_h2(k).Columns.Add(c8)


            Dim c_n_null_1 As New DataGridViewTextBoxColumn
            With c_n_null_1
                .Name = "ファイルパス"
                .Visible = False
            End With
            ouyou_h2(k).Columns.Add(c_n_null_1)

            ' The label is added to the panel before the grid and starts hidden. It is shown only
            ' together with the grid.
            oyoth_l = New Label
            With oyoth_l
                .Size = New System.Drawing.Size(200, 40)
                .Text = "その他データ"
                .Font = New Font(10, 10)
                .Dock = System.Windows.Forms.DockStyle.Left
                .TextAlign = ContentAlignment.MiddleCenter
                .Visible = False
            End With
            oyo_p.Controls.Add(oyoth_l)


            For i = 0 To noden - 1
                ' A 測量成果情報 element without a 測量成果区分フォルダ名 child is skipped here. Only OTHRS
                ' results go into this grid, and an OTHRS result whose sub-division folder matches
                ' a survey is also listed in that survey's grid above.
                If node(i).SelectNodes("測量成果区分フォルダ名").Count > 0 AndAlso node(i).SelectSingleNode("測量成果区分フォルダ名").InnerText = "OTHRS" Then
                    ' Every OTHRS result gets a row, whatever its sub-division folder, using the
                    ' same cell layout as the survey results grids.
                    ouyou_h2(k).Rows.Add()

                    oth = True
                    Dim row As Integer = ouyou_h2(k).Rows.Count - 1
                    If node(i).SelectNodes("測量成果名称").Count = 0 Then
                        ouyou_h2(k).Rows(row).Cells(0).Value = "-"
                    Else
                        If node(i).SelectSingleNode("測量成果名称").InnerText = "" Then
                            ouyou_h2(k).Rows(row).Cells(0).Value = "-"
                        Else
                            ouyou_h2(k).Rows(row).Cells(0).Value = node(i).SelectSingleNode("測量成果名称").InnerText
                        End If
                    End If

                    ' The guard on the If above ensures the category is OTHRS, so in this grid
                    ' cell 3 always ends up as その他データ.
                    If node(i).SelectNodes("測量成果区分フォルダ名").Count = 0 Then
                        ouyou_h2(k).Rows(row).Cells(3).Value = "-"
                    Else
                        If node(i).SelectSingleNode("測量成果区分フォルダ名").InnerText = "" Then
                            ouyou_h2(k).Rows(row).Cells(3).Value = "-"
                        Else
                            If node(i).SelectSingleNode("測量成果区分フォルダ名").InnerText = "WORK" Then
                                ouyou_h2(k).Rows(row).Cells(3).Value = "測量記録"
                            ElseIf node(i).SelectSingleNode("測量成果区分フォルダ名").InnerText = "DATA" Then
                                ouyou_h2(k).Rows(row).Cells(3).Value = "測量成果"
                            ElseIf node(i).SelectSingleNode("測量成果区分フォルダ名").InnerText = "OTHRS" Then
                                ouyou_h2(k).Rows(row).Cells(3).Value = "その他データ"
                            Else
                                ouyou_h2(k).Rows(row).Cells(3).Value = node(i).SelectSingleNode("測量成果区分フォルダ名").InnerText
                            End If
                        End If
                    End If
                    If node(i).SelectNodes("測量成果ファイル形式").Count = 0 Then
                        ouyou_h2(k).Rows(row).Cells(4).Value = "-"
                    Else
                        If node(i).SelectSingleNode("測量成果ファイル形式").InnerText = "" Then
                            ouyou_h2(k).Rows(row).Cells(4).Value = "-"
                        Else
                            ouyou_h2(k).Rows(row).Cells(4).Value = node(i).SelectSingleNode("測量成果ファイル形式").InnerText
                        End If
                    End If


                    If node(i).SelectNodes("測量成果作成ソフトウェア名").Count = 0 Then
                        ouyou_h2(k).Rows(row).Cells(5).Value = "-"
                    Else
                        If node(i).SelectSingleNode("測量成果作成ソフトウェア名").InnerText = "" Then
                            ouyou_h2(k).Rows(row).Cells(5).Value = "-"
                        Else
                            ouyou_h2(k).Rows(row).Cells(5).Value = node(i).SelectSingleNode("測量成果作成ソフトウェア名").InnerText
                        End If
                    End If


                    If node(i).SelectNodes("測量成果レコードフォーマット").Count = 0 Then
                        ouyou_h2(k).Rows(row).Cells(6).Value = "-"
                    Else
                        If node(i).SelectSingleNode("測量成果レコードフォーマット").InnerText = "" Then
                            ouyou_h2(k).Rows(row).Cells(6).Value = "-"
                        Else
                            ouyou_h2(k).Rows(row).Cells(6).Value = node(i).SelectSingleNode("測量成果レコードフォーマット").InnerText
                        End If
                    End If


                    ' fcount file entries make fcount rows, as in the survey grids. With none, one
                    ' row with dashed file cells and no folder path remains.
                    Dim fcount As Integer = node(i).SelectNodes("成果ファイル情報").Count

                    If fcount = 0 Then
                        ouyou_h2(k).Rows(row).Cells(1).Value = "-"
                        ouyou_h2(k).Rows(row).Cells(2).Value = "-"
                    End If
                    For j = 0 To fcount - 1
                        ' The first file completes the result's own row, and each later file adds
                        ' a continuation row with only cells 1, 2 and 7.
                        If j = 0 Then

                            If node(i).SelectNodes("成果ファイル情報").Item(j).SelectNodes("測量成果ファイル名").Count = 0 Then
                                ouyou_h2(k).Rows(row).Cells(1).Value = "-"
                            Else
                                If node(i).SelectNodes("成果ファイル情報").Item(j).SelectSingleNode("測量成果ファイル名").InnerText = "" Then
                                    ouyou_h2(k).Rows(row).Cells(1).Value = "-"
                                Else
                                    ouyou_h2(k).Rows(row).Cells(1).Value = node(i).SelectNodes("成果ファイル情報").Item(j).SelectSingleNode("測量成果ファイル名").InnerText
                                End If
                            End If


                            If node(i).SelectNodes("成果ファイル情報").Item(j).SelectNodes("測量成果ファイル名副題").Count = 0 Then
                                ouyou_h2(k).Rows(row).Cells(2).Value = "-"
                            Else
                                If node(i).SelectNodes("成果ファイル情報").Item(j).SelectSingleNode("測量成果ファイル名副題").InnerText = "" Then
                                    ouyou_h2(k).Rows(row).Cells(2).Value = "-"
                                Else
                                    ouyou_h2(k).Rows(row).Cells(2).Value = node(i).SelectNodes("成果ファイル情報").Item(j).SelectSingleNode("測量成果ファイル名副題").InnerText
                                End If
                            End If


                            ' Here the category is always OTHRS, so the hidden path is "OTHRS\" or
                            ' "OTHRS\" followed by the sub-division folder and a backslash.
                            If node(i).SelectNodes("測量成果区分フォルダ名").Count = 0 Then
                                ouyou_h2(k).Rows(row).Cells(7).Value = ""
                            Else
                                If node(i).SelectSingleNode("測量成果区分フォルダ名").InnerText = "" Then
                                    ouyou_h2(k).Rows(row).Cells(7).Value = ""
                                Else
                                    Dim Sokuryouseikabunya As String = node(i).SelectSingleNode("測量成果区分フォルダ名").InnerText
                                    If node(i).SelectNodes("測量細区分フォルダ名").Count = 0 Then
                                        ouyou_h2(k).Rows(row).Cells(7).Value = Sokuryouseikabunya & "\"
                                    Else
                                        If node(i).SelectSingleNode("測量細区分フォルダ名").InnerText = "" Then
                                            ouyou_h2(k).Rows(row).Cells(7).Value = Sokuryouseikabunya & "\"
                                        Else
                                            Dim sokuryouhoka As String = node(i).SelectSingleNode("測量細区分フォルダ名").InnerText
                                            ouyou_h2(k).Rows(row).Cells(7).Value = Sokuryouseikabunya & "\" & sokuryouhoka & "\"
                                        End If
                                    End If
                                End If
                            End If

                        Else
                            'ファイルパスの作成
                            ouyou_h2(k).Rows.Add()
                            ' Count - 1 is the continuation row just added, valid for the same
                            ' reason as in the survey grids.
                            Dim rowhoka As Integer = ouyou_h2(k).Rows.Count - 1


                            If node(i).SelectNodes("成果ファイル情報").Item(j).SelectNodes("測量成果ファイル名").Count = 0 Then
                                ouyou_h2(k).Rows(rowhoka).Cells(1).Value = "-"
                            Else
                                If node(i).SelectNodes("成果ファイル情報").Item(j).SelectSingleNode("測量成果ファイル名").InnerText = "" Then
                                    ouyou_h2(k).Rows(rowhoka).Cells(1).Value = "-"
                                Else
                                    ouyou_h2(k).Rows(rowhoka).Cells(1).Value = node(i).SelectNodes("成果ファイル情報").Item(j).SelectSingleNode("測量成果ファイル名").InnerText
                                End If
                            End If

                            If node(i).SelectNodes("成果ファイル情報").Item(j).SelectNodes("測量成果ファイル名副題").Count = 0 Then
                                ouyou_h2(k).Rows(rowhoka).Cells(2).Value = "-"
                            Else
                                If node(i).SelectNodes("成果ファイル情報").Item(j).SelectSingleNode("測量成果ファイル名副題").InnerText = "" Then
                                    ouyou_h2(k).Rows(rowhoka).Cells(2).Value = "-"
                                Else
                                    ouyou_h2(k).Rows(rowhoka).Cells(2).Value = node(i).SelectNodes("成果ファイル情報").Item(j).SelectSingleNode("測量成果ファイル名副題").InnerText
                                End If
                            End If

                            If node(i).SelectNodes("測量成果区分フォルダ名").Count = 0 Then
                                ouyou_h2(k).Rows(rowhoka).Cells(7).Value = ""
                            Else
                                If node(i).SelectSingleNode("測量成果区分フォルダ名").InnerText = "" Then
                                    ouyou_h2(k).Rows(rowhoka).Cells(7).Value = ""
                                Else
                                    Dim Sokuryouseikabunya As String = node(i).SelectSingleNode("測量成果区分フォルダ名").InnerText
                                    If node(i).SelectNodes("測量細区分フォルダ名").Count = 0 Then
                                        ouyou_h2(k).Rows(rowhoka).Cells(7).Value = Sokuryouseikabunya & "\"
                                    Else
                                        If node(i).SelectSingleNode("測量細区分フォルダ名").InnerText = "" Then
                                            ouyou_h2(k).Rows(rowhoka).Cells(7).Value = Sokuryouseikabunya & "\"
                                        Else
                                            Dim sokuryouhoka As String = node(i).SelectSingleNode("測量細区分フォルダ名").InnerText
                                            ouyou_h2(k).Rows(rowhoka).Cells(7).Value = Sokuryouseikabunya & "\" & sokuryouhoka & "\"
                                        End If
                                    End If
                                End If
                            End If

                        End If
                    Next j
                End If
            Next i
            ' This counts result rows plus continuation rows. It is 0 when no OTHRS result was
            ' found.
            Dim othgano As Integer = ouyou_h2(k).Rows.Count

            ' The height uses the same 28-per-row plus 25 rule, so 0 rows give 25. This grid is
            ' 900 wide, compared with 850 for the survey grids.
            ouyou_h2(k).Height = 28 * othgano + 25         '行数
            ouyou_h2(k).Width = 900


            ' The label and grid become visible only when at least one OTHRS row was added.
            If oth = True Then
                oyoth_l.Visible = True
                ouyou_h2(k).Visible = True
            End If

        End If

        '最下行の追加
        AddHandler ouyou_h2(k).CellPainting, New DataGridViewCellPaintingEventHandler(AddressOf ouyou_h2_CellPainting)
        ' These steps run after the If block and work on ouyou_h2(k), the other-data grid. It is
        ' added last, after its label, and is visible only if oth was set.
        AddHandler ouyou_h2(k).CellClick, New DataGridViewCellEventHandler(AddressOf ouyou_h2_CellClick)
        AddHandler ouyou_h2(k).CellMouseClick, New System.Windows.Forms.DataGridViewCellMouseEventHandler(AddressOf ouyou_h2_CellMouseClick)
        oyo_p.Controls.Add(ouyou_h2(k))

    End Sub


End Class
