' Builds the 用地測量 page inside youchi_p from two XML files: survfile, whose 測量情報 elements describe
' survey entries, and SURV_YCH.XML, whose 測量成果情報 elements list result files. For each 測量情報 entry
' classed as 用地測量, youchi adds a one-row header grid (sub-category, area, map level, detail
' button), then a grid of the result files whose 測量細区分フォルダ名 matches the folder named by that
' entry. After all entries, one more grid collects every result in the OTHRS category; it and its
' label are shown only when at least one such result exists. The grids are kept in the youchi_h
' and youchi_h2 arrays and wired to shared painting and click handlers. Hidden columns carry each
' entry's position in the 測量情報 list and each file's relative folder path.
Imports System.Data.Common
Imports System.Data.OleDb
Imports System.IO
Imports System.Math
Imports System.Xml
Imports Microsoft.Win32

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Fills youchi_p with a title label, a pair of grids for each 用地測量 entry in survfile, and a
    ''' trailing その他データ grid. Nothing here clears youchi_p first, so each call appends a fresh set
    ''' of controls. The fields youchi_l, youchi_h, youchi_h2 and yoth_l are replaced by new
    ''' objects.
    ''' </summary>
    Sub youchi()
        ' l counts only the 測量情報 entries that pass the 用地測量 test, so it indexes youchi_h and
        ' youchi_h2 densely even when other survey kinds are interleaved in survfile.
        Dim l As Integer
        ' The title label is added before anything else, so it comes first in youchi_p's control
        ' collection and the grids follow it.
        youchi_l = New Label
        With youchi_l
            .Size = New Size(480, 50)
            .Text = "用地測量"
            .Font = New Font(15, 15)
            .Dock = DockStyle.Fill
            .TextAlign = ContentAlignment.MiddleCenter
        End With
        youchi_p.Controls.Add(youchi_l)

        Dim docYTinfo As New XmlDocument
        ' With no resolver, Load does not fetch external DTDs or entities that the XML refers to.
        ' The same setting is used for the result file below.
        docYTinfo.XmlResolver = Nothing
        docYTinfo.Load(survfile)
        Dim nodeYTinfo As XmlNodeList
        ' Every 測量情報 element in survfile, in document order. The loop index into this list is what
        ' later goes into each header grid's hidden ノード column.
        nodeYTinfo = docYTinfo.GetElementsByTagName("測量情報")

        Dim gyou As Integer
        Dim row As Integer

        Dim seikafile As String
        ' Dir returns only the file name when openfile exists, or an empty string when it does
        ' not. When the opened file is SURVEY.XML itself, YOUCHI is looked for directly under
        ' root. In every other case, including a missing openfile, it is looked for under
        ' root\SURVEY.
        If Dir(openfile) = "SURVEY.XML" Then
            seikafile = root & "\YOUCHI" & "\SURV_YCH.XML"
        Else
            seikafile = root & "\SURVEY\YOUCHI" & "\SURV_YCH.XML"
        End If

        ' Without SURV_YCH.XML the method stops after the title label: no grids are built, and
        ' youchi_h and youchi_h2 are left untouched.
        If File.Exists(seikafile) Then
            Dim docSEIKA As New XmlDocument
            docSEIKA.XmlResolver = Nothing
            docSEIKA.Load(seikafile)
            Dim nodeSEIKA As XmlNodeList
            Dim nodeSONOTA As XmlNodeList
            nodeSEIKA = docSEIKA.GetElementsByTagName("測量成果情報")
            nodeSONOTA = docSEIKA.GetElementsByTagName("その他")
            Dim numSEIKAALL As Integer
            Dim numsurav As Integer
            numSEIKAALL = nodeSEIKA.Count
            numsurav = nodeYTinfo.Count

            ' Counts 測量区分 elements anywhere in survfile whose text is exactly 用地測量. VB's ReDim
            ' takes an upper bound, so both arrays get ytnum + 1 slots. When each such 測量区分 is the
            ' first one inside its 測量情報, l reaches ytnum after the loop. The spare last slot of
            ' youchi_h2 then holds the その他データ grid. For example, 3 matching entries give slots 0
            ' to 3, with slot 3 used for その他データ.
            Dim ytnum As Integer = docYTinfo.SelectNodes("//測量区分[text()='用地測量']").Count
            ReDim youchi_h(ytnum)
            ReDim youchi_h2(ytnum)

            l = 0

            For i = 0 To numsurav - 1
                ' Only the first 測量区分 child decides the kind of entry. If the element is missing,
                ' Item(0) is Nothing and reading InnerText throws.
                If nodeYTinfo(i).SelectNodes("測量区分").Item(0).InnerText = "用地測量" Then
                    youchi_h(l) = New DataGridView
                    ' Header grid: read-only, fixed rows, no row headers, and 30-pixel rows. The
                    ' column header style and heights here are matched by the height formula
                    ' further down.
                    With youchi_h(l)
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
                        .ReadOnly = True
                        .Dock = DockStyle.Fill
                        .CurrentCell = Nothing
                        .Margin = New Padding(20, 10, 10, 0)
                        .RowsDefaultCellStyle.Padding = New Padding(8, 3, 8, 3)
                        .ScrollBars = ScrollBars.Both
                        .ColumnHeadersDefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
                        .ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
                    End With

                    ' Header grid columns in index order: 0 測量細区分, 1 場所情報, 2 等級精度, 3 hidden ノード, 4
                    ' detail button. The cell assignments below use these numeric indexes, so
                    ' adding or reordering a column here shifts every Cells(n) reference.
                    Dim dgvCell1 As New DataGridViewTextBoxColumn()
                    With dgvCell1
                        .Name = "測量細区分"
                        .SortMode = DataGridViewColumnSortMode.NotSortable
                        .Width = 100
                        .DefaultCellStyle.SelectionBackColor = Color.White
                        .DefaultCellStyle.SelectionForeColor = Color.Black
                    End With
                    youchi_h(l).Columns.Add(dgvCell1)

                    Dim dgvCell2Re As New DataGridViewTextBoxColumn()
                    With dgvCell2Re
                        .Name = "場所情報"
                        .Width = 150
                        .SortMode = DataGridViewColumnSortMode.NotSortable
                        .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                        .DefaultCellStyle.SelectionBackColor = Color.White
                        .DefaultCellStyle.SelectionForeColor = Color.Black
                        ' Alignment is set twice in this block, and the later MiddleLeft value is
                        ' the one the column keeps. The same applies to the 等級精度 column below.
                        .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft
                    End With
                    youchi_h(l).Columns.Add(dgvCell2Re)

                    Dim dgvCell2Sa As New DataGridViewTextBoxColumn()
                    With dgvCell2Sa
                        .Name = "等級精度"
                        .Width = 160
                        .SortMode = DataGridViewColumnSortMode.NotSortable
                        .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                        .DefaultCellStyle.SelectionBackColor = Color.White
                        .DefaultCellStyle.SelectionForeColor = Color.Black
                        .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft
                    End With
                    youchi_h(l).Columns.Add(dgvCell2Sa)

                    Dim dgvCell5 As New DataGridViewTextBoxColumn()
                    With dgvCell5
                        .Name = "ノード"
                        .Visible = False
                    End With
                    youchi_h(l).Columns.Add(dgvCell5)

                    ' UseColumnTextForButtonValue makes every row's button show the fixed text
                    ' 詳細情報, so no cell value is written for column 4.
                    Dim dgvCell1B As New DataGridViewButtonColumn()
                    With dgvCell1B
                        .Name = "測量情報詳細"
                        .UseColumnTextForButtonValue = True
                        .Text = "詳細情報"
                        .Width = 85
                        .DefaultCellStyle.SelectionBackColor = Color.White
                        .DefaultCellStyle.SelectionForeColor = Color.Black
                    End With
                    youchi_h(l).Columns.Add(dgvCell1B)

                    ' The header grid always has exactly one row, describing the current 測量情報
                    ' entry.
                    youchi_h(l).Rows.Add()

                    ' A missing child element is shown as "-". This placeholder is used for absent
                    ' values throughout both grids.
                    If nodeYTinfo(i).SelectNodes("測量細区分").Count = 0 Then
                        youchi_h(l).Rows.Item(0).Cells(0).Value = "-"
                    Else
                        youchi_h(l).Rows.Item(0).Cells(0).Value = nodeYTinfo(i).SelectSingleNode("測量細区分").InnerText
                    End If

                    ' 場所情報 shows the area number, with the matching area name appended when one
                    ' exists. For example, number 2 with a 測量区域名 of A地区 becomes "2 ：A地区". Without
                    ' a match, the number is shown alone.
                    If nodeYTinfo(i).SelectNodes("測量区域No").Count = 0 Then
                        youchi_h(l).Rows.Item(0).Cells(1).Value = "-"
                    Else
                        Dim kuikiNumy = nodeYTinfo(i).SelectSingleNode("測量区域No").InnerText
                        ' The XPath searches the whole of survfile for a 測量区域名 whose sibling
                        ' 測量区域番号 has exactly the text of this entry's 測量区域No. The number is pasted
                        ' into the query between single quotes.
                        If docYTinfo.SelectNodes("//測量区域名[../測量区域番号/text()='" & kuikiNumy & "']/text()").Count = 0 Then
                            youchi_h(l).Rows.Item(0).Cells(1).Value = nodeYTinfo(i).SelectSingleNode("測量区域No").InnerText
                        Else
                            Dim kuikiNamey = (docYTinfo.SelectSingleNode("//測量区域名[../測量区域番号/text()='" & kuikiNumy & "']/text()").Value)
                            If kuikiNamey Is Nothing Then
                                youchi_h(l).Rows.Item(0).Cells(1).Value = nodeYTinfo(i).SelectSingleNode("測量区域No").InnerText
                            Else
                                youchi_h(l).Rows.Item(0).Cells(1).Value = nodeYTinfo(i).SelectSingleNode("測量区域No").InnerText & " ：" & kuikiNamey
                            End If
                        End If
                    End If

                    ' 等級精度 is shown as a scale from its 地図情報レベル child, so a level of 500 becomes
                    ' "1/500". Either element missing gives "-".
                    If nodeYTinfo(i).SelectNodes("等級精度").Count = 0 Then
                        youchi_h(l).Rows.Item(0).Cells(2).Value = "-"
                    Else
                        If nodeYTinfo(i).SelectNodes("等級精度/地図情報レベル").Count = 0 Then
                            youchi_h(l).Rows.Item(0).Cells(2).Value = "-"
                        Else
                            ' The level value 99 is treated as a special case and shown as 未確定
                            ' instead of a scale.
                            If nodeYTinfo(i).SelectNodes("等級精度/地図情報レベル").Item(0).InnerText = "99" Then
                                youchi_h(l).Rows.Item(0).Cells(2).Value = "未確定"
                            Else
                                youchi_h(l).Rows.Item(0).Cells(2).Value = "1/" & nodeYTinfo(i).SelectNodes("等級精度/地図情報レベル").Item(0).InnerText
                            End If
                        End If
                    End If

                    ' Stores the loop index i, the position of this element within nodeYTinfo, not
                    ' the dense grid index l. The row can therefore be tied back to its source
                    ' 測量情報 element even when other survey kinds sit between 用地測量 entries.
                    youchi_h(l).Rows.Item(0).Cells(3).Value = i

                    ' Every header grid shares these two handlers, so the grid that raised an
                    ' event arrives as the sender, not through the array index.
                    AddHandler youchi_h(l).CellPainting, AddressOf youchi_h_CellPainting
                    AddHandler youchi_h(l).CellClick, AddressOf youchi_h_CellClick

                    gyou = youchi_h(l).Rows.Count
                    ' One 30-pixel row plus 30 for the header gives a height of 60, which fits the
                    ' single row without a vertical scroll bar.
                    youchi_h(l).Height = 30 * gyou + 30

                    ' Each header grid is added immediately before its file grid, so in youchi_p's
                    ' control collection the pair for one entry sits together in entry order.
                    youchi_p.Controls.Add(youchi_h(l))

                    ' File grid for the same entry, sharing index l with its header grid, with
                    ' 25-pixel rows.
                    youchi_h2(l) = New DataGridView
                    With youchi_h2(l)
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

                    ' File grid columns in index order: 0 測量成果名, 1 成果ファイル名 (link), 2 副題, 3 成果区分, 4
                    ' ファイル形式, 5 作成ソフトウェア, 6 レコードフォーマット, 7 hidden ファイルパス. The row filling below
                    ' writes to these numeric indexes. The その他データ grid built later repeats the
                    ' same layout so that it can share the same handlers.
                    Dim dgvCell2 As New DataGridViewTextBoxColumn()
                    With dgvCell2
                        .Name = "測量成果名"
                        .Width = 130
                        .DefaultCellStyle.SelectionBackColor = Color.White
                        .DefaultCellStyle.SelectionForeColor = Color.Black
                        .SortMode = DataGridViewColumnSortMode.NotSortable
                        .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                    End With
                    youchi_h2(l).Columns.Add(dgvCell2)

                    Dim dgvCell3 As New DataGridViewLinkColumn()
                    With dgvCell3
                        .Name = "成果ファイル名"
                        .Width = 120
                        .SortMode = DataGridViewColumnSortMode.NotSortable
                        .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                        .DefaultCellStyle.SelectionBackColor = Color.White
                        .DefaultCellStyle.SelectionForeColor = Color.Black
                    End With
                    youchi_h2(l).Columns.Add(dgvCell3)

                    Dim dgvCell4 As New DataGridViewTextBoxColumn()
                    With dgvCell4
                        .Name = "副題"
                        .Width = 150
                        .DefaultCellStyle.SelectionBackColor = Color.White
                        .DefaultCellStyle.SelectionForeColor = Color.Black
                        .SortMode = DataGridViewColumnSortMode.NotSortable
                        .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                    End With
                    youchi_h2(l).Columns.Add(dgvCell4)

                    Dim dgvCell7 As New DataGridViewTextBoxColumn()
                    With dgvCell7
                        .Name = "成果区分"
                        .Width = 85
                        .DefaultCellStyle.SelectionBackColor = Color.White
                        .DefaultCellStyle.SelectionForeColor = Color.Black
                        .SortMode = DataGridViewColumnSortMode.NotSortable
                        .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                    End With
                    youchi_h2(l).Columns.Add(dgvCell7)

                    Dim dgvCell6 As New DataGridViewTextBoxColumn()
                    With dgvCell6
                        .Name = "ファイル形式"
                        .Width = 80
                        .DefaultCellStyle.SelectionBackColor = Color.White
                        .DefaultCellStyle.SelectionForeColor = Color.Black
                        .SortMode = DataGridViewColumnSortMode.NotSortable
                        .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
                    End With
                    youchi_h2(l).Columns.Add(dgvCell6)

                    Dim dgvCell8 As New DataGridViewTextBoxColumn()
                    With dgvCell8
                        .Name = "作成ソフトウェア"
                        .Width = 100
                        .DefaultCellStyle.SelectionBackColor = Color.White
                        .DefaultCellStyle.SelectionForeColor = Color.Black
                        .SortMode = DataGridViewColumnSortMode.NotSortable
                        .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                    End With
                    youchi_h2(l).Columns.Add(dgvCell8)

                    Dim dgvCell9 As New DataGridViewTextBoxColumn()
                    With dgvCell9
                        .Name = "レコードフォーマット"
                        .Width = 100
                        .DefaultCellStyle.SelectionBackColor = Color.White
                        .DefaultCellStyle.SelectionForeColor = Color.Black
                        .SortMode = DataGridViewColumnSortMode.NotSortable
                        .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                    End With
                    youchi_h2(l).Columns.Add(dgvCell9)

                    Dim dgvCell10 As New DataGridViewTextBoxColumn()
                    With dgvCell10
                        .Name = "ファイルパス"
                        .Visible = False
                    End With
                    youchi_h2(l).Columns.Add(dgvCell10)

                    Dim hozondirname2 As String
                    ' Selects the folder path that links this entry to its result files. When
                    ' h20_sur is set and 測量記録フォルダパス名 is absent, 測量成果フォルダパス名 is used instead. When
                    ' h20_sur is not set, 測量記録フォルダパス名 is read unconditionally.
                    If h20_sur Then
                        If nodeYTinfo(i).SelectNodes("測量記録フォルダパス名").Count = 0 Then
                            ' Mid with start 20 keeps the text from the twentieth character
                            ' onward, dropping the first 19 characters. For example, a value of 19
                            ' characters followed by "ABC" yields "ABC". The remainder is compared
                            ' with 測量細区分フォルダ名 below.
                            hozondirname2 = Mid(nodeYTinfo(i).SelectSingleNode("測量成果フォルダパス名").InnerText, 20)
                        Else
                            hozondirname2 = Mid(nodeYTinfo(i).SelectSingleNode("測量記録フォルダパス名").InnerText, 20)
                        End If
                    Else
                        hozondirname2 = Mid(nodeYTinfo(i).SelectSingleNode("測量記録フォルダパス名").InnerText, 20)
                    End If

                    ' Scans every 測量成果情報 in the result file for each header entry, so the work
                    ' grows with entries times results. Results without a 測量細区分フォルダ名 are never
                    ' attached to any entry.
                    For m = 0 To numSEIKAALL - 1
                        If nodeSEIKA(m).SelectNodes("測量細区分フォルダ名").Count = 0 Then
                            'Do Nothing
                        Else
                            Dim hozondirname As String
                            hozondirname = nodeSEIKA(m).SelectSingleNode("測量細区分フォルダ名").InnerText

                            ' Only an exact string match attaches a result to this entry. One
                            ' result can appear under several entries if their folder paths reduce
                            ' to the same text.
                            If hozondirname2 = hozondirname Then
                                youchi_h2(l).Rows.Add()
                                ' row is the index of the row just added. It holds the result's
                                ' own fields and, below, its first file.
                                row = youchi_h2(l).Rows.Count - 1

                                If nodeSEIKA(m).SelectNodes("測量成果名称").Count = 0 Then
                                    youchi_h2(l).Rows.Item(row).Cells(0).Value = "-"
                                Else
                                    If nodeSEIKA(m).SelectSingleNode("測量成果名称").InnerText = "" Then
                                        youchi_h2(l).Rows.Item(row).Cells(0).Value = "-"
                                    Else
                                        youchi_h2(l).Rows.Item(row).Cells(0).Value = nodeSEIKA(m).SelectSingleNode("測量成果名称").InnerText
                                    End If
                                End If
                                If nodeSEIKA(m).SelectNodes("測量成果区分フォルダ名").Count = 0 Then
                                    youchi_h2(l).Rows.Item(row).Cells(3).Value = "-"
                                Else
                                    If nodeSEIKA(m).SelectSingleNode("測量成果区分フォルダ名").InnerText = "" Then
                                        youchi_h2(l).Rows.Item(row).Cells(3).Value = "-"
                                    Else
                                        ' Known folder codes are turned into labels: WORK becomes
                                        ' 測量記録, DATA becomes 測量成果, and OTHRS becomes その他データ. Any
                                        ' other code is shown as written.
                                        If nodeSEIKA(m).SelectSingleNode("測量成果区分フォルダ名").InnerText = "WORK" Then
                                            youchi_h2(l).Rows.Item(row).Cells(3).Value = "測量記録"
                                        ElseIf nodeSEIKA(m).SelectSingleNode("測量成果区分フォルダ名").InnerText = "DATA" Then
                                            youchi_h2(l).Rows.Item(row).Cells(3).Value = "測量成果"
                                        ElseIf nodeSEIKA(m).SelectSingleNode("測量成果区分フォルダ名").InnerText = "OTHRS" Then
                                            youchi_h2(l).Rows.Item(row).Cells(3).Value = "その他データ"
                                        Else
                                            youchi_h2(l).Rows.Item(row).Cells(3).Value = nodeSEIKA(m).SelectSingleNode("測量成果区分フォルダ名").InnerText
                                        End If
                                    End If
                                End If
                                If nodeSEIKA(m).SelectNodes("測量成果ファイル形式").Count = 0 Then
                                    youchi_h2(l).Rows.Item(row).Cells(4).Value = "-"
                                Else
                                    If nodeSEIKA(m).SelectSingleNode("測量成果ファイル形式").InnerText = "" Then
                                        youchi_h2(l).Rows.Item(row).Cells(4).Value = "-"
                                    Else
                                        youchi_h2(l).Rows.Item(row).Cells(4).Value = nodeSEIKA(m).SelectSingleNode("測量成果ファイル形式").InnerText
                                    End If
                                End If
                                If nodeSEIKA(m).SelectNodes("測量成果作成ソフトウェア名").Count = 0 Then
                                    youchi_h2(l).Rows.Item(row).Cells(5).Value = "-"
                                Else
                                    If nodeSEIKA(m).SelectSingleNode("測量成果作成ソフトウェア名").InnerText = "" Then
                                        youchi_h2(l).Rows.Item(row).Cells(5).Value = "-"
                                    Else
                                        youchi_h2(l).Rows.Item(row).Cells(5).Value = nodeSEIKA(m).SelectSingleNode("測量成果作成ソフトウェア名").InnerText
                                    End If
                                End If
                                If nodeSEIKA(m).SelectNodes("測量成果レコードフォーマット").Count = 0 Then
                                    youchi_h2(l).Rows.Item(row).Cells(6).Value = "-"
                                Else
                                    If nodeSEIKA(m).SelectSingleNode("測量成果レコードフォーマット").InnerText = "" Then
                                        youchi_h2(l).Rows.Item(row).Cells(6).Value = "-"
                                    Else
                                        youchi_h2(l).Rows.Item(row).Cells(6).Value = nodeSEIKA(m).SelectSingleNode("測量成果レコードフォーマット").InnerText
                                    End If
                                End If
                                ' gensu is the number of 成果ファイル情報 children. It decides how many
                                ' rows this result occupies: one row for zero or one file, and one
                                ' extra row for each further file.
                                Dim gensu As Integer = nodeSEIKA(m).SelectNodes("成果ファイル情報").Count

                                ' With no file entries, the link and subtitle cells are filled
                                ' with "-". The hidden path cell stays empty, since the loop below
                                ' does not run.
                                If gensu = 0 Then
                                    youchi_h2(l).Rows.Item(row).Cells(1).Value = "-"
                                    youchi_h2(l).Rows.Item(row).Cells(2).Value = "-"
                                End If

                                ' The first file shares the result's row. Each later file gets a
                                ' new row carrying only the file name, subtitle and path, with the
                                ' other cells left blank. For example, a result with 3 files fills
                                ' 3 rows, and only the first shows 測量成果名, 成果区分, 形式, software and
                                ' format.
                                For k3 = 0 To gensu - 1
                                    If k3 = 0 Then
                                        If nodeSEIKA(m).SelectNodes("成果ファイル情報").Item(k3).SelectNodes("測量成果ファイル名").Count = 0 Then
                                            youchi_h2(l).Rows.Item(row).Cells(1).Value = "-"
                                        Else
                                            If nodeSEIKA(m).SelectNodes("成果ファイル情報").Item(k3).SelectSingleNode("測量成果ファイル名").InnerText = "" Then
                                                youchi_h2(l).Rows.Item(row).Cells(1).Value = "-"
                                            Else
                                                youchi_h2(l).Rows.Item(row).Cells(1).Value = nodeSEIKA(m).SelectNodes("成果ファイル情報").Item(k3).SelectSingleNode("測量成果ファイル名").InnerText
                                            End If
                                        End If
                                        If nodeSEIKA(m).SelectNodes("成果ファイル情報").Item(k3).SelectNodes("測量成果ファイル名副題").Count = 0 Then
                                            youchi_h2(l).Rows.Item(row).Cells(2).Value = "-"
                                        Else
                                            If nodeSEIKA(m).SelectNodes("成果ファイル情報").Item(k3).SelectSingleNode("測量成果ファイル名副題").InnerText = "" Then
                                                youchi_h2(l).Rows.Item(row).Cells(2).Value = "-"
                                            Else
                                                youchi_h2(l).Rows.Item(row).Cells(2).Value = nodeSEIKA(m).SelectNodes("成果ファイル情報").Item(k3).SelectSingleNode("測量成果ファイル名副題").InnerText
                                            End If
                                        End If

                                        ' The hidden path is the category folder plus, when
                                        ' present, the sub-category folder, each followed by a
                                        ' backslash. For example, DATA and XYZ give "DATA\XYZ\".
                                        ' Without a category folder the path is an empty string.
                                        If nodeSEIKA(m).SelectNodes("測量成果区分フォルダ名").Count = 0 Then
                                            youchi_h2(l).Rows.Item(row).Cells(7).Value = ""
                                        Else
                                            If nodeSEIKA(m).SelectSingleNode("測量成果区分フォルダ名").InnerText = "" Then
                                                youchi_h2(l).Rows.Item(row).Cells(7).Value = ""
                                            Else
                                                Dim hozonkubunfolder As String = nodeSEIKA(m).SelectSingleNode("測量成果区分フォルダ名").InnerText
                                                If nodeSEIKA(m).SelectNodes("測量細区分フォルダ名").Count = 0 Then
                                                    youchi_h2(l).Rows.Item(row).Cells(7).Value = hozonkubunfolder & "\"
                                                Else
                                                    If nodeSEIKA(m).SelectSingleNode("測量細区分フォルダ名").InnerText = "" Then
                                                        youchi_h2(l).Rows.Item(row).Cells(7).Value = hozonkubunfolder & "\"
                                                    Else
                                                        Dim hozonsaibetsufolder As String = nodeSEIKA(m).SelectSingleNode("測量細区分フォルダ名").InnerText
                                                        youchi_h2(l).Rows.Item(row).Cells(7).Value = hozonkubunfolder & "\" & hozonsaibetsufolder & "\"
                                                    End If
                                                End If
                                            End If
                                        End If

                                    Else
                                        ' Extra file rows are appended right after the previous
                                        ' row of the same result, so a result's files stay
                                        ' together in the grid.
                                        youchi_h2(l).Rows.Add()
                                        Dim gyou2 As Integer = youchi_h2(l).Rows.Count - 1
                                        If nodeSEIKA(m).SelectNodes("成果ファイル情報").Item(k3).SelectNodes("測量成果ファイル名").Count = 0 Then
                                            youchi_h2(l).Rows.Item(gyou2).Cells(1).Value = "-"
                                        Else
                                            If nodeSEIKA(m).SelectNodes("成果ファイル情報").Item(k3).SelectSingleNode("測量成果ファイル名").InnerText = "" Then
                                                youchi_h2(l).Rows.Item(gyou2).Cells(1).Value = "-"
                                            Else
                                                youchi_h2(l).Rows.Item(gyou2).Cells(1).Value = nodeSEIKA(m).SelectNodes("成果ファイル情報").Item(k3).SelectSingleNode("測量成果ファイル名").InnerText
                                            End If
                                        End If
                                        If nodeSEIKA(m).SelectNodes("成果ファイル情報").Item(k3).SelectNodes("測量成果ファイル名副題").Count = 0 Then
                                            youchi_h2(l).Rows.Item(gyou2).Cells(2).Value = "-"
                                        Else
                                            If nodeSEIKA(m).SelectNodes("成果ファイル情報").Item(k3).SelectSingleNode("測量成果ファイル名副題").InnerText = "" Then
                                                youchi_h2(l).Rows.Item(gyou2).Cells(2).Value = "-"
                                            Else
                                                youchi_h2(l).Rows.Item(gyou2).Cells(2).Value = nodeSEIKA(m).SelectNodes("成果ファイル情報").Item(k3).SelectSingleNode("測量成果ファイル名副題").InnerText
                                            End If
                                        End If

                                        ' Same path rule as for the first file. Every row of one
                                        ' result gets the same folder path, because it comes from
                                        ' the result and not from the file.
                                        If nodeSEIKA(m).SelectNodes("測量成果区分フォルダ名").Count = 0 Then
                                            youchi_h2(l).Rows.Item(gyou2).Cells(7).Value = ""
                                        Else
                                            If nodeSEIKA(m).SelectSingleNode("測量成果区分フォルダ名").InnerText = "" Then
                                                youchi_h2(l).Rows.Item(gyou2).Cells(7).Value = ""
                                            Else
                                                Dim hozonkubunfolder As String = nodeSEIKA(m).SelectSingleNode("測量成果区分フォルダ名").InnerText
                                                If nodeSEIKA(m).SelectNodes("測量細区分フォルダ名").Count = 0 Then
                                                    youchi_h2(l).Rows.Item(gyou2).Cells(7).Value = hozonkubunfolder & "\"
                                                Else
                                                    If nodeSEIKA(m).SelectSingleNode("測量細区分フォルダ名").InnerText = "" Then
                                                        youchi_h2(l).Rows.Item(gyou2).Cells(7).Value = hozonkubunfolder & "\"
                                                    Else
                                                        Dim hozonsaibetsufolder As String = nodeSEIKA(m).SelectSingleNode("測量細区分フォルダ名").InnerText
                                                        youchi_h2(l).Rows.Item(gyou2).Cells(7).Value = hozonkubunfolder & "\" & hozonsaibetsufolder & "\"
                                                    End If
                                                End If
                                            End If
                                        End If

                                    End If

                                Next
                            End If
                        End If

                    Next
                    ' Height allows 28 pixels per row plus 25 for the header. For example, 4 rows
                    ' give 137. The width is fixed at 850 whatever the column widths.
                    gyou = youchi_h2(l).Rows.Count
                    youchi_h2(l).Height = 28 * gyou + 25
                    youchi_h2(l).Width = 850

                    ' An entry with no matching results keeps its header grid but hides the empty
                    ' file grid.
                    If gyou = 0 Then
                        youchi_h2(l).Visible = False
                    End If
                    ' Every second entry (l = 1, 3, 5, …) gets yellow column headers on both of
                    ' its grids, so neighbouring entries alternate between AliceBlue and yellow.
                    If l Mod 2 = 1 Then
                        youchi_h2(l).ColumnHeadersDefaultCellStyle.BackColor = Color.Yellow
                        youchi_h(l).ColumnHeadersDefaultCellStyle.BackColor = Color.Yellow
                    End If

                    ' All file grids, including the その他データ grid below, share these three handlers,
                    ' so each handler works from the sender grid and its own rows.
                    AddHandler youchi_h2(l).CellPainting, AddressOf youchi_h2_CellPainting
                    AddHandler youchi_h2(l).CellClick, AddressOf youchi_h2_CellClick
                    AddHandler youchi_h2(l).CellMouseClick, AddressOf youchi_h2_CellMouseClick

                    youchi_p.Controls.Add(youchi_h2(l))

                    ' l advances only after a 用地測量 entry has been fully built, keeping youchi_h(l)
                    ' and youchi_h2(l) paired.
                    l = l + 1
                End If
            Next

            ' sonota becomes True once any OTHRS result is found. It decides whether the grid and
            ' its label are made visible at the end.
            Dim sonota As Boolean = False

            ' Uses the spare last slot of youchi_h2. No youchi_h header grid is created for this
            ' index; the yoth_l label takes its place.
            youchi_h2(l) = New DataGridView
            With youchi_h2(l)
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
                ' Starts hidden; it is made visible only if at least one OTHRS result is added.
                .Visible = False
                .ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
            End With

            ' Same eight-column layout and indexes as the per-entry file grids, so the shared
            ' youchi_h2 handlers can treat this grid the same way.
            Dim dgvCell12 As New DataGridViewTextBoxColumn()
            With dgvCell12
                .Name = "測量成果名"
                .Width = 130
                .DefaultCellStyle.SelectionBackColor = Color.White
                .DefaultCellStyle.SelectionForeColor = Color.Black
                .SortMode = DataGridViewColumnSortMode.NotSortable
                .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            End With
            youchi_h2(l).Columns.Add(dgvCell12)

            Dim dgvCell13 As New DataGridViewLinkColumn()
            With dgvCell13
                .Name = "成果ファイル名"
                .Width = 120
                .SortMode = DataGridViewColumnSortMode.NotSortable
                .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                .DefaultCellStyle.SelectionBackColor = Color.White
                .DefaultCellStyle.SelectionForeColor = Color.Black
            End With
            youchi_h2(l).Columns.Add(dgvCell13)

            Dim dgvCell14 As New DataGridViewTextBoxColumn()
            With dgvCell14
                .Name = "副題"
                .Width = 150
                .DefaultCellStyle.SelectionBackColor = Color.White
                .DefaultCellStyle.SelectionForeColor = Color.Black
                .SortMode = DataGridViewColumnSortMode.NotSortable
                .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            End With
            youchi_h2(l).Columns.Add(dgvCell14)

            Dim dgvCell17 As New DataGridViewTextBoxColumn()
            With dgvCell17
                .Name = "成果区分"
                .Width = 85
                .DefaultCellStyle.SelectionBackColor = Color.White
                .DefaultCellStyle.SelectionForeColor = Color.Black
                .SortMode = DataGridViewColumnSortMode.NotSortable
                .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            End With
            youchi_h2(l).Columns.Add(dgvCell17)

            Dim dgvCell16 As New DataGridViewTextBoxColumn()
            With dgvCell16
                .Name = "ファイル形式"
                .Width = 80
                .DefaultCellStyle.SelectionBackColor = Color.White
                .DefaultCellStyle.SelectionForeColor = Color.Black
                .SortMode = DataGridViewColumnSortMode.NotSortable
                .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
            End With
            youchi_h2(l).Columns.Add(dgvCell16)

            Dim dgvCell18 As New DataGridViewTextBoxColumn()
            With dgvCell18
                .Name = "作成ソフトウェア"
                .Width = 100
                .DefaultCellStyle.SelectionBackColor = Color.White
                .DefaultCellStyle.SelectionForeColor = Color.Black
                .SortMode = DataGridViewColumnSortMode.NotSortable
                .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            End With
            youchi_h2(l).Columns.Add(dgvCell18)

            Dim dgvCell19 As New DataGridViewTextBoxColumn()
            With dgvCell19
                .Name = "レコードフォーマット"
                .Width = 100
                .DefaultCellStyle.SelectionBackColor = Color.White
                .DefaultCellStyle.SelectionForeColor = Color.Black
                .SortMode = DataGridViewColumnSortMode.NotSortable
                .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            End With
            youchi_h2(l).Columns.Add(dgvCell19)

            Dim dgvCell20 As New DataGridViewTextBoxColumn()
            With dgvCell20
                .Name = "ファイルパス"
                .Visible = False
            End With
            youchi_h2(l).Columns.Add(dgvCell20)

            ' The label is added to youchi_p before its grid, keeping it directly ahead of the
            ' その他データ rows. It stays hidden together with the grid when there is nothing to show.
            yoth_l = New Label
            With yoth_l
                .Size = New Size(200, 40)
                .Text = "その他データ"
                .Font = New Font(10, 10)
                .Dock = DockStyle.Left
                .TextAlign = ContentAlignment.MiddleCenter
                .Visible = False
            End With
            youchi_p.Controls.Add(yoth_l)

            ' Collects every OTHRS result, whatever its 測量細区分フォルダ名. An OTHRS result whose
            ' sub-category folder matched an entry above therefore appears both in that entry's
            ' grid and here.
            For i = 0 To numSEIKAALL - 1
                ' AndAlso stops the check before SelectSingleNode when the element is absent, so
                ' results without a category folder are skipped instead of raising an error.
                If nodeSEIKA(i).SelectNodes("測量成果区分フォルダ名").Count > 0 AndAlso nodeSEIKA(i).SelectSingleNode("測量成果区分フォルダ名").InnerText = "OTHRS" Then
                    youchi_h2(l).Rows.Add()
                    sonota = True
                    Dim gyou2 As Integer = youchi_h2(l).Rows.Count - 1
                    If nodeSEIKA(i).SelectNodes("測量成果名称").Count = 0 Then
                        youchi_h2(l).Rows.Item(gyou2).Cells(0).Value = "-"
                    Else
                        If nodeSEIKA(i).SelectSingleNode("測量成果名称").InnerText = "" Then
                            youchi_h2(l).Rows.Item(gyou2).Cells(0).Value = "-"
                        Else
                            youchi_h2(l).Rows.Item(gyou2).Cells(0).Value = nodeSEIKA(i).SelectSingleNode("測量成果名称").InnerText
                        End If
                    End If
                    ' Because of the OTHRS filter above, this block always ends with その他データ in
                    ' column 3. The other branches can never be reached here.
                    If nodeSEIKA(i).SelectNodes("測量成果区分フォルダ名").Count = 0 Then
                        youchi_h2(l).Rows.Item(gyou2).Cells(3).Value = "-"
                    Else
                        If nodeSEIKA(i).SelectSingleNode("測量成果区分フォルダ名").InnerText = "" Then
                            youchi_h2(l).Rows.Item(gyou2).Cells(3).Value = "-"
                        Else
                            If nodeSEIKA(i).SelectSingleNode("測量成果区分フォルダ名").InnerText = "WORK" Then
                                youchi_h2(l).Rows.Item(gyou2).Cells(3).Value = "測量記録"
                            ElseIf nodeSEIKA(i).SelectSingleNode("測量成果区分フォルダ名").InnerText = "DATA" Then
                                youchi_h2(l).Rows.Item(gyou2).Cells(3).Value = "測量成果"
                            ElseIf nodeSEIKA(i).SelectSingleNode("測量成果区分フォルダ名").InnerText = "OTHRS" Then
                                youchi_h2(l).Rows.Item(gyou2).Cells(3).Value = "その他データ"
                            Else
                                youchi_h2(l).Rows.Item(gyou2).Cells(3).Value = nodeSEIKA(i).SelectSingleNode("測量成果区分フォルダ名").InnerText
                            End If
                        End If
                    End If

                    If nodeSEIKA(i).SelectNodes("測量成果ファイル形式").Count = 0 Then
                        youchi_h2(l).Rows.Item(gyou2).Cells(4).Value = "-"
                    Else
                        If nodeSEIKA(i).SelectSingleNode("測量成果ファイル形式").InnerText = "" Then
                            youchi_h2(l).Rows.Item(gyou2).Cells(4).Value = "-"
                        Else
                            youchi_h2(l).Rows.Item(gyou2).Cells(4).Value = nodeSEIKA(i).SelectSingleNode("測量成果ファイル形式").InnerText
                        End If
                    End If
                    If nodeSEIKA(i).SelectNodes("測量成果作成ソフトウェア名").Count = 0 Then
                        youchi_h2(l).Rows.Item(gyou2).Cells(5).Value = "-"
                    Else
                        If nodeSEIKA(i).SelectSingleNode("測量成果作成ソフトウェア名").InnerText = "" Then
                            youchi_h2(l).Rows.Item(gyou2).Cells(5).Value = "-"
                        Else
                            youchi_h2(l).Rows.Item(gyou2).Cells(5).Value = nodeSEIKA(i).SelectSingleNode("測量成果作成ソフトウェア名").InnerText
                        End If
                    End If
                    If nodeSEIKA(i).SelectNodes("測量成果レコードフォーマット").Count = 0 Then
                        youchi_h2(l).Rows.Item(gyou2).Cells(6).Value = "-"
                    Else
                        If nodeSEIKA(i).SelectSingleNode("測量成果レコードフォーマット").InnerText = "" Then
                            youchi_h2(l).Rows.Item(gyou2).Cells(6).Value = "-"
                        Else
                            youchi_h2(l).Rows.Item(gyou2).Cells(6).Value = nodeSEIKA(i).SelectSingleNode("測量成果レコードフォーマット").InnerText
                        End If
                    End If
                    ' Same layout as the per-entry rows: the first file shares the result's row,
                    ' and each further file adds a row holding only the file name, subtitle and
                    ' path.
                    Dim gensu As Integer = nodeSEIKA(i).SelectNodes("成果ファイル情報").Count

                    If gensu = 0 Then
                        youchi_h2(l).Rows.Item(gyou2).Cells(1).Value = "-"
                        youchi_h2(l).Rows.Item(gyou2).Cells(2).Value = "-"
                    End If

                    For k3 = 0 To gensu - 1
                        If k3 = 0 Then
                            If nodeSEIKA(i).SelectNodes("成果ファイル情報").Item(k3).SelectNodes("測量成果ファイル名").Count = 0 Then
                                youchi_h2(l).Rows.Item(gyou2).Cells(1).Value = "-"
                            Else
                                If nodeSEIKA(i).SelectNodes("成果ファイル情報").Item(k3).SelectSingleNode("測量成果ファイル名").InnerText = "" Then
                                    youchi_h2(l).Rows.Item(gyou2).Cells(1).Value = "-"
                                Else
                                    youchi_h2(l).Rows.Item(gyou2).Cells(1).Value = nodeSEIKA(i).SelectNodes("成果ファイル情報").Item(k3).SelectSingleNode("測量成果ファイル名").InnerText
                                End If
                            End If
                            If nodeSEIKA(i).SelectNodes("成果ファイル情報").Item(k3).SelectNodes("測量成果ファイル名副題").Count = 0 Then
                                youchi_h2(l).Rows.Item(gyou2).Cells(2).Value = "-"
                            Else
                                If nodeSEIKA(i).SelectNodes("成果ファイル情報").Item(k3).SelectSingleNode("測量成果ファイル名副題").InnerText = "" Then
                                    youchi_h2(l).Rows.Item(gyou2).Cells(2).Value = "-"
                                Else
                                    youchi_h2(l).Rows.Item(gyou2).Cells(2).Value = nodeSEIKA(i).SelectNodes("成果ファイル情報").Item(k3).SelectSingleNode("測量成果ファイル名副題").InnerText
                                End If
                            End If

                            ' The path is built the same way as in the per-entry grids, so a
                            ' typical value here is "OTHRS\" or "OTHRS\<sub-category>\".
                            If nodeSEIKA(i).SelectNodes("測量成果区分フォルダ名").Count = 0 Then
                                youchi_h2(l).Rows.Item(gyou2).Cells(7).Value = ""
                            Else
                                If nodeSEIKA(i).SelectSingleNode("測量成果区分フォルダ名").InnerText = "" Then
                                    youchi_h2(l).Rows.Item(gyou2).Cells(7).Value = ""
                                Else
                                    Dim hozonkubunfolder As String = nodeSEIKA(i).SelectSingleNode("測量成果区分フォルダ名").InnerText
                                    If nodeSEIKA(i).SelectNodes("測量細区分フォルダ名").Count = 0 Then
                                        youchi_h2(l).Rows.Item(gyou2).Cells(7).Value = hozonkubunfolder & "\"
                                    Else
                                        If nodeSEIKA(i).SelectSingleNode("測量細区分フォルダ名").InnerText = "" Then
                                            youchi_h2(l).Rows.Item(gyou2).Cells(7).Value = hozonkubunfolder & "\"
                                        Else
                                            Dim hozonsaibetsufolder As String = nodeSEIKA(i).SelectSingleNode("測量細区分フォルダ名").InnerText
                                            youchi_h2(l).Rows.Item(gyou2).Cells(7).Value = hozonkubunfolder & "\" & hozonsaibetsufolder & "\"
                                        End If
                                    End If
                                End If
                            End If

                        Else
                            youchi_h2(l).Rows.Add()
                            Dim gyou3 As Integer = youchi_h2(l).Rows.Count - 1
                            If nodeSEIKA(i).SelectNodes("成果ファイル情報").Item(k3).SelectNodes("測量成果ファイル名").Count = 0 Then
                                youchi_h2(l).Rows.Item(gyou3).Cells(1).Value = "-"
                            Else
                                If nodeSEIKA(i).SelectNodes("成果ファイル情報").Item(k3).SelectSingleNode("測量成果ファイル名").InnerText = "" Then
                                    youchi_h2(l).Rows.Item(gyou3).Cells(1).Value = "-"
                                Else
                                    youchi_h2(l).Rows.Item(gyou3).Cells(1).Value = nodeSEIKA(i).SelectNodes("成果ファイル情報").Item(k3).SelectSingleNode("測量成果ファイル名").InnerText
                                End If
                            End If
                            If nodeSEIKA(i).SelectNodes("成果ファイル情報").Item(k3).SelectNodes("測量成果ファイル名副題").Count = 0 Then
                                youchi_h2(l).Rows.Item(gyou3).Cells(2).Value = "-"
                            Else
                                If nodeSEIKA(i).SelectNodes("成果ファイル情報").Item(k3).SelectSingleNode("測量成果ファイル名副題").InnerText = "" Then
                                    youchi_h2(l).Rows.Item(gyou3).Cells(2).Value = "-"
                                Else
                                    youchi_h2(l).Rows.Item(gyou3).Cells(2).Value = nodeSEIKA(i).SelectNodes("成果ファイル情報").Item(k3).SelectSingleNode("測量成果ファイル名副題").InnerText
                                End If
                            End If

                            If nodeSEIKA(i).SelectNodes("測量成果区分フォルダ名").Count = 0 Then
                                youchi_h2(l).Rows.Item(gyou3).Cells(7).Value = ""
                            Else
                                If nodeSEIKA(i).SelectSingleNode("測量成果区分フォルダ名").InnerText = "" Then
                                    youchi_h2(l).Rows.Item(gyou3).Cells(7).Value = ""
                                Else
                                    Dim hozonkubunfolder As String = nodeSEIKA(i).SelectSingleNode("測量成果区分フォルダ名").InnerText
                                    If nodeSEIKA(i).SelectNodes("測量細区分フォルダ名").Count = 0 Then
                                        youchi_h2(l).Rows.Item(gyou3).Cells(7).Value = hozonkubunfolder & "\"
                                    Else
                                        If nodeSEIKA(i).SelectSingleNode("測量細区分フォルダ名").InnerText = "" Then
                                            youchi_h2(l).Rows.Item(gyou3).Cells(7).Value = hozonkubunfolder & "\"
                                        Else
                                            Dim hozonsaibetsufolder As String = nodeSEIKA(i).SelectSingleNode("測量細区分フォルダ名").InnerText
                                            youchi_h2(l).Rows.Item(gyou3).Cells(7).Value = hozonkubunfolder & "\" & hozonsaibetsufolder & "\"
                                        End If
                                    End If
                                End If
                            End If

                        End If

                    Next
                End If
            Next
            ' Same height rule as the entry grids, 28 per row plus 25, but with a fixed width of
            ' 900 instead of 850.
            gyou = youchi_h2(l).Rows.Count
            youchi_h2(l).Height = 28 * gyou + 25
            youchi_h2(l).Width = 900

            ' When no OTHRS result exists, the label and grid stay in youchi_p but remain
            ' invisible.
            If sonota Then
                yoth_l.Visible = True
                youchi_h2(l).Visible = True
            End If

            AddHandler youchi_h2(l).CellPainting, AddressOf youchi_h2_CellPainting
            AddHandler youchi_h2(l).CellClick, AddressOf youchi_h2_CellClick
            AddHandler youchi_h2(l).CellMouseClick, AddressOf youchi_h2_CellMouseClick

            ' Added last, after yoth_l, so the その他データ label and grid come at the end of youchi_p's
            ' control collection.
            youchi_p.Controls.Add(youchi_h2(l))
        End If

    End Sub

End Class
