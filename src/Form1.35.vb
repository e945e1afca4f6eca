' Builds the route-survey (路線測量) page inside rosen_p from two XML files: the survey index loaded
' from survfile and the results index SURV_RSN.XML, found in a ROSEN folder under root. Each 測量情報
' entry whose first 測量区分 is 路線測量 gets a pair of read-only grids: a one-row header grid in
' rosen_h(sc) and a grid in rosen_h2(sc) listing the result files whose 測量細区分フォルダ名 matches that
' survey's folder name. After those pairs, one more grid in the spare last slot of rosen_h2 lists
' every result entry whose category folder is OTHRS, under a label that is shown only when such
' entries exist. The same sc index ties each header grid to its detail grid, and the header's
' hidden ノード cell keeps the entry's position in the 測量情報 list. Click and paint behaviour comes
' from handlers that rosen attaches but that live elsewhere in Form1.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports System.IO

Partial Public Class Form1
	Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Fills rosen_p by appending controls in a fixed order: title label, then a header grid and a
    ''' detail grid for each route survey, then the その他データ label and its grid. It reads survfile,
    ''' openfile, root and h20_sur, and it resizes rosen_h and rosen_h2 on each call.
    ''' </summary>
    Sub rosen()
        Dim i As Integer
        Dim k As Integer
        Dim l As Integer
        Dim sc As Integer
        Dim rowCount As Integer

        ' Title label for the page, added to rosen_p first so it comes before all the grids.
        rosen_l = New Label
        With rosen_l
            .Size = New Size(480, 50)
            .Text = "路線測量"
            .Font = New System.Drawing.Font(15, 15)
            .Dock = DockStyle.Fill
            .TextAlign = ContentAlignment.MiddleCenter
        End With
        rosen_p.Controls.Add(rosen_l)

  
        ' Survey index: its 測量情報 entries decide how many grid pairs are built and what their
        ' header rows show.
        Dim doc As New System.Xml.XmlDocument
        doc.Load(survfile)

        Dim nodelist As System.Xml.XmlNodeList
        Dim member As System.Xml.XmlElement

        ' Found by tag name anywhere in the document, so the index i used below counts entries
        ' across the whole file, not per parent.
        nodelist = doc.GetElementsByTagName("測量情報")

        Dim filePath As String


        ' Dir returns only the file name of openfile, or an empty string when the file is missing.
        ' If the opened file is SURVEY.XML itself, root is taken to be the SURVEY folder;
        ' otherwise the SURVEY folder is assumed to sit under root. The match is on exact text.
        If Dir(openfile) = "SURVEY.XML" Then
            filePath = root & "\ROSEN\SURV_RSN.XML"
        Else
            filePath = root & "\SURVEY\ROSEN\SURV_RSN.XML"
        End If

        ' Nothing inside this block runs when the results index is missing, so the title label is
        ' then the only control this method builds in its body.
        If System.IO.File.Exists(filePath) = True Then



            Dim doc2 As New System.Xml.XmlDocument
            doc2.Load(filePath)

            Dim nodelist2 As System.Xml.XmlNodeList
            Dim nodelist3 As System.Xml.XmlNodeList

            ' Result entries: each one describes a group of result files and names the
            ' sub-category folder (測量細区分フォルダ名) that links it to a survey.
            nodelist2 = doc2.GetElementsByTagName("測量成果情報")
            nodelist3 = doc2.GetElementsByTagName("その他")

            Dim j As Integer
            ' j bounds the inner scan over result entries; every route survey scans all j entries,
            ' so the work grows as surveys times result entries.
            j = nodelist2.Count

            Dim i2 As Integer
            i2 = nodelist.Count

            Dim i3 As Integer
            ' Counts 測量区分 elements equal to 路線測量 anywhere in the index, which sizes the grid
            ' arrays before the loop knows how many pairs it will build.
            i3 = doc.SelectNodes("//測量区分[text()='路線測量']").Count

            ' ReDim gives upper bound i3, so each array has i3 + 1 slots: one per route survey
            ' plus a spare slot that rosen_h2 later uses for the その他データ grid. Any grids stored
            ' here earlier are dropped from the array.
            ReDim rosen_h(i3)
            ReDim rosen_h2(i3)

            ' sc counts the route surveys handled so far; it indexes both arrays, so a header grid
            ' and its detail grid always share the same index.
            sc = 0


            ' i walks every 測量情報 entry, including non-route ones, and that raw position is what
            ' gets saved in the hidden ノード cell.
            For i = 0 To i2 - 1
                ' Only the first 測量区分 child is compared; entries of other survey types are skipped
                ' without using a slot.
                If nodelist.Item(i).SelectNodes("測量区分").Item(0).InnerText = "路線測量" Then


                    ' Header grid: one row describing the survey, with a button that opens its
                    ' details.
                    rosen_h(sc) = New DataGridView
                    With rosen_h(sc)

                        ' Columns are added by hand below, so the grid starts with none.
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
                        ' Clearing CurrentCell keeps the grid from showing a selected cell when it
                        ' first appears.
                        .CurrentCell = Nothing
                 
                        ' Bottom margin is 0 here and the detail grid's top margin is 0, so the
                        ' two grids of one survey sit together, with space only above the header
                        ' and below the details.
                        .Margin = New Padding(20, 10, 10, 0)
                   
                        .RowsDefaultCellStyle.Padding = New Padding(8, 3, 8, 3)

                        .ScrollBars = ScrollBars.Both
                        .ColumnHeadersDefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter


                        ' Ctrl+C copies the selected cell values without the column header text.
                        .ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
                    End With

                    ' Column index 0: sub-category (測量細区分) of the survey.
                    Dim name1 As DataGridViewTextBoxColumn
                    name1 = New DataGridViewTextBoxColumn
                    With name1
                        .Name = "測量細区分"
                        .SortMode = DataGridViewColumnSortMode.NotSortable
                        .Width = 100
                        ' Selection colours match the normal white/black look, so clicked cells do
                        ' not appear highlighted.
                        .DefaultCellStyle.SelectionBackColor = Color.White
                        .DefaultCellStyle.SelectionForeColor = Color.Black
                    End With
                    rosen_h(sc).Columns.Add(name1)

                    Dim basho As DataGridViewTextBoxColumn
                    basho = New DataGridViewTextBoxColumn
                    With basho
                        .Name = "場所情報"
                        .Width = 150
                        .SortMode = DataGridViewColumnSortMode.NotSortable
                        ' Alignment is set twice in this block; the later MiddleLeft assignment is
                        ' the one that stays.
                        .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                        .DefaultCellStyle.SelectionBackColor = Color.White
                        .DefaultCellStyle.SelectionForeColor = Color.Black
                        .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft
                    End With
                    rosen_h(sc).Columns.Add(basho)

                    Dim tokusei As DataGridViewTextBoxColumn
                    tokusei = New DataGridViewTextBoxColumn
                    With tokusei
                        .Name = "等級精度"
                        .Width = 160
                        .SortMode = DataGridViewColumnSortMode.NotSortable
                        .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                        .DefaultCellStyle.SelectionBackColor = Color.White
                        .DefaultCellStyle.SelectionForeColor = Color.Black
                        .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft
                    End With
                    rosen_h(sc).Columns.Add(tokusei)

                    ' Column index 3, hidden: keeps the survey's position i in nodelist so that a
                    ' click on this row can be traced back to its 測量情報 entry.
                    Dim n1 As DataGridViewTextBoxColumn
                    n1 = New DataGridViewTextBoxColumn
                    With n1
                        .Name = "ノード"
                        .Visible = False
                    End With
                    rosen_h(sc).Columns.Add(n1)

                    ' Column index 4: a button column whose button text comes from the column, not
                    ' from the cell value.
                    Dim detail As DataGridViewButtonColumn
                    detail = New DataGridViewButtonColumn
                    With detail
                        .Name = "測量情報詳細"
                        ' With this set, every button in the column shows 詳細情報 and the cell's own
                        ' Value is ignored.
                        .UseColumnTextForButtonValue = True
                        .Text = "詳細情報"

                        .Width = 85
                        .DefaultCellStyle.SelectionBackColor = Color.White
                        .DefaultCellStyle.SelectionForeColor = Color.Black
                    End With
                    rosen_h(sc).Columns.Add(detail)


                    ' The header grid always has exactly one row, at index 0, which the cell
                    ' writes below fill in.
                    rosen_h(sc).Rows.Add()


                    ' A missing element shows "-" so the cell is never left blank.
                    If nodelist.Item(i).SelectNodes("測量細区分").Count = 0 Then
                        rosen_h(sc).Rows(0).Cells(0).Value = "-"
                    Else
                        rosen_h(sc).Rows(0).Cells(0).Value = nodelist.Item(i).SelectSingleNode("測量細区分").InnerText
                    End If


                    Dim code As String
                    Dim name2 As String

                    ' Column 1 shows the area number, followed by its area name when the index
                    ' holds a 測量区域名 whose sibling 測量区域番号 has the same text.
                    If nodelist.Item(i).SelectNodes("測量区域No").Count = 0 Then
                        rosen_h(sc).Rows(0).Cells(1).Value = "-"
                    Else
                        code = nodelist.Item(i).SelectSingleNode("測量区域No").InnerText
                        ' The XPath looks through the whole document for a 測量区域番号 equal to code,
                        ' then takes the text of its sibling 測量区域名; with no match only the number
                        ' is shown.
                        If doc.SelectNodes("//測量区域名[../測量区域番号/text()='" & code & "']/text()").Count = 0 Then
                            rosen_h(sc).Rows(0).Cells(1).Value = nodelist.Item(i).SelectSingleNode("測量区域No").InnerText
                        Else
                            ' Value of the first matching text node is taken; the Nothing check
                            ' below covers a text node with no value.
                            name2 = doc.SelectSingleNode("//測量区域名[../測量区域番号/text()='" & code & "']/text()").Value
                            If name2 Is Nothing Then
                                rosen_h(sc).Rows(0).Cells(1).Value = nodelist.Item(i).SelectSingleNode("測量区域No").InnerText
                            Else
                                ' For example, code 3 with area name A gives "3 ：A".
                                rosen_h(sc).Rows(0).Cells(1).Value = nodelist.Item(i).SelectSingleNode("測量区域No").InnerText & " " & "：" & name2
                            End If
                        End If
                    End If

                    ' Column 2 shows the map information level as a scale: a missing 等級精度 or
                    ' 地図情報レベル gives "-", and 99 gives 未確定.
                    If nodelist.Item(i).SelectNodes("等級精度").Count = 0 Then
                        rosen_h(sc).Rows(0).Cells(2).Value = "-"
                    Else
                        If nodelist.Item(i).SelectNodes("等級精度/地図情報レベル").Count = 0 Then

                            rosen_h(sc).Rows(0).Cells(2).Value = "-"
                        Else
                            ' Only the first 地図情報レベル under 等級精度 is read.
                            If nodelist.Item(i).SelectNodes("等級精度/地図情報レベル").Item(0).InnerText = "99" Then
                                rosen_h(sc).Rows(0).Cells(2).Value = "未確定"
                            Else
                                ' The stored level is the scale denominator, so a value of 2500 is
                                ' shown as "1/2500".
                                rosen_h(sc).Rows(0).Cells(2).Value = "1/" & nodelist.Item(i).SelectNodes("等級精度/地図情報レベル").Item(0).InnerText
                            End If
                        End If
                    End If


                    'ノード
                    rosen_h(sc).Rows(0).Cells(3).Value = i
                    ' Handlers are attached to each grid as it is built; rosen_h_CellClick and
                    ' rosen_h_CellPainting are shared by all header grids, so they have to work
                    ' out from the sender which grid was hit.
                    AddHandler rosen_h(sc).CellPainting, AddressOf Me.rosen_h_CellPainting
                    AddHandler rosen_h(sc).CellClick, AddressOf Me.rosen_h_CellClick


                    ' rowCount is reused below for the detail grid.
                    rowCount = rosen_h(sc).Rows.Count
                    ' Height fits the rows plus the header: with its single 30-pixel row it comes
                    ' to 30 * 1 + 30 = 60.
                    rosen_h(sc).Height = 30 * rowCount + 30

                    ' The header grid is added to rosen_p just before its detail grid, so the two
                    ' keep the same order in the panel's controls.
                    rosen_p.Controls.Add(rosen_h(sc))

                    ' Detail grid: one or more rows per matching result entry, one row for each
                    ' result file.
                    rosen_h2(sc) = New DataGridView
                    With rosen_h2(sc)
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

                        ' Top margin 0 puts this grid directly under its header grid; bottom
                        ' margin 10 separates it from the next survey.
                        .Margin = New Padding(20, 0, 10, 10)

                        .RowsDefaultCellStyle.Padding = New Padding(8, 3, 8, 3)

                        .ScrollBars = ScrollBars.Both
                        .ColumnHeadersDefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter


                        .ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
                    End With

                    ' Column index 0: result name (測量成果名称), filled only on the first row of each
                    ' result entry.
                    Dim seikaname As DataGridViewTextBoxColumn
                    seikaname = New DataGridViewTextBoxColumn
                    With seikaname
                        .Name = "測量成果名"

                        .Width = 130
                        .DefaultCellStyle.SelectionBackColor = Color.White
                        .DefaultCellStyle.SelectionForeColor = Color.Black
                        .SortMode = DataGridViewColumnSortMode.NotSortable
                        .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                    End With
                    rosen_h2(sc).Columns.Add(seikaname)

                    ' Column index 1: file name, drawn as a link so it looks clickable.
                    Dim filename As DataGridViewLinkColumn
                    filename = New DataGridViewLinkColumn
                    With filename
                        .Name = "成果ファイル名"

                        .Width = 120
                        .SortMode = DataGridViewColumnSortMode.NotSortable
                        .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                        .DefaultCellStyle.SelectionBackColor = Color.White
                        .DefaultCellStyle.SelectionForeColor = Color.Black
                    End With
                    rosen_h2(sc).Columns.Add(filename)

                    Dim subname As DataGridViewTextBoxColumn
                    subname = New DataGridViewTextBoxColumn
                    With subname
                        .Name = "副題"

                        .Width = 150
                        .DefaultCellStyle.SelectionBackColor = Color.White
                        .DefaultCellStyle.SelectionForeColor = Color.Black
                        .SortMode = DataGridViewColumnSortMode.NotSortable
                        .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                    End With
                    rosen_h2(sc).Columns.Add(subname)

                    Dim p_type As DataGridViewTextBoxColumn
                    p_type = New DataGridViewTextBoxColumn
                    With p_type
                        .Name = "成果区分"
                        .Width = 85
                        .DefaultCellStyle.SelectionBackColor = Color.White
                        .DefaultCellStyle.SelectionForeColor = Color.Black
                        .SortMode = DataGridViewColumnSortMode.NotSortable
                        .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                    End With
                    rosen_h2(sc).Columns.Add(p_type)

                    Dim filetype As DataGridViewTextBoxColumn
                    filetype = New DataGridViewTextBoxColumn
                    With filetype
                        .Name = "ファイル形式"
                        .Width = 80
                        .DefaultCellStyle.SelectionBackColor = Color.White
                        .DefaultCellStyle.SelectionForeColor = Color.Black
                        .SortMode = DataGridViewColumnSortMode.NotSortable
                        .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
                    End With
                    rosen_h2(sc).Columns.Add(filetype)


                    Dim sw_type As DataGridViewTextBoxColumn
                    sw_type = New DataGridViewTextBoxColumn
                    With sw_type
                        .Name = "作成ソフトウェア"
                        .Width = 100
                        .DefaultCellStyle.SelectionBackColor = Color.White
                        .DefaultCellStyle.SelectionForeColor = Color.Black
                        .SortMode = DataGridViewColumnSortMode.NotSortable
                        .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                    End With
                    rosen_h2(sc).Columns.Add(sw_type)

                    Dim rformat As DataGridViewTextBoxColumn
                    rformat = New DataGridViewTextBoxColumn
                    With rformat
                        .Name = "レコードフォーマット"
                        .Width = 100
                        .DefaultCellStyle.SelectionBackColor = Color.White
                        .DefaultCellStyle.SelectionForeColor = Color.Black
                        .SortMode = DataGridViewColumnSortMode.NotSortable
                        .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                    End With
                    rosen_h2(sc).Columns.Add(rformat)


                    ' Column index 7, hidden: relative folder built from the category folder and
                    ' sub-category folder, for example "DATA\SUB1\"; the file name itself is in
                    ' column 1.
                    Dim way As DataGridViewTextBoxColumn
                    way = New DataGridViewTextBoxColumn
                    With way
                        .Name = "ファイルパス"
                        .Visible = False
                    End With
                    rosen_h2(sc).Columns.Add(way)


                    ' folder_name is the survey's folder path with its first 18 characters
                    ' dropped; it is compared to 測量細区分フォルダ名 to find this survey's result entries.
                    Dim folder_name As String
                    ' With h20_sur set, the record folder path (測量記録フォルダパス名) is used when present
                    ' and the result folder path (測量成果フォルダパス名) otherwise; without it, only the
                    ' record folder path is read.
                    If h20_sur = True Then
                        If nodelist.Item(i).SelectNodes("測量記録フォルダパス名").Count = 0 Then
                            ' Mid starts at the 19th character, so a path of 18 characters
                            ' followed by ABC gives "ABC"; a path of 18 characters or fewer gives
                            ' an empty string.
                            folder_name = VB.Mid(nodelist.Item(i).SelectSingleNode("測量成果フォルダパス名").InnerText, 19)
                        Else
                            folder_name = VB.Mid(nodelist.Item(i).SelectSingleNode("測量記録フォルダパス名").InnerText, 19)
                        End If
                    Else
                        folder_name = VB.Mid(nodelist.Item(i).SelectSingleNode("測量記録フォルダパス名").InnerText, 19)
                    End If

                    ' Every result entry is checked against this survey's folder name; entries are
                    ' shown in the results index's order.
                    For k = 0 To j - 1
                        ' Entries without 測量細区分フォルダ名 cannot match any survey and are skipped here,
                        ' though they can still show up in the その他データ grid.
                        If nodelist2.Item(k).SelectNodes("測量細区分フォルダ名").Count = 0 Then

                        Else
                            Dim folder_name2 As String
                            folder_name2 = nodelist2.Item(k).SelectSingleNode("測量細区分フォルダ名").InnerText

                            ' The match is on exact text; an entry can match more than one survey
                            ' if several surveys trim to the same folder name.
                            If folder_name = folder_name2 Then

                                ' First row for this result entry: it gets the entry's name,
                                ' category, format, software and record format plus its first
                                ' file.
                                rosen_h2(sc).Rows.Add()
                                Dim rowCount2 As Integer
                                ' Index of the row just added, which is the last row.
                                rowCount2 = rosen_h2(sc).Rows.Count - 1

                                ' Each field below follows the same rule: a missing element or
                                ' empty text shows "-".
                                If nodelist2.Item(k).SelectNodes("測量成果名称").Count = 0 Then
                                    rosen_h2(sc).Rows(rowCount2).Cells(0).Value = "-"
                                Else
                                    If nodelist2.Item(k).SelectSingleNode("測量成果名称").InnerText = "" Then
                                        rosen_h2(sc).Rows(rowCount2).Cells(0).Value = "-"
                                    Else
                                        rosen_h2(sc).Rows(rowCount2).Cells(0).Value = nodelist2.Item(k).SelectSingleNode("測量成果名称").InnerText
                                    End If
                                End If

                                ' Column 3 turns the category folder into a label: WORK becomes
                                ' 測量記録, DATA becomes 測量成果, OTHRS becomes その他データ, and any other
                                ' name is shown as is.
                                If nodelist2.Item(k).SelectNodes("測量成果区分フォルダ名").Count = 0 Then
                                    rosen_h2(sc).Rows(rowCount2).Cells(3).Value = "-"
                                Else
                                    If nodelist2.Item(k).SelectSingleNode("測量成果区分フォルダ名").InnerText = "" Then
                                        rosen_h2(sc).Rows(rowCount2).Cells(3).Value = "-"
                                    Else
                                        If nodelist2.Item(k).SelectSingleNode("測量成果区分フォルダ名").InnerText = "WORK" Then
                                            rosen_h2(sc).Rows(rowCount2).Cells(3).Value = "測量記録"
                                        ElseIf nodelist2.Item(k).SelectSingleNode("測量成果区分フォルダ名").InnerText = "DATA" Then
                                            rosen_h2(sc).Rows(rowCount2).Cells(3).Value = "測量成果"
                                        ElseIf nodelist2.Item(k).SelectSingleNode("測量成果区分フォルダ名").InnerText = "OTHRS" Then
                                            rosen_h2(sc).Rows(rowCount2).Cells(3).Value = "その他データ"
                                        Else
                                            rosen_h2(sc).Rows(rowCount2).Cells(3).Value = nodelist2.Item(k).SelectSingleNode("測量成果区分フォルダ名").InnerText
                                        End If
                                    End If
                                End If

                                ' Column 4: file format, column 5: creating software, column 6:
                                ' record format, each taken straight from the entry.
                                If nodelist2.Item(k).SelectNodes("測量成果ファイル形式").Count = 0 Then
                                    rosen_h2(sc).Rows(rowCount2).Cells(4).Value = "-"
                                Else
                                    If nodelist2.Item(k).SelectSingleNode("測量成果ファイル形式").InnerText = "" Then
                                        rosen_h2(sc).Rows(rowCount2).Cells(4).Value = "-"
                                    Else
                                        rosen_h2(sc).Rows(rowCount2).Cells(4).Value = nodelist2.Item(k).SelectSingleNode("測量成果ファイル形式").InnerText
                                    End If
                                End If

                                If nodelist2.Item(k).SelectNodes("測量成果作成ソフトウェア名").Count = 0 Then
                                    rosen_h2(sc).Rows(rowCount2).Cells(5).Value = "-"
                                Else
                                    If nodelist2.Item(k).SelectSingleNode("測量成果作成ソフトウェア名").InnerText = "" Then
                                        rosen_h2(sc).Rows(rowCount2).Cells(5).Value = "-"
                                    Else
                                        rosen_h2(sc).Rows(rowCount2).Cells(5).Value = nodelist2.Item(k).SelectSingleNode("測量成果作成ソフトウェア名").InnerText
                                    End If
                                End If

                                If nodelist2.Item(k).SelectNodes("測量成果レコードフォーマット").Count = 0 Then
                                    rosen_h2(sc).Rows(rowCount2).Cells(6).Value = "-"
                                Else
                                    If nodelist2.Item(k).SelectSingleNode("測量成果レコードフォーマット").InnerText = "" Then
                                        rosen_h2(sc).Rows(rowCount2).Cells(6).Value = "-"
                                    Else
                                        rosen_h2(sc).Rows(rowCount2).Cells(6).Value = nodelist2.Item(k).SelectSingleNode("測量成果レコードフォーマット").InnerText
                                    End If
                                End If


                                ' rresult is the number of 成果ファイル情報 children; each one becomes a
                                ' row with its file name, subtitle and folder path.
                                Dim rresult As Integer
                                rresult = nodelist2.Item(k).SelectNodes("成果ファイル情報").Count
                                Dim l2 As Integer
                                Dim ln As Integer

                                ' An entry with no files keeps one row, with "-" for file name and
                                ' subtitle, and its path cell is left unset.
                                If rresult = 0 Then
                                    rosen_h2(sc).Rows(rowCount2).Cells(1).Value = "-"
                                    rosen_h2(sc).Rows(rowCount2).Cells(2).Value = "-"

                                Else
                                    ' For an entry with 3 files this fills the metadata row for
                                    ' file 0 and adds two more rows for files 1 and 2, so the
                                    ' entry takes 3 rows.
                                    For l2 = 0 To rresult - 1
                                        ' The first file shares the row already holding the
                                        ' entry's metadata, so no row is added for it.
                                        If l2 = 0 Then
                                            If nodelist2.Item(k).SelectNodes("成果ファイル情報").Item(l2).SelectNodes("測量成果ファイル名").Count = 0 Then
                                                rosen_h2(sc).Rows(rowCount2).Cells(1).Value = "-"
                                            Else
                                                If nodelist2.Item(k).SelectNodes("成果ファイル情報").Item(l2).SelectSingleNode("測量成果ファイル名").InnerText = "" Then
                                                    rosen_h2(sc).Rows(rowCount2).Cells(1).Value = "-"
                                                Else
                                                    rosen_h2(sc).Rows(rowCount2).Cells(1).Value = nodelist2.Item(k).SelectNodes("成果ファイル情報").Item(l2).SelectSingleNode("測量成果ファイル名").InnerText
                                                End If
                                            End If

                                            If nodelist2.Item(k).SelectNodes("成果ファイル情報").Item(l2).SelectNodes("測量成果ファイル名副題").Count = 0 Then
                                                rosen_h2(sc).Rows(rowCount2).Cells(2).Value = "-"
                                            Else
                                                If nodelist2.Item(k).SelectNodes("成果ファイル情報").Item(l2).SelectSingleNode("測量成果ファイル名副題").InnerText = "" Then
                                                    rosen_h2(sc).Rows(rowCount2).Cells(2).Value = "-"
                                                Else
                                                    rosen_h2(sc).Rows(rowCount2).Cells(2).Value = nodelist2.Item(k).SelectNodes("成果ファイル情報").Item(l2).SelectSingleNode("測量成果ファイル名副題").InnerText
                                                End If
                                            End If
                                            ' Column 7 is empty when there is no category folder;
                                            ' otherwise it is the category folder with a trailing
                                            ' backslash, followed by the sub-category folder and
                                            ' another backslash when that is present and not
                                            ' empty.
                                            If nodelist2.Item(k).SelectNodes("測量成果区分フォルダ名").Count = 0 Then
                                                rosen_h2(sc).Rows(rowCount2).Cells(7).Value = ""
                                            Else
                                                If nodelist2.Item(k).SelectSingleNode("測量成果区分フォルダ名").InnerText = "" Then
                                                    rosen_h2(sc).Rows(rowCount2).Cells(7).Value = ""
                                                Else
                                                    Dim kw4 As String
                                                    kw4 = nodelist2.Item(k).SelectSingleNode("測量成果区分フォルダ名").InnerText
                                                    ' For example, category DATA with sub-category SUB1
                                                    ' gives "DATA\SUB1\"; with no sub-category it gives
                                                    ' "DATA\".
                                                    If nodelist2.Item(k).SelectNodes("測量細区分フォルダ名").Count = 0 Then
                                                        rosen_h2(sc).Rows(rowCount2).Cells(7).Value = kw4 & "\"
                                                    Else
                                                        If nodelist2.Item(k).SelectSingleNode("測量細区分フォルダ名").InnerText = "" Then
                                                            rosen_h2(sc).Rows(rowCount2).Cells(7).Value = kw4 & "\"
                                                        Else
                                                            Dim kw3 As String
                                                            kw3 = nodelist2.Item(k).SelectSingleNode("測量細区分フォルダ名").InnerText
                                                            ' The path is relative; whatever uses column 7 has
                                                            ' to supply the base folder.
                                                            rosen_h2(sc).Rows(rowCount2).Cells(7).Value = kw4 & "\" & kw3 & "\"
                                                        End If
                                                    End If
                                                End If
                                            End If

                                        Else
                                            ' Each file after the first gets its own row, with
                                            ' columns 0 and 3 to 6 left empty so the entry's
                                            ' metadata is shown only once.
                                            rosen_h2(sc).Rows.Add()
                                            Dim rowCount3 As Integer
                                            rowCount3 = rosen_h2(sc).Rows.Count - 1

                                            ' Same file name and subtitle rules as for the first
                                            ' file, written to the new row.
                                            If nodelist2.Item(k).SelectNodes("成果ファイル情報").Item(l2).SelectNodes("測量成果ファイル名").Count = 0 Then
                                                rosen_h2(sc).Rows(rowCount3).Cells(1).Value = "-"
                                            Else
                                                If nodelist2.Item(k).SelectNodes("成果ファイル情報").Item(l2).SelectSingleNode("測量成果ファイル名").InnerText = "" Then
                                                    rosen_h2(sc).Rows(rowCount3).Cells(1).Value = "-"
                                                Else
                                                    rosen_h2(sc).Rows(rowCount3).Cells(1).Value = nodelist2.Item(k).SelectNodes("成果ファイル情報").Item(l2).SelectSingleNode("測量成果ファイル名").InnerText
                                                End If
                                            End If

                                            If nodelist2.Item(k).SelectNodes("成果ファイル情報").Item(l2).SelectNodes("測量成果ファイル名副題").Count = 0 Then
                                                rosen_h2(sc).Rows(rowCount3).Cells(2).Value = "-"
                                            Else
                                                If nodelist2.Item(k).SelectNodes("成果ファイル情報").Item(l2).SelectSingleNode("測量成果ファイル名副題").InnerText = "" Then
                                                    rosen_h2(sc).Rows(rowCount3).Cells(2).Value = "-"
                                                Else
                                                    rosen_h2(sc).Rows(rowCount3).Cells(2).Value = nodelist2.Item(k).SelectNodes("成果ファイル情報").Item(l2).SelectSingleNode("測量成果ファイル名副題").InnerText
                                                End If
                                            End If

                                            ' The path is rebuilt for each row from the same
                                            ' entry, so every row of an entry gets the same column
                                            ' 7 value.
                                            If nodelist2.Item(k).SelectNodes("測量成果区分フォルダ名").Count = 0 Then
                                                rosen_h2(sc).Rows(rowCount3).Cells(7).Value = ""
                                            Else
                                                If nodelist2.Item(k).SelectSingleNode("測量成果区分フォルダ名").InnerText = "" Then
                                                    rosen_h2(sc).Rows(rowCount3).Cells(7).Value = ""
                                                Else
                                                    Dim kw7 As String
                                                    kw7 = nodelist2.Item(k).SelectSingleNode("測量成果区分フォルダ名").InnerText
                                                    If nodelist2.Item(k).SelectNodes("測量細区分フォルダ名").Count = 0 Then
                                                        rosen_h2(sc).Rows(rowCount3).Cells(7).Value = kw7 & "\"
                                                    Else
                                                        If nodelist2.Item(k).SelectSingleNode("測量細区分フォルダ名").InnerText = "" Then
                                                            rosen_h2(sc).Rows(rowCount3).Cells(7).Value = kw7 & "\"
                                                        Else
                                                            Dim kw6 As String
                                                            kw6 = nodelist2.Item(k).SelectSingleNode("測量細区分フォルダ名").InnerText
                                                            rosen_h2(sc).Rows(rowCount3).Cells(7).Value = kw7 & "\" & kw6 & "\"
                                                        End If
                                                    End If
                                                End If
                                            End If
                                        End If

                                    Next

                                End If

                            End If

                        End If

                    Next

                    ' Height covers every row at 28 pixels plus a 25-pixel header: 3 rows give 28
                    ' * 3 + 25 = 109.
                    rowCount = rosen_h2(sc).Rows.Count
                    ' 28 per row is a little more than RowTemplate.Height of 25, which leaves some
                    ' space for the row borders.
                    rosen_h2(sc).Height = 28 * rowCount + 25
                    rosen_h2(sc).Width = 850


                    ' A survey with no matching result files keeps its header grid, but its empty
                    ' detail grid is hidden; it is still added to the panel and still uses slot
                    ' sc.
                    If rowCount = 0 Then
                        rosen_h2(sc).Visible = False
                    Else
                    End If

                    ' Odd-numbered surveys get yellow headers on both grids, so neighbouring
                    ' surveys alternate AliceBlue and yellow (sc 0 AliceBlue, 1 yellow, 2
                    ' AliceBlue).
                    If sc Mod 2 = 1 Then
                        rosen_h2(sc).ColumnHeadersDefaultCellStyle.BackColor = Color.Yellow
                        rosen_h(sc).ColumnHeadersDefaultCellStyle.BackColor = Color.Yellow
                    End If


                    ' The detail grids share these three handlers, which must tell from the sender
                    ' which grid was clicked or painted.
                    AddHandler rosen_h2(sc).CellPainting, AddressOf Me.rosen_h2_CellPainting
                    AddHandler rosen_h2(sc).CellClick, AddressOf Me.rosen_h2_CellClick
                    AddHandler rosen_h2(sc).CellMouseClick, AddressOf Me.rosen_h2_CellMouseClick

                    ' The detail grid goes in right after its header grid, keeping the pairs in
                    ' order within rosen_p.
                    rosen_p.Controls.Add(rosen_h2(sc))
                    ' sc moves on only for route surveys, so after the loop it equals the number
                    ' of grid pairs built and points at the spare array slot.
                    sc = sc + 1

                End If
            Next

            ' se records whether any OTHRS entry was found; it alone decides whether the label and
            ' grid below become visible.
            Dim se As Boolean
            se = False

            ' The spare slot rosen_h2(sc), past the last survey pair, holds the grid of all その他データ
            ' entries. No header grid is made for it.
            rosen_h2(sc) = New DataGridView
            With rosen_h2(sc)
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

                ' Larger bottom margin, 20, leaves space after the last grid on the page.
                .Margin = New Padding(20, 5, 10, 20)

                .RowsDefaultCellStyle.Padding = New Padding(8, 3, 8, 3)

                .ScrollBars = ScrollBars.Both
                .ColumnHeadersDefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter


                ' Hidden by default; it is shown only if the scan below finds at least one OTHRS
                ' entry.
                .Visible = False
                .ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
            End With

            ' The columns, widths and index order match the per-survey detail grids, so the shared
            ' rosen_h2 handlers can treat this grid the same way.
            Dim seikaname4 As DataGridViewTextBoxColumn
            seikaname4 = New DataGridViewTextBoxColumn
            With seikaname4
                .Name = "測量成果名"

                .Width = 130
                .DefaultCellStyle.SelectionBackColor = Color.White
                .DefaultCellStyle.SelectionForeColor = Color.Black
                .SortMode = DataGridViewColumnSortMode.NotSortable
                .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            End With
            rosen_h2(sc).Columns.Add(seikaname4)

            Dim filename4 As DataGridViewLinkColumn
            filename4 = New DataGridViewLinkColumn
            With filename4
                .Name = "成果ファイル名"

                .Width = 120
                .SortMode = DataGridViewColumnSortMode.NotSortable
                .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                .DefaultCellStyle.SelectionBackColor = Color.White
                .DefaultCellStyle.SelectionForeColor = Color.Black
            End With
            rosen_h2(sc).Columns.Add(filename4)

            Dim subname4 As DataGridViewTextBoxColumn
            subname4 = New DataGridViewTextBoxColumn
            With subname4
                .Name = "副題"

                .Width = 150
                .DefaultCellStyle.SelectionBackColor = Color.White
                .DefaultCellStyle.SelectionForeColor = Color.Black
                .SortMode = DataGridViewColumnSortMode.NotSortable
                .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            End With
            rosen_h2(sc).Columns.Add(subname4)

            Dim p_type4 As DataGridViewTextBoxColumn
            p_type4 = New DataGridViewTextBoxColumn
            With p_type4
                .Name = "成果区分"
                .Width = 85
                .DefaultCellStyle.SelectionBackColor = Color.White
                .DefaultCellStyle.SelectionForeColor = Color.Black
                .SortMode = DataGridViewColumnSortMode.NotSortable
                .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            End With
            rosen_h2(sc).Columns.Add(p_type4)

            Dim filetype4 As DataGridViewTextBoxColumn
            filetype4 = New DataGridViewTextBoxColumn
            With filetype4
                .Name = "ファイル形式"
                .Width = 80
                .DefaultCellStyle.SelectionBackColor = Color.White
                .DefaultCellStyle.SelectionForeColor = Color.Black
                .SortMode = DataGridViewColumnSortMode.NotSortable
                .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
            End With
            rosen_h2(sc).Columns.Add(filetype4)


            Dim sw_type4 As DataGridViewTextBoxColumn
            sw_type4 = New DataGridViewTextBoxColumn
            With sw_type4
                .Name = "作成ソフトウェア"
                .Width = 100
                .DefaultCellStyle.SelectionBackColor = Color.White
                .DefaultCellStyle.SelectionForeColor = Color.Black
                .SortMode = DataGridViewColumnSortMode.NotSortable
                .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            End With
            rosen_h2(sc).Columns.Add(sw_type4)

            Dim rformat4 As DataGridViewTextBoxColumn
            rformat4 = New DataGridViewTextBoxColumn
            With rformat4
                .Name = "レコードフォーマット"
                .Width = 100
                .DefaultCellStyle.SelectionBackColor = Color.White
                .DefaultCellStyle.SelectionForeColor = Color.Black
                .SortMode = DataGridViewColumnSortMode.NotSortable
                .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            End With
            rosen_h2(sc).Columns.Add(rformat4)


            ' Column index 7, hidden, holds the relative folder path as in the per-survey grids.
            Dim way4 As DataGridViewTextBoxColumn
            way4 = New DataGridViewTextBoxColumn
            With way4
                .Name = "ファイルパス"
                .Visible = False
            End With
            rosen_h2(sc).Columns.Add(way4)

            ' Section label for the その他データ grid; it is added before that grid so it comes above it
            ' in the panel's order.
            roth_l = New Label
            With roth_l
                .Size = New Size(200, 40)
                .Text = "その他データ"
                .Font = New System.Drawing.Font(10, 10)
                .Dock = DockStyle.Left
                .TextAlign = ContentAlignment.MiddleCenter
                ' Hidden along with its grid, so a page without OTHRS data shows neither.
                .Visible = False
            End With
            ' Docked left with a fixed size of 200 by 40, unlike the grids, which are docked to
            ' fill.
            rosen_p.Controls.Add(roth_l)


            For k = 0 To nodelist2.Count - 1
                    ' Like the per-survey loop, this checks the Count of 測量成果区分フォルダ名 first, so an
                    ' entry lacking it is not treated as OTHRS.
                    If nodelist2.Item(k).SelectNodes("測量成果区分フォルダ名").Count > 0 AndAlso nodelist2.Item(k).SelectSingleNode("測量成果区分フォルダ名").InnerText = "OTHRS" Then
                        ' Rows here are collected from every result entry in the file, whatever
                        ' its sub-category folder, so an OTHRS entry can appear both here and in a
                        ' survey's detail grid.
                        rosen_h2(sc).Rows.Add()
                        ' se is set only when an OTHRS entry is found, not when all rows are
                        ' filled.
                        se = True

                    ' Index of the row just added for this entry's metadata and first file.
                    Dim rowCount7 As Integer
                        rowCount7 = rosen_h2(sc).Rows.Count - 1

                        If nodelist2.Item(k).SelectNodes("測量成果名称").Count = 0 Then
                            rosen_h2(sc).Rows(rowCount7).Cells(0).Value = "-"
                        Else
                            If nodelist2.Item(k).SelectSingleNode("測量成果名称").InnerText = "" Then
                                rosen_h2(sc).Rows(rowCount7).Cells(0).Value = "-"
                            Else
                                rosen_h2(sc).Rows(rowCount7).Cells(0).Value = nodelist2.Item(k).SelectSingleNode("測量成果名称").InnerText
                            End If
                        End If

                        ' The category here is always OTHRS, so column 3 always shows その他データ; the
                        ' other branches follow the per-survey code.
                        If nodelist2.Item(k).SelectNodes("測量成果区分フォルダ名").Count = 0 Then
                            rosen_h2(sc).Rows(rowCount7).Cells(3).Value = "-"
                        Else
                            If nodelist2.Item(k).SelectSingleNode("測量成果区分フォルダ名").InnerText = "" Then
                                rosen_h2(sc).Rows(rowCount7).Cells(3).Value = "-"
                            Else
                                If nodelist2.Item(k).SelectSingleNode("測量成果区分フォルダ名").InnerText = "WORK" Then
                                    rosen_h2(sc).Rows(rowCount7).Cells(3).Value = "測量記録"
                                ElseIf nodelist2.Item(k).SelectSingleNode("測量成果区分フォルダ名").InnerText = "DATA" Then
                                    rosen_h2(sc).Rows(rowCount7).Cells(3).Value = "測量成果"
                                ElseIf nodelist2.Item(k).SelectSingleNode("測量成果区分フォルダ名").InnerText = "OTHRS" Then
                                    rosen_h2(sc).Rows(rowCount7).Cells(3).Value = "その他データ"
                                Else
                                    rosen_h2(sc).Rows(rowCount7).Cells(3).Value = nodelist2.Item(k).SelectSingleNode("測量成果区分フォルダ名").InnerText
                                End If
                            End If
                        End If

                        If nodelist2.Item(k).SelectNodes("測量成果ファイル形式").Count = 0 Then
                            rosen_h2(sc).Rows(rowCount7).Cells(4).Value = "-"
                        Else
                            If nodelist2.Item(k).SelectSingleNode("測量成果ファイル形式").InnerText = "" Then
                                rosen_h2(sc).Rows(rowCount7).Cells(4).Value = "-"
                            Else
                                rosen_h2(sc).Rows(rowCount7).Cells(4).Value = nodelist2.Item(k).SelectSingleNode("測量成果ファイル形式").InnerText
                            End If
                        End If

                        If nodelist2.Item(k).SelectNodes("測量成果作成ソフトウェア名").Count = 0 Then
                            rosen_h2(sc).Rows(rowCount7).Cells(5).Value = "-"
                        Else
                            If nodelist2.Item(k).SelectSingleNode("測量成果作成ソフトウェア名").InnerText = "" Then
                                rosen_h2(sc).Rows(rowCount7).Cells(5).Value = "-"
                            Else
                                rosen_h2(sc).Rows(rowCount7).Cells(5).Value = nodelist2.Item(k).SelectSingleNode("測量成果作成ソフトウェア名").InnerText
                            End If
                        End If

                        If nodelist2.Item(k).SelectNodes("測量成果レコードフォーマット").Count = 0 Then
                            rosen_h2(sc).Rows(rowCount7).Cells(6).Value = "-"
                        Else
                            If nodelist2.Item(k).SelectSingleNode("測量成果レコードフォーマット").InnerText = "" Then
                                rosen_h2(sc).Rows(rowCount7).Cells(6).Value = "-"
                            Else
                                rosen_h2(sc).Rows(rowCount7).Cells(6).Value = nodelist2.Item(k).SelectSingleNode("測量成果レコードフォーマット").InnerText
                            End If
                        End If


                        ' Files are laid out as in the per-survey grids: the first shares the
                        ' metadata row and each later file gets its own row.
                        Dim rresult7 As Integer
                        rresult7 = nodelist2.Item(k).SelectNodes("成果ファイル情報").Count
                        Dim l7 As Integer
                        Dim ln7 As Integer

                        If rresult7 = 0 Then
                            rosen_h2(sc).Rows(rowCount7).Cells(1).Value = "-"
                            rosen_h2(sc).Rows(rowCount7).Cells(2).Value = "-"

                        Else
                            ' Loops over every 成果ファイル情報 of this entry; when there are none, the
                            ' row above keeps "-" for file name and subtitle.
                            For l7 = 0 To rresult7 - 1
                                If l7 = 0 Then
                                    If nodelist2.Item(k).SelectNodes("成果ファイル情報").Item(l7).SelectNodes("測量成果ファイル名").Count = 0 Then
                                        rosen_h2(sc).Rows(rowCount7).Cells(1).Value = "-"
                                    Else
                                        If nodelist2.Item(k).SelectNodes("成果ファイル情報").Item(l7).SelectSingleNode("測量成果ファイル名").InnerText = "" Then
                                            rosen_h2(sc).Rows(rowCount7).Cells(1).Value = "-"
                                        Else
                                            rosen_h2(sc).Rows(rowCount7).Cells(1).Value = nodelist2.Item(k).SelectNodes("成果ファイル情報").Item(l7).SelectSingleNode("測量成果ファイル名").InnerText
                                        End If
                                    End If

                                    If nodelist2.Item(k).SelectNodes("成果ファイル情報").Item(l7).SelectNodes("測量成果ファイル名副題").Count = 0 Then
                                        rosen_h2(sc).Rows(rowCount7).Cells(2).Value = "-"
                                    Else
                                        If nodelist2.Item(k).SelectNodes("成果ファイル情報").Item(l7).SelectSingleNode("測量成果ファイル名副題").InnerText = "" Then
                                            rosen_h2(sc).Rows(rowCount7).Cells(2).Value = "-"
                                        Else
                                            rosen_h2(sc).Rows(rowCount7).Cells(2).Value = nodelist2.Item(k).SelectNodes("成果ファイル情報").Item(l7).SelectSingleNode("測量成果ファイル名副題").InnerText
                                        End If
                                    End If
                                    If nodelist2.Item(k).SelectNodes("測量成果区分フォルダ名").Count = 0 Then
                                        rosen_h2(sc).Rows(rowCount7).Cells(7).Value = ""
                                    Else
                                        If nodelist2.Item(k).SelectSingleNode("測量成果区分フォルダ名").InnerText = "" Then
                                            rosen_h2(sc).Rows(rowCount7).Cells(7).Value = ""
                                        Else
                                            Dim kw4 As String
                                            kw4 = nodelist2.Item(k).SelectSingleNode("測量成果区分フォルダ名").InnerText
                                            If nodelist2.Item(k).SelectNodes("測量細区分フォルダ名").Count = 0 Then
                                                rosen_h2(sc).Rows(rowCount7).Cells(7).Value = kw4 & "\"
                                            Else
                                                If nodelist2.Item(k).SelectSingleNode("測量細区分フォルダ名").InnerText = "" Then
                                                    rosen_h2(sc).Rows(rowCount7).Cells(7).Value = kw4 & "\"
                                                Else
                                                    Dim kw3 As String
                                                    kw3 = nodelist2.Item(k).SelectSingleNode("測量細区分フォルダ名").InnerText
                                                    rosen_h2(sc).Rows(rowCount7).Cells(7).Value = kw4 & "\" & kw3 & "\"
                                                End If
                                            End If
                                        End If
                                    End If
                                Else
                                    ' Extra files get new rows with only the file name, subtitle
                                    ' and path filled.
                                    rosen_h2(sc).Rows.Add()
                                    Dim rowCount8 As Integer
                                    rowCount8 = rosen_h2(sc).Rows.Count - 1

                                    If nodelist2.Item(k).SelectNodes("成果ファイル情報").Item(l7).SelectNodes("測量成果ファイル名").Count = 0 Then
                                        rosen_h2(sc).Rows(rowCount8).Cells(1).Value = "-"
                                    Else
                                        If nodelist2.Item(k).SelectNodes("成果ファイル情報").Item(l7).SelectSingleNode("測量成果ファイル名").InnerText = "" Then
                                            rosen_h2(sc).Rows(rowCount8).Cells(1).Value = "-"
                                        Else
                                            rosen_h2(sc).Rows(rowCount8).Cells(1).Value = nodelist2.Item(k).SelectNodes("成果ファイル情報").Item(l7).SelectSingleNode("測量成果ファイル名").InnerText
                                        End If
                                    End If

                                    If nodelist2.Item(k).SelectNodes("成果ファイル情報").Item(l7).SelectNodes("測量成果ファイル名副題").Count = 0 Then
                                        rosen_h2(sc).Rows(rowCount8).Cells(2).Value = "-"
                                    Else
                                        If nodelist2.Item(k).SelectNodes("成果ファイル情報").Item(l7).SelectSingleNode("測量成果ファイル名副題").InnerText = "" Then
                                            rosen_h2(sc).Rows(rowCount8).Cells(2).Value = "-"
                                        Else
                                            rosen_h2(sc).Rows(rowCount8).Cells(2).Value = nodelist2.Item(k).SelectNodes("成果ファイル情報").Item(l7).SelectSingleNode("測量成果ファイル名副題").InnerText
                                        End If
                                    End If

                                    ' Because the category is OTHRS, the path here starts with
                                    ' "OTHRS\", followed by the sub-category folder when there is
                                    ' one.
                                    If nodelist2.Item(k).SelectNodes("測量成果区分フォルダ名").Count = 0 Then
                                        rosen_h2(sc).Rows(rowCount8).Cells(7).Value = ""
                                    Else
                                        If nodelist2.Item(k).SelectSingleNode("測量成果区分フォルダ名").InnerText = "" Then
                                            rosen_h2(sc).Rows(rowCount8).Cells(7).Value = ""
                                        Else
                                            Dim kw7 As String
                                            kw7 = nodelist2.Item(k).SelectSingleNode("測量成果区分フォルダ名").InnerText
                                            If nodelist2.Item(k).SelectNodes("測量細区分フォルダ名").Count = 0 Then
                                                rosen_h2(sc).Rows(rowCount8).Cells(7).Value = kw7 & "\"
                                            Else
                                                If nodelist2.Item(k).SelectSingleNode("測量細区分フォルダ名").InnerText = "" Then
                                                    rosen_h2(sc).Rows(rowCount8).Cells(7).Value = kw7 & "\"
                                                Else
                                                    Dim kw6 As String
                                                    kw6 = nodelist2.Item(k).SelectSingleNode("測量細区分フォルダ名").InnerText
                                                    rosen_h2(sc).Rows(rowCount8).Cells(7).Value = kw7 & "\" & kw6 & "\"
                                                End If
                                            End If
                                        End If
                                    End If
                                End If

                            Next

                        End If
                    End If
                Next

            ' Height uses the same rule as the per-survey grids: 28 pixels per row plus a 25-pixel
            ' header, so no rows gives 25.
            rowCount = rosen_h2(sc).Rows.Count
            rosen_h2(sc).Height = 28 * rowCount + 25

            ' Slightly wider than the per-survey detail grids (900 against 850).
            rosen_h2(sc).Width = 900

            ' Label and grid are shown together, only when at least one OTHRS entry was listed.
            If se = True Then
                roth_l.Visible = True
                rosen_h2(sc).Visible = True
            End If
        End If


        ' These handler hookups and the Add below are outside the file-exists block; they act on
        ' the grid in the spare slot, the same way as for the per-survey detail grids.
        AddHandler rosen_h2(sc).CellPainting, AddressOf Me.rosen_h2_CellPainting
        AddHandler rosen_h2(sc).CellClick, AddressOf Me.rosen_h2_CellClick
        AddHandler rosen_h2(sc).CellMouseClick, AddressOf Me.rosen_h2_CellMouseClick

        ' Added last, so the その他データ grid comes after all survey pairs and after its label in
        ' rosen_p.
        rosen_p.Controls.Add(rosen_h2(sc))

    End Sub


End Class
