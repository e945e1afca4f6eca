' Builds the control-point survey section inside the panel kiten_p. It reads the survey index XML
' in survfile and, if it exists, the results file SURV_KTN.XML. For each 測量情報 whose 測量区分 is 基準点測量
' it creates two read-only grids that share one index, j, in kiten_h and kiten_h2: a one-row
' summary and a list of that entry's result files. Result entries are tied to a survey entry when
' the last characters of their folder names match. Every entry filed under OTHRS is also collected
' into one more kiten_h2 grid in the slot after the last pair, which shows only when there are
' such entries. The routine depends on form-level state set elsewhere (survfile, openfile, root,
' FolderName, h20_sur) and on the shared code-lookup fields beforcode, codefile and aftercode used
' with codechenge.
Imports System
Imports System.IO

Imports Microsoft
Imports System.Windows
Imports System.Windows.Forms
Imports System.Data.OleDb
Imports System.Drawing.Imaging
Imports System.Drawing
Imports System.Runtime.InteropServices
Imports System.ComponentModel
Imports System.Drawing.Drawing2D

Partial Public Class Form1
    Inherits Form

    '---------------------------------------------------------------------------------------------
    Sub kiten()
        ' j counts the survey entries matched so far and is the shared index into kiten_h and
        ' kiten_h2. i walks nl_s in the first loop and nl in the other-data loop. ksnum sizes the
        ' grid arrays. sokunum is reused as a row count when each grid's height is set.
        Dim j As Integer
        ' kiten_l is a form-level field, so each call replaces it with a new label instead of
        ' reusing an old one.
        kiten_l = New Label
        Dim i As Integer
        Dim ksnum As Integer
        Dim sokunum As Integer


        kiten_l.Size = New Size(480, 50)
        kiten_l.Text = "基準点測量"
        kiten_l.Font = New Font(15, 15)
        kiten_l.Dock = DockStyle.Fill
        kiten_l.TextAlign = ContentAlignment.MiddleCenter
        ' The title label is the first control added to kiten_p. Every grid built below is added
        ' after it.
        kiten_p.Controls.Add(kiten_l)

        ' The whole survey index file is loaded. nl_s lists every 測量情報 node in document order, and
        ' a node's position in this list is later stored in its summary grid.
        Dim xml_s As Xml.XmlDocument = New Xml.XmlDocument
        xml_s.Load(survfile)
        Dim nl_s As Xml.XmlNodeList
        nl_s = xml_s.GetElementsByTagName("測量情報")

        Dim kitenfile As String
        ' Dir returns only the file-name part of openfile when that file exists. If the opened
        ' file is SURVEY.XML itself, root is taken as the folder holding KITEN directly. Otherwise
        ' a SURVEY level is inserted between root and KITEN.
        If Dir(openfile, FileAttribute.Normal) = "SURVEY.XML" Then
            kitenfile = root & "\KITEN\SURV_KTN.XML"
        Else
            kitenfile = root & "\SURVEY\KITEN\SURV_KTN.XML"
        End If

        ' With no results file, no grids are built inside this block, and only the title label is
        ' in place.
        If File.Exists(kitenfile) Then
            Dim xml_k As Xml.XmlDocument = New Xml.XmlDocument
            xml_k.Load(kitenfile)
            Dim nl As Xml.XmlNodeList
            Dim nl_oth As Xml.XmlNodeList
            ' nl holds every 測量成果情報 in the results file. It is scanned once for each matched
            ' survey entry and once more for the other-data grid.
            nl = xml_k.GetElementsByTagName("測量成果情報")
            nl_oth = xml_k.GetElementsByTagName("その他")

            Dim ks_s As Integer
            ' ks_s is the number of 測量情報 nodes of every kind. The loop below filters them by
            ' survey type.
            ks_s = nl_s.Count

            '---------------------항목 갯수
            ksnum = xml_s.SelectNodes("//測量区分[text()='基準点測量']").Count

            ' ReDim creates ksnum+1 slots, numbered 0 to ksnum. For example, with two matching
            ' entries, slots 0 and 1 hold the summary/file pairs and kiten_h2(2) becomes the
            ' other-data grid. kiten_h(2) is never filled. The loop below tests only the first
            ' 測量区分 child of each 測量情報, while ksnum counts matches anywhere in the document. The
            ' two counts are expected to agree.
            ReDim kiten_h(ksnum)
            ReDim kiten_h2(ksnum)
            ' j starts at 0 and rises only after a matching entry has both its grids built, so
            ' kiten_h(j) and kiten_h2(j) always describe the same survey entry.
            j = 0
            For i = 0 To ks_s - 1
                ' Only the first 測量区分 child decides whether this 測量情報 belongs to the control-point
                ' survey.
                If nl_s(i).SelectNodes("測量区分").Item(0).InnerText = "基準点測量" Then
                    ' This is the summary grid: one row holding subdivision, area, grade/accuracy,
                    ' a hidden node index and a details button.
                    kiten_h(j) = New DataGridView
                    With kiten_h(j)
                        ' Clearing the column count first means the columns added below are the
                        ' only ones. Cell indexes 0 to 4 then follow their order of addition.
                        .ColumnCount = 0

                        .ColumnHeadersVisible = True
                        'データグリッドビューで列ヘッダーのスタイルを変更する
                        .ColumnHeadersDefaultCellStyle.BackColor = Color.AliceBlue
                        .ColumnHeadersDefaultCellStyle.SelectionBackColor = Color.AliceBlue
                        .ColumnHeadersDefaultCellStyle.SelectionForeColor = Color.Black

                        '特に指定しなければ境界線も表示されない
                        .ColumnHeadersBorderStyle = DataGridViewHeaderBorderStyle.Single
                        .ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.DisableResizing

                        ' The 30-pixel row height matches the 30-per-row term used when the grid's
                        ' height is set further down.
                        .RowTemplate.Height = 30
                        .RowHeadersVisible = False 'set it to false if not needed
                        .BackgroundColor = Color.LightYellow
                        .BorderStyle = BorderStyle.None

                        .GridColor = Color.Black
                        .AllowUserToAddRows = False
                        .AllowUserToDeleteRows = False
                        .AllowUserToResizeColumns = True
                        .AllowUserToResizeRows = False
                        ' The grid is read-only, but clicks on the button and the cells still
                        ' raise CellClick for the handler attached below.
                        .ReadOnly = True
                        .Dock = DockStyle.Fill
                        .CurrentCell = Nothing
                        ' The top margin is 10 and the bottom margin is 0, so this summary sits
                        ' directly against the file grid that follows it. That grid uses a top
                        ' margin of 0.
                        .Margin = New Padding(20, 10, 10, 0)
                        .RowsDefaultCellStyle.Padding = New Padding(8, 3, 8, 3)

                        .ScrollBars = ScrollBars.Both

                        .ColumnHeadersDefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
                        ' Copying to the clipboard takes cell values only, without the header row.
                        .ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText

                        '------------------------------------------------------------------ 헤더
                        Dim cl1 As New DataGridViewTextBoxColumn
                        With cl1
                            .Name = "測量細区分"
                            .SortMode = DataGridViewColumnSortMode.NotSortable
                            .Width = 100
                            .DefaultCellStyle.SelectionBackColor = Color.White
                            .DefaultCellStyle.SelectionForeColor = Color.Black
                        End With
                        kiten_h(j).Columns.Add(cl1)

                        Dim cl3 As New DataGridViewTextBoxColumn
                        With cl3
                            .Name = "場所情報"
                            .Width = 150
                            .SortMode = DataGridViewColumnSortMode.NotSortable
                            .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                            .DefaultCellStyle.SelectionBackColor = Color.White
                            .DefaultCellStyle.SelectionForeColor = Color.Black
                            ' This second Alignment assignment overrides the MiddleRight set just
                            ' above, so the area cells end up left-aligned.
                            .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft
                        End With
                        kiten_h(j).Columns.Add(cl3)

                        Dim cl4 As New DataGridViewTextBoxColumn
                        With cl4
                            .Name = "等級精度"
                            .Width = 160
                            .SortMode = DataGridViewColumnSortMode.NotSortable
                            .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                            .DefaultCellStyle.SelectionBackColor = Color.White
                            .DefaultCellStyle.SelectionForeColor = Color.Black
                            ' Here too the later MiddleLeft wins over the MiddleRight set above.
                            .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft
                        End With
                        kiten_h(j).Columns.Add(cl4)
                        ' The hidden column at cell index 3 keeps the position of this entry in
                        ' nl_s. This lets a row be traced back to nl_s(i) without searching the
                        ' XML again.
                        Dim nd_num As New DataGridViewTextBoxColumn
                        With nd_num
                            .Name = "ノード"
                            .Visible = False
                        End With
                        kiten_h(j).Columns.Add(nd_num)

                        Dim cl5 As New DataGridViewButtonColumn
                        With cl5
                            .Name = "測量情報詳細"
                            ' With UseColumnTextForButtonValue set, every row's button shows the
                            ' column text 詳細情報, whatever its cell value holds.
                            .UseColumnTextForButtonValue = True
                            .Text = "詳細情報"
                            .Width = 85
                            .DefaultCellStyle.SelectionBackColor = Color.White
                            .DefaultCellStyle.SelectionForeColor = Color.Black
                        End With
                        kiten_h(j).Columns.Add(cl5)


                        ' The summary grid gets exactly one row, so every value below goes into
                        ' Rows(0).
                        kiten_h(j).Rows.Add()
                        ' A missing 測量細区分 element shows as "-" rather than an empty cell.
                        If nl_s(i).SelectNodes("測量細区分").Count = 0 Then
                            kiten_h(j).Rows(0).Cells(0).Value = "-"
                        Else
                            kiten_h(j).Rows(0).Cells(0).Value = nl_s(i).SelectSingleNode("測量細区分").InnerText
                        End If
                        If nl_s(i).SelectNodes("測量区域No").Count = 0 Then
                            kiten_h(j).Rows(0).Cells(1).Value = "-"
                        Else
                            Dim stcode As String
                            ' stcode is the area number of this entry. It is used to find a
                            ' matching area name anywhere in the survey index.
                            stcode = nl_s(i).SelectSingleNode("測量区域No").InnerText
                            ' The XPath selects the text of any 測量区域名 whose sibling 測量区域番号 equals
                            ' stcode. If stcode is "01" and a sibling pair has number "01" and
                            ' name N, the cell reads "01 ：N". With no match, only the number is
                            ' shown.
                            If xml_s.SelectNodes("//測量区域名[../測量区域番号/text()='" & stcode & "']/text()").Count = 0 Then
                                kiten_h(j).Rows(0).Cells(1).Value = nl_s(i).SelectSingleNode("測量区域No").InnerText
                            Else
                                ' Value on the selected text node returns that node's text. The
                                ' Count check just above means a node is found here.
                                Dim xmlCodeText1 As String = _
                                   xml_s.SelectSingleNode( _
                                   "//測量区域名[../測量区域番号/text()='" & stcode & "']/text()").Value
                                If xmlCodeText1 Is Nothing Then
                                    kiten_h(j).Rows(0).Cells(1).Value = nl_s(i).SelectSingleNode("測量区域No").InnerText
                                Else
                                    kiten_h(j).Rows(0).Cells(1).Value = nl_s(i).SelectSingleNode("測量区域No").InnerText & " ：" & xmlCodeText1
                                End If
                            End If
                        End If
                        ' The grade/accuracy cell works through a fallback chain. With no 等級精度 it
                        ' shows "-". Without a usable 等級 it uses 地図情報レベル. With a 等級 it looks the
                        ' grade up through codechenge.
                        If nl_s(i).SelectNodes("等級精度").Count = 0 Then
                            kiten_h(j).Rows(0).Cells(2).Value = "-"
                        Else
                            If nl_s(i).SelectNodes("等級精度/等級").Count = 0 Then
                                If nl_s(i).SelectNodes("等級精度/地図情報レベル").Count = 0 Then
                                    kiten_h(j).Rows(0).Cells(2).Value = "-"
                                Else
                                    ' A level of "99" is shown as 未確定. Any other level is shown as
                                    ' a scale ratio: a level of 500 becomes "1/500".
                                    If nl_s(i).SelectNodes("等級精度/地図情報レベル").Item(0).InnerText = "99" Then
                                        kiten_h(j).Rows(0).Cells(2).Value = "未確定"
                                    Else
                                        kiten_h(j).Rows(0).Cells(2).Value = "1/" & nl_s(i).SelectNodes("等級精度/地図情報レベル").Item(0).InnerText
                                    End If
                                End If
                            Else
                                ' An empty 等級 element follows the same 地図情報レベル fallback as a
                                ' missing one, so both cases give the same display.
                                If nl_s(i).SelectNodes("等級精度/等級").Item(0).InnerText = "" Then
                                    If nl_s(i).SelectNodes("等級精度/地図情報レベル").Count = 0 Then
                                        kiten_h(j).Rows(0).Cells(2).Value = "-"
                                    Else
                                        If nl_s(i).SelectNodes("等級精度/地図情報レベル").Item(0).InnerText = "99" Then
                                            kiten_h(j).Rows(0).Cells(2).Value = "未確定"
                                        Else
                                            kiten_h(j).Rows(0).Cells(2).Value = "1/" & nl_s(i).SelectNodes("等級精度/地図情報レベル").Item(0).InnerText
                                        End If
                                    End If
                                Else
                                    ' The lookup uses shared form fields. The raw grade goes into
                                    ' beforcode and the table path into codefile, codechenge is
                                    ' called, and its result is read back from aftercode.
                                    beforcode = nl_s(i).SelectSingleNode("等級精度/等級").InnerText
                                    codefile = FolderName & "\CODE\SURV_KIJ.CSV"
                                    codechenge()
                                    ' A lookup that gives Nothing or an empty string shows the raw
                                    ' code alone. Otherwise the cell reads code, "：", then the
                                    ' looked-up text.
                                    If aftercode Is Nothing Then
                                        kiten_h(j).Rows(0).Cells(2).Value = beforcode
                                    Else
                                        If (aftercode = "") Then
                                            kiten_h(j).Rows(0).Cells(2).Value = beforcode
                                        Else
                                            kiten_h(j).Rows(0).Cells(2).Value = beforcode & "：" & aftercode
                                        End If
                                    End If
                                    ' Both shared lookup fields are cleared after use, so the next
                                    ' caller of codechenge starts from empty values rather than
                                    ' this entry's.
                                    beforcode = ""
                                    aftercode = ""
                                End If
                            End If
                        End If
                        ' Storing i, not j, in the hidden cell points at the node's position among
                        ' all 測量情報 nodes, including those of other survey types.
                        kiten_h(j).Rows(0).Cells(3).Value = i
                        ' The same handler methods are attached to every summary grid, so they can
                        ' tell the grids apart only through the sender and its cells.
                        AddHandler kiten_h(j).CellPainting, AddressOf kiten_h_CellPainting
                        AddHandler kiten_h(j).CellClick, AddressOf Me.kiten_h_CellClick

                        sokunum = kiten_h(j).Rows.Count
                        ' Height is 30 pixels per row plus 30 for the header. With the single row
                        ' added above, this always gives 60.
                        kiten_h(j).Height = 30 * sokunum + 30

                        ' The summary grid is added to kiten_p just before its file grid, so each
                        ' pair sits together in the panel's control order.
                        kiten_p.Controls.Add(kiten_h(j))
                    End With

                    ' This is the file grid for the same entry, with one row for each result entry
                    ' and one more row for each extra file in that entry.
                    kiten_h2(j) = New DataGridView
                    With kiten_h2(j)
                        .ColumnCount = 0

                        .ColumnHeadersVisible = True
                        'データグリッドビューで列ヘッダーのスタイルを変更する
                        .ColumnHeadersDefaultCellStyle.BackColor = Color.AliceBlue
                        .ColumnHeadersDefaultCellStyle.SelectionBackColor = Color.AliceBlue
                        .ColumnHeadersDefaultCellStyle.SelectionForeColor = Color.Black

                        '特に指定しなければ境界線も表示されない
                        .ColumnHeadersBorderStyle = DataGridViewHeaderBorderStyle.Single
                        .ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.DisableResizing

                        .RowTemplate.Height = 25
                        .RowHeadersVisible = False 'set it to false if not needed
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
                        ' The top margin of 0 and bottom margin of 10 join this grid to the
                        ' summary above it and leave a gap before the next entry's pair.
                        .Margin = New Padding(20, 0, 10, 10)
                        .RowsDefaultCellStyle.Padding = New Padding(8, 3, 8, 3)
                        .ScrollBars = ScrollBars.Both
                        .ColumnHeadersDefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
                        .ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText

                        ' The columns are added in a fixed order. Cell indexes 0 to 7 below mean:
                        ' name, file name (link), subtitle, category, format, software, record
                        ' format and hidden relative folder.
                        Dim cl31 As New DataGridViewTextBoxColumn
                        With cl31
                            .Name = "測量成果名"
                            .Width = 130
                            .DefaultCellStyle.SelectionBackColor = Color.White
                            .DefaultCellStyle.SelectionForeColor = Color.Black
                            .SortMode = DataGridViewColumnSortMode.NotSortable
                            .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                        End With
                        kiten_h2(j).Columns.Add(cl31)

                        ' The file name is shown as a link cell. The hidden path column, added
                        ' last, holds the relative folder belonging to the same row.
                        Dim cl32 As New DataGridViewLinkColumn
                        With cl32
                            .Name = "成果ファイル名"
                            .Width = 120
                            .SortMode = DataGridViewColumnSortMode.NotSortable
                            .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                            .DefaultCellStyle.SelectionBackColor = Color.White
                            .DefaultCellStyle.SelectionForeColor = Color.Black
                        End With
                        kiten_h2(j).Columns.Add(cl32)

                        Dim cl35 As New DataGridViewTextBoxColumn
                        With cl35
                            .Name = "副題"
                            .Width = 150
                            .DefaultCellStyle.SelectionBackColor = Color.White
                            .DefaultCellStyle.SelectionForeColor = Color.Black
                            .SortMode = DataGridViewColumnSortMode.NotSortable
                            .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                        End With
                        kiten_h2(j).Columns.Add(cl35)

                        Dim cl33 As New DataGridViewTextBoxColumn
                        With cl33
                            .Name = "成果区分"
                            .Width = 85
                            .DefaultCellStyle.SelectionBackColor = Color.White
                            .DefaultCellStyle.SelectionForeColor = Color.Black
                            .SortMode = DataGridViewColumnSortMode.NotSortable
                            .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                        End With
                        kiten_h2(j).Columns.Add(cl33)

                        Dim cl36 As New DataGridViewTextBoxColumn
                        With cl36
                            .Name = "ファイル形式"
                            .Width = 80
                            .DefaultCellStyle.SelectionBackColor = Color.White
                            .DefaultCellStyle.SelectionForeColor = Color.Black
                            .SortMode = DataGridViewColumnSortMode.NotSortable
                            .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
                        End With
                        kiten_h2(j).Columns.Add(cl36)


                        Dim cl38 As New DataGridViewTextBoxColumn
                        With cl38
                            .Name = "作成ソフトウェア"
                            .Width = 100
                            .DefaultCellStyle.SelectionBackColor = Color.White
                            .DefaultCellStyle.SelectionForeColor = Color.Black
                            .SortMode = DataGridViewColumnSortMode.NotSortable
                            .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                        End With
                        kiten_h2(j).Columns.Add(cl38)


                        Dim cl34 As New DataGridViewTextBoxColumn

                        With cl34
                            .Name = "レコードフォーマット"
                            .Width = 100
                            .DefaultCellStyle.SelectionBackColor = Color.White
                            .DefaultCellStyle.SelectionForeColor = Color.Black
                            .SortMode = DataGridViewColumnSortMode.NotSortable
                            .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                        End With
                        kiten_h2(j).Columns.Add(cl34)

                        Dim cl37 As New DataGridViewTextBoxColumn
                        With cl37
                            .Name = "ファイルパス"
                            .Visible = False
                        End With
                        ' The hidden path column (cell 7) holds a folder path relative to the
                        ' results area, ending in a backslash, or an empty string when no category
                        ' folder is given.
                        kiten_h2(j).Columns.Add(cl37)


                        ' misosu is the last character of this survey entry's folder path. Result
                        ' entries are matched to the entry by that single character.
                        Dim misosu As String

                        ' When h20_sur is True, the results folder path is used if the record
                        ' folder path is absent. Otherwise the record folder path is read
                        ' directly.
                        If h20_sur = True Then

                            If nl_s(i).SelectNodes("測量記録フォルダパス名").Count = 0 Then
                                misosu = Strings.Right(nl_s(i).SelectSingleNode("測量成果フォルダパス名").InnerText, 1)
                            Else
                                misosu = Strings.Right(nl_s(i).SelectSingleNode("測量記録フォルダパス名").InnerText, 1)
                            End If
                        Else
                            misosu = Strings.Right(nl_s(i).SelectSingleNode("測量記録フォルダパス名").InnerText, 1)
                        End If

                        Dim k As Integer
                        Dim m As Integer
                        ' Every result entry is checked against this survey entry, so the work
                        ' grows with the number of result entries times the number of matched
                        ' survey entries.
                        For k = 0 To nl.Count - 1

                            ' Result entries without a 測量細区分フォルダ名 are skipped here and never reach
                            ' any entry's file grid.
                            If nl(k).SelectNodes("測量細区分フォルダ名").Count = 0 Then
                            Else

                                Dim miso As String
                                miso = Strings.Right(nl(k).SelectSingleNode("測量細区分フォルダ名").InnerText, 1)
                                ' Only the final characters are compared. For example, a survey
                                ' path ending in "2" collects every result entry whose subfolder
                                ' name also ends in "2", whatever comes before it.
                                If misosu = miso Then
                                    ' Each matched result entry starts a new row. s keeps that
                                    ' row's index so the continuation rows added later can be told
                                    ' apart from it.
                                    kiten_h2(j).Rows.Add()
                                    Dim s As Integer
                                    s = kiten_h2(j).Rows.Count - 1


                                    ' For the name and for cells 3 to 6, a missing element and an
                                    ' empty one are both shown as "-".
                                    If nl(k).SelectNodes("測量成果名称").Count = 0 Then
                                        kiten_h2(j).Rows(s).Cells(0).Value = "-"
                                    Else
                                        If nl(k).SelectSingleNode("測量成果名称").InnerText = "" Then
                                            kiten_h2(j).Rows(s).Cells(0).Value = "-"
                                        Else
                                            kiten_h2(j).Rows(s).Cells(0).Value = nl(k).SelectSingleNode("測量成果名称").InnerText
                                        End If
                                    End If

                                    If nl(k).SelectNodes("測量成果区分フォルダ名").Count = 0 Then
                                        kiten_h2(j).Rows(s).Cells(3).Value = "-"
                                    Else
                                        If nl(k).SelectSingleNode("測量成果区分フォルダ名").InnerText = "" Then
                                            kiten_h2(j).Rows(s).Cells(3).Value = "-"
                                        Else


                                            ' The category folder name is shown as a label: WORK
                                            ' becomes 測量記録, DATA becomes 測量成果, OTHRS becomes
                                            ' その他データ, and any other value is shown unchanged.
                                            If nl(k).SelectSingleNode("測量成果区分フォルダ名").InnerText = "WORK" Then
                                                kiten_h2(j).Rows(s).Cells(3).Value = "測量記録"
                                            Else
                                                If nl(k).SelectSingleNode("測量成果区分フォルダ名").InnerText = "DATA" Then
                                                    kiten_h2(j).Rows(s).Cells(3).Value = "測量成果"
                                                Else
                                                    If nl(k).SelectSingleNode("測量成果区分フォルダ名").InnerText = "OTHRS" Then
                                                        kiten_h2(j).Rows(s).Cells(3).Value = "その他データ"
                                                    Else
                                                        kiten_h2(j).Rows(s).Cells(3).Value = nl(k).SelectSingleNode("測量成果区分フォルダ名").InnerText
                                                    End If
                                                End If
                                            End If
                                        End If
                                    End If


                                    If nl(k).SelectNodes("測量成果ファイル形式").Count = 0 Then
                                        kiten_h2(j).Rows(s).Cells(4).Value = "-"
                                    Else
                                        If nl(k).SelectSingleNode("測量成果ファイル形式").InnerText = "" Then
                                            kiten_h2(j).Rows(s).Cells(4).Value = "-"
                                        Else
                                            kiten_h2(j).Rows(s).Cells(4).Value = nl(k).SelectSingleNode("測量成果ファイル形式").InnerText
                                        End If
                                    End If
                                    If nl(k).SelectNodes("測量成果作成ソフトウェア名").Count = 0 Then
                                        kiten_h2(j).Rows(s).Cells(5).Value = "-"
                                    Else
                                        If nl(k).SelectSingleNode("測量成果作成ソフトウェア名").InnerText = "" Then
                                            kiten_h2(j).Rows(s).Cells(5).Value = "-"
                                        Else
                                            kiten_h2(j).Rows(s).Cells(5).Value = nl(k).SelectSingleNode("測量成果作成ソフトウェア名").InnerText
                                        End If
                                    End If
                                    If nl(k).SelectNodes("測量成果レコードフォーマット").Count = 0 Then
                                        kiten_h2(j).Rows(s).Cells(6).Value = "-"
                                    Else
                                        If nl(k).SelectSingleNode("測量成果レコードフォーマット").InnerText = "" Then
                                            kiten_h2(j).Rows(s).Cells(6).Value = "-"
                                        Else
                                            kiten_h2(j).Rows(s).Cells(6).Value = nl(k).SelectSingleNode("測量成果レコードフォーマット").InnerText
                                        End If
                                    End If
                                    Dim cont_num As Integer
                                    ' cont_num is how many 成果ファイル情報 children this result entry
                                    ' has. Each one beyond the first adds its own row.
                                    cont_num = nl(k).SelectNodes("成果ファイル情報").Count

                                    ' With no file information, the file-name and subtitle cells
                                    ' show "-". The path cell is left unset in this case because
                                    ' the file loop does not run.
                                    If cont_num = 0 Then
                                        kiten_h2(j).Rows(s).Cells(1).Value = "-"
                                        kiten_h2(j).Rows(s).Cells(2).Value = "-"
                                    End If
                                    Dim c As Integer
                                    For c = 0 To cont_num - 1

                                        ' The first file fills the entry's own row, s. Each later
                                        ' file gets a continuation row of its own.
                                        If c = 0 Then
                                            If nl(k).SelectNodes("成果ファイル情報").Item(c).SelectNodes("測量成果ファイル名").Count = 0 Then
                                                kiten_h2(j).Rows(s).Cells(1).Value = "-"
                                            Else
                                                If nl(k).SelectNodes("成果ファイル情報").Item(c).SelectSingleNode("測量成果ファイル名").InnerText = "" Then
                                                    kiten_h2(j).Rows(s).Cells(1).Value = "-"
                                                Else
                                                    kiten_h2(j).Rows(s).Cells(1).Value = nl(k).SelectNodes("成果ファイル情報").Item(c).SelectSingleNode("測量成果ファイル名").InnerText
                                                End If
                                            End If
                                            If nl(k).SelectNodes("成果ファイル情報").Item(c).SelectNodes("測量成果ファイル名副題").Count = 0 Then
                                                kiten_h2(j).Rows(s).Cells(2).Value = "-"
                                            Else
                                                If nl(k).SelectNodes("成果ファイル情報").Item(c).SelectSingleNode("測量成果ファイル名副題").InnerText = "" Then
                                                    kiten_h2(j).Rows(s).Cells(2).Value = "-"
                                                Else
                                                    kiten_h2(j).Rows(s).Cells(2).Value = nl(k).SelectNodes("成果ファイル情報").Item(c).SelectSingleNode("測量成果ファイル名副題").InnerText
                                                End If
                                            End If

                                            ' The relative path is the category folder, then the
                                            ' subfolder, each followed by a backslash. For
                                            ' example, DATA with subfolder KT01 gives
                                            ' "DATA\KT01\". With no subfolder it gives "DATA\",
                                            ' and with no category it gives "".
                                            If nl(k).SelectNodes("測量成果区分フォルダ名").Count = 0 Then
                                                kiten_h2(j).Rows(s).Cells(7).Value = ""
                                            Else
                                                If nl(k).SelectSingleNode("測量成果区分フォルダ名").InnerText = "" Then
                                                    kiten_h2(j).Rows(s).Cells(7).Value = ""
                                                Else
                                                    Dim ss As String
                                                    ss = nl(k).SelectSingleNode("測量成果区分フォルダ名").InnerText
                                                    If nl(k).SelectNodes("測量細区分フォルダ名").Count = 0 Then
                                                        kiten_h2(j).Rows(s).Cells(7).Value = ss & "\"
                                                    Else
                                                        If nl(k).SelectSingleNode("測量細区分フォルダ名").InnerText = "" Then
                                                            kiten_h2(j).Rows(s).Cells(7).Value = ss & "\"
                                                        Else
                                                            Dim filename As String
                                                            filename = nl(k).SelectSingleNode("測量細区分フォルダ名").InnerText
                                                            kiten_h2(j).Rows(s).Cells(7).Value = ss & "\" & filename & "\"
                                                        End If
                                                    End If
                                                End If
                                            End If
                                        Else
                                            ' A continuation row fills only the file name,
                                            ' subtitle and path. Cells 0 and 3 to 6 stay empty, so
                                            ' the extra file reads as part of the entry above it.
                                            kiten_h2(j).Rows.Add()
                                            m = kiten_h2(j).Rows.Count - 1

                                            If nl(k).SelectNodes("成果ファイル情報").Item(c).SelectNodes("測量成果ファイル名").Count = 0 Then
                                                kiten_h2(j).Rows(m).Cells(1).Value = "-"
                                            Else
                                                If nl(k).SelectNodes("成果ファイル情報").Item(c).SelectSingleNode("測量成果ファイル名").InnerText = "" Then
                                                    kiten_h2(j).Rows(m).Cells(1).Value = "-"
                                                Else
                                                    kiten_h2(j).Rows(m).Cells(1).Value = nl(k).SelectNodes("成果ファイル情報").Item(c).SelectSingleNode("測量成果ファイル名").InnerText
                                                End If
                                            End If
                                            If nl(k).SelectNodes("成果ファイル情報").Item(c).SelectNodes("測量成果ファイル名副題").Count = 0 Then
                                                kiten_h2(j).Rows(m).Cells(2).Value = "-"
                                            Else
                                                If nl(k).SelectNodes("成果ファイル情報").Item(c).SelectSingleNode("測量成果ファイル名副題").InnerText = "" Then
                                                    kiten_h2(j).Rows(m).Cells(2).Value = "-"
                                                Else
                                                    kiten_h2(j).Rows(m).Cells(2).Value = nl(k).SelectNodes("成果ファイル情報").Item(c).SelectSingleNode("測量成果ファイル名副題").InnerText
                                                End If
                                            End If

                                            ' The path is rebuilt from the same result entry, so
                                            ' every file row of one entry holds the same relative
                                            ' folder.
                                            If nl(k).SelectNodes("測量成果区分フォルダ名").Count = 0 Then
                                                kiten_h2(j).Rows(m).Cells(7).Value = ""
                                            Else
                                                If nl(k).SelectSingleNode("測量成果区分フォルダ名").InnerText = "" Then
                                                    kiten_h2(j).Rows(m).Cells(7).Value = ""
                                                Else
                                                    Dim ss As String
                                                    ss = nl(k).SelectSingleNode("測量成果区分フォルダ名").InnerText
                                                    If nl(k).SelectNodes("測量細区分フォルダ名").Count = 0 Then
                                                        kiten_h2(j).Rows(m).Cells(7).Value = ss & "\"
                                                    Else
                                                        If nl(k).SelectSingleNode("測量細区分フォルダ名").InnerText = "" Then
                                                            kiten_h2(j).Rows(m).Cells(7).Value = ss & "\"
                                                        Else
                                                            Dim filename As String
                                                            filename = nl(k).SelectSingleNode("測量細区分フォルダ名").InnerText
                                                            kiten_h2(j).Rows(m).Cells(7).Value = ss & "\" & filename & "\"
                                                        End If
                                                    End If
                                                End If
                                            End If
                                        End If

                                    Next

                                End If
                            End If

                        Next
                        sokunum = kiten_h2(j).Rows.Count
                        ' Height allows 28 pixels per 25-pixel row plus 25 for the header. For
                        ' example, three rows give 109 pixels.
                        kiten_h2(j).Height = 28 * sokunum + 25
                        kiten_h2(j).Width = 720
                        ' A survey entry with no matching result entries keeps its summary grid
                        ' but hides its empty file grid.
                        If sokunum = 0 Then
                            kiten_h2(j).Visible = False
                        Else
                        End If
                        ' On every second entry (j = 1, 3, 5 and so on), the headers of both grids
                        ' in the pair turn yellow, so neighbouring entries can be told apart.
                        If j Mod 2 = 1 Then
                            kiten_h2(j).ColumnHeadersDefaultCellStyle.BackColor = Color.Yellow
                            kiten_h(j).ColumnHeadersDefaultCellStyle.BackColor = Color.Yellow
                        End If
                        ' The same handler methods serve every file grid, including the other-data
                        ' grid, whose handlers are attached after this block.
                        AddHandler kiten_h2(j).CellPainting, AddressOf kiten_h2_CellPainting
                        AddHandler kiten_h2(j).CellClick, AddressOf Me.kiten_h2_CellClick
                        AddHandler kiten_h2(j).CellMouseClick, AddressOf Me.kiten_h2_CellMouseClick
                        kiten_p.Controls.Add(kiten_h2(j))
                        ' j advances only after both grids of this entry are in kiten_p. Its final
                        ' value is the number of matched entries, which is the slot left for the
                        ' other-data grid.
                        j = j + 1
                    End With
                End If
            Next

            ' oth_flg becomes True once any OTHRS entry is found. It decides whether the
            ' other-data grid and its label are shown.
            Dim oth_flg As Boolean

            oth_flg = False
            ' This uses slot j, the one left free after the last pair, which the ReDim above made
            ' room for.
            kiten_h2(j) = New DataGridView
            With kiten_h2(j)
                .ColumnCount = 0

                .ColumnHeadersVisible = True
                'データグリッドビューで列ヘッダーのスタイルを変更する
                .ColumnHeadersDefaultCellStyle.BackColor = Color.AliceBlue
                .ColumnHeadersDefaultCellStyle.SelectionBackColor = Color.AliceBlue
                .ColumnHeadersDefaultCellStyle.SelectionForeColor = Color.Black

                '特に指定しなければ境界線も表示されない
                .ColumnHeadersBorderStyle = DataGridViewHeaderBorderStyle.Single
                .ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.DisableResizing

                .RowTemplate.Height = 25
                .RowHeadersVisible = False 'set it to false if not needed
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
                ' Larger top and bottom margins set this grid apart from the last pair of entry
                ' grids.
                .Margin = New Padding(20, 5, 10, 20)
                .RowsDefaultCellStyle.Padding = New Padding(8, 3, 8, 3)

                .ScrollBars = ScrollBars.Both

                .ColumnHeadersDefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
                ' The grid starts hidden and is shown only if at least one OTHRS entry is found
                ' below.
                .Visible = False
                .ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText


                ' The columns match the entry file grids column for column, so cell indexes 0 to 7
                ' mean the same thing in every kiten_h2 grid the shared handlers receive.
                Dim cl21 As New DataGridViewTextBoxColumn
                With cl21
                    .Name = "測量成果名"
                    .Width = 130
                    .DefaultCellStyle.SelectionBackColor = Color.White
                    .DefaultCellStyle.SelectionForeColor = Color.Black
                    .SortMode = DataGridViewColumnSortMode.NotSortable
                    .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                End With
                kiten_h2(j).Columns.Add(cl21)

                Dim cl22 As New DataGridViewLinkColumn
                With cl22
                    .Name = "成果ファイル名"
                    .Width = 120
                    .SortMode = DataGridViewColumnSortMode.NotSortable
                    .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                    .DefaultCellStyle.SelectionBackColor = Color.White
                    .DefaultCellStyle.SelectionForeColor = Color.Black
                End With
                kiten_h2(j).Columns.Add(cl22)


                Dim cl25 As New DataGridViewTextBoxColumn
                With cl25
                    .Name = "副題"
                    .Width = 150
                    .DefaultCellStyle.SelectionBackColor = Color.White
                    .DefaultCellStyle.SelectionForeColor = Color.Black
                    .SortMode = DataGridViewColumnSortMode.NotSortable
                    .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                End With
                kiten_h2(j).Columns.Add(cl25)

                Dim cl23 As New DataGridViewTextBoxColumn
                With cl23
                    .Name = "成果区分"
                    .Width = 85
                    .DefaultCellStyle.SelectionBackColor = Color.White
                    .DefaultCellStyle.SelectionForeColor = Color.Black
                    .SortMode = DataGridViewColumnSortMode.NotSortable
                    .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                End With
                kiten_h2(j).Columns.Add(cl23)

                Dim cl26 As New DataGridViewTextBoxColumn
                With cl26
                    .Name = "ファイル形式"
                    .Width = 80
                    .DefaultCellStyle.SelectionBackColor = Color.White
                    .DefaultCellStyle.SelectionForeColor = Color.Black
                    .SortMode = DataGridViewColumnSortMode.NotSortable
                    .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
                End With
                kiten_h2(j).Columns.Add(cl26)

                Dim cl28 As New DataGridViewTextBoxColumn
                With cl28
                    .Name = "作成ソフトウェア"
                    .Width = 100
                    .DefaultCellStyle.SelectionBackColor = Color.White
                    .DefaultCellStyle.SelectionForeColor = Color.Black
                    .SortMode = DataGridViewColumnSortMode.NotSortable
                    .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                End With
                kiten_h2(j).Columns.Add(cl28)


                Dim cl24 As New DataGridViewTextBoxColumn
                With cl24
                    .Name = "レコードフォーマット"
                    .Width = 100
                    .DefaultCellStyle.SelectionBackColor = Color.White
                    .DefaultCellStyle.SelectionForeColor = Color.Black
                    .SortMode = DataGridViewColumnSortMode.NotSortable
                    .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                End With
                kiten_h2(j).Columns.Add(cl24)


                Dim cl27 As New DataGridViewTextBoxColumn
                With cl27
                    .Name = "ファイルパス"
                    .Visible = False
                End With
                kiten_h2(j).Columns.Add(cl27)

                ' oth_l is a form-level label for the other-data grid. It is replaced on each call
                ' and starts hidden, like the grid.
                oth_l = New Label
                With oth_l
                    .Size = New Size(200, 40)
                    .Text = "その他データ"
                    .Font = New Font(10, 10)
                    .Dock = DockStyle.Left
                    .TextAlign = ContentAlignment.MiddleCenter
                    .Visible = False
                End With
                ' The label goes into kiten_p before the grid, which is added after the If block
                ' ends.
                kiten_p.Controls.Add(oth_l)
                ' This pass goes through every result entry, whatever its folder characters. An
                ' OTHRS entry whose subfolder name ends with a survey entry's character can also
                ' appear in that entry's file grid.
                For i = 0 To nl.Count - 1
                    ' AndAlso stops the check at the Count test, so InnerText is read only when a
                    ' category element exists.
                    If nl(i).SelectNodes("測量成果区分フォルダ名").Count > 0 AndAlso nl(i).SelectSingleNode("測量成果区分フォルダ名").InnerText = "OTHRS" Then

                        kiten_h2(j).Rows.Add()
                        oth_flg = True
                        Dim s As Integer
                        s = kiten_h2(j).Rows.Count - 1


                        If nl(i).SelectNodes("測量成果名称").Count = 0 Then
                            kiten_h2(j).Rows(s).Cells(0).Value = "-"
                        Else
                            If nl(i).SelectSingleNode("測量成果名称").InnerText = "" Then
                                kiten_h2(j).Rows(s).Cells(0).Value = "-"
                            Else
                                kiten_h2(j).Rows(s).Cells(0).Value = nl(i).SelectSingleNode("測量成果名称").InnerText
                            End If
                        End If
                        ' Each row here has passed the OTHRS test, so its category cell shows
                        ' その他データ.
                        If nl(i).SelectNodes("測量成果区分フォルダ名").Count = 0 Then
                            kiten_h2(j).Rows(s).Cells(3).Value = "-"
                        Else
                            If nl(i).SelectSingleNode("測量成果区分フォルダ名").InnerText = "" Then
                                kiten_h2(j).Rows(s).Cells(3).Value = "-"
                            Else
                                If nl(i).SelectSingleNode("測量成果区分フォルダ名").InnerText = "WORK" Then
                                    kiten_h2(j).Rows(s).Cells(3).Value = "測量記録"
                                Else
                                    If nl(i).SelectSingleNode("測量成果区分フォルダ名").InnerText = "DATA" Then
                                        kiten_h2(j).Rows(s).Cells(3).Value = "測量成果"
                                    Else
                                        If nl(i).SelectSingleNode("測量成果区分フォルダ名").InnerText = "OTHRS" Then
                                            kiten_h2(j).Rows(s).Cells(3).Value = "その他データ"
                                        Else
                                            kiten_h2(j).Rows(s).Cells(3).Value = nl(i).SelectSingleNode("測量成果区分フォルダ名").InnerText
                                        End If
                                    End If
                                End If
                            End If
                        End If

                        If nl(i).SelectNodes("測量成果ファイル形式").Count = 0 Then
                            kiten_h2(j).Rows(s).Cells(4).Value = "-"
                        Else
                            If nl(i).SelectSingleNode("測量成果ファイル形式").InnerText = "" Then
                                kiten_h2(j).Rows(s).Cells(4).Value = "-"
                            Else
                                kiten_h2(j).Rows(s).Cells(4).Value = nl(i).SelectSingleNode("測量成果ファイル形式").InnerText
                            End If
                        End If
                        If nl(i).SelectNodes("測量成果作成ソフトウェア名").Count = 0 Then
                            kiten_h2(j).Rows(s).Cells(5).Value = "-"
                        Else
                            If nl(i).SelectSingleNode("測量成果作成ソフトウェア名").InnerText = "" Then
                                kiten_h2(j).Rows(s).Cells(5).Value = "-"
                            Else
                                kiten_h2(j).Rows(s).Cells(5).Value = nl(i).SelectSingleNode("測量成果作成ソフトウェア名").InnerText
                            End If
                        End If
                        If nl(i).SelectNodes("測量成果レコードフォーマット").Count = 0 Then
                            kiten_h2(j).Rows(s).Cells(6).Value = "-"
                        Else
                            If nl(i).SelectSingleNode("測量成果レコードフォーマット").InnerText = "" Then
                                kiten_h2(j).Rows(s).Cells(6).Value = "-"
                            Else
                                kiten_h2(j).Rows(s).Cells(6).Value = nl(i).SelectSingleNode("測量成果レコードフォーマット").InnerText
                            End If
                        End If
                        Dim cont_num As Integer
                        ' Rows for files follow the same rule as the entry grids: the first file
                        ' fills row s, and later files add rows with only cells 1, 2 and 7 set.
                        cont_num = nl(i).SelectNodes("成果ファイル情報").Count

                        If cont_num = 0 Then
                            kiten_h2(j).Rows(s).Cells(1).Value = "-"
                            kiten_h2(j).Rows(s).Cells(2).Value = "-"
                        End If

                        Dim c As Integer
                        For c = 0 To cont_num - 1

                            If c = 0 Then
                                If nl(i).SelectNodes("成果ファイル情報").Item(c).SelectNodes("測量成果ファイル名").Count = 0 Then
                                    kiten_h2(j).Rows(s).Cells(1).Value = "-"
                                Else
                                    If nl(i).SelectNodes("成果ファイル情報").Item(c).SelectSingleNode("測量成果ファイル名").InnerText = "" Then
                                        kiten_h2(j).Rows(s).Cells(1).Value = "-"
                                    Else
                                        kiten_h2(j).Rows(s).Cells(1).Value = nl(i).SelectNodes("成果ファイル情報").Item(c).SelectSingleNode("測量成果ファイル名").InnerText
                                    End If
                                End If
                                If nl(i).SelectNodes("成果ファイル情報").Item(c).SelectNodes("測量成果ファイル名副題").Count = 0 Then
                                    kiten_h2(j).Rows(s).Cells(2).Value = "-"
                                Else
                                    If nl(i).SelectNodes("成果ファイル情報").Item(c).SelectSingleNode("測量成果ファイル名副題").InnerText = "" Then
                                        kiten_h2(j).Rows(s).Cells(2).Value = "-"
                                    Else
                                        kiten_h2(j).Rows(s).Cells(2).Value = nl(i).SelectNodes("成果ファイル情報").Item(c).SelectSingleNode("測量成果ファイル名副題").InnerText
                                    End If
                                End If
                                ' The relative path is built in the same way as in the entry
                                ' grids. For example, OTHRS with no subfolder gives "OTHRS\".
                                If nl(i).SelectNodes("測量成果区分フォルダ名").Count = 0 Then
                                    kiten_h2(j).Rows(s).Cells(7).Value = ""
                                Else
                                    If nl(i).SelectSingleNode("測量成果区分フォルダ名").InnerText = "" Then
                                        kiten_h2(j).Rows(s).Cells(7).Value = ""
                                    Else
                                        Dim ss As String
                                        ss = nl(i).SelectSingleNode("測量成果区分フォルダ名").InnerText
                                        If nl(i).SelectNodes("測量細区分フォルダ名").Count = 0 Then
                                            kiten_h2(j).Rows(s).Cells(7).Value = ss & "\"
                                        Else
                                            If nl(i).SelectSingleNode("測量細区分フォルダ名").InnerText = "" Then
                                                kiten_h2(j).Rows(s).Cells(7).Value = ss & "\"
                                            Else
                                                Dim filename As String
                                                filename = nl(i).SelectSingleNode("測量細区分フォルダ名").InnerText
                                                kiten_h2(j).Rows(s).Cells(7).Value = ss & "\" & filename & "\"
                                            End If
                                        End If
                                    End If
                                End If

                            Else
                                ' ram is the index of the continuation row just added for this
                                ' additional file.
                                kiten_h2(j).Rows.Add()
                                Dim ram As Integer
                                ram = kiten_h2(j).Rows.Count - 1

                                If nl(i).SelectNodes("成果ファイル情報").Item(c).SelectNodes("測量成果ファイル名").Count = 0 Then
                                    kiten_h2(j).Rows(ram).Cells(1).Value = "-"
                                Else
                                    If nl(i).SelectNodes("成果ファイル情報").Item(c).SelectSingleNode("測量成果ファイル名").InnerText = "" Then
                                        kiten_h2(j).Rows(ram).Cells(1).Value = "-"
                                    Else
                                        kiten_h2(j).Rows(ram).Cells(1).Value = nl(i).SelectNodes("成果ファイル情報").Item(c).SelectSingleNode("測量成果ファイル名").InnerText
                                    End If
                                End If
                                If nl(i).SelectNodes("成果ファイル情報").Item(c).SelectNodes("測量成果ファイル名副題").Count = 0 Then
                                    kiten_h2(j).Rows(ram).Cells(2).Value = "-"
                                Else
                                    If nl(i).SelectNodes("成果ファイル情報").Item(c).SelectSingleNode("測量成果ファイル名副題").InnerText = "" Then
                                        kiten_h2(j).Rows(ram).Cells(2).Value = "-"
                                    Else
                                        kiten_h2(j).Rows(ram).Cells(2).Value = nl(i).SelectNodes("成果ファイル情報").Item(c).SelectSingleNode("測量成果ファイル名副題").InnerText
                                    End If
                                End If
                                If nl(i).SelectNodes("測量成果区分フォルダ名").Count = 0 Then
                                    kiten_h2(j).Rows(ram).Cells(7).Value = ""
                                Else
                                    If nl(i).SelectSingleNode("測量成果区分フォルダ名").InnerText = "" Then
                                        kiten_h2(j).Rows(ram).Cells(7).Value = ""
                                    Else
                                        Dim ss As String
                                        ss = nl(i).SelectSingleNode("測量成果区分フォルダ名").InnerText
                                        If nl(i).SelectNodes("測量細区分フォルダ名").Count = 0 Then
                                            kiten_h2(j).Rows(ram).Cells(7).Value = ss & "\"
                                        Else
                                            If nl(i).SelectSingleNode("測量細区分フォルダ名").InnerText = "" Then
                                                kiten_h2(j).Rows(ram).Cells(7).Value = ss & "\"
                                            Else
                                                Dim filename As String
                                                filename = nl(i).SelectSingleNode("測量細区分フォルダ名").InnerText
                                                kiten_h2(j).Rows(ram).Cells(7).Value = ss & "\" & filename & "\"
                                            End If
                                        End If
                                    End If
                                End If
                            End If
                        Next

                    End If
                Next
                sokunum = kiten_h2(j).Rows.Count
                ' The height uses the same 28-per-row plus 25 formula. The 800-pixel width is
                ' wider than the 720 used by the entry file grids.
                kiten_h2(j).Height = 28 * sokunum + 25
                kiten_h2(j).Width = 800
                ' The grid and its label become visible together, and only when at least one OTHRS
                ' row was added.
                If oth_flg = True Then
                    oth_l.Visible = True
                    kiten_h2(j).Visible = True
                End If
            End With
        End If

        ' These handlers are attached after the If block, so they go on whichever grid sits at the
        ' final j. When the results file exists, that is the other-data grid, which the loop above
        ' did not wire.
        AddHandler kiten_h2(j).CellPainting, AddressOf kiten_h2_CellPainting
        AddHandler kiten_h2(j).CellClick, AddressOf Me.kiten_h2_CellClick
        AddHandler kiten_h2(j).CellMouseClick, AddressOf Me.kiten_h2_CellMouseClick
        ' The other-data grid is the last control added to kiten_p, after the label added for it.
        kiten_p.Controls.Add(kiten_h2(j))
    End Sub

    '------------------------------------------------------------- 基準点測量終了
End Class
