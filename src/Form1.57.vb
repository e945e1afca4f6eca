' Builds the construction-management record section of Form1 and responds to clicks in the
' device-drawing grid kiki. be reads BE.XML under root, fills the kiroku grid with one row per
' 施工管理記録書情報 element, and places the grid on kiroku_p below two labels. kiroku_CellPainting then
' draws that grid's data cells without a focus frame. kiki_CellContentClick reloads BD.XML on each
' click and uses the number in cell 4 of the clicked row as a zero-based index into the 機器図情報
' elements. The chosen element's files go to a new Form2, or its details to a new Form3. Both XML
' paths start from root, so root must hold the base folder before be or a click runs.
Imports System.Xml

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    'ルートフォルダ名    

#Region "施工管理記録書"
    ''' <summary>
    ''' Handles clicks on two columns of kiki. A click on the name column opens Form2 with one row
    ''' per original file: display name, type and full path. A click on the detail button opens
    ''' Form3 with a two-column sheet of the element's その他 and file data. Each click opens a new
    ''' form. Clicks in any other column only move the focus.
    ''' </summary>
    Private Sub kiki_CellContentClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles kiki.CellContentClick
        ' A statement that fails from here on ends the handler with an error message. A missing
        ' XML file, node or column value therefore shows no partly filled Form2 or Form3.
        On Error GoTo CellClickFailed

        Dim kiki_gr As DataGridView = CType(sender, DataGridView)
        Dim Form2 As New Form2

        If e.RowIndex >= 0 And kiki_gr.Columns(e.ColumnIndex).Name = "機器図名称" Then
            Form2.Label3.Text = kiki_gr.Item(e.ColumnIndex, e.RowIndex).Value
            'フォーム2にタイトルを表示

            Dim xmlpath = root & "\K_BOOK\B_DEVICE\BD.XML"
            '対象XMLファイルのパス指定
            Dim d_xml As New System.Xml.XmlDocument

            Dim original_file As String
            Dim o_file_nm As String
            Dim o_file_open As String
            Dim o_file_typ As String

            d_xml.Load(xmlpath)
            Dim devicenode As XmlNodeList = d_xml.GetElementsByTagName("機器図情報")

            ' The cell value is converted implicitly and used as a position in document order, so
            ' the grid row and the XML must stay in step. If the index is out of range,
            ' XmlNodeList returns Nothing, the next SelectNodes call raises an error, and the
            ' message box appears.
            Dim in_n As Integer = kiki.Rows(e.RowIndex).Cells(4).Value
            Dim i As Integer
            ' With no file elements, Form2 still opens and shows a single row saying so.
            If devicenode(in_n).SelectNodes("オリジナルファイル情報").Count = 0 Then
                Form2.DataGridView1.Rows.Add("オリジナルファイル情報がありません", "", "")
            Else

                For i = 0 To devicenode(in_n).SelectNodes("オリジナルファイル情報").Count - 1
                    ' The display name falls back in two steps. A present, non-empty Japanese name
                    ' wins. A missing or empty one falls back to the stored file name. For
                    ' example, an empty Japanese name with file name A.XLS shows "A.XLS".
                    If devicenode(in_n).SelectNodes("オリジナルファイル情報").Item(i).SelectNodes("機器図オリジナルファイル日本語名").Count = 0 Then
                        o_file_nm = devicenode(in_n).SelectNodes("オリジナルファイル情報").Item(i).SelectNodes("機器図オリジナルファイル名").Item(0).InnerText
                    Else
                        If devicenode(in_n).SelectNodes("オリジナルファイル情報").Item(i).SelectNodes("機器図オリジナルファイル日本語名").Item(0).InnerText = "" Then
                            o_file_nm = devicenode(in_n).SelectNodes("オリジナルファイル情報").Item(i).SelectNodes("機器図オリジナルファイル名").Item(0).InnerText
                        Else
                            o_file_nm = devicenode(in_n).SelectNodes("オリジナルファイル情報").Item(i).SelectNodes("機器図オリジナルファイル日本語名").Item(0).InnerText
                        End If
                    End If

                    ' The file name is read even when a Japanese name was shown, because the path
                    ' and the type always come from it. An element without it raises an error
                    ' before Form2 is shown.
                    original_file = devicenode(in_n).SelectNodes("オリジナルファイル情報").Item(i).SelectNodes("機器図オリジナルファイル名").Item(0).InnerText

                    ' Right takes the last three characters whatever the extension length. "B.XLS"
                    ' gives "XLS" and shows EXCEL. "B.XLSX" gives "LSX", which falls to Case Else
                    ' and is shown as "LSX". A name shorter than three characters is taken whole.
                    Dim chk As String = Microsoft.VisualBasic.Right(original_file, 3)

                    Select Case chk
                        Case "XLS"
                            o_file_typ = "EXCEL"
                        Case "DOC"
                            o_file_typ = "WORD"
                        Case "JTD"
                            o_file_typ = "一太郎"
                        Case Else
                            o_file_typ = chk
                    End Select
                    ' The stored file name is appended to the BD.XML folder, so it is treated as
                    ' relative to that folder.
                    o_file_open = root & "\K_BOOK\B_DEVICE\" & original_file
                    Form2.DataGridView1.Rows.Add(o_file_nm, o_file_typ, o_file_open)
                Next
            End If
            Form2.Show()

        End If
        If e.RowIndex >= 0 And kiki_gr.Columns(e.ColumnIndex).Name = "詳細情報表示" Then
            Dim Form3 As New Form3
            ' The title comes from the cell immediately left of the clicked button, not from the
            ' button cell itself.
            Form3.Label1.Text = kiki_gr.Item(e.ColumnIndex - 1, e.RowIndex).Value

            Dim xmlpath = root & "\K_BOOK\B_DEVICE\BD.XML"
            '対象XMLファイルのパス指定
            Dim d_xml As New System.Xml.XmlDocument

            Dim l_c As Integer
            Dim m_c As Integer
            Dim i As Integer
            Dim j As Integer
            Dim k As Integer


            d_xml.Load(xmlpath)
            Dim devicenode As XmlNodeList = d_xml.GetElementsByTagName("機器図情報")

            Dim in_n As Integer = kiki.Rows(e.RowIndex).Cells(4).Value
            ' Without an その他 element, the whole section, header row included, is left out.
            If devicenode(in_n).SelectNodes("その他").Count = 0 Then

            Else
                ' Section headers split their label across two cells, first character then the
                ' rest, so the text reads on as one word across columns 0 and 1. The same pattern
                ' gives "受" plus "注者説明文" for the 請負者説明文 node.
                Form3.DataGridView2.Rows.Add("そ", "の他", "")
                ' RowCount minus one is used as the index of the row just added. Each styling step
                ' below re-reads it right after its own Rows.Add.
                l_c = Form3.DataGridView2.RowCount

                With Form3.DataGridView2
                    ' The selection colours are set to match the normal ones so the header row
                    ' looks the same whether or not it is selected.
                    .Rows(l_c - 1).DefaultCellStyle.BackColor = Color.SeaShell
                    .Rows(l_c - 1).DefaultCellStyle.SelectionBackColor = Color.SeaShell
                    .Rows(l_c - 1).DefaultCellStyle.SelectionForeColor = Color.Black
                End With

                ' Only the first その他 element is read. Each description row is added only when its
                ' node exists, with no "-" placeholder.
                If devicenode(in_n).SelectNodes("その他").Item(0).SelectNodes("請負者説明文").Count = 0 Then
                Else
                    Form3.DataGridView2.Rows.Add("受", "注者説明文", devicenode(in_n).SelectNodes("その他").Item(0).SelectNodes("請負者説明文").Item(0).InnerText)
                End If

                If devicenode(in_n).SelectNodes("その他").Item(0).SelectNodes("発注者説明文").Count = 0 Then
                Else
                    Form3.DataGridView2.Rows.Add("発", "注者説明文", devicenode(in_n).SelectNodes("その他").Item(0).SelectNodes("発注者説明文").Item(0).InnerText)
                End If

                If devicenode(in_n).SelectNodes("その他").Item(0).SelectNodes("予備").Count = 0 Then
                Else
                    ' Each 予備 node gets its own row, in document order.
                    For j = 0 To devicenode(in_n).SelectNodes("その他").Item(0).SelectNodes("予備").Count - 1
                        Form3.DataGridView2.Rows.Add("予", "備", devicenode(in_n).SelectNodes("その他").Item(0).SelectNodes("予備").Item(j).InnerText)
                    Next
                End If
            End If

            If devicenode(in_n).SelectNodes("オリジナルファイル情報").Count = 0 Then

            Else
                Form3.DataGridView2.Rows.Add("オ", "リジナルファイル情報", "")
                l_c = Form3.DataGridView2.RowCount

                With Form3.DataGridView2
                    .Rows(l_c - 1).DefaultCellStyle.BackColor = Color.SeaShell
                    .Rows(l_c - 1).DefaultCellStyle.SelectionBackColor = Color.SeaShell
                    .Rows(l_c - 1).DefaultCellStyle.SelectionForeColor = Color.Black
                End With


                For i = 0 To devicenode(in_n).SelectNodes("オリジナルファイル情報").Count - 1


                    ' File headers are numbered from one, so file i = 0 is labelled "オリジナルファイル 1".
                    Dim wk As Integer = i + 1

                    Dim lirenkubun As String
                    lirenkubun = wk.ToString

                    Form3.DataGridView2.Rows.Add("オ", "リジナルファイル " & lirenkubun, "")
                    l_c = Form3.DataGridView2.RowCount
                    ' Only the value cell of the numbered header is tinted, which sets it apart
                    ' from the section header rows tinted SeaShell.
                    Form3.DataGridView2(2, l_c - 1).Style.BackColor = Color.LightYellow
                    Form3.DataGridView2(2, l_c - 1).Style.SelectionBackColor = Color.LightYellow

                    ' A missing file name still gets a row with "-". The Japanese name below is
                    ' different: its row is left out entirely when the node is absent.
                    If devicenode(in_n).SelectNodes("オリジナルファイル情報").Item(i).SelectNodes("機器図オリジナルファイル名").Count = 0 Then
                        Form3.DataGridView2.Rows.Add("", "ファイル名", "-")
                        l_c = Form3.DataGridView2.RowCount
                        ' Column 1 is orange on every detail row, whichever branch added it, so
                        ' field labels stand out from the values.
                        Form3.DataGridView2(1, l_c - 1).Style.BackColor = Color.Orange
                        Form3.DataGridView2(1, l_c - 1).Style.SelectionBackColor = Color.Orange
                    Else
                        Form3.DataGridView2.Rows.Add("", "ファイル名", devicenode(in_n).SelectNodes("オリジナルファイル情報").Item(i).SelectNodes("機器図オリジナルファイル名").Item(0).InnerText)
                        l_c = Form3.DataGridView2.RowCount
                        Form3.DataGridView2(1, l_c - 1).Style.BackColor = Color.Orange
                        Form3.DataGridView2(1, l_c - 1).Style.SelectionBackColor = Color.Orange
                    End If

                    If devicenode(in_n).SelectNodes("オリジナルファイル情報").Item(i).SelectNodes("機器図オリジナルファイル日本語名").Count = 0 Then
                    Else
                        Form3.DataGridView2.Rows.Add("", "日本語名", devicenode(in_n).SelectNodes("オリジナルファイル情報").Item(i).SelectNodes("機器図オリジナルファイル日本語名").Item(0).InnerText)
                        l_c = Form3.DataGridView2.RowCount
                        Form3.DataGridView2(1, l_c - 1).Style.BackColor = Color.Orange
                        Form3.DataGridView2(1, l_c - 1).Style.SelectionBackColor = Color.Orange
                    End If

                    If devicenode(in_n).SelectNodes("オリジナルファイル情報").Item(i).SelectNodes("機器図オリジナルファイル作成ソフトバージョン情報").Count = 0 Then
                        Form3.DataGridView2.Rows.Add("", "作成ソフト", "-")
                        l_c = Form3.DataGridView2.RowCount
                        Form3.DataGridView2(1, l_c - 1).Style.BackColor = Color.Orange
                        Form3.DataGridView2(1, l_c - 1).Style.SelectionBackColor = Color.Orange
                    Else
                        Form3.DataGridView2.Rows.Add("", "作成ソフト", devicenode(in_n).SelectNodes("オリジナルファイル情報").Item(i).SelectNodes("機器図オリジナルファイル作成ソフトバージョン情報").Item(0).InnerText)
                        l_c = Form3.DataGridView2.RowCount
                        Form3.DataGridView2(1, l_c - 1).Style.BackColor = Color.Orange
                        Form3.DataGridView2(1, l_c - 1).Style.SelectionBackColor = Color.Orange
                    End If

                    If devicenode(in_n).SelectNodes("オリジナルファイル情報").Item(i).SelectNodes("オリジナルファイル内容").Count = 0 Then
                        Form3.DataGridView2.Rows.Add("", "ファイル内容", "-")
                        l_c = Form3.DataGridView2.RowCount
                        Form3.DataGridView2(1, l_c - 1).Style.BackColor = Color.Orange
                        Form3.DataGridView2(1, l_c - 1).Style.SelectionBackColor = Color.Orange
                    Else
                        Form3.DataGridView2.Rows.Add("", "ファイル内容", devicenode(in_n).SelectNodes("オリジナルファイル情報").Item(i).SelectNodes("オリジナルファイル内容").Item(0).InnerText)
                        l_c = Form3.DataGridView2.RowCount
                        Form3.DataGridView2(1, l_c - 1).Style.BackColor = Color.Orange
                        Form3.DataGridView2(1, l_c - 1).Style.SelectionBackColor = Color.Orange
                    End If

                    ' Each 施設コード node gets its own row. With none, a single "-" row is shown. The
                    ' 機器コード block below follows the same rule.
                    If devicenode(in_n).SelectNodes("オリジナルファイル情報").Item(i).SelectNodes("施設コード").Count = 0 Then
                        Form3.DataGridView2.Rows.Add("", "施設コード", "-")
                        l_c = Form3.DataGridView2.RowCount
                        Form3.DataGridView2(1, l_c - 1).Style.BackColor = Color.Orange
                        Form3.DataGridView2(1, l_c - 1).Style.SelectionBackColor = Color.Orange
                    Else
                        For k = 0 To devicenode(in_n).SelectNodes("オリジナルファイル情報").Item(i).SelectNodes("施設コード").Count - 1
                            Form3.DataGridView2.Rows.Add("", "施設コード", devicenode(in_n).SelectNodes("オリジナルファイル情報").Item(i).SelectNodes("施設コード").Item(k).InnerText)
                            l_c = Form3.DataGridView2.RowCount
                            Form3.DataGridView2(1, l_c - 1).Style.BackColor = Color.Orange
                            Form3.DataGridView2(1, l_c - 1).Style.SelectionBackColor = Color.Orange
                        Next
                    End If

                    If devicenode(in_n).SelectNodes("オリジナルファイル情報").Item(i).SelectNodes("機器コード").Count = 0 Then
                        Form3.DataGridView2.Rows.Add("", "機器コード", "-")
                        l_c = Form3.DataGridView2.RowCount
                        Form3.DataGridView2(1, l_c - 1).Style.BackColor = Color.Orange
                        Form3.DataGridView2(1, l_c - 1).Style.SelectionBackColor = Color.Orange
                    Else
                        For k = 0 To devicenode(in_n).SelectNodes("オリジナルファイル情報").Item(i).SelectNodes("機器コード").Count - 1
                            Form3.DataGridView2.Rows.Add("", "機器コード", devicenode(in_n).SelectNodes("オリジナルファイル情報").Item(i).SelectNodes("機器コード").Item(k).InnerText)

                            l_c = Form3.DataGridView2.RowCount
                            Form3.DataGridView2(1, l_c - 1).Style.BackColor = Color.Orange
                            Form3.DataGridView2(1, l_c - 1).Style.SelectionBackColor = Color.Orange
                        Next
                    End If
                Next
            End If
            ' Form3 opens even when both sections are empty, in which case it shows only its
            ' title.
            Form3.Show()
        End If
        ' Runs after either branch, and also when neither column was clicked.
        TableLayoutPanel9.Select()
        'フォーカスを外し背景色をしっかり設定
        Exit Sub
