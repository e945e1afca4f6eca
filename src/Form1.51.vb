' Builds a read-only grid with one row per 設備図書情報 element in the XML file named by facifile, and
' opens detail forms when a row's name link or button is clicked. faciload creates two heading
' labels and the grid, fills the rows, and stores each element's position in a hidden fifth
' column. The click handler reads that position back, reloads facifile, and fills either Form2
' with the element's original files or Form3 with its その他 and file details. faci_CellPainting
' draws body cells without a focus rectangle. facifile, root, openfile and h22 are read as shared
' form state, and faciload sets tlp9 and actcon to facifile once the grid is shown.
Imports System.Xml
Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Declared WithEvents so the Handles clauses below attach to whichever grid faciload assigns
    ''' here; assigning a new grid moves the handlers to it.
    ''' </summary>
    Private WithEvents faci As System.Windows.Forms.DataGridView

    ''' <summary>
    ''' Adds the heading labels, then builds the grid and fills one row per 設備図書情報 element in
    ''' document order. The columns end up as 0 number, 1 name link, 2 detail button, 3 star marker
    ''' and 4 hidden element index, and the click handler depends on those positions.
    ''' </summary>
    Private Sub faciload()
        tabfaci()
        ' From here on, a failing statement is skipped and execution continues with the next one,
        ' so an error part-way through leaves the rest of the setup running.
        On Error Resume Next
        setubi = New Label
        With setubi
            .Size = New Size(480, 50)
            .Text = "設備図書"
            .Font = New Font(15, 15)
            .Dock = DockStyle.Fill
            .TextAlign = ContentAlignment.MiddleCenter
        End With
        ' The labels are added before the grid, so they take the panel's earlier cells.
        TableLayoutPanel9.Controls.Add(setubi)
        tyu1 = New Label
        With tyu1
            .Size = New Size(480, 15)
            .Text = "<詳細>に星印が表示されている場合　☆：その他特記事項有り"
            .Font = New Font(9, 9)
            .Dock = DockStyle.Fill
            .TextAlign = ContentAlignment.MiddleLeft
        End With
        TableLayoutPanel9.Controls.Add(tyu1)
        Dim xmldoc9 As New XmlDocument
        Dim node9 As XmlNodeList
        ' Layout stays suspended while the grid is built; both exits, the empty case and the
        ' normal end, resume it with False, so no immediate layout pass is forced.
        Me.SuspendLayout()
        xmldoc9.Load(facifile)
        node9 = xmldoc9.GetElementsByTagName("設備図書情報")
        faci = New DataGridView
        With faci
            ' ColumnCount creates column 0 as a text box column with the default sort mode, so the
            ' user can reorder rows by clicking its header; the hidden index in column 4 keeps
            ' each row tied to its element after such a sort.
            .ColumnCount = 1 ' 列の数を指定する
            .Columns.Item(0).HeaderText = "番号"
            .ColumnHeadersBorderStyle = DataGridViewHeaderBorderStyle.Single
            .ColumnHeadersDefaultCellStyle.BackColor = Color.LightCyan
            .ColumnHeadersDefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
            .Columns.Item(0).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
            .Columns(0).DefaultCellStyle.SelectionBackColor = Color.White
            .Columns(0).DefaultCellStyle.SelectionForeColor = Color.Black
            .Columns.Item(0).Width = 50
            .RowTemplate.Height = 30
            .RowHeadersVisible = False
            .ColumnHeadersHeight = 25
            .BackgroundColor = Color.LightYellow
            .AlternatingRowsDefaultCellStyle.BackColor = Color.AliceBlue
            .AlternatingRowsDefaultCellStyle.SelectionBackColor = Color.AliceBlue
            .AlternatingRowsDefaultCellStyle.SelectionForeColor = Color.Black
            .BorderStyle = BorderStyle.None
            .GridColor = Color.Black
            .AllowUserToAddRows = False '行の追加を禁止する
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
        ' UseColumnTextForLinkValue is False, so each link shows its own cell value, the element's
        ' 設備図書名称, rather than a shared column text.
        Dim TextColumn1 As DataGridViewLinkColumn = New DataGridViewLinkColumn()
        With TextColumn1
            .Name = "設備図書名称"
            .SortMode = DataGridViewColumnSortMode.NotSortable
            .AutoSizeMode = DataGridViewAutoSizeColumnMode.AllCells
            .UseColumnTextForLinkValue = False
            .DefaultCellStyle.SelectionBackColor = Color.White
            .DefaultCellStyle.SelectionForeColor = Color.Black
        End With
        faci.Columns.Add(TextColumn1)
        Dim Column3 As New DataGridViewButtonColumn '追加する「処理」列を作成
        With Column3
            .Name = "詳細情報表示"
            ' With UseColumnTextForButtonValue set, every row's button shows the column Text 詳細情報,
            ' and no cell value is assigned in the fill loop.
            .UseColumnTextForButtonValue = True
            .Text = "詳細情報"
            .Width = 85
            .DefaultCellStyle.SelectionBackColor = Color.White
            .DefaultCellStyle.SelectionForeColor = Color.Black
        End With
        faci.Columns.Add(Column3)
        Dim detailColumn As DataGridViewTextBoxColumn
        detailColumn = New DataGridViewTextBoxColumn
        With detailColumn
            .Name = "詳細"
            .Width = 50
            .SortMode = DataGridViewColumnSortMode.NotSortable
            .DefaultCellStyle.SelectionBackColor = Color.White
            .DefaultCellStyle.SelectionForeColor = Color.Black
        End With
        faci.Columns.Add(detailColumn)
        ' Column 4 holds the element's position in the 設備図書情報 list; the click handler uses it to
        ' index the reloaded node list.
        Dim indexColumn As DataGridViewTextBoxColumn
        indexColumn = New DataGridViewTextBoxColumn
        With indexColumn
            .Name = "番号"
            .Visible = False
        End With
        faci.Columns.Add(indexColumn)
        ' With no 設備図書情報 elements, the method returns before adding the grid, so the panel keeps
        ' only the two labels, and Button2, tlp9 and actcon are left unchanged.
        If node9.Count = 0 Then
            Me.ResumeLayout(False)
            Exit Sub
        End If
        Dim hh As Integer
        Dim sir2 As String
        Dim sir3 As Integer
        For hh = 0 To node9.Count - 1
            ' The grid starts empty and AllowUserToAddRows is False, so there is no placeholder
            ' row and the row just added always has index hh.
            faci.Rows.Add()
            ' A missing シリアル番号 shows "-". A present one is converted to an Integer, so text "007"
            ' displays as 7.
            If node9(hh).SelectNodes("シリアル番号").Count = 0 Then
                faci.Rows(hh).Cells(0).Value = "-"
            Else
                sir2 = node9(hh)("シリアル番号").InnerText
                sir3 = Convert.ToInt32(sir2)
                faci.Rows(hh).Cells(0).Value = sir3
            End If
            If node9(hh).SelectNodes("設備図書名称").Count = 0 Then
                faci.Rows(hh).Cells(1).Value = "-"
            Else
                faci.Rows(hh).Cells(1).Value = node9(hh)("設備図書名称").InnerText
            End If
            ' The star appears when the element has any その他 child, matching the legend in tyu1.
            If node9(hh).SelectNodes("その他").Count = 0 Then
                faci.Rows(hh).Cells(3).Value = ""
            Else
                faci.Rows(hh).Cells(3).Value = "☆"
            End If
            ' Records the element index, for example 2 for the third 設備図書情報, so the handlers can
            ' find the same element again.
            faci.Rows(hh).Cells(4).Value = hh
        Next
        ' The grid is added only after every row is filled, while layout is still suspended.
        TableLayoutPanel9.Controls.Add(faci)
        Button2.Visible = True
        tlp9 = facifile
        actcon = tlp9
        Me.ResumeLayout(False)
    End Sub
    ''' <summary>
    ''' Paints body cells itself and sets Handled, so the grid's default painting is skipped for
    ''' them. Header cells, whose index is -1, fall through to default painting.
    ''' </summary>
    Public Sub faci_CellPainting(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellPaintingEventArgs) Handles faci.CellPainting
        If (e.ColumnIndex >= 0) And (e.RowIndex >= 0) Then
            Dim paintParts As DataGridViewPaintParts
            ' Clears only the Focus bit, so background, content and borders are drawn as usual but
            ' no focus rectangle appears on the current cell.
            paintParts = e.PaintParts And Not DataGridViewPaintParts.Focus
            'セルのPaintメソッドのDataGridViewPaintPartsを変更    
            e.Paint(e.ClipBounds, paintParts)
            e.Handled = True
        End If
    End Sub
    ''' <summary>
    ''' Handles clicks on the name link, which opens Form2 listing original files, and on the detail
    ''' button, which opens Form3 with その他 and per-file details. Clicks on other columns open
    ''' nothing.
    ''' </summary>
    Private Sub faci_CellContentClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles faci.CellContentClick
        ' A failing statement ends the handler with an error message.
        On Error GoTo CellClickFailed
        Dim dgv As DataGridView = CType(sender, DataGridView)
        ' RowIndex of -1 is the header row, so header clicks open no form.
        If e.RowIndex >= 0 And dgv.Columns(e.ColumnIndex).Name = "設備図書名称" Then
            Dim frm22 As New Form2
            ' Form2's title label gets the clicked link text, the element's 設備図書名称.
            frm22.Label3.Text = dgv.Item(e.ColumnIndex, e.RowIndex).Value
            Dim kakuteirownum As Integer
            kakuteirownum = faci.Rows(e.RowIndex).Cells(4).Value
            Dim url4, kkk2 As String
            Dim iii2 As Integer
            Dim xmldoc66 As New XmlDocument
            Dim node66 As XmlNodeList
            ' The file is read again on each click instead of reusing faciload's document. The
            ' stored index is only correct if the file still lists the same elements in the same
            ' order.
            xmldoc66.Load(facifile)
            node66 = xmldoc66.GetElementsByTagName("設備図書情報")
            ' An element without オリジナルファイル情報 gets a single explanatory row instead of file rows.
            If node66(kakuteirownum).SelectNodes("オリジナルファイル情報").Count = 0 Then
                frm22.DataGridView1.Rows.Add("オリジナルファイル情報がありません", "", "")
            Else
                For iii2 = 0 To node66(kakuteirownum).SelectNodes("オリジナルファイル情報").Count - 1
                    Dim hozon2 As String
                    ' The display name is the Japanese name when that child exists and is
                    ' non-empty; otherwise it is the file name.
                    If node66(kakuteirownum).SelectNodes("オリジナルファイル情報").Item(iii2).SelectNodes("設備図書オリジナルファイル日本語名").Count = 0 Then
                        hozon2 = node66(kakuteirownum).SelectNodes("オリジナルファイル情報").Item(iii2).SelectNodes("設備図書オリジナルファイル名").Item(0).InnerText
                    Else
                        If node66(kakuteirownum).SelectNodes("オリジナルファイル情報").Item(iii2).SelectNodes("設備図書オリジナルファイル日本語名").Item(0).InnerText = "" Then
                            hozon2 = node66(kakuteirownum).SelectNodes("オリジナルファイル情報").Item(iii2).SelectNodes("設備図書オリジナルファイル名").Item(0).InnerText
                        Else
                            hozon2 = node66(kakuteirownum).SelectNodes("オリジナルファイル情報").Item(iii2).SelectNodes("設備図書オリジナルファイル日本語名").Item(0).InnerText
                        End If
                    End If
                    Dim kakuchousi As String
                    kakuchousi = node66(kakuteirownum).SelectNodes("オリジナルファイル情報").Item(iii2).SelectNodes("設備図書オリジナルファイル名").Item(0).InnerText
                    Dim kakuchousi2 As String
                    ' The last three characters pick the type, compared case-sensitively. "A.XLS"
                    ' gives EXCEL, while "a.xls" gives "xls" and "A.XLSX" gives "LSX", both shown
                    ' as is.
                    kakuchousi2 = Strings.Right(kakuchousi, 3)
                    Select Case kakuchousi2
                        Case "XLS"
                            kkk2 = "EXCEL"
                        Case "DOC"
                            kkk2 = "WORD"
                        Case "JTD"
                            kkk2 = "一太郎"
                        Case Else
                            kkk2 = kakuchousi2
                    End Select
                    ' Dir returns only the file-name part when openfile exists, and an empty
                    ' string when it does not. A missing file therefore takes the Else branch.
                    If Dir(openfile) = "FACILITY.XML" Then
                        url4 = root & "\ORG\" & kakuchousi
                    Else
                        ' Avoids a doubled separator. With root "D:\" and file "A.XLS" the path is
                        ' "D:\FACILITY\ORG\A.XLS"; with root "D:\data" it is
                        ' "D:\data\FACILITY\ORG\A.XLS".
                        If Strings.Right(root, 1) = "\" Then
                            url4 = root & "FACILITY\ORG\" & kakuchousi
                        Else
                            url4 = root & "\FACILITY\ORG\" & kakuchousi
                        End If
                    End If
                    ' Each Form2 row holds the display name, the type label and the full path, in
                    ' that column order.
                    frm22.DataGridView1.Rows.Add(hozon2, kkk2, url4)
                Next
            End If
            frm22.Show()
        End If
        If e.RowIndex >= 0 And dgv.Columns(e.ColumnIndex).Name = "詳細情報表示" Then
            Dim frm22 As New Form3
            ' Reads the column just left of the button, which is the name link column, so the two
            ' columns must stay adjacent.
            frm22.Label1.Text = dgv.Item(e.ColumnIndex - 1, e.RowIndex).Value
            Dim kakuteirownum As Integer
            kakuteirownum = faci.Rows(e.RowIndex).Cells(4).Value
            Dim iii As Integer
            Dim r As String
            Dim xmldoc66 As New XmlDocument
            Dim node66 As XmlNodeList
            xmldoc66.Load(facifile)
            node66 = xmldoc66.GetElementsByTagName("設備図書情報")
            ' The その他 section is written only when the element has one, and every read below uses
            ' only its first その他 child.
            If node66(kakuteirownum).SelectNodes("その他").Count = 0 Then
                'そ,の他
            Else
                ' Section headers split their label over the first two columns and are shaded
                ' SeaShell.
                frm22.DataGridView2.Rows.Add("そ", "の他", "")
                Dim hh As Integer
                ' After Rows.Add, RowCount - 1 addresses the row just added; the same pattern
                ' styles each row below.
                hh = frm22.DataGridView2.RowCount
                With frm22.DataGridView2
                    .Rows(hh - 1).DefaultCellStyle.BackColor = Color.SeaShell
                    .Rows(hh - 1).DefaultCellStyle.SelectionBackColor = Color.SeaShell
                    .Rows(hh - 1).DefaultCellStyle.SelectionForeColor = Color.Black
                End With
                ' h22 chooses which child is read as the description: 受注者説明文 when True, 請負者説明文
                ' otherwise. Both are shown under the same label.
                If h22 = True Then
                    If node66(kakuteirownum).SelectNodes("その他").Item(0).SelectNodes("受注者説明文").Count = 0 Then
                        '受,注者説明文
                    Else
                        frm22.DataGridView2.Rows.Add("受", "注者説明文", node66(kakuteirownum).SelectNodes("その他").Item(0).SelectNodes("受注者説明文").Item(0).InnerText)
                    End If
                Else
                    If node66(kakuteirownum).SelectNodes("その他").Item(0).SelectNodes("請負者説明文").Count = 0 Then
                        '受,注者説明文
                    Else
                        frm22.DataGridView2.Rows.Add("受", "注者説明文", node66(kakuteirownum).SelectNodes("その他").Item(0).SelectNodes("請負者説明文").Item(0).InnerText)
                    End If
                End If
                If node66(kakuteirownum).SelectNodes("その他").Item(0).SelectNodes("発注者説明文").Count = 0 Then
                    '発,注者説明文
                Else
                    frm22.DataGridView2.Rows.Add("発", "注者説明文", node66(kakuteirownum).SelectNodes("その他").Item(0).SelectNodes("発注者説明文").Item(0).InnerText)
                End If
                If node66(kakuteirownum).SelectNodes("その他").Item(0).SelectNodes("予備").Count = 0 Then
                    '予,備
                Else
                    ' Each 予備 child gets its own row, in document order.
                    For iii = 0 To node66(kakuteirownum).SelectNodes("その他").Item(0).SelectNodes("予備").Count - 1
                        frm22.DataGridView2.Rows.Add("予", "備", node66(kakuteirownum).SelectNodes("その他").Item(0).SelectNodes("予備").Item(iii).InnerText)
                    Next
                End If
            End If
            ' The original-file section is independent of その他, so Form3 can show either one, both
            ' or neither.
            If node66(kakuteirownum).SelectNodes("オリジナルファイル情報").Count = 0 Then
                'オ
            Else
                frm22.DataGridView2.Rows.Add("オ", "リジナルファイル情報", "")
                Dim hh As Integer
                hh = frm22.DataGridView2.RowCount
                With frm22.DataGridView2
                    .Rows(hh - 1).DefaultCellStyle.BackColor = Color.SeaShell
                    .Rows(hh - 1).DefaultCellStyle.SelectionBackColor = Color.SeaShell
                    .Rows(hh - 1).DefaultCellStyle.SelectionForeColor = Color.Black
                End With
                ' Files are numbered from 1, so the second オリジナルファイル情報 is headed "リジナルファイル 2",
                ' with its value cell shaded LightYellow.
                For iii = 0 To node66(kakuteirownum).SelectNodes("オリジナルファイル情報").Count - 1
                    Dim jjjk2 As Integer
                    jjjk2 = iii + 1
                    r = jjjk2.ToString
                    frm22.DataGridView2.Rows.Add("オ", "リジナルファイル " & r, "")
                    hh = frm22.DataGridView2.RowCount
                    frm22.DataGridView2(2, hh - 1).Style.BackColor = Color.LightYellow
                    frm22.DataGridView2(2, hh - 1).Style.SelectionBackColor = Color.LightYellow
                    ' A missing ファイル名, 作成ソフト or ファイル内容 still gets a row showing "-". A missing
                    ' 日本語名 below gets no row at all.
                    If node66(kakuteirownum).SelectNodes("オリジナルファイル情報").Item(iii).SelectNodes("設備図書オリジナルファイル名").Count = 0 Then
                        '設,設-1
                        frm22.DataGridView2.Rows.Add("", "ファイル名", "-")
                        hh = frm22.DataGridView2.RowCount
                        With frm22.DataGridView2
                            .Item(1, hh - 1).Style.BackColor = Color.Orange
                            .Item(1, hh - 1).Style.SelectionBackColor = Color.Orange
                        End With
                    Else
                        frm22.DataGridView2.Rows.Add("", "ファイル名", node66(kakuteirownum).SelectNodes("オリジナルファイル情報").Item(iii).SelectNodes("設備図書オリジナルファイル名").Item(0).InnerText)
                        hh = frm22.DataGridView2.RowCount
                        With frm22.DataGridView2
                            .Item(1, hh - 1).Style.BackColor = Color.Orange
                            .Item(1, hh - 1).Style.SelectionBackColor = Color.Orange
                        End With
                    End If
                    If node66(kakuteirownum).SelectNodes("オリジナルファイル情報").Item(iii).SelectNodes("設備図書オリジナルファイル日本語名").Count = 0 Then
                        '設,設-1日本語名
                    Else
                        frm22.DataGridView2.Rows.Add("", "日本語名", node66(kakuteirownum).SelectNodes("オリジナルファイル情報").Item(iii).SelectNodes("設備図書オリジナルファイル日本語名").Item(0).InnerText)
                        hh = frm22.DataGridView2.RowCount
                        With frm22.DataGridView2
                            .Item(1, hh - 1).Style.BackColor = Color.Orange
                            .Item(1, hh - 1).Style.SelectionBackColor = Color.Orange
                        End With
                    End If

                    If node66(kakuteirownum).SelectNodes("オリジナルファイル情報").Item(iii).SelectNodes("設備図書オリジナルファイル作成ソフトバージョン情報").Count = 0 Then
                        frm22.DataGridView2.Rows.Add("", "作成ソフト", "-")
                        hh = frm22.DataGridView2.RowCount
                        With frm22.DataGridView2
                            .Item(1, hh - 1).Style.BackColor = Color.Orange
                            .Item(1, hh - 1).Style.SelectionBackColor = Color.Orange
                        End With
                    Else
                        frm22.DataGridView2.Rows.Add("", "作成ソフト", node66(kakuteirownum).SelectNodes("オリジナルファイル情報").Item(iii).SelectNodes("設備図書オリジナルファイル作成ソフトバージョン情報").Item(0).InnerText)
                        hh = frm22.DataGridView2.RowCount
                        With frm22.DataGridView2
                            .Item(1, hh - 1).Style.BackColor = Color.Orange
                            .Item(1, hh - 1).Style.SelectionBackColor = Color.Orange
                        End With
                    End If
                    If node66(kakuteirownum).SelectNodes("オリジナルファイル情報").Item(iii).SelectNodes("オリジナルファイル内容").Count = 0 Then
                        frm22.DataGridView2.Rows.Add("", "ファイル内容", "-")
                        hh = frm22.DataGridView2.RowCount
                        With frm22.DataGridView2
                            .Item(1, hh - 1).Style.BackColor = Color.Orange
                            .Item(1, hh - 1).Style.SelectionBackColor = Color.Orange
                        End With
                    Else
                        frm22.DataGridView2.Rows.Add("", "ファイル内容", node66(kakuteirownum).SelectNodes("オリジナルファイル情報").Item(iii).SelectNodes("オリジナルファイル内容").Item(0).InnerText)
                        hh = frm22.DataGridView2.RowCount
                        With frm22.DataGridView2
                            .Item(1, hh - 1).Style.BackColor = Color.Orange
                            .Item(1, hh - 1).Style.SelectionBackColor = Color.Orange
                        End With
                    End If
                Next
            End If
            ' Form3 is shown modeless, so several detail windows can be open at once.
            frm22.Show()
        End If
        ' Moves focus off the grid after every click that completes, whichever column was clicked.
        TableLayoutPanel9.Select()
        Exit Sub
' Reached from any failing statement in the handler; the error text is shown and the focus move
' above is skipped.
CellClickFailed:
        MessageBox.Show(Err.Description)
    End Sub
End Class
