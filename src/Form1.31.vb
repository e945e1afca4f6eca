' Fills the leveling-survey panel suijyun_p from two XML files: the survey index at survfile and
' the leveling results file SURV_SJN.XML. For every 測量情報 whose 測量区分 is 水準測量, it adds a one-row
' summary grid (suijyun_h) followed by a results grid (suijyun_h2). The results grid lists the
' 測量成果情報 entries whose folder name ends in the same character as that survey's folder path. A
' final grid in the spare last slot of suijyun_h2, with its label soth_l, gathers every entry
' filed under OTHRS and is shown only when at least one exists. Grade text is translated by
' codechenge, with the form fields beforcode, codefile and aftercode carrying the value in and the
' result out; hidden columns hold the survey index and relative folder path that the shared click
' handlers read.
Option Strict Off
Option Explicit On
Imports System.IO
Imports System.Xml

Partial Public Class Form1
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Each call creates new grids and a new label, reassigns suijyun_l, suijyun_h, suijyun_h2 and
    ''' soth_l, and adds the new controls to suijyun_p; nothing in this method removes controls
    ''' already in the panel.
    ''' </summary>
    Public Sub suijyun()
        ' The heading label is the first control this method adds to suijyun_p, so it precedes
        ' every grid in the panel's control collection.
        suijyun_l = New Label
        Dim n As Integer
        Dim a1 As Integer
        With suijyun_l
            .Size = New System.Drawing.Size(480, 50)
            .Text = "水準測量"
            .Font = New System.Drawing.Font(15, 15)
            .Dock = DockStyle.Fill
            .TextAlign = ContentAlignment.MiddleCenter
        End With
        suijyun_p.Controls.Add(suijyun_l)

        Dim syokika As String
        Dim syokika2 As String
        Dim afr As String
        ' surv stays loaded for the whole method: the area-name lookup later searches all of it,
        ' not just the current 測量情報 node.
        Dim surv As New XmlDocument
        surv.Load(survfile)
        ' nodeList holds every 測量情報 element in document order; its index i, not the grid index j,
        ' is what the summary grid stores in its hidden column.
        Dim nodeList As XmlNodeList = surv.GetElementsByTagName("測量情報")
        Dim i As Integer
        Dim j As Integer
        Dim mh As XmlNodeList
        Dim others As XmlNodeList
        Dim kkk As Boolean
        Dim ele As XmlDocument
        Dim cname As System.Windows.Forms.DataGridViewTextBoxColumn
        Dim ename As System.Windows.Forms.DataGridViewButtonColumn
        Dim hirosa As System.Windows.Forms.DataGridViewTextBoxColumn
        Dim tisuu As System.Windows.Forms.DataGridViewTextBoxColumn
        Dim rinku As System.Windows.Forms.DataGridViewLinkColumn
        Dim kubun As System.Windows.Forms.DataGridViewTextBoxColumn
        Dim title As String
        ' Dir returns only the file name of openfile when that file exists, so the test picks the
        ' folder layout: if the opened file is SURVEY.XML, SUIJUN sits directly under root;
        ' otherwise it is looked for under root\SURVEY.
        If (Dir(openfile) = "SURVEY.XML") Then
            syokika = root & "\SUIJUN\SURV_SJN.XML"
        Else
            syokika = root & "\SURVEY\SUIJUN\SURV_SJN.XML"
        End If
        ' When the results file is missing, no survey grids, no OTHRS grid and no soth_l are
        ' created inside this block.
        If System.IO.File.Exists(syokika) Then
            ele = New XmlDocument
            ele.Load(syokika)
            ' mh is every 測量成果情報 in the results file; both the per-survey loop and the OTHRS pass
            ' scan the whole list by index rather than a subset per survey.
            mh = ele.GetElementsByTagName("測量成果情報")
            others = ele.GetElementsByTagName("その他")
            Dim eleco As Integer
            eleco = mh.Count
            Dim surco As Integer
            surco = nodeList.Count
            Dim count As Integer
            ' count is the number of 測量区分 elements anywhere in surv whose text is exactly 水準測量; it
            ' only sizes the grid arrays below.
            count = surv.SelectNodes("//測量区分[text()='水準測量']").Count
            ' A VB ReDim upper bound of count gives count+1 slots: one per matching survey plus
            ' one spare. The spare slot is index j after the loop, where the OTHRS grid is built.
            ' For example, three leveling surveys give arrays of four, with survey grids at 0 to 2
            ' and the OTHRS grid at 3.
            ReDim suijyun_h(count)
            ReDim suijyun_h2(count)
            ' j advances only for leveling surveys, so j and i diverge once another survey type
            ' comes first. For example, if nodeList(0) is of another type and nodeList(1) is
            ' leveling, grid 0 stores i = 1.
            j = 0
            For i = 0 To surco - 1
                ' Only the first 測量区分 child is compared, by exact text, and the code expects every
                ' 測量情報 to have one.
                If nodeList(i).SelectNodes("測量区分").Item(0).InnerText = "水準測量" Then
                    ' The summary grid is read-only, fixed at one row, and styled so selected
                    ' cells look unselected (white on black), making selection invisible to the
                    ' user.
                    suijyun_h(j) = New DataGridView()
                    With suijyun_h(j)
                        .ColumnCount = 0
                        .ColumnHeadersVisible = True
                        .ColumnHeadersDefaultCellStyle.BackColor = Color.AliceBlue
                        .ColumnHeadersDefaultCellStyle.SelectionBackColor = Color.AliceBlue
                        .ColumnHeadersDefaultCellStyle.SelectionForeColor = Color.Black
                        .ColumnHeadersBorderStyle = DataGridViewHeaderBorderStyle.Single
                        .ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.DisableResizing
                        ' The row height of 30 is the figure the height formula after the row is
                        ' filled relies on.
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
                        .Margin = New System.Windows.Forms.Padding(20, 10, 10, 0)
                        .RowsDefaultCellStyle.Padding = New System.Windows.Forms.Padding(8, 3, 8, 3)
                        .ScrollBars = ScrollBars.Both
                        .ColumnHeadersDefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
                        ' Copying cells to the clipboard leaves out the column header text.
                        .ClipboardCopyMode = System.Windows.Forms.DataGridViewClipboardCopyMode.EnableWithoutHeaderText
                    End With

                    ' Column order here fixes the cell indexes used below: 0 sub-type, 1 location,
                    ' 2 grade/accuracy, 3 hidden node index, 4 detail button.
                    cname = New System.Windows.Forms.DataGridViewTextBoxColumn()
                    With cname
                        .Name = "測量細区分"
                        .SortMode = DataGridViewColumnSortMode.NotSortable
                        .Width = 100
                        .DefaultCellStyle.SelectionBackColor = Color.White
                        .DefaultCellStyle.SelectionForeColor = Color.Black
                    End With
                    suijyun_h(j).Columns.Add(cname)

                    hirosa = New System.Windows.Forms.DataGridViewTextBoxColumn()
                    With hirosa
                        .Name = "場所情報"
                        .Width = 150
                        .SortMode = DataGridViewColumnSortMode.NotSortable
                        .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                        .DefaultCellStyle.SelectionBackColor = Color.White
                        .DefaultCellStyle.SelectionForeColor = Color.Black
                        ' This second Alignment assignment replaces the MiddleRight set two lines
                        ' above, so the column ends up left-aligned; the grade column below does
                        ' the same.
                        .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft
                    End With
                    suijyun_h(j).Columns.Add(hirosa)

                    tisuu = New System.Windows.Forms.DataGridViewTextBoxColumn()
                    With tisuu
                        .Name = "等級精度"
                        .Width = 160
                        .SortMode = DataGridViewColumnSortMode.NotSortable
                        .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                        .DefaultCellStyle.SelectionBackColor = Color.White
                        .DefaultCellStyle.SelectionForeColor = Color.Black
                        .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft
                    End With
                    suijyun_h(j).Columns.Add(tisuu)

                    kubun = New System.Windows.Forms.DataGridViewTextBoxColumn()
                    With kubun
                        .Name = "ノード"
                        ' The hidden ノード column is written at the end of the row setup with the
                        ' 測量情報 index i, so handlers can reach the node without it being shown.
                        .Visible = False
                    End With
                    suijyun_h(j).Columns.Add(kubun)

                    ename = New System.Windows.Forms.DataGridViewButtonColumn()
                    With ename
                        .Name = "測量情報詳細"
                        ' With UseColumnTextForButtonValue every button displays the column Text
                        ' 詳細情報, whatever value the cell holds.
                        .UseColumnTextForButtonValue = True
                        .Text = "詳細情報"
                        .Width = 85
                        .DefaultCellStyle.SelectionBackColor = Color.White
                        .DefaultCellStyle.SelectionForeColor = Color.Black
                    End With
                    suijyun_h(j).Columns.Add(ename)
                    ' The summary grid gets exactly one row, so every cell write below targets
                    ' Rows(0).
                    suijyun_h(j).Rows.Add()

                    ' A dash stands in for any missing element; the same convention runs through
                    ' every cell in both grids.
                    If nodeList(i).SelectNodes("測量細区分").Count = 0 Then
                        suijyun_h(j).Rows(0).Cells(0).Value = "-"
                    Else
                        suijyun_h(j).Rows(0).Cells(0).Value = nodeList(i).SelectSingleNode("測量細区分").InnerText
                    End If
                    If nodeList(i).SelectNodes("測量区域No").Count = 0 Then
                        suijyun_h(j).Rows(0).Cells(1).Value = "-"
                    Else
                        ' The area number is looked up across the whole survey file to find a
                        ' matching area name. For example, number 2 with a 測量区域名 whose sibling
                        ' 測量区域番号 is 2 and whose name is X is shown as "2 ：X"; with no match, just
                        ' "2".
                        syokika2 = nodeList(i).SelectSingleNode("測量区域No").InnerText
                        ' The XPath selects 測量区域名 text nodes whose sibling 測量区域番号 text equals the
                        ' number, and the string is built by plain concatenation of that number.
                        If surv.SelectNodes("//測量区域名[../測量区域番号/text()='" & syokika2 & "']/text()").Count = 0 Then
                            suijyun_h(j).Rows(0).Cells(1).Value = nodeList(i).SelectSingleNode("測量区域No").InnerText
                        Else
                            ' SelectSingleNode returns the first matching text node and Value is
                            ' its text; syokika is reused here as scratch after holding the
                            ' results-file path.
                            syokika = surv.SelectSingleNode("//測量区域名[../測量区域番号/text()='" & syokika2 & "']/text()").Value
                            ' A text node can carry a Nothing value, so this falls back to the
                            ' bare number as at the no-match branch.
                            If syokika Is Nothing Then
                                suijyun_h(j).Rows(0).Cells(1).Value = nodeList(i).SelectSingleNode("測量区域No").InnerText
                            Else
                                suijyun_h(j).Rows(0).Cells(1).Value = nodeList(i).SelectSingleNode("測量区域No").InnerText & " ：" & syokika
                            End If
                        End If
                    End If

                    ' The grade cell is a cascade: no 等級精度 gives a dash; a missing or empty 等級
                    ' falls back to 地図情報レベル; a non-empty 等級 is translated through codechenge.
                    If nodeList(i).SelectNodes("等級精度").Count = 0 Then
                        suijyun_h(j).Rows(0).Cells(2).Value = "-"
                    Else
                        If nodeList(i).SelectNodes("等級精度/等級").Count = 0 Then
                            ' With no 等級 the map level decides: missing gives a dash, exactly 99
                            ' gives 未確定, and anything else becomes a scale string, for example 500
                            ' becoming "1/500".
                            If nodeList(i).SelectNodes("等級精度/地図情報レベル").Count = 0 Then
                                suijyun_h(j).Rows(0).Cells(2).Value = "-"
                            Else
                                If nodeList(i).SelectNodes("等級精度/地図情報レベル").Item(0).InnerText = "99" Then
                                    suijyun_h(j).Rows(0).Cells(2).Value = "未確定"
                                Else
                                    suijyun_h(j).Rows(0).Cells(2).Value = "1/" & nodeList(i).SelectNodes("等級精度/地図情報レベル").Item(0).InnerText
                                End If
                            End If
                        ElseIf nodeList(i).SelectNodes("等級精度/等級").Item(0).InnerText = "" Then
                            ' This branch repeats the map-level fallback for a 等級 element that is
                            ' present but has empty text.
                            If nodeList(i).SelectNodes("等級精度/地図情報レベル").Count = 0 Then
                                suijyun_h(j).Rows(0).Cells(2).Value = "-"
                            Else
                                If nodeList(i).SelectNodes("等級精度/地図情報レベル").Item(0).InnerText = "99" Then
                                    suijyun_h(j).Rows(0).Cells(2).Value = "未確定"
                                Else
                                    suijyun_h(j).Rows(0).Cells(2).Value = "1/" & nodeList(i).SelectNodes("等級精度/地図情報レベル").Item(0).InnerText
                                End If
                            End If
                        Else
                            ' codechenge takes its input from the form fields, not from arguments:
                            ' beforcode and codefile must be set before the call, and aftercode is
                            ' read after it.
                            beforcode = nodeList(i).SelectSingleNode("等級精度/等級").InnerText
                            codefile = FolderName & "\CODE\SURV_SUI.CSV"
                            codechenge()
                            ' A Nothing or empty aftercode shows the raw grade; otherwise the
                            ' grade and its translation are joined with a full-width colon, e.g.
                            ' grade G with translation T shows "G：T".
                            If aftercode Is Nothing Then
                                suijyun_h(j).Rows(0).Cells(2).Value = beforcode
                            Else
                                If aftercode = "" Then
                                    suijyun_h(j).Rows(0).Cells(2).Value = beforcode
                                Else
                                    suijyun_h(j).Rows(0).Cells(2).Value = beforcode & "：" & aftercode
                                End If
                            End If
                            ' Clearing both fields keeps this survey's grade or translation from
                            ' appearing in the next survey's cell if the next call does not
                            ' overwrite aftercode.
                            beforcode = ""
                            aftercode = ""
                        End If
                    End If
                    ' The hidden column gets the position in nodeList, not j, so the row can be
                    ' traced back to its own 測量情報 even when other survey types come in between.
                    suijyun_h(j).Rows(0).Cells(3).Value = i

                    ' Every summary grid shares the same handler methods, so they must tell grids
                    ' apart through their sender argument.
                    AddHandler suijyun_h(j).CellPainting, AddressOf suijyun_h_CellPainting
                    AddHandler suijyun_h(j).CellClick, AddressOf suijyun_h_CellClick

                    ' With the single row, n is 1 and the height is 30 × 1 + 30 = 60: one 30-pixel
                    ' row plus room for the header.
                    n = suijyun_h(j).Rows.Count
                    suijyun_h(j).Height = 30 * n + 30
                    ' Each survey's summary grid is added just before its results grid, so the
                    ' panel's controls run label, then summary/results pairs in survey order.
                    suijyun_p.Controls.Add(suijyun_h(j))


                    ' The results grid uses 25-pixel rows and a top margin of 0 (the summary grid
                    ' has a bottom margin of 0), with the same read-only, invisible-selection
                    ' styling as the summary grid.
                    suijyun_h2(j) = New DataGridView()
                    With suijyun_h2(j)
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
                        .Margin = New System.Windows.Forms.Padding(20, 0, 10, 10)
                        .RowsDefaultCellStyle.Padding = New System.Windows.Forms.Padding(8, 3, 8, 3)
                        .ScrollBars = ScrollBars.Both
                        .ColumnHeadersDefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
                        .ClipboardCopyMode = System.Windows.Forms.DataGridViewClipboardCopyMode.EnableWithoutHeaderText
                    End With

                    ' Column indexes used below: 0 result name, 1 file name (link), 2 subtitle, 3
                    ' result category, 4 file format, 5 software, 6 record format, 7 hidden
                    ' relative path. The OTHRS grid repeats this layout so the shared handlers see
                    ' the same indexes.
                    cname = New System.Windows.Forms.DataGridViewTextBoxColumn()
                    With cname
                        .Name = "測量成果名"
                        .Width = 130
                        .DefaultCellStyle.SelectionBackColor = Color.White
                        .DefaultCellStyle.SelectionForeColor = Color.Black
                        .SortMode = DataGridViewColumnSortMode.NotSortable
                        .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                    End With
                    suijyun_h2(j).Columns.Add(cname)

                    ' The file name is a link column, so its cells render as clickable links
                    ' handled by the grid's click events.
                    rinku = New System.Windows.Forms.DataGridViewLinkColumn()
                    With rinku
                        .Name = "成果ファイル名"
                        .Width = 120
                        .SortMode = DataGridViewColumnSortMode.NotSortable
                        .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                        .DefaultCellStyle.SelectionBackColor = Color.White
                        .DefaultCellStyle.SelectionForeColor = Color.Black
                    End With
                    suijyun_h2(j).Columns.Add(rinku)

                    hirosa = New System.Windows.Forms.DataGridViewTextBoxColumn()
                    With hirosa
                        .Name = "副題"
                        .Width = 150
                        .DefaultCellStyle.SelectionBackColor = Color.White
                        .DefaultCellStyle.SelectionForeColor = Color.Black
                        .SortMode = DataGridViewColumnSortMode.NotSortable
                        .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                    End With
                    suijyun_h2(j).Columns.Add(hirosa)

                    tisuu = New System.Windows.Forms.DataGridViewTextBoxColumn()
                    With tisuu
                        .Name = "成果区分"
                        .Width = 85
                        .DefaultCellStyle.SelectionBackColor = Color.White
                        .DefaultCellStyle.SelectionForeColor = Color.Black
                        .SortMode = DataGridViewColumnSortMode.NotSortable
                        .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                    End With
                    suijyun_h2(j).Columns.Add(tisuu)

                    kubun = New System.Windows.Forms.DataGridViewTextBoxColumn()
                    With kubun
                        .Name = "ファイル形式"
                        .Width = 80
                        .DefaultCellStyle.SelectionBackColor = Color.White
                        .DefaultCellStyle.SelectionForeColor = Color.Black
                        .SortMode = DataGridViewColumnSortMode.NotSortable
                        .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
                    End With
                    suijyun_h2(j).Columns.Add(kubun)

                    hirosa = New System.Windows.Forms.DataGridViewTextBoxColumn()
                    With hirosa
                        .Name = "作成ソフトウェア"
                        .Width = 100
                        .DefaultCellStyle.SelectionBackColor = Color.White
                        .DefaultCellStyle.SelectionForeColor = Color.Black
                        .SortMode = DataGridViewColumnSortMode.NotSortable
                        .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                    End With
                    suijyun_h2(j).Columns.Add(hirosa)

                    hirosa = New System.Windows.Forms.DataGridViewTextBoxColumn()
                    With hirosa
                        .Name = "レコードフォーマット"
                        .Width = 100
                        .DefaultCellStyle.SelectionBackColor = Color.White
                        .DefaultCellStyle.SelectionForeColor = Color.Black
                        .SortMode = DataGridViewColumnSortMode.NotSortable
                        .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                    End With
                    suijyun_h2(j).Columns.Add(hirosa)

                    ' The hidden ファイルパス column (index 7) holds a relative folder path such as
                    ' DATA\X2\ built from the entry's folder names.
                    hirosa = New System.Windows.Forms.DataGridViewTextBoxColumn()
                    With hirosa
                        .Name = "ファイルパス"
                        .Visible = False
                    End With
                    suijyun_h2(j).Columns.Add(hirosa)

                    ' syokika becomes the last character of the survey's folder path. With h20_sur
                    ' set, the record path is used when present and the result path otherwise;
                    ' without h20_sur the record path is always read and must exist.
                    If (h20_sur = True) Then
                        If nodeList(i).SelectNodes("測量記録フォルダパス名").Count = 0 Then
                            syokika = Microsoft.VisualBasic.Right(nodeList(i).SelectSingleNode("測量成果フォルダパス名").InnerText, 1)
                        Else
                            syokika = Microsoft.VisualBasic.Right(nodeList(i).SelectSingleNode("測量記録フォルダパス名").InnerText, 1)
                        End If
                    Else
                        syokika = Microsoft.VisualBasic.Right(nodeList(i).SelectSingleNode("測量記録フォルダパス名").InnerText, 1)
                    End If

                    ' Every 測量成果情報 is tested against this survey; entries with no 測量細区分フォルダ名 are
                    ' skipped and never match any survey here.
                    For a1 = 0 To eleco - 1
                        If mh(a1).SelectNodes("測量細区分フォルダ名").Count = 0 Then
                            Continue For
                        End If
                        syokika2 = Microsoft.VisualBasic.Right(mh(a1).SelectSingleNode("測量細区分フォルダ名").InnerText, 1)
                        ' Matching uses one character only. For example, a survey path ending in
                        ' ...\X2 and an entry folder Y2 both give "2" and match, while X12 and Y2
                        ' also match because only the final 2 is compared.
                        If syokika = syokika2 Then
                            suijyun_h2(j).Rows.Add()
                            Dim kai As Integer
                            ' kai is the index of the row just added, i.e. the entry's first row,
                            ' which receives the entry-level cells.
                            kai = suijyun_h2(j).Rows.Count - 1
                            If mh(a1).SelectNodes("測量成果名称").Count = 0 Then
                                suijyun_h2(j).Rows(kai).Cells(0).Value = "-"
                            Else
                                If mh(a1).SelectSingleNode("測量成果名称").InnerText = "" Then
                                    suijyun_h2(j).Rows(kai).Cells(0).Value = "-"
                                Else
                                    suijyun_h2(j).Rows(kai).Cells(0).Value = mh(a1).SelectSingleNode("測量成果名称").InnerText
                                End If
                            End If
                            ' The category folder name is shown translated: WORK becomes 測量記録,
                            ' DATA 測量成果, OTHRS その他データ; any other text is shown as is, and a
                            ' missing or empty name as a dash.
                            If mh(a1).SelectNodes("測量成果区分フォルダ名").Count = 0 Then
                                suijyun_h2(j).Rows(kai).Cells(3).Value = "-"
                            Else
                                If mh(a1).SelectSingleNode("測量成果区分フォルダ名").InnerText = "" Then
                                    suijyun_h2(j).Rows(kai).Cells(3).Value = "-"
                                Else
                                    If mh(a1).SelectSingleNode("測量成果区分フォルダ名").InnerText = "WORK" Then
                                        suijyun_h2(j).Rows(kai).Cells(3).Value = "測量記録"
                                    ElseIf mh(a1).SelectSingleNode("測量成果区分フォルダ名").InnerText = "DATA" Then
                                        suijyun_h2(j).Rows(kai).Cells(3).Value = "測量成果"
                                    ElseIf mh(a1).SelectSingleNode("測量成果区分フォルダ名").InnerText = "OTHRS" Then
                                        suijyun_h2(j).Rows(kai).Cells(3).Value = "その他データ"
                                    Else
                                        suijyun_h2(j).Rows(kai).Cells(3).Value = mh(a1).SelectSingleNode("測量成果区分フォルダ名").InnerText
                                    End If
                                End If
                            End If

                            If mh(a1).SelectNodes("測量成果ファイル形式").Count = 0 Then
                                suijyun_h2(j).Rows(kai).Cells(4).Value = "-"
                            Else
                                If mh(a1).SelectSingleNode("測量成果ファイル形式").InnerText = "" Then
                                    suijyun_h2(j).Rows(kai).Cells(4).Value = "-"
                                Else
                                    suijyun_h2(j).Rows(kai).Cells(4).Value = mh(a1).SelectSingleNode("測量成果ファイル形式").InnerText
                                End If
                            End If
                            If mh(a1).SelectNodes("測量成果作成ソフトウェア名").Count = 0 Then
                                suijyun_h2(j).Rows(kai).Cells(5).Value = "-"
                            Else
                                If mh(a1).SelectSingleNode("測量成果作成ソフトウェア名").InnerText = "" Then
                                    suijyun_h2(j).Rows(kai).Cells(5).Value = "-"
                                Else
                                    suijyun_h2(j).Rows(kai).Cells(5).Value = mh(a1).SelectSingleNode("測量成果作成ソフトウェア名").InnerText
                                End If
                            End If
                            If mh(a1).SelectNodes("測量成果レコードフォーマット").Count = 0 Then
                                suijyun_h2(j).Rows(kai).Cells(6).Value = "-"
                            Else
                                If mh(a1).SelectSingleNode("測量成果レコードフォーマット").InnerText = "" Then
                                    suijyun_h2(j).Rows(kai).Cells(6).Value = "-"
                                Else
                                    suijyun_h2(j).Rows(kai).Cells(6).Value = mh(a1).SelectSingleNode("測量成果レコードフォーマット").InnerText
                                End If
                            End If

                            Dim afnum As Integer
                            ' afnum is the number of 成果ファイル情報 children; with none, the file name
                            ' and subtitle are dashes and the hidden path cell is never written,
                            ' so it stays empty.
                            afnum = mh(a1).SelectNodes("成果ファイル情報").Count
                            If afnum = 0 Then
                                suijyun_h2(j).Rows(kai).Cells(1).Value = "-"
                                suijyun_h2(j).Rows(kai).Cells(2).Value = "-"
                            End If
                            Dim b As Integer
                            ' The first file shares the entry's row, and each further file adds a
                            ' row holding only file name, subtitle and path. For example, an entry
                            ' with three files takes three rows, and only the first shows name,
                            ' category, format, software and record format.
                            For b = 0 To afnum - 1
                                If b = 0 Then
                                    If mh(a1).SelectNodes("成果ファイル情報").Item(b).SelectNodes("測量成果ファイル名").Count = 0 Then
                                        suijyun_h2(j).Rows(kai).Cells(1).Value = "-"
                                    Else
                                        If mh(a1).SelectNodes("成果ファイル情報").Item(b).SelectSingleNode("測量成果ファイル名").InnerText = "" Then
                                            suijyun_h2(j).Rows(kai).Cells(1).Value = "-"
                                        Else
                                            suijyun_h2(j).Rows(kai).Cells(1).Value = mh(a1).SelectNodes("成果ファイル情報").Item(b).SelectSingleNode("測量成果ファイル名").InnerText
                                        End If
                                    End If
                                    If mh(a1).SelectNodes("成果ファイル情報").Item(b).SelectNodes("測量成果ファイル名副題").Count = 0 Then
                                        suijyun_h2(j).Rows(kai).Cells(2).Value = "-"
                                    Else
                                        If mh(a1).SelectNodes("成果ファイル情報").Item(b).SelectSingleNode("測量成果ファイル名副題").InnerText = "" Then
                                            suijyun_h2(j).Rows(kai).Cells(2).Value = "-"
                                        Else
                                            suijyun_h2(j).Rows(kai).Cells(2).Value = mh(a1).SelectNodes("成果ファイル情報").Item(b).SelectSingleNode("測量成果ファイル名副題").InnerText
                                        End If
                                    End If

                                    ' The path cell joins category folder and sub-type folder with
                                    ' backslashes. For example, DATA and X2 give DATA\X2\; an
                                    ' empty or missing sub-type folder gives DATA\; and an empty
                                    ' or missing category gives an empty string.
                                    If mh(a1).SelectNodes("測量成果区分フォルダ名").Count = 0 Then
                                        suijyun_h2(j).Rows(kai).Cells(7).Value = ""
                                    Else
                                        If mh(a1).SelectSingleNode("測量成果区分フォルダ名").InnerText = "" Then
                                            suijyun_h2(j).Rows(kai).Cells(7).Value = ""
                                        Else
                                            afr = mh(a1).SelectSingleNode("測量成果区分フォルダ名").InnerText
                                            If mh(a1).SelectNodes("測量細区分フォルダ名").Count = 0 Then
                                                suijyun_h2(j).Rows(kai).Cells(7).Value = afr & "\"
                                            Else
                                                If mh(a1).SelectSingleNode("測量細区分フォルダ名").InnerText = "" Then
                                                    suijyun_h2(j).Rows(kai).Cells(7).Value = afr & "\"
                                                Else
                                                    title = mh(a1).SelectSingleNode("測量細区分フォルダ名").InnerText
                                                    suijyun_h2(j).Rows(kai).Cells(7).Value = afr & "\" & title & "\"
                                                End If
                                            End If
                                        End If

                                    End If
                                Else
                                    ' Continuation rows for the second and later files get their
                                    ' own index kai2; cells 0 and 3 to 6 stay unset there.
                                    suijyun_h2(j).Rows.Add()
                                    Dim kai2 As Integer
                                    kai2 = suijyun_h2(j).Rows.Count - 1
                                    If mh(a1).SelectNodes("成果ファイル情報").Item(b).SelectNodes("測量成果ファイル名").Count = 0 Then
                                        suijyun_h2(j).Rows(kai2).Cells(1).Value = "-"
                                    Else
                                        If mh(a1).SelectNodes("成果ファイル情報").Item(b).SelectSingleNode("測量成果ファイル名").InnerText = "" Then
                                            suijyun_h2(j).Rows(kai2).Cells(1).Value = "-"
                                        Else
                                            suijyun_h2(j).Rows(kai2).Cells(1).Value = mh(a1).SelectNodes("成果ファイル情報").Item(b).SelectSingleNode("測量成果ファイル名").InnerText
                                        End If
                                    End If
                                    If mh(a1).SelectNodes("成果ファイル情報").Item(b).SelectNodes("測量成果ファイル名副題").Count = 0 Then
                                        suijyun_h2(j).Rows(kai2).Cells(2).Value = "-"
                                    Else
                                        If mh(a1).SelectNodes("成果ファイル情報").Item(b).SelectSingleNode("測量成果ファイル名副題").InnerText = "" Then
                                            suijyun_h2(j).Rows(kai2).Cells(2).Value = "-"
                                        Else
                                            suijyun_h2(j).Rows(kai2).Cells(2).Value = mh(a1).SelectNodes("成果ファイル情報").Item(b).SelectSingleNode("測量成果ファイル名副題").InnerText
                                        End If
                                    End If
                                    If mh(a1).SelectNodes("測量成果区分フォルダ名").Count = 0 Then
                                        suijyun_h2(j).Rows(kai2).Cells(7).Value = ""
                                    Else
                                        If mh(a1).SelectSingleNode("測量成果区分フォルダ名").InnerText = "" Then
                                            suijyun_h2(j).Rows(kai2).Cells(7).Value = ""
                                        Else
                                            afr = mh(a1).SelectSingleNode("測量成果区分フォルダ名").InnerText
                                            If mh(a1).SelectNodes("測量細区分フォルダ名").Count = 0 Then
                                                suijyun_h2(j).Rows(kai2).Cells(7).Value = afr & "\"
                                            Else
                                                If mh(a1).SelectSingleNode("測量細区分フォルダ名").InnerText = "" Then
                                                    suijyun_h2(j).Rows(kai2).Cells(7).Value = afr & "\"
                                                Else
                                                    title = mh(a1).SelectSingleNode("測量細区分フォルダ名").InnerText
                                                    suijyun_h2(j).Rows(kai2).Cells(7).Value = afr & "\" & title & "\"
                                                End If
                                            End If
                                        End If

                                    End If
                                End If
                            Next
                        End If
                    Next
                    ' Height is 28 per row plus 25 for the header, e.g. three rows give 109; the
                    ' width is fixed at 720, narrower than the OTHRS grid's 900.
                    n = suijyun_h2(j).Rows.Count
                    suijyun_h2(j).Height = 28 * n + 25
                    suijyun_h2(j).Width = 720
                    ' A survey with no matching results gets a hidden grid, but it is still given
                    ' handlers and added to the panel, so array slot j is always filled.
                    If n = 0 Then
                        suijyun_h2(j).Visible = False
                    Else
                    End If


                    ' Odd-numbered survey pairs get yellow headers on both grids, alternating with
                    ' AliceBlue, so neighbouring surveys stand apart.
                    If j Mod 2 = 1 Then
                        suijyun_h2(j).ColumnHeadersDefaultCellStyle.BackColor = System.Drawing.Color.Yellow
                        suijyun_h(j).ColumnHeadersDefaultCellStyle.BackColor = System.Drawing.Color.Yellow
                    End If

                    ' Results grids also listen to CellMouseClick besides CellClick; all results
                    ' grids, including the OTHRS grid, share these three handlers.
                    AddHandler suijyun_h2(j).CellPainting, AddressOf suijyun_h2_CellPainting
                    AddHandler suijyun_h2(j).CellClick, AddressOf suijyun_h2_CellClick
                    AddHandler suijyun_h2(j).CellMouseClick, AddressOf suijyun_h2_CellMouseClick

                    suijyun_p.Controls.Add(suijyun_h2(j))

                    ' j counts built pairs, so after the loop it indexes the spare slot reserved
                    ' by the ReDim.
                    j = j + 1
                End If
            Next
            ' kkk records whether the OTHRS pass added at least one row, and alone decides whether
            ' that grid and its label become visible.
            kkk = False
            ' The OTHRS grid reuses index j, the spare slot just past the last survey pair. It
            ' starts hidden, and its bottom margin of 20 differs from the survey grids.
            suijyun_h2(j) = New DataGridView()
            With suijyun_h2(j)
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
                .Margin = New System.Windows.Forms.Padding(20, 5, 10, 20)
                .RowsDefaultCellStyle.Padding = New System.Windows.Forms.Padding(8, 3, 8, 3)
                .ScrollBars = ScrollBars.Both
                .ColumnHeadersDefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
                .Visible = False
                .ClipboardCopyMode = System.Windows.Forms.DataGridViewClipboardCopyMode.EnableWithoutHeaderText
            End With

            ' The OTHRS grid repeats the per-survey results columns in the same order with the
            ' same names, so the shared handlers read cells at the same indexes. Only the local
            ' variable names used to build the columns differ.
            hirosa = New System.Windows.Forms.DataGridViewTextBoxColumn()
            With hirosa
                .Name = "測量成果名"
                .Width = 130
                .DefaultCellStyle.SelectionBackColor = Color.White
                .DefaultCellStyle.SelectionForeColor = Color.Black
                .SortMode = DataGridViewColumnSortMode.NotSortable
                .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            End With
            suijyun_h2(j).Columns.Add(hirosa)

            rinku = New System.Windows.Forms.DataGridViewLinkColumn()
            With rinku
                .Name = "成果ファイル名"
                .Width = 120
                .SortMode = DataGridViewColumnSortMode.NotSortable
                .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                .DefaultCellStyle.SelectionBackColor = Color.White
                .DefaultCellStyle.SelectionForeColor = Color.Black
            End With
            suijyun_h2(j).Columns.Add(rinku)

            kubun = New System.Windows.Forms.DataGridViewTextBoxColumn()
            With kubun
                .Name = "副題"
                .Width = 150
                .DefaultCellStyle.SelectionBackColor = Color.White
                .DefaultCellStyle.SelectionForeColor = Color.Black
                .SortMode = DataGridViewColumnSortMode.NotSortable
                .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            End With
            suijyun_h2(j).Columns.Add(kubun)

            tisuu = New System.Windows.Forms.DataGridViewTextBoxColumn()
            With tisuu
                .Name = "成果区分"
                .Width = 85
                .DefaultCellStyle.SelectionBackColor = Color.White
                .DefaultCellStyle.SelectionForeColor = Color.Black
                .SortMode = DataGridViewColumnSortMode.NotSortable
                .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            End With
            suijyun_h2(j).Columns.Add(tisuu)

            hirosa = New System.Windows.Forms.DataGridViewTextBoxColumn()
            With hirosa
                .Name = "ファイル形式"
                .Width = 80
                .DefaultCellStyle.SelectionBackColor = Color.White
                .DefaultCellStyle.SelectionForeColor = Color.Black
                .SortMode = DataGridViewColumnSortMode.NotSortable
                .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
            End With
            suijyun_h2(j).Columns.Add(hirosa)

            cname = New System.Windows.Forms.DataGridViewTextBoxColumn()
            With cname
                .Name = "作成ソフトウェア"
                .Width = 100
                .DefaultCellStyle.SelectionBackColor = Color.White
                .DefaultCellStyle.SelectionForeColor = Color.Black
                .SortMode = DataGridViewColumnSortMode.NotSortable
                .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            End With
            suijyun_h2(j).Columns.Add(cname)

            cname = New System.Windows.Forms.DataGridViewTextBoxColumn()
            With cname
                .Name = "レコードフォーマット"
                .Width = 100
                .DefaultCellStyle.SelectionBackColor = Color.White
                .DefaultCellStyle.SelectionForeColor = Color.Black
                .SortMode = DataGridViewColumnSortMode.NotSortable
                .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            End With
            suijyun_h2(j).Columns.Add(cname)

            cname = New System.Windows.Forms.DataGridViewTextBoxColumn()
            With cname
                .Name = "ファイルパス"
                .Visible = False
            End With
            suijyun_h2(j).Columns.Add(cname)
            ' The その他データ label starts hidden and is added to the panel before the OTHRS grid, so
            ' it sits just ahead of that grid.
            soth_l = New Label
            With soth_l
                .Size = New System.Drawing.Size(200, 40)
                .Text = "その他データ"
                .Font = New System.Drawing.Font(10, 10)
                .Dock = DockStyle.Left
                .TextAlign = ContentAlignment.MiddleCenter
                .Visible = False
            End With
            suijyun_p.Controls.Add(soth_l)

            Dim sonota As Integer
            For sonota = 0 To eleco - 1
                ' This is a second pass over every 測量成果情報 regardless of which survey it belongs
                ' to. It collects all results whose category folder is exactly OTHRS, so an entry
                ' can appear both here and in a survey grid whose folder character it matches.
                ' An entry without 測量成果区分フォルダ名 is skipped.
                If mh(sonota).SelectNodes("測量成果区分フォルダ名").Count > 0 AndAlso mh(sonota).SelectSingleNode("測量成果区分フォルダ名").InnerText = "OTHRS" Then
                    ' Rows here follow the same scheme as the per-survey grids: the entry's first
                    ' row takes the entry-level cells, and each additional file adds a row with
                    ' only name, subtitle and path.
                    suijyun_h2(j).Rows.Add()
                    kkk = True
                    Dim kai As Integer
                    kai = suijyun_h2(j).Rows.Count - 1
                    If mh(sonota).SelectNodes("測量成果名称").Count = 0 Then
                        suijyun_h2(j).Rows(kai).Cells(0).Value = "-"
                    Else
                        If mh(sonota).SelectSingleNode("測量成果名称").InnerText = "" Then
                            suijyun_h2(j).Rows(kai).Cells(0).Value = "-"
                        Else
                            suijyun_h2(j).Rows(kai).Cells(0).Value = mh(sonota).SelectSingleNode("測量成果名称").InnerText
                        End If
                    End If
                    ' Because the filter admits only OTHRS entries, this cascade always ends at
                    ' その他データ in this pass.
                    If mh(sonota).SelectNodes("測量成果区分フォルダ名").Count = 0 Then
                        suijyun_h2(j).Rows(kai).Cells(3).Value = "-"
                    Else
                        If mh(sonota).SelectSingleNode("測量成果区分フォルダ名").InnerText = "" Then
                            suijyun_h2(j).Rows(kai).Cells(3).Value = "-"
                        Else
                            If mh(sonota).SelectSingleNode("測量成果区分フォルダ名").InnerText = "WORK" Then
                                suijyun_h2(j).Rows(kai).Cells(3).Value = "測量記録"
                            ElseIf mh(sonota).SelectSingleNode("測量成果区分フォルダ名").InnerText = "DATA" Then
                                suijyun_h2(j).Rows(kai).Cells(3).Value = "測量成果"
                            ElseIf mh(sonota).SelectSingleNode("測量成果区分フォルダ名").InnerText = "OTHRS" Then
                                suijyun_h2(j).Rows(kai).Cells(3).Value = "その他データ"
                            Else
                                suijyun_h2(j).Rows(kai).Cells(3).Value = mh(sonota).SelectSingleNode("測量成果区分フォルダ名").InnerText
                            End If
                        End If
                    End If

                    If mh(sonota).SelectNodes("測量成果ファイル形式").Count = 0 Then
                        suijyun_h2(j).Rows(kai).Cells(4).Value = "-"
                    Else
                        If mh(sonota).SelectSingleNode("測量成果ファイル形式").InnerText = "" Then
                            suijyun_h2(j).Rows(kai).Cells(4).Value = "-"
                        Else
                            suijyun_h2(j).Rows(kai).Cells(4).Value = mh(sonota).SelectSingleNode("測量成果ファイル形式").InnerText
                        End If
                    End If
                    If mh(sonota).SelectNodes("測量成果作成ソフトウェア名").Count = 0 Then
                        suijyun_h2(j).Rows(kai).Cells(5).Value = "-"
                    Else
                        If mh(sonota).SelectSingleNode("測量成果作成ソフトウェア名").InnerText = "" Then
                            suijyun_h2(j).Rows(kai).Cells(5).Value = "-"
                        Else
                            suijyun_h2(j).Rows(kai).Cells(5).Value = mh(sonota).SelectSingleNode("測量成果作成ソフトウェア名").InnerText
                        End If
                    End If
                    If mh(sonota).SelectNodes("測量成果レコードフォーマット").Count = 0 Then
                        suijyun_h2(j).Rows(kai).Cells(6).Value = "-"
                    Else
                        If mh(sonota).SelectSingleNode("測量成果レコードフォーマット").InnerText = "" Then
                            suijyun_h2(j).Rows(kai).Cells(6).Value = "-"
                        Else
                            suijyun_h2(j).Rows(kai).Cells(6).Value = mh(sonota).SelectSingleNode("測量成果レコードフォーマット").InnerText
                        End If
                    End If

                    ' An OTHRS entry with no files gets dashes for file name and subtitle, and its
                    ' path cell stays unset.
                    Dim afnum As Integer
                    afnum = mh(sonota).SelectNodes("成果ファイル情報").Count
                    If afnum = 0 Then
                        suijyun_h2(j).Rows(kai).Cells(1).Value = "-"
                        suijyun_h2(j).Rows(kai).Cells(2).Value = "-"
                    End If
                    Dim b As Integer
                    For b = 0 To afnum - 1
                        If b = 0 Then
                            If mh(sonota).SelectNodes("成果ファイル情報").Item(b).SelectNodes("測量成果ファイル名").Count = 0 Then
                                suijyun_h2(j).Rows(kai).Cells(1).Value = "-"
                            Else
                                If mh(sonota).SelectNodes("成果ファイル情報").Item(b).SelectSingleNode("測量成果ファイル名").InnerText = "" Then
                                    suijyun_h2(j).Rows(kai).Cells(1).Value = "-"
                                Else
                                    suijyun_h2(j).Rows(kai).Cells(1).Value = mh(sonota).SelectNodes("成果ファイル情報").Item(b).SelectSingleNode("測量成果ファイル名").InnerText
                                End If
                            End If
                            If mh(sonota).SelectNodes("成果ファイル情報").Item(b).SelectNodes("測量成果ファイル名副題").Count = 0 Then
                                suijyun_h2(j).Rows(kai).Cells(2).Value = "-"
                            Else
                                If mh(sonota).SelectNodes("成果ファイル情報").Item(b).SelectSingleNode("測量成果ファイル名副題").InnerText = "" Then
                                    suijyun_h2(j).Rows(kai).Cells(2).Value = "-"
                                Else
                                    suijyun_h2(j).Rows(kai).Cells(2).Value = mh(sonota).SelectNodes("成果ファイル情報").Item(b).SelectSingleNode("測量成果ファイル名副題").InnerText
                                End If
                            End If

                            ' The category folder here is always OTHRS, so the path is OTHRS\ or
                            ' OTHRS\ followed by the sub-type folder and a backslash, e.g.
                            ' OTHRS\Y2\.
                            If mh(sonota).SelectNodes("測量成果区分フォルダ名").Count = 0 Then
                                suijyun_h2(j).Rows(kai).Cells(7).Value = ""
                            Else
                                If mh(sonota).SelectSingleNode("測量成果区分フォルダ名").InnerText = "" Then
                                    suijyun_h2(j).Rows(kai).Cells(7).Value = ""
                                Else
                                    afr = mh(sonota).SelectSingleNode("測量成果区分フォルダ名").InnerText
                                    If mh(sonota).SelectNodes("測量細区分フォルダ名").Count = 0 Then
                                        suijyun_h2(j).Rows(kai).Cells(7).Value = afr & "\"
                                    Else
                                        If mh(sonota).SelectSingleNode("測量細区分フォルダ名").InnerText = "" Then
                                            suijyun_h2(j).Rows(kai).Cells(7).Value = afr & "\"
                                        Else
                                            title = mh(sonota).SelectSingleNode("測量細区分フォルダ名").InnerText
                                            suijyun_h2(j).Rows(kai).Cells(7).Value = afr & "\" & title & "\"
                                        End If
                                    End If
                                End If
                            End If
                        Else
                            ' Each extra file of an OTHRS entry adds a row carrying only file
                            ' name, subtitle and path.
                            suijyun_h2(j).Rows.Add()
                            Dim kai2 As Integer
                            kai2 = suijyun_h2(j).Rows.Count - 1
                            If mh(sonota).SelectNodes("成果ファイル情報").Item(b).SelectNodes("測量成果ファイル名").Count = 0 Then
                                suijyun_h2(j).Rows(kai2).Cells(1).Value = "-"
                            Else
                                If mh(sonota).SelectNodes("成果ファイル情報").Item(b).SelectSingleNode("測量成果ファイル名").InnerText = "" Then
                                    suijyun_h2(j).Rows(kai2).Cells(1).Value = "-"
                                Else
                                    suijyun_h2(j).Rows(kai2).Cells(1).Value = mh(sonota).SelectNodes("成果ファイル情報").Item(b).SelectSingleNode("測量成果ファイル名").InnerText
                                End If
                            End If
                            If mh(sonota).SelectNodes("成果ファイル情報").Item(b).SelectNodes("測量成果ファイル名副題").Count = 0 Then
                                suijyun_h2(j).Rows(kai2).Cells(2).Value = "-"
                            Else
                                If mh(sonota).SelectNodes("成果ファイル情報").Item(b).SelectSingleNode("測量成果ファイル名副題").InnerText = "" Then
                                    suijyun_h2(j).Rows(kai2).Cells(2).Value = "-"
                                Else
                                    suijyun_h2(j).Rows(kai2).Cells(2).Value = mh(sonota).SelectNodes("成果ファイル情報").Item(b).SelectSingleNode("測量成果ファイル名副題").InnerText
                                End If
                            End If
                            If mh(sonota).SelectNodes("測量成果区分フォルダ名").Count = 0 Then
                                suijyun_h2(j).Rows(kai2).Cells(7).Value = ""
                            Else
                                If mh(sonota).SelectSingleNode("測量成果区分フォルダ名").InnerText = "" Then
                                    suijyun_h2(j).Rows(kai2).Cells(7).Value = ""
                                Else
                                    afr = mh(sonota).SelectSingleNode("測量成果区分フォルダ名").InnerText
                                    If mh(sonota).SelectNodes("測量細区分フォルダ名").Count = 0 Then
                                        suijyun_h2(j).Rows(kai2).Cells(7).Value = afr & "\"
                                    Else
                                        If mh(sonota).SelectSingleNode("測量細区分フォルダ名").InnerText = "" Then
                                            suijyun_h2(j).Rows(kai2).Cells(7).Value = afr & "\"
                                        Else
                                            title = mh(sonota).SelectSingleNode("測量細区分フォルダ名").InnerText
                                            suijyun_h2(j).Rows(kai2).Cells(7).Value = afr & "\" & title & "\"
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    Next
                End If
            Next
            ' The same height formula as the survey grids applies, with a wider fixed width of
            ' 900.
            n = suijyun_h2(j).Rows.Count
            suijyun_h2(j).Height = 28 * n + 25
            suijyun_h2(j).Width = 900
            ' The label and grid are shown together only if at least one OTHRS row was added;
            ' otherwise both stay hidden but remain in the panel.
            If kkk = True Then
                soth_l.Visible = True
                suijyun_h2(j).Visible = True
            End If
        End If

        ' These lines run after the End If and use whatever slot j indexes at that point; when the
        ' results file existed, that is the OTHRS grid built above.
        AddHandler suijyun_h2(j).CellPainting, AddressOf suijyun_h2_CellPainting
        AddHandler suijyun_h2(j).CellClick, AddressOf suijyun_h2_CellClick
        AddHandler suijyun_h2(j).CellMouseClick, AddressOf suijyun_h2_CellMouseClick

        ' The OTHRS grid is added last, after every survey pair and the soth_l label.
        suijyun_p.Controls.Add(suijyun_h2(j))

    End Sub

End Class