' Reached only through On Error. The Exit Sub above keeps a successful click from showing an empty
' message.
CellClickFailed:
        MessageBox.Show(Err.Description)
    End Sub
    'データグリッドビュー内の図名称クリックで機器録情報表示

    Private WithEvents kiroku As DataGridView

    ''' <summary>
    ''' Builds the record panel. A title label and a note label go onto kiroku_p, then BE.XML is
    ''' loaded and the kiroku grid is built with five columns: number, name link, detail button,
    ''' star mark and a hidden index. The grid is added to kiroku_p only when at least one record
    ''' element exists. With none, only the two labels appear. Calling it again replaces kiroku and
    ''' adds new controls to kiroku_p.
    ''' </summary>
    Public Sub be()
        Dim kiroku_nm As String
        Dim dgvlclmn As DataGridViewLinkColumn
        Dim dgvfclmn As DataGridViewButtonColumn
        Dim dgvtbclmn As DataGridViewTextBoxColumn
        Dim s_number As DataGridViewTextBoxColumn
        Dim i As Integer
        kiroku_l = New Label
        With kiroku_l
            .Size = New Size(480, 50)
            .Text = "施工管理記録書"
            .Font = New Font(15, 15)
            .Dock = DockStyle.Fill
            .TextAlign = ContentAlignment.MiddleCenter
        End With

        kiroku_p.Controls.Add(kiroku_l)

        tyu1 = New Label
        With tyu1
            .Size = New Size(480, 15)
            .Text = "<詳細>に星印が表示されている場合　☆：その他特記事項有り"
            .Font = New Font(9, 9)
            .Dock = DockStyle.Fill
            .TextAlign = ContentAlignment.MiddleLeft
        End With

        kiroku_p.Controls.Add(tyu1)

        '施工管理記録部分の表作成
        kiroku_nm = root & "\K_BOOK\B_EXAM\BE.XML"
        '対象XMLファイルのパス指定
        Dim d_xml As New System.Xml.XmlDocument

        ' Load raises an exception if BE.XML is missing or malformed. This method has no error
        ' handler, so the exception passes to its caller.
        d_xml.Load(kiroku_nm)
        Dim kirokunode As XmlNodeList = d_xml.GetElementsByTagName("施工管理記録書情報")

        kiroku = New DataGridView
        With kiroku
            ' ColumnCount = 1 creates column 0, the visible number column. The four columns added
            ' below take indexes 1 to 4, and the row loop writes to them by those indexes.
            .ColumnCount = 1

            .Columns(0).HeaderText = "番号"
            .ColumnHeadersBorderStyle = DataGridViewHeaderBorderStyle.Single
            .ColumnHeadersDefaultCellStyle.BackColor = Color.LightCyan
            .ColumnHeadersDefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter

            .Columns(0).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter

            .Columns(0).DefaultCellStyle.SelectionBackColor = Color.White
            .Columns(0).DefaultCellStyle.SelectionForeColor = Color.Black

            .Columns(0).Width = 50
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
            ' Clearing the current cell means no cell starts out highlighted.
            .CurrentCell = Nothing

            .Margin = New Padding(20, 0, 10, 10)
            .RowsDefaultCellStyle.Padding = New Padding(8, 3, 8, 3)

            .ScrollBars = ScrollBars.Both
            .ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText

        End With

        'データグリッドビューカラム追加
        dgvlclmn = New DataGridViewLinkColumn
        With dgvlclmn
            .Name = "施工管理記録書名称"
            .SortMode = DataGridViewColumnSortMode.NotSortable
            .AutoSizeMode = DataGridViewAutoSizeColumnMode.AllCells

            ' With this off, each link cell shows its own cell value, the record name, rather than
            ' one shared column text.
            .UseColumnTextForLinkValue = False

            .DefaultCellStyle.SelectionBackColor = Color.White
            .DefaultCellStyle.SelectionForeColor = Color.Black
        End With
        kiroku.Columns.Add(dgvlclmn)

        'データグリッドビューカラム追加
        dgvfclmn = New DataGridViewButtonColumn
        With dgvfclmn
            .Name = "詳細情報表示"
            ' Every button shows the same column text. Its row is known from the event's row
            ' index, not from the cell value.
            .UseColumnTextForButtonValue = True
            .Text = "詳細情報"
            .Width = 85

            .DefaultCellStyle.SelectionBackColor = Color.White
            .DefaultCellStyle.SelectionForeColor = Color.Black
        End With
        kiroku.Columns.Add(dgvfclmn)


        'データグリッドビューカラム追加
        dgvtbclmn = New DataGridViewTextBoxColumn
        With dgvtbclmn
            .Name = "詳細"
            .Width = 50

            .SortMode = DataGridViewColumnSortMode.NotSortable


            .DefaultCellStyle.SelectionBackColor = Color.White
            .DefaultCellStyle.SelectionForeColor = Color.Black
        End With
        kiroku.Columns.Add(dgvtbclmn)

        'データグリッドビューカラム追加
        s_number = New DataGridViewTextBoxColumn
        With s_number
            .Name = "番号"
            ' The hidden index column shares the name 番号 with column 0's header text. Code that
            ' looks columns up by name gets this hidden column, not the visible one.
            .Visible = False
        End With
        kiroku.Columns.Add(s_number)

        ' When there are no record elements, the grid is never added to the panel.
        If kirokunode.Count = 0 Then

        Else
            For i = 0 To kirokunode.Count - 1

                ' Rows are added one at a time, and AllowUserToAddRows is off, so row i is the row
                ' just added.
                kiroku.Rows.Add()

                ' Column 0 shows a one-based number while column 4 keeps the zero-based position.
                ' For the third element that is 3 and 2.
                kiroku.Rows(i).Cells(0).Value = i + 1

                ' Item returns the first child of that name. The SelectNodes count is checked
                ' first so that Item is never called for a missing child, which shows "-" instead.
                If kirokunode(i).SelectNodes("施工管理記録書名称").Count = 0 Then
                    kiroku.Rows(i).Cells(1).Value = "-"
                Else
                    kiroku.Rows(i).Cells(1).Value = kirokunode(i).Item("施工管理記録書名称").InnerText
                End If


                If kirokunode(i).SelectNodes("その他").Count = 0 Then
                    kiroku.Rows(i).Cells(3).Value = ""
                Else
                    ' The star matches the note in tyu1. It marks records that have an その他
                    ' element, whatever it contains.
                    kiroku.Rows(i).Cells(3).Value = "☆"
                End If

                kiroku.Rows(i).Cells(4).Value = i
            Next
            kiroku_p.Controls.Add(kiroku)
        End If
    End Sub

    ''' <summary>
    ''' Only data cells are custom-painted. Header cells, whose row or column index is -1, keep the
    ''' default drawing.
    ''' </summary>
    Public Sub kiroku_CellPainting(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellPaintingEventArgs) Handles kiroku.CellPainting
        If e.ColumnIndex >= 0 And e.RowIndex >= 0 Then
            ' フォーカス枠以外を描画する
            Dim paintParts As DataGridViewPaintParts = e.PaintParts And Not DataGridViewPaintParts.Focus
            ' Masking with Not Focus clears only the focus flag, so backgrounds, borders and
            ' content are still painted. Setting Handled then stops the grid from painting the
            ' cell again.
            e.Paint(e.ClipBounds, paintParts)

            ' 描画が完了したことを知らせる
            e.Handled = True
        End If
    End Sub

#End Region

End Class
