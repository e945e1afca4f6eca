' Builds and runs the grid that lists the extra documents described in the XML file held in
' othfile, grouped by subfolder. othload reads every subfolder element and adds one row per
' document, or a single placeholder row for a subfolder with none. Two hidden columns keep the
' subfolder and document positions of each row. The formatting and painting handlers make
' consecutive rows of one subfolder look like one merged cell: IsTheSameCellValue compares each
' column-0 value with the row above, and row_d marks the last row to close. The click handler
' reloads the same file and uses the hidden positions to find the element again, opening Form2
' with the original files and their paths for a link click, or Form3 with every recorded detail
' for a button click.
Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Fills TableLayoutPanel7 with a title, a note and the grid. The grid, Button2, tlp7 and
    ''' actcon are set only when the file holds at least one subfolder element.
    ''' </summary>
    Private Sub othload()

        ' taboth runs before the error handler is installed, so this procedure's Resume Next does
        ' not cover it.
        taboth()
        ' From here on, a failing statement is skipped and execution carries on with the next one.
        ' A load or lookup failure therefore leaves cells or state unset instead of raising.
        On Error Resume Next


        sonota = New Label
        With sonota
            .Size = New System.Drawing.Size(480, 50)
            .Text = "その他資料"
            .Font = New System.Drawing.Font(15, 15)
            .Dock = DockStyle.Fill
            .TextAlign = ContentAlignment.MiddleCenter
        End With

        ' Both labels are added before the XML is read, so they appear even when no subfolder is
        ' found.
        TableLayoutPanel7.Controls.Add(sonota)


        tyu1 = New Label
        With tyu1
            .Size = New System.Drawing.Size(480, 15)
            .Text = "<詳細>に星印が表示されている場合　☆：その他特記事項有り"
            .Font = New System.Drawing.Font(9, 9)
            .Dock = DockStyle.Fill
            .TextAlign = ContentAlignment.MiddleLeft
        End With

        TableLayoutPanel7.Controls.Add(tyu1)

        Dim xmlDoc As System.Xml.XmlDocument = New System.Xml.XmlDocument
        Dim xnList As System.Xml.XmlNodeList
        ' Paired with ResumeLayout on both exit paths below, so the many grid changes are laid out
        ' once.
        Me.SuspendLayout()
        xmlDoc.Load(othfile)
        ' GetElementsByTagName matches at any depth, in document order. The click handler repeats
        ' the same query, so a position i stored here picks out the same element there as long as
        ' the file is unchanged.
        xnList = xmlDoc.GetElementsByTagName("サブフォルダ情報")

        ' Assigning a new grid to othrs attaches the Handles-based handlers at the bottom of this
        ' class to it, because a Handles clause needs a WithEvents field.
        othrs = New DataGridView
        With othrs
            ' Final column order: 0 subfolder name, 1 document link, 2 hidden subfolder position,
            ' 3 hidden document position, 4 details button, 5 star. The click handler reaches
            ' columns 0, 2 and 3 by offsets from columns 1 and 4, so this order must be kept.
            .ColumnCount = 1
            .Columns(0).HeaderText = "サブフォルダ名"
            .ColumnHeadersBorderStyle = DataGridViewHeaderBorderStyle.Single
            .ColumnHeadersDefaultCellStyle.BackColor = Color.LightCyan
            .ColumnHeadersDefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
            .Columns(0).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
            .Columns(0).DefaultCellStyle.SelectionBackColor = Color.White
            .Columns(0).DefaultCellStyle.SelectionForeColor = Color.Black
            .Columns(0).AutoSizeMode = DataGridViewAutoSizeColumnMode.AllCells
            .RowTemplate.Height = 30
            .RowHeadersVisible = False
            .ColumnHeadersHeight = 25
            .BackgroundColor = Color.LightYellow
            .AlternatingRowsDefaultCellStyle.BackColor = Color.AliceBlue
            .AlternatingRowsDefaultCellStyle.SelectionBackColor = Color.AliceBlue
            .AlternatingRowsDefaultCellStyle.SelectionForeColor = Color.Black
            .BorderStyle = BorderStyle.None
            .GridColor = Color.Black
            .AllowUserToAddRows = False
            .AllowUserToDeleteRows = False
            .AllowUserToResizeColumns = False
            .AllowUserToResizeRows = False
            .ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.DisableResizing
            .ReadOnly = True
            .Dock = DockStyle.Fill
            .CurrentCell = Nothing
            .Margin = New Padding(20, 0, 10, 10)
            .RowsDefaultCellStyle.Padding = New Padding(8, 3, 8, 3)
            .ScrollBars = ScrollBars.Both
            .ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
        End With

        Dim DGlk As New DataGridViewLinkColumn
        With DGlk
            .Name = "資料名"
            .SortMode = DataGridViewColumnSortMode.NotSortable
            .AutoSizeMode = DataGridViewAutoSizeColumnMode.AllCells
            ' With False, each link cell shows its own value (the document name) rather than the
            ' column's Text.
            .UseColumnTextForLinkValue = False
            .DefaultCellStyle.SelectionBackColor = Color.White
            .DefaultCellStyle.SelectionForeColor = Color.Black
        End With

        othrs.Columns.Add(DGlk)

        Dim DGts2 As New DataGridViewTextBoxColumn
        With DGts2
            .Name = "フォルダノード"
            .Visible = False
        End With

        othrs.Columns.Add(DGts2)

        Dim DGts3 As New DataGridViewTextBoxColumn
        With DGts3
            .Name = "資料ノード"
            .Visible = False
        End With

        othrs.Columns.Add(DGts3)


        Dim DGbtn As New DataGridViewButtonColumn
        With DGbtn
            .Name = "詳細情報表示"
            ' True makes every button cell show the column Text, so no value needs to be set per
            ' row.
            .UseColumnTextForButtonValue = True
            .Text = "詳細情報"
            .Width = 85
            .DefaultCellStyle.SelectionBackColor = Color.White
            .DefaultCellStyle.SelectionForeColor = Color.Black
        End With

        othrs.Columns.Add(DGbtn)

        Dim DGts As New DataGridViewTextBoxColumn
        With DGts
            .Name = "詳細"
            .Width = 50
            .SortMode = DataGridViewColumnSortMode.NotSortable
            .DefaultCellStyle.SelectionBackColor = Color.White
            .DefaultCellStyle.SelectionForeColor = Color.Black
        End With

        othrs.Columns.Add(DGts)

        ' With no subfolder elements the grid is never added to the panel, Button2 stays as it
        ' was, and row_d, tlp7 and actcon keep their earlier values.
        If xnList.Count = 0 Then

            Me.ResumeLayout(False)
            Exit Sub

        Else

            Dim i, j As Integer
            ' Example: subfolder 0 with two documents and subfolder 1 with none give rows 0 and 1
            ' (column 2 = 0, column 3 = 0 and 1) and row 2 (column 2 = 1, column 1 "-").
            For i = 0 To xnList.Count - 1 Step 1
                ' Rows are only appended, so the current count is the index of the first row added
                ' for subfolder i.
                j = othrs.Rows.Count

                ' SelectNodes with a bare name selects the direct child elements of that name.
                If xnList(i).SelectNodes("その他資料情報").Count = 0 Then

                    If xnList(i).SelectNodes("その他サブフォルダ名").Count = 0 Then

                        ' A subfolder with no document gets one placeholder row. Columns 3 and 5
                        ' stay empty on it.
                        othrs.Rows.Add()
                        othrs.Rows(j).Cells(0).Value = "-"

                    Else

                        Dim sn As String
                        Dim ni As String

                        othrs.Rows.Add()
                        sn = xnList(i).SelectNodes("その他サブフォルダ名").Item(0).InnerText

                        ' The display name is the subfolder name followed by the Japanese name in
                        ' brackets when one exists. Names "A" and "B" give "A(B)"; with no
                        ' Japanese name the result is just "A".
                        If xnList(i).SelectNodes("その他サブフォルダ日本語名").Count <> 0 Then

                            ni = "(" & xnList(i).SelectNodes("その他サブフォルダ日本語名").Item(0).InnerText & ")"

                        Else

                            ni = ""

                        End If

                        othrs.Rows(j).Cells(0).Value = sn & ni

                    End If

                    othrs.Rows(j).Cells(2).Value = i
                    othrs.Rows(j).Cells(1).Value = "-"

                Else

                    Dim k As Integer

                    ' One row per document element, at index j + k, so the rows of one subfolder
                    ' are contiguous.
                    For k = 0 To xnList(i).SelectNodes("その他資料情報").Count - 1 Step 1

                        othrs.Rows.Add()

                        ' Every row of the subfolder repeats the same name. The formatting handler
                        ' later blanks the repeats on screen.
                        If xnList(i).SelectNodes("その他サブフォルダ名").Count = 0 Then

                            othrs.Rows(j + k).Cells(0).Value = "-"

                        Else

                            Dim sn As String
                            Dim ni As String

                            sn = xnList(i).SelectNodes("その他サブフォルダ名").Item(0).InnerText

                            If xnList(i).SelectNodes("その他サブフォルダ日本語名").Count = 0 Then

                                ni = ""

                            Else

                                ni = "(" & xnList(i).SelectNodes("その他サブフォルダ日本語名").Item(0).InnerText & ")"

                            End If

                            othrs.Rows(j + k).Cells(0).Value = sn & ni

                        End If


                        othrs.Rows(j + k).Cells(2).Value = i
                        ' Takes the first document-name child. If it is missing, Resume Next skips
                        ' this statement and the link cell stays empty.
                        othrs.Rows(j + k).Cells(1).Value = xnList(i).SelectNodes("その他資料情報").Item(k).SelectNodes("資料名").Item(0).InnerText
                        ' Position of the document within its subfolder. Together with column 2 it
                        ' addresses the element again on click.
                        othrs.Rows(j + k).Cells(3).Value = k

                        ' A star marks documents that have an その他 child, which is the section the
                        ' details window shows first.
                        If xnList(i).SelectNodes("その他資料情報").Item(k).SelectNodes("その他").Count <> 0 Then
                            othrs.Rows(j + k).Cells(5).Value = "☆"
                        Else
                            othrs.Rows(j + k).Cells(5).Value = ""
                        End If

                    Next

                End If

            Next

            ' Saved for the painting handler, which draws a bottom border only on row row_d - 1.
            row_d = othrs.RowCount

            TableLayoutPanel7.Controls.Add(othrs)
            Button2.Visible = True

            ' Records the loaded file in tlp7 and actcon. This runs only on the path where the
            ' grid was actually added.
            tlp7 = othfile
            actcon = tlp7

        End If

        Me.ResumeLayout(False)

    End Sub

    ''' <summary>
    ''' Tells whether a cell holds the same text as the cell directly above it in the same column.
    ''' Any failure counts as different: row 0 has no row above, so the lookup of row -1 throws and
    ''' the Catch returns False.
    ''' </summary>
    Function IsTheSameCellValue(ByVal column As Integer, ByVal row As Integer) As Boolean
        Dim cell1 As DataGridViewCell
        Dim cell2 As DataGridViewCell

        Try
            ' The grid indexer takes the column first, then the row.
            cell1 = othrs(column, row)
            cell2 = othrs(column, row - 1)
            ' A missing value on either side is never treated as a match, so empty cells do not
            ' merge.
            If cell1.Value = Nothing Or cell2.Value = Nothing Then
                Return False
            End If
            '値が等しいとき
            If cell1.Value.ToString = cell2.Value.ToString Then
                Return True
            End If
        Catch ex As Exception
            Return False
        End Try
        Return False
    End Function

    ''' <summary>
    ''' Hides a column-0 value that repeats the row above. Only the displayed text is replaced; the
    ''' stored value stays, so later comparisons still see the real name.
    ''' </summary>
    Public Sub othrs_CellFormatting(ByVal sender As Object, _
        ByVal e As DataGridViewCellFormattingEventArgs) _
        Handles othrs.CellFormatting

        ' Row 0 always shows its value. Because And does not short-circuit, the comparison still
        ' runs for every column, and its result only matters for column 0.
        If e.RowIndex <> 0 Then
            If e.ColumnIndex = 0 And IsTheSameCellValue(e.ColumnIndex, e.RowIndex) Then
                e.Value = ""
                e.FormattingApplied = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' Draws borders so that grouped column-0 cells read as one tall cell. Only the top border of a
    ''' non-repeating cell and the bottom of the last row are drawn.
    ''' </summary>
    Public Sub othrs_CellPainting(ByVal sender As Object, _
        ByVal e As DataGridViewCellPaintingEventArgs) _
        Handles othrs.CellPainting

        ' Bottom borders start removed on every cell. Row separators then come from the top border
        ' set below.
        e.AdvancedBorderStyle.Bottom = DataGridViewAdvancedCellBorderStyle.None

        ' Column-0 cells below the first row get a white background, so a selected row does not
        ' highlight the merged subfolder cell.
        If e.ColumnIndex = 0 And e.RowIndex > 0 Then
            e.CellStyle.BackColor = Color.White
            e.CellStyle.SelectionBackColor = Color.White
        End If

        ' A column-0 cell that repeats the row above keeps its top border as it came in, so no
        ' separator is forced inside a group. Every other cell gets the grid's top border style.
        If IsTheSameCellValue(e.ColumnIndex, e.RowIndex) And e.ColumnIndex = 0 Then
        Else
            '同じセルでない場合はTopの境界線を描画する
            e.AdvancedBorderStyle.Top = othrs.AdvancedCellBorderStyle.Top
        End If

        ' Depends on row_d matching the current row count. It is set in othload after the rows are
        ' filled and before the grid is added.
        If e.RowIndex = row_d - 1 Then
            e.AdvancedBorderStyle.Bottom = othrs.AdvancedCellBorderStyle.Bottom
        End If

        '既定の描画を行う
        If e.ColumnIndex >= 0 And e.RowIndex >= 0 Then
            '背景以外を描画する
            Dim paintParts As DataGridViewPaintParts = e.PaintParts And Not DataGridViewPaintParts.Background
            e.Paint(e.ClipBounds, paintParts)
            '描画が完了したことを知らせる
            e.Handled = True
        End If

    End Sub

    ''' <summary>
    ''' Reacts to clicks on a document link (column 1) or a details button (column 4). Clicks in
    ''' other columns only reach the panel selection at the end.
    ''' </summary>
    Private Sub othrs_CellContentClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles othrs.CellContentClick
        ' A failing statement, such as a lookup on a missing node, ends the handler with an error
        ' message.
        On Error GoTo CellClickFailed
        Dim dgv As DataGridView = DirectCast(sender, DataGridView)

        ' A Form2 is created on every content click but shown only in the link branch.
        Dim Form2 As New Form2

        If e.RowIndex >= 0 And dgv.Columns(e.ColumnIndex).Name = "資料名" Then

            ' The link cell holds the document name, shown as the window caption text.
            Form2.Label3.Text = dgv.Item(e.ColumnIndex, e.RowIndex).Value

            Dim row_othl As New Integer
            Dim row_otht As New Integer
            ' Columns 2 and 3 sit one and two places right of the link column and hold the
            ' subfolder and document positions. A placeholder row has nothing in column 3, and
            ' that converts to 0 here.
            row_otht = dgv.Item(e.ColumnIndex + 1, e.RowIndex).Value
            row_othl = dgv.Item(e.ColumnIndex + 2, e.RowIndex).Value

            Dim file_p, dname, file_ext As String

            '詳細情報の取得
            Dim j As Integer
            Dim xmlDoc0 As System.Xml.XmlDocument = New System.Xml.XmlDocument
            Dim xnList0 As System.Xml.XmlNodeList
            ' The file is read again on each click rather than reusing the document parsed in
            ' othload. The stored positions are only valid while its structure matches.
            xmlDoc0.Load(othfile)
            xnList0 = xmlDoc0.GetElementsByTagName("サブフォルダ情報")

            ' With no original-file entry, a single message row is added in place of file rows.
            If xnList0(row_otht).SelectNodes("その他資料情報").Item(row_othl).SelectNodes("オリジナルファイル情報").Count = 0 Then

                Form2.DataGridView1.Rows.Add("オリジナルファイル情報がありません", "", "")

            Else

                For j = 0 To xnList0(row_otht).SelectNodes("その他資料情報").Item(row_othl).SelectNodes("オリジナルファイル情報").Count - 1 Step 1

                    Dim dataname As String

                    ' Display name rule: the Japanese name if present and non-empty, otherwise the
                    ' file name.
                    If xnList0(row_otht).SelectNodes("その他資料情報").Item(row_othl).SelectNodes("オリジナルファイル情報").Item(j).SelectNodes("オリジナルファイル日本語名").Count = 0 Then

                        dataname = xnList0(row_otht).SelectNodes("その他資料情報").Item(row_othl).SelectNodes("オリジナルファイル情報").Item(j).SelectNodes("オリジナルファイル名").Item(0).InnerText

                    Else

                        If xnList0(row_otht).SelectNodes("その他資料情報").Item(row_othl).SelectNodes("オリジナルファイル情報").Item(j).SelectNodes("オリジナルファイル日本語名").Item(0).InnerText = "" Then


                            dataname = xnList0(row_otht).SelectNodes("その他資料情報").Item(row_othl).SelectNodes("オリジナルファイル情報").Item(j).SelectNodes("オリジナルファイル名").Item(0).InnerText

                        Else

                            dataname = xnList0(row_otht).SelectNodes("その他資料情報").Item(row_othl).SelectNodes("オリジナルファイル情報").Item(j).SelectNodes("オリジナルファイル日本語名").Item(0).InnerText

                        End If

                    End If

                    ' The file name is read whatever display name was chosen. Without it this
                    ' statement fails and the error handler ends the click.
                    file_p = xnList0(row_otht).SelectNodes("その他資料情報").Item(row_othl).SelectNodes("オリジナルファイル情報").Item(j).SelectNodes("オリジナルファイル名").Item(0).InnerText
                    ' The kind is taken from the last three characters. "A.XLS" gives "XLS"; a
                    ' four-letter extension such as "DOCX" gives "OCX".
                    file_ext = Microsoft.VisualBasic.Right(file_p, 3)

                    ' The match is case-sensitive, so a lower-case "xls" falls to Case Else and is
                    ' shown as "xls".
                    Select Case file_ext
                        Case "XLS"
                            dname = "EXCEL"
                        Case "DOC"
                            dname = "WORD"
                        Case "JTD"
                            dname = "一太郎"
                        Case Else
                            dname = file_ext
                    End Select

                    Dim otsub As String

                    ' The subfolder name is required for the path. A subfolder without one makes
                    ' this lookup fail.
                    otsub = xnList0(row_otht).SelectNodes("その他サブフォルダ名").Item(0).InnerText

                    Dim root_file_p As String

                    ' Dir returns only the file name of openfile. If that name is exactly
                    ' "OTHRS.XML", root is treated as the OTHRS folder itself; otherwise "OTHRS"
                    ' is added under root.
                    If Dir(openfile) = "OTHRS.XML" Then
                        root_file_p = root & "\" & otsub & "\" & file_p
                    Else

                        ' Avoids a doubled separator. A root of "R\" or "R" both give
                        ' "R\OTHRS\SUB\A.XLS" for subfolder SUB and file A.XLS.
                        If Microsoft.VisualBasic.Right(root, 1) = "\" Then
                            root_file_p = root & "OTHRS" & "\" & otsub & "\" & file_p
                        Else
                            root_file_p = root & "\OTHRS" & "\" & otsub & "\" & file_p
                        End If

                    End If

                    ' Each row is display name, application kind and full path.
                    Form2.DataGridView1.Rows.Add(dataname, dname, root_file_p)

                Next

            End If

            Form2.Show()

        End If


        ' Column 4 is the details button. Columns 0, 2 and 3 are reached as offsets 4, 2 and 1 to
        ' its left.
        If e.RowIndex >= 0 And dgv.Columns(e.ColumnIndex).Name = "詳細情報表示" Then

            Dim Form3 As New Form3

            ' Takes the stored subfolder name from column 0, not the blanked display text.
            Form3.Label1.Text = dgv.Item(e.ColumnIndex - 4, e.RowIndex).Value

            Dim row_othl As New Integer
            Dim row_otht As New Integer

            Dim row_othoth As New Integer
            Dim row_othorji As New Integer

            row_otht = dgv.Item(e.ColumnIndex - 2, e.RowIndex).Value
            row_othl = dgv.Item(e.ColumnIndex - 1, e.RowIndex).Value

            '詳細情報の取得
            Dim k As Integer
            Dim xmlDoc0 As System.Xml.XmlDocument = New System.Xml.XmlDocument
            Dim xnList0 As System.Xml.XmlNodeList
            xmlDoc0.Load(othfile)
            xnList0 = xmlDoc0.GetElementsByTagName("サブフォルダ情報")


            ' The その他 section is added only when the document has such a child. Only its first
            ' occurrence is read below.
            If xnList0(row_otht).SelectNodes("その他資料情報").Item(row_othl).SelectNodes("その他").Count = 0 Then
            Else

                ' Section headings are split with the first character in column 0 and the rest in
                ' column 1, and are tinted SeaShell.
                Form3.DataGridView2.Rows.Add("そ", "の他", "")
                ' RowCount - 1 is the row just added as long as Form3's grid shows no new-record
                ' row.
                row_othoth = Form3.DataGridView2.RowCount
                With Form3.DataGridView2
                    .Rows(row_othoth - 1).DefaultCellStyle.BackColor = Color.SeaShell
                    .Rows(row_othoth - 1).DefaultCellStyle.SelectionBackColor = Color.SeaShell
                    .Rows(row_othoth - 1).DefaultCellStyle.SelectionForeColor = Color.Black
                End With
                ' 請負者説明文 is preferred. 受注者説明文 is shown only when the former is absent, and both
                ' appear under the same label.
                If xnList0(row_otht).SelectNodes("その他資料情報").Item(row_othl).SelectNodes("その他").Item(0).SelectNodes("請負者説明文").Count = 0 Then

                    If xnList0(row_otht).SelectNodes("その他資料情報").Item(row_othl).SelectNodes("その他").Item(0).SelectNodes("受注者説明文").Count = 0 Then

                    Else
                        Form3.DataGridView2.Rows.Add("受", "注者説明文", xnList0(row_otht).SelectNodes("その他資料情報").Item(row_othl).SelectNodes("その他").Item(0).SelectNodes("受注者説明文").Item(0).InnerText)

                    End If

                Else
                    Form3.DataGridView2.Rows.Add("受", "注者説明文", xnList0(row_otht).SelectNodes("その他資料情報").Item(row_othl).SelectNodes("その他").Item(0).SelectNodes("請負者説明文").Item(0).InnerText)

                End If

                If xnList0(row_otht).SelectNodes("その他資料情報").Item(row_othl).SelectNodes("その他").Item(0).SelectNodes("発注者説明文").Count = 0 Then
                Else
                    Form3.DataGridView2.Rows.Add("発", "注者説明文", xnList0(row_otht).SelectNodes("その他資料情報").Item(row_othl).SelectNodes("その他").Item(0).SelectNodes("発注者説明文").Item(0).InnerText)

                End If

                ' Only the first 予備 of the その他 section is shown. Per-file 予備 below are all listed.
                If xnList0(row_otht).SelectNodes("その他資料情報").Item(row_othl).SelectNodes("その他").Item(0).SelectNodes("予備").Count = 0 Then
                Else
                    Form3.DataGridView2.Rows.Add("予", "備", xnList0(row_otht).SelectNodes("その他資料情報").Item(row_othl).SelectNodes("その他").Item(0).SelectNodes("予備").Item(0).InnerText)

                End If
            End If

            ' One heading for all original files, followed by a block of rows per file.
            If xnList0(row_otht).SelectNodes("その他資料情報").Item(row_othl).SelectNodes("オリジナルファイル情報").Count = 0 Then
            Else
                Form3.DataGridView2.Rows.Add("オ", "リジナルファイル情報", "")
                row_othorji = Form3.DataGridView2.RowCount
                With Form3.DataGridView2
                    .Rows(row_othorji - 1).DefaultCellStyle.BackColor = Color.SeaShell
                    .Rows(row_othorji - 1).DefaultCellStyle.SelectionBackColor = Color.SeaShell
                    .Rows(row_othorji - 1).DefaultCellStyle.SelectionForeColor = Color.Black
                End With
                For k = 0 To xnList0(row_otht).SelectNodes("その他資料情報").Item(row_othl).SelectNodes("オリジナルファイル情報").Count - 1 Step 1

                    Dim gansu As String
                    ' The file number shown is one-based, so file k = 0 is labelled "オリジナルファイル 1".
                    gansu = (k + 1).ToString

                    Form3.DataGridView2.Rows.Add("オ", "リジナルファイル " & gansu, "")

                    row_othorji = Form3.DataGridView2.RowCount
                    With Form3.DataGridView2
                        ' Column 2 of each file's heading row is tinted LightYellow to separate
                        ' the blocks.
                        .Item(2, row_othorji - 1).Style.BackColor = Color.LightYellow
                        .Item(2, row_othorji - 1).Style.SelectionBackColor = Color.LightYellow
                    End With

                    ' Serial number, file name, software and content always get a row, with "-"
                    ' when the element is missing. The Japanese name row appears only when
                    ' present. Every detail row has column 1 tinted orange.
                    If xnList0(row_otht).SelectNodes("その他資料情報").Item(row_othl).SelectNodes("オリジナルファイル情報").Item(k).SelectNodes("シリアル番号").Count = 0 Then
                        Form3.DataGridView2.Rows.Add("", "シリアル番号", "-")
                        row_othorji = Form3.DataGridView2.RowCount
                        With Form3.DataGridView2
                            .Item(1, row_othorji - 1).Style.BackColor = Color.Orange
                            .Item(1, row_othorji - 1).Style.SelectionBackColor = Color.Orange
                        End With
                    Else
                        Form3.DataGridView2.Rows.Add("", "シリアル番号", xnList0(row_otht).SelectNodes("その他資料情報").Item(row_othl).SelectNodes("オリジナルファイル情報").Item(k).SelectNodes("シリアル番号").Item(0).InnerText)

                        row_othorji = Form3.DataGridView2.RowCount
                        With Form3.DataGridView2
                            .Item(1, row_othorji - 1).Style.BackColor = Color.Orange
                            .Item(1, row_othorji - 1).Style.SelectionBackColor = Color.Orange
                        End With
                    End If

                    If xnList0(row_otht).SelectNodes("その他資料情報").Item(row_othl).SelectNodes("オリジナルファイル情報").Item(k).SelectNodes("オリジナルファイル名").Count = 0 Then
                        Form3.DataGridView2.Rows.Add("", "ファイル名", "-")
                        row_othorji = Form3.DataGridView2.RowCount
                        With Form3.DataGridView2
                            .Item(1, row_othorji - 1).Style.BackColor = Color.Orange
                            .Item(1, row_othorji - 1).Style.SelectionBackColor = Color.Orange
                        End With
                    Else
                        Form3.DataGridView2.Rows.Add("", "ファイル名", xnList0(row_otht).SelectNodes("その他資料情報").Item(row_othl).SelectNodes("オリジナルファイル情報").Item(k).SelectNodes("オリジナルファイル名").Item(0).InnerText)

                        row_othorji = Form3.DataGridView2.RowCount
                        With Form3.DataGridView2
                            .Item(1, row_othorji - 1).Style.BackColor = Color.Orange
                            .Item(1, row_othorji - 1).Style.SelectionBackColor = Color.Orange
                        End With
                    End If

                    If xnList0(row_otht).SelectNodes("その他資料情報").Item(row_othl).SelectNodes("オリジナルファイル情報").Item(k).SelectNodes("オリジナルファイル日本語名").Count = 0 Then
                    Else

                        Form3.DataGridView2.Rows.Add("", "日本語名", xnList0(row_otht).SelectNodes("その他資料情報").Item(row_othl).SelectNodes("オリジナルファイル情報").Item(k).SelectNodes("オリジナルファイル日本語名").Item(0).InnerText)

                        row_othorji = Form3.DataGridView2.RowCount
                        With Form3.DataGridView2
                            .Item(1, row_othorji - 1).Style.BackColor = Color.Orange
                            .Item(1, row_othorji - 1).Style.SelectionBackColor = Color.Orange
                        End With

                    End If

                    If xnList0(row_otht).SelectNodes("その他資料情報").Item(row_othl).SelectNodes("オリジナルファイル情報").Item(k).SelectNodes("オリジナルファイル作成ソフトバージョン情報").Count = 0 Then
                        Form3.DataGridView2.Rows.Add("", "作成ソフト", "-")
                        row_othorji = Form3.DataGridView2.RowCount
                        With Form3.DataGridView2
                            .Item(1, row_othorji - 1).Style.BackColor = Color.Orange
                            .Item(1, row_othorji - 1).Style.SelectionBackColor = Color.Orange
                        End With
                    Else
                        Form3.DataGridView2.Rows.Add("", "作成ソフト", xnList0(row_otht).SelectNodes("その他資料情報").Item(row_othl).SelectNodes("オリジナルファイル情報").Item(k).SelectNodes("オリジナルファイル作成ソフトバージョン情報").Item(0).InnerText)

                        row_othorji = Form3.DataGridView2.RowCount
                        With Form3.DataGridView2
                            .Item(1, row_othorji - 1).Style.BackColor = Color.Orange
                            .Item(1, row_othorji - 1).Style.SelectionBackColor = Color.Orange
                        End With

                    End If


                    If xnList0(row_otht).SelectNodes("その他資料情報").Item(row_othl).SelectNodes("オリジナルファイル情報").Item(k).SelectNodes("オリジナルファイル内容").Count = 0 Then
                        Form3.DataGridView2.Rows.Add("", "ファイル内容", "-")
                        row_othorji = Form3.DataGridView2.RowCount
                        With Form3.DataGridView2
                            .Item(1, row_othorji - 1).Style.BackColor = Color.Orange
                            .Item(1, row_othorji - 1).Style.SelectionBackColor = Color.Orange
                        End With
                    Else
                        Form3.DataGridView2.Rows.Add("", "ファイル内容", xnList0(row_otht).SelectNodes("その他資料情報").Item(row_othl).SelectNodes("オリジナルファイル情報").Item(k).SelectNodes("オリジナルファイル内容").Item(0).InnerText)

                        row_othorji = Form3.DataGridView2.RowCount
                        With Form3.DataGridView2
                            .Item(1, row_othorji - 1).Style.BackColor = Color.Orange
                            .Item(1, row_othorji - 1).Style.SelectionBackColor = Color.Orange
                        End With

                    End If

                    If xnList0(row_otht).SelectNodes("その他資料情報").Item(row_othl).SelectNodes("オリジナルファイル情報").Item(k).SelectNodes("予備").Count = 0 Then
                    Else

                        Dim m As Integer
                        ' Every 予備 child of the file gets its own row, in document order.
                        For m = 0 To xnList0(row_otht).SelectNodes("その他資料情報").Item(row_othl).SelectNodes("オリジナルファイル情報").Item(k).SelectNodes("予備").Count - 1 Step 1
                            Form3.DataGridView2.Rows.Add("", "予備", xnList0(row_otht).SelectNodes("その他資料情報").Item(row_othl).SelectNodes("オリジナルファイル情報").Item(k).SelectNodes("予備").Item(m).InnerText)

                            row_othorji = Form3.DataGridView2.RowCount
                            With Form3.DataGridView2
                                .Item(1, row_othorji - 1).Style.BackColor = Color.Orange
                                .Item(1, row_othorji - 1).Style.SelectionBackColor = Color.Orange
                            End With

                        Next

                    End If
                Next
            End If
            Form3.Show()

        End If
        ' This runs after every content click that completes, whichever column was hit.
        TableLayoutPanel7.Select()
        ' Leaves before the label so the error message is shown only when a statement failed.
        Exit Sub
CellClickFailed:
        MessageBox.Show(Err.Description)
    End Sub

End Class
