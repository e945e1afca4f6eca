' Builds the report list and handles clicks on it. repoload reads every 報告書ファイル情報 element from the
' XML at repofile into a new grid, one row per element. The grid's seven columns are positional: 0
' is the name link, 1 the size, 2 the hidden file name, 3 and 5 are buttons, 4 the star marks and
' 6 the hidden node index. The click handler loads the same XML again and uses the index in column
' 6 to find the node, then opens the file, shows details in Form3 or lists original files in
' Form2. File paths are built from root and openfile in repoload and in two handler branches, each
' using the REPORT subfolder unless the opened file is REPORT.XML.
Imports System.IO
Imports System.Xml

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Declared WithEvents so the Handles clauses below attach to whichever grid repoload assigns;
    ''' each call replaces the instance and the handlers follow the new one.
    ''' </summary>
    Private WithEvents report As DataGridView


    ''' <summary>
    ''' Rebuilds the report view in TableLayoutPanel4: two caption labels, then the grid with one
    ''' row per entry. On success it shows Button2 and records repofile in tlp4 and actcon. When the
    ''' XML has no entries it returns before the grid is added, so none of these happen.
    ''' </summary>
    Private Sub repoload()

        ' tabrepo runs before error trapping is switched on, so an exception from it still
        ' propagates to the caller.
        tabrepo()

        ' From here to the end, a runtime error moves on to the next statement instead of
        ' aborting, so a failing step leaves later steps running with whatever values were already
        ' set.
        On Error Resume Next

        Dim i As Integer
        Dim rpbid As XmlNodeList


        sekou = New Label
        With sekou
            .Size = New Size(480, 50)
            .Text = "報告書"
            .Font = New System.Drawing.Font(15, 15)
            .Dock = DockStyle.Fill
            .TextAlign = ContentAlignment.MiddleCenter
        End With
        TableLayoutPanel4.Controls.Add(sekou)

        tyu1 = New Label
        With tyu1
            .Size = New Size(480, 15)
            .Text = "<詳細>に星印が表示されている場合　★：オリジナルファイル有り ☆：その他特記事項有り"
            .Font = New System.Drawing.Font(9, 9)
            .Dock = DockStyle.Fill
            .TextAlign = ContentAlignment.MiddleLeft
        End With
        TableLayoutPanel4.Controls.Add(tyu1)


        Dim doc As New XmlDocument
        Dim linkColumn As DataGridViewLinkColumn
        Dim buttonColumn As DataGridViewButtonColumn
        Dim buttonColumn2 As DataGridViewButtonColumn


        ' Layout stays suspended while labels, columns and rows are added; both exit paths below
        ' call ResumeLayout, so the suspension is balanced either way.
        Me.SuspendLayout()

        doc.Load(repofile)
        ' GetElementsByTagName matches at any depth, so every 報告書ファイル情報 element in the document
        ' becomes a row, in document order.
        rpbid = doc.GetElementsByTagName("報告書ファイル情報")

        report = New DataGridView


        With report
            .ColumnCount = 0
            .ColumnHeadersBorderStyle = DataGridViewHeaderBorderStyle.Single

            .ColumnHeadersDefaultCellStyle.BackColor = Color.LightCyan
            .ColumnHeadersDefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter


            .RowTemplate.Height = 30


            .RowHeadersVisible = False

            .ColumnHeadersHeight = 25
            .BackgroundColor = Color.LightYellow

            .AlternatingRowsDefaultCellStyle.BackColor = Color.AliceBlue

            .AlternatingRowsDefaultCellStyle.SelectionBackColor = Color.AliceBlue
            .AlternatingRowsDefaultCellStyle.SelectionForeColor = Color.Black

            .BorderStyle = BorderStyle.None

            .GridColor = Color.Black

            ' Users cannot add, delete or resize rows, so the grid keeps exactly the rows built by
            ' the loop below.
            .AllowUserToAddRows = False
            .AllowUserToDeleteRows = False
            .AllowUserToResizeColumns = False
            .AllowUserToResizeRows = False

            .ColumnHeadersHeightSizeMode =
            DataGridViewColumnHeadersHeightSizeMode.DisableResizing

            .ReadOnly = True
            .Dock = DockStyle.Fill


            .CurrentCell = Nothing




            .Margin = New Padding(20, 0, 10, 10)

            .RowsDefaultCellStyle.Padding = New Padding(8, 3, 8, 3)


            .ScrollBars = ScrollBars.Both

            .ClipboardCopyMode =
              DataGridViewClipboardCopyMode.EnableWithoutHeaderText


        End With


        ' Column 0. The click handler finds the file name two columns to the right of this one, so
        ' the column order matters.
        linkColumn = New DataGridViewLinkColumn

        With linkColumn
            .Name = "報告書名"
            .SortMode = DataGridViewColumnSortMode.NotSortable
            .AutoSizeMode = DataGridViewAutoSizeColumnMode.AllCells
            .UseColumnTextForLinkValue = False
            .DefaultCellStyle.SelectionBackColor = Color.White
            .DefaultCellStyle.SelectionForeColor = Color.Black


        End With


        report.Columns.Add(linkColumn)

        Dim textColumn1 As DataGridViewTextBoxColumn
        textColumn1 = New DataGridViewTextBoxColumn


        With textColumn1
            .Name = "ファイルサイズ"
            .Width = 85
            .SortMode = DataGridViewColumnSortMode.NotSortable
            .DefaultCellStyle.Alignment =
              DataGridViewContentAlignment.MiddleRight
            .DefaultCellStyle.SelectionBackColor = Color.White
            .DefaultCellStyle.SelectionForeColor = Color.Black

        End With
        report.Columns.Add(textColumn1)

        ' Column 2, hidden: holds the file name used to build paths, read by the link click as
        ' ColumnIndex + 2.
        Dim textColumn2 As DataGridViewTextBoxColumn
        textColumn2 = New DataGridViewTextBoxColumn

        With textColumn2
            .Name = "ファイル名"
            .Visible = False
        End With
        report.Columns.Add(textColumn2)


        ' Column 3; its click branch reads the report name three columns to the left.
        buttonColumn = New DataGridViewButtonColumn


        With buttonColumn
            .Name = "詳細情報表示"
            .UseColumnTextForButtonValue = True
            .Text = "詳細情報"
            .Width = 85
            .DefaultCellStyle.SelectionBackColor = Color.White
            .DefaultCellStyle.SelectionForeColor = Color.Black

        End With
        report.Columns.Add(buttonColumn)

        ' Column 4 shows the star marks explained in the tyu1 caption.
        Dim textColumn4 As DataGridViewTextBoxColumn
        textColumn4 = New DataGridViewTextBoxColumn
        With textColumn4
            .Name = "詳細"
            .Width = 50
            .SortMode = DataGridViewColumnSortMode.NotSortable
            .DefaultCellStyle.SelectionBackColor = Color.White
            .DefaultCellStyle.SelectionForeColor = Color.Black

        End With
        report.Columns.Add(textColumn4)

        ' Column 5; its click branch reads the report name five columns to the left.
        buttonColumn2 = New DataGridViewButtonColumn
        With buttonColumn2
            .Name = "オリジナルで開く"
            .UseColumnTextForButtonValue = True
            .Text = "オリジナル"
            .Width = 85
            .DefaultCellStyle.SelectionBackColor = Color.White
            .DefaultCellStyle.SelectionForeColor = Color.Black
        End With
        report.Columns.Add(buttonColumn2)

        ' Column 6, hidden: the entry's position in the node list, which the click branches use to
        ' find the same XML node again.
        Dim textColumn5 As DataGridViewTextBoxColumn
        textColumn5 = New DataGridViewTextBoxColumn
        With textColumn5
            .Name = "番号"
            .Visible = False

        End With
        report.Columns.Add(textColumn5)


        ' With no entries, layout is resumed and the method leaves without adding the grid, so the
        ' panel holds only the two captions.
        If rpbid.Count = 0 Then
            Me.ResumeLayout(False)
            Exit Sub
        End If

        ' Rows are added in node order, so row i and node i match during the loop, which is why
        ' Rows(i) can be addressed directly.
        For i = 0 To rpbid.Count - 1

            report.Rows.Add()
            ' SelectNodes with a bare name looks only at direct children; when one exists, Item
            ' returns the first child of that name. A missing name shows "-".
            If rpbid.Item(i).SelectNodes("報告書名").Count = 0 Then
                report.Rows(i).Cells(0).Value = "-"
            Else
                report.Rows(i).Cells(0).Value = rpbid.Item(i).Item("報告書名").InnerText
            End If


            ' A missing file name stores "-", which the size check below then treats as the path
            ' folder plus "-".
            If rpbid.Item(i).SelectNodes("報告書ファイル名").Count = 0 Then
                report.Rows(i).Cells(2).Value = "-"
            Else
                report.Rows(i).Cells(2).Value = rpbid.Item(i).Item("報告書ファイル名").InnerText
            End If

            Dim rpfile, rpfolder As String
            ' Dir returns the bare file name when openfile exists, so if the opened file is
            ' REPORT.XML itself, report files sit beside it in root; otherwise they are looked for
            ' in root\REPORT\. The link click branch repeats this rule.
            If Dir(openfile) = "REPORT.XML" Then
                rpfolder = root & "\"
            Else
                rpfolder = root & "\REPORT\"
            End If
            rpfile = rpfolder + report.Rows(i).Cells(2).Value

            Dim fi As New FileInfo(rpfile)

            ' A size is shown only for a file that IsInsideFolder accepts for the folder and that
            ' exists; otherwise the cell shows "-".
            If IsInsideFolder(rpfolder, rpfile) AndAlso System.IO.File.Exists(rpfile) = True Then
                Dim Originalsize As Long
                Dim kb As Double

                Originalsize = fi.Length

                ' Sizes use 1000 bytes per KB, rounded by Format. For example, 1,234,567 bytes
                ' gives 1234.567, shown as "1,235 KB". Under 500 bytes the value rounds to zero
                ' and shows as "0 KB".
                kb = Originalsize / 1000
                report.Rows(i).Cells(1).Value =
                 Format(kb, "#,0") + " KB"
            Else
                report.Rows(i).Cells(1).Value = "-"
            End If

            ' Two checks combine: ☆ when the entry has a その他 child and ★ when it has a
            ' 報告書オリジナルファイル情報 child. Both give "☆ ★"; neither leaves the cell empty.
            If rpbid.Item(i).SelectNodes("その他").Count <> 0 Then
                If rpbid.Item(i).SelectNodes("報告書オリジナルファイル情報").Count <> 0 Then
                    report.Rows(i).Cells(4).Value = "☆ ★"
                Else
                    report.Rows(i).Cells(4).Value = "☆"
                End If
            Else
                If rpbid.Item(i).SelectNodes("報告書オリジナルファイル情報").Count <> 0 Then
                    report.Rows(i).Cells(4).Value = "★"
                Else
                    report.Rows(i).Cells(4).Value = ""
                End If
            End If

            ' The handlers read the node index back from this cell rather than relying on the row
            ' position.
            report.Rows(i).Cells(6).Value = i
        Next

        ' The grid joins the panel only after all rows are filled, while layout is still
        ' suspended.
        TableLayoutPanel4.Controls.Add(report)
        Me.ResumeLayout(False)

        TableLayoutPanel4.Select()
        Button2.Visible = True

        ' tlp4 and actcon are set only on this path, where the grid has actually been shown.
        tlp4 = repofile
        actcon = tlp4

    End Sub
    ''' <summary>
    ''' Paints data cells without the focus rectangle; header cells have an index of -1 and are left
    ''' to default painting.
    ''' </summary>
    Public Sub report_CellPainting(ByVal sender As Object,
    ByVal e As System.Windows.Forms.DataGridViewCellPaintingEventArgs) _
    Handles report.CellPainting


        If e.ColumnIndex >= 0 And e.RowIndex >= 0 Then
            Dim paintParts As DataGridViewPaintParts = e.PaintParts And
                Not DataGridViewPaintParts.Focus

            ' Paint draws every requested part except Focus; without Handled below, the grid would
            ' paint the cell again with its focus rectangle.
            e.Paint(e.ClipBounds, paintParts)
            '描画が完了したことを知らせる
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Handles all link and button clicks and picks a branch by the clicked column's Name, so
    ''' renaming a column in repoload breaks its branch here. Each branch ignores header clicks,
    ''' where RowIndex is -1.
    ''' </summary>
    Private Sub report_CellContentClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles report.CellContentClick

        Dim dgv As DataGridView = DirectCast(sender, DataGridView)

        If (e.RowIndex >= 0) And
            dgv.Columns(e.ColumnIndex).Name = "報告書名" Then

            Dim fnm As String

            ' Two columns to the right of the link column is the hidden file name column.
            fnm = dgv.Item(e.ColumnIndex + 2, e.RowIndex).Value

            Dim contentfile, contentfolder As String

            If Dir(openfile) = "REPORT.XML" Then
                contentfolder = root & "\"
            Else
                contentfolder = root & "\REPORT\"
            End If
            contentfile = contentfolder + fnm


            ' Process.Start opens the file with the program associated with its type; any
            ' exception from it shows a message instead.
            If IsInsideFolder(contentfolder, contentfile) AndAlso System.IO.File.Exists(contentfile) Then
                Try
                    System.Diagnostics.Process.Start(contentfile)
                Catch ex As Exception
                    ' Style 0 + 64 means an OK button with the information icon.
                    MsgBox("このファイルは開けません。", 0 + 64, "ファイルを開く")
                End Try

            Else
                MsgBox("指定されたファイルが存在しません。", 0 + 64, "ファイルを開く")

            End If

        End If


        If (e.RowIndex >= 0) And
        dgv.Columns(e.ColumnIndex).Name = "詳細情報表示" Then

            ' Detail view: builds label and value rows in Form3's DataGridView2 and shows the form
            ' without blocking.
            Dim dsp As Form3
            Dim doc As XmlDocument
            Dim nlist As XmlNodeList
            Dim i, li, k As Integer
            Dim scp As String

            dsp = New Form3

            ' Three columns to the left of the button column is the report name in column 0.
            dsp.Label1.Text = "報告書名：" + dgv.Item(e.ColumnIndex - 3, e.RowIndex).Value

            doc = New XmlDocument

            ' The stored index picks the node from a fresh load of repofile, so the details
            ' reflect the file as it is now, not as it was at repoload.
            k = report.Rows(e.RowIndex).Cells(6).Value
            doc.Load(repofile)
            nlist = doc.GetElementsByTagName("報告書ファイル情報")

            If nlist.Item(k).SelectNodes("報告書ファイル名").Count = 0 Then
                ' Each row splits its label over the first two cells, first character then the
                ' rest; a missing element shows "-".
                dsp.DataGridView2.Rows.Add("フ", "ァイル名", "-")
            Else
                dsp.DataGridView2.Rows.Add("フ", "ァイル名",
                          nlist.Item(k).Item("報告書ファイル名").InnerText)
            End If

            If nlist.Item(k).SelectNodes("報告書副題").Count = 0 Then
                dsp.DataGridView2.Rows.Add("報", "告書副題", "-")
            Else
                dsp.DataGridView2.Rows.Add("報", "告書副題",
                                           nlist.Item(k).Item("報告書副題").InnerText)
            End If

            If nlist.Item(k).SelectNodes("報告書ファイル日本語名").Count = 0 Then
                dsp.DataGridView2.Rows.Add("フ", "ァイル日本語名", "-")
            Else
                dsp.DataGridView2.Rows.Add("フ", "ァイル日本語名",
                                           nlist.Item(k).Item("報告書ファイル日本語名").InnerText)
            End If

            If nlist.Item(k).SelectNodes("報告書ファイル作成ソフトウェア名").Count = 0 Then
                dsp.DataGridView2.Rows.Add("作", "成ソフトウェア名", "-")
            Else
                dsp.DataGridView2.Rows.Add("作", "成ソフトウェア名",
                                           nlist.Item(k).Item("報告書ファイル作成ソフトウェア名").InnerText)
            End If


            ' 設計項目 appears only when present and non-empty; unlike the rows above, it gets no "-"
            ' placeholder.
            If nlist.Item(k).SelectNodes("設計項目").Count = 0 Then
            Else
                If nlist.Item(k).Item("設計項目").InnerText = "" Then
                Else
                    dsp.DataGridView2.Rows.Add("設", "計項目",
                                               nlist.Item(k).Item("設計項目").InnerText)
                End If

            End If

            If nlist.Item(k).SelectNodes("成果品項目").Count = 0 Then
            Else
                If nlist.Item(e.RowIndex).Item("成果品項目").InnerText = "" Then
                Else
                    dsp.DataGridView2.Rows.Add("成", "果品項目",
                                           nlist.Item(k).Item("成果品項目").InnerText)
                End If

            End If


            ' A その他 child adds a SeaShell header row, styled at index RowCount - 1. Only the first
            ' その他 is read: its first 受注者説明文 and every 予備, one row each.
            If nlist.Item(k).SelectNodes("その他").Count = 0 Then
            Else
                dsp.DataGridView2.Rows.Add("そ", "の他", "")
                li = dsp.DataGridView2.RowCount
                With dsp.DataGridView2


                    .Rows(li - 1).DefaultCellStyle.BackColor = Color.SeaShell

                    .Rows(li - 1).DefaultCellStyle.SelectionBackColor = Color.SeaShell

                    .Rows(li - 1).DefaultCellStyle.SelectionForeColor = Color.Black
                End With
                If nlist.Item(k).SelectNodes("その他").Item(0).SelectNodes("受注者説明文").Count = 0 Then
                Else
                    dsp.DataGridView2.Rows.Add("受", "注者説明文",
                                               nlist.Item(k).SelectNodes("その他").Item(0).SelectNodes("受注者説明文").Item(0).InnerText)
                End If


                If nlist.Item(k).SelectNodes("その他").Item(0).SelectNodes("予備").Count = 0 Then
                Else
                    For i = 0 To nlist.Item(k).SelectNodes("その他").Item(0).SelectNodes("予備").Count - 1
                        dsp.DataGridView2.Rows.Add("予", "備", nlist.Item(k).SelectNodes("その他").Item(0).SelectNodes("予備").Item(i).InnerText)
                    Next

                End If
            End If

            If nlist.Item(k).SelectNodes("報告書オリジナルファイル情報").Count = 0 Then


            Else

                dsp.DataGridView2.Rows.Add("オ", "リジナルファイル情報", "")

                li = dsp.DataGridView2.RowCount

                With dsp.DataGridView2

                    .Rows(li - 1).DefaultCellStyle.BackColor = Color.SeaShell
                    .Rows(li - 1).DefaultCellStyle.SelectionBackColor = Color.SeaShell
                    .Rows(li - 1).DefaultCellStyle.SelectionForeColor = Color.Black

                End With

                ' Each original gets a numbered sub-header with a LightYellow value cell; the
                ' second entry, for example, gives オリジナルファイル 2. Orange-labelled rows follow: ファイル名
                ' and 作成ソフト always appear, with "-" when missing, and 日本語名 only when present.
                For i = 0 To nlist.Item(k).SelectNodes("報告書オリジナルファイル情報").Count - 1

                    ' li is reused, first as the 1-based number in the caption and then as the row
                    ' count for styling.
                    li = i + 1

                    scp = li.ToString()

                    dsp.DataGridView2.Rows.Add("オ", "リジナルファイル " & scp, "")

                    li = dsp.DataGridView2.RowCount
                    dsp.DataGridView2(2, li - 1).Style.BackColor = Color.LightYellow
                    dsp.DataGridView2(2, li - 1).Style.SelectionBackColor = Color.LightYellow


                    If nlist.Item(k).SelectNodes("報告書オリジナルファイル情報").Item(i).SelectNodes("報告書オリジナルファイル名").Count = 0 Then
                        dsp.DataGridView2.Rows.Add("", "ファイル名", "-")
                        li = dsp.DataGridView2.RowCount
                        dsp.DataGridView2(1, li - 1).Style.BackColor = Color.Orange
                        dsp.DataGridView2(1, li - 1).Style.SelectionBackColor = Color.Orange
                    Else
                        dsp.DataGridView2.Rows.Add("", "ファイル名", nlist.Item(k).SelectNodes("報告書オリジナルファイル情報").Item(i).SelectNodes("報告書オリジナルファイル名").Item(0).InnerText)
                        li = dsp.DataGridView2.RowCount
                        dsp.DataGridView2(1, li - 1).Style.BackColor = Color.Orange
                        dsp.DataGridView2(1, li - 1).Style.SelectionBackColor = Color.Orange
                    End If

                    If nlist.Item(k).SelectNodes("報告書オリジナルファイル情報").Item(i).SelectNodes("報告書オリジナルファイル日本語名").Count = 0 Then
                    Else
                        dsp.DataGridView2.Rows.Add("", "日本語名", nlist.Item(k).SelectNodes("報告書オリジナルファイル情報").Item(i).SelectNodes("報告書オリジナルファイル日本語名").Item(0).InnerText)
                        li = dsp.DataGridView2.RowCount
                        dsp.DataGridView2(1, li - 1).Style.BackColor = Color.Orange
                        dsp.DataGridView2(1, li - 1).Style.SelectionBackColor = Color.Orange
                    End If

                    If nlist.Item(k).SelectNodes("報告書オリジナルファイル情報").Item(i).SelectNodes("報告書オリジナルファイル作成ソフトウェア名").Count = 0 Then
                        dsp.DataGridView2.Rows.Add("", "作成ソフト", "-")
                        li = dsp.DataGridView2.RowCount
                        dsp.DataGridView2(1, li - 1).Style.BackColor = Color.Orange
                        dsp.DataGridView2(1, li - 1).Style.SelectionBackColor = Color.Orange
                    Else
                        dsp.DataGridView2.Rows.Add("", "作成ソフト", nlist.Item(k).SelectNodes("報告書オリジナルファイル情報").Item(i).SelectNodes("報告書オリジナルファイル作成ソフトウェア名").Item(0).InnerText)
                        li = dsp.DataGridView2.RowCount
                        dsp.DataGridView2(1, li - 1).Style.BackColor = Color.Orange
                        dsp.DataGridView2(1, li - 1).Style.SelectionBackColor = Color.Orange
                    End If


                Next
            End If

            dsp.Show()
        End If


        ' Originals view: lists each 報告書オリジナルファイル情報 of the entry in Form2's DataGridView1 as
        ' display name, type and full path.
        If (e.RowIndex >= 0) And
    dgv.Columns(e.ColumnIndex).Name = "オリジナルで開く" Then

            Dim dspo As Form2
            Dim doc As XmlDocument
            Dim nlisto As XmlNodeList
            Dim i, k As Integer
            Dim fnm, cfnm, mtyoflg As String
            Dim mtyo As String
            dspo = New Form2

            ' Five columns to the left of this button is the report name in column 0.
            dspo.Label3.Text = dgv.Item(e.ColumnIndex - 5, e.RowIndex).Value

            doc = New XmlDocument

            ' Same re-lookup as the detail branch: a fresh load, with the node chosen by the
            ' stored index.
            k = report.Rows(e.RowIndex).Cells(6).Value
            doc.Load(repofile)
            nlisto = doc.GetElementsByTagName("報告書ファイル情報")

            If nlisto.Item(k).SelectNodes("報告書オリジナルファイル情報").Count = 0 Then
                ' An entry without originals still opens Form2, showing one message row.
                dspo.DataGridView1.Rows.Add("オリジナルファイル情報がありません", "", "")
            Else
                For i = 0 To nlisto.Item(k).SelectNodes("報告書オリジナルファイル情報").Count - 1


                    ' fnm falls back to "-" when the file name element is missing. mtyo, the shown
                    ' name, uses the Japanese name unless it is missing or empty, and then falls
                    ' back to fnm.
                    fnm = If(nlisto.Item(k).SelectNodes("報告書オリジナルファイル情報").Item(i).SelectNodes("報告書オリジナルファイル名").Count = 0, "-", nlisto.Item(k).SelectNodes("報告書オリジナルファイル情報").Item(i).SelectNodes("報告書オリジナルファイル名").Item(0).InnerText)
                    If nlisto.Item(k).SelectNodes("報告書オリジナルファイル情報").Item(i).SelectNodes("報告書オリジナルファイル日本語名").Count = 0 Then
                        mtyo = fnm
                    Else
                        If nlisto.Item(k).SelectNodes("報告書オリジナルファイル情報").Item(i).SelectNodes("報告書オリジナルファイル日本語名").Item(0).InnerText = "" Then
                            mtyo = fnm

                        Else
                            mtyo = nlisto.Item(k).SelectNodes("報告書オリジナルファイル情報").Item(i).SelectNodes("報告書オリジナルファイル日本語名").Item(0).InnerText
                        End If
                    End If

                    ' The type comes from the last three characters of fnm. XLS, DOC and JTD map
                    ' to names and anything else is shown as is: DATA.PDF gives PDF, DATA.XLSX
                    ' gives LSX, and a "-" name gives "-" because Right returns the whole of a
                    ' shorter string.
                    Select Case (Microsoft.VisualBasic.Right(fnm, 3))
                        Case "XLS"
                            mtyoflg = "EXCEL"
                        Case "DOC"
                            mtyoflg = "WORD"
                        Case "JTD"
                            mtyoflg = "一太郎"
                        Case Else
                            mtyoflg = Microsoft.VisualBasic.Right(fnm, 3)
                    End Select


                    ' Originals live in an ORG folder under the report folder, chosen by the
                    ' REPORT.XML rule. In the other case a trailing backslash on root is checked,
                    ' so a root ending in \ gives root & "REPORT\ORG\" & fnm with no doubled
                    ' separator.
                    If Dir(openfile) = "REPORT.XML" Then
                        cfnm = root & "\ORG\" & fnm
                    Else
                        If Microsoft.VisualBasic.Right(root, 1) = "\" Then
                            cfnm = root & "REPORT\ORG\" & fnm
                        Else
                            cfnm = root & "\REPORT\ORG\" & fnm
                        End If
                    End If

                    ' The full path goes into the third cell; no file is opened in this branch.
                    dspo.DataGridView1.Rows.Add(mtyo, mtyoflg, cfnm)


                Next


            End If

            ' Form2 is shown without blocking, whether or not any original was listed.
            dspo.Show()
        Else
        End If


    End Sub


End Class
