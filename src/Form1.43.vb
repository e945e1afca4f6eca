' Fills Form1's document panel with a read-only grid built from the document entries of
' SURV_DOC.XML, and switches which of nine content panels is visible when a section radio button
' changes. doc2 reads the XML and sizes the grid to fit its rows. The grid's click handlers map a
' row back to a file through a hidden column, then open that file or offer a context menu. The
' root and openfile fields set the folder layout: when openfile's name is SURVEY.XML the documents
' sit in root\DOC, otherwise in root\SURVEY\DOC. IsDocFile gates the size lookup and both click
' handlers, so no path outside that folder is sized, opened or kept in safile.
Imports System.Xml
Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Declared WithEvents so that Handles clauses elsewhere in the partial class can attach to
    ''' these controls.
    ''' </summary>
    Private WithEvents bkubun1 As System.Windows.Forms.RadioButton
    Private WithEvents bkubun2 As System.Windows.Forms.RadioButton
    Private WithEvents bkubun3 As System.Windows.Forms.RadioButton
    Private WithEvents bkubun4 As System.Windows.Forms.RadioButton
    Private WithEvents corpic_pne As System.Windows.Forms.Panel
    Private WithEvents corpic_p As System.Windows.Forms.FlowLayoutPanel

    ''' <summary>
    ''' Adds the heading label to doc_p first, then builds the grid and adds it only after every row
    ''' is filled and the grid's height is computed.
    ''' </summary>
    Sub doc2()                                                       'ドキュメント情報（各項目ラベル作成）

        doc_l = New Label
        With doc_l
            .Size = New Size(480, 50)
            .Text = "ドキュメント"
            .Font = New Font(15, 15)
            .Dock = DockStyle.Fill
            .TextAlign = ContentAlignment.MiddleCenter
        End With
        doc_p.Controls.Add(doc_l)

        Dim i As Integer
        Dim z As Integer


        ' From here on, a failing statement is skipped and execution goes on with the next one.
        ' For example, a missing SURV_DOC.XML leaves rowcount at zero, so no rows are added.
        On Error Resume Next
        doc_h = New DataGridView
        With doc_h                                           'データグリッドビュー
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
            .AllowUserToAddRows = False
            .AllowUserToDeleteRows = False
            .AllowUserToResizeColumns = False
            .AllowUserToResizeRows = False
            .ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.DisableResizing
            .ReadOnly = True
            .Dock = DockStyle.Fill
            ' Starts with no current cell, so no row appears selected when the panel is first
            ' shown.
            .CurrentCell = Nothing
            .Margin = New Padding(20, 0, 10, 10)
            .RowsDefaultCellStyle.Padding = New Padding(8, 3, 8, 3)
            ' Scrollbars are off because the grid's height is later set to fit every row.
            .ScrollBars = ScrollBars.None
            .ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
        End With

        ' Column index 0 shows the document name as a link. Both click handlers recognise it by
        ' the name "ファイル名".
        Dim dc_0 As New DataGridViewLinkColumn
        With dc_0
            .Name = "ファイル名"
            .AutoSizeMode = DataGridViewAutoSizeColumnMode.AllCells
            ' Each link cell shows its own value, the document name, rather than one text shared
            ' by the column.
            .UseColumnTextForLinkValue = False
            .DefaultCellStyle.SelectionBackColor = Color.White
            .DefaultCellStyle.SelectionForeColor = Color.Black
            .SortMode = DataGridViewColumnSortMode.NotSortable
        End With
        doc_h.Columns.Add(dc_0)

        Dim dc_1 As New DataGridViewTextBoxColumn
        With dc_1
            .Name = "ファイルサイズ"
            .Width = 85
            .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            .DefaultCellStyle.SelectionBackColor = Color.White
            .DefaultCellStyle.SelectionForeColor = Color.Black
            .SortMode = DataGridViewColumnSortMode.NotSortable
        End With
        doc_h.Columns.Add(dc_1)

        ' Column index 2 is hidden and holds the bare file name. The click handlers reach it as
        ' the clicked column index plus 2. It has the same name as the link column, but a hidden
        ' column cannot be clicked.
        Dim dc_3 As New DataGridViewTextBoxColumn
        With dc_3
            .Name = "ファイル名"
            .Visible = False
        End With
        doc_h.Columns.Add(dc_3)


        Dim dc_2 As New DataGridViewTextBoxColumn
        With dc_2
            .Name = "ファイル形式"
            .Width = 100
            .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
            .DefaultCellStyle.SelectionBackColor = Color.White
            .DefaultCellStyle.SelectionForeColor = Color.Black
            .SortMode = DataGridViewColumnSortMode.NotSortable
        End With
        doc_h.Columns.Add(dc_2)


        Dim fn As String
        ' Dir returns only the file-name part of openfile, so this test picks the folder layout
        ' and not a full path.
        If Dir(openfile) = "SURVEY.XML" Then
            fn = (root & "\DOC\SURV_DOC.XML")
        Else
            fn = (root & "\SURVEY\DOC\SURV_DOC.XML")
        End If
        Dim xmldc As XmlDocument = New XmlDocument
        xmldc.Load(fn)
        Dim nl As XmlNodeList
        ' GetElementsByTagName finds matching elements at any depth in document order. Row i of
        ' the grid corresponds to the i-th element.
        nl = xmldc.GetElementsByTagName("ドキュメント情報")
        Dim rowcount As Integer = nl.Count
        For i = 0 To rowcount - 1
            doc_h.Rows.Add()

            ' SelectNodes is relative to the current entry, so a missing child element yields "-"
            ' rather than an exception.
            If nl(i).SelectNodes("ドキュメント名称").Count <> 0 Then
                doc_h.Rows(i).Cells(0).Value = nl(i).SelectSingleNode("ドキュメント名称").InnerText
            Else
                doc_h.Rows(i).Cells(0).Value = "-"
            End If

            If nl(i).SelectNodes("ドキュメントファイル名").Count <> 0 Then
                doc_h.Rows(i).Cells(2).Value = nl(i).SelectSingleNode("ドキュメントファイル名").InnerText
            Else
                doc_h.Rows(i).Cells(2).Value = "-"
            End If


            ' Only the names SURVEY.XML and INDEX_D.XML give a real path. Any other name leaves
            ' fname empty, the FileInfo constructor error is skipped, IsDocFile returns False, and
            ' the size shows "-".
            Dim fname As String
            If Dir(openfile) = "SURVEY.XML" Then
                fname = ((root & "\DOC\") + doc_h.Rows(i).Cells(2).Value)
            Else
                If Dir(openfile) = "INDEX_D.XML" Then
                    fname = ((root & "\SURVEY\DOC\") + doc_h.Rows(i).Cells(2).Value)
                Else
                    fname = ""
                End If
            End If

            Dim f1asize As IO.FileInfo
            f1asize = New System.IO.FileInfo(fname)

            ' A file name of "-" or one that escapes the document folder fails these tests, and
            ' the size cell then shows "-".
            If IsDocFile(fname) AndAlso IO.File.Exists(fname) Then
                Dim m As Long
                Dim l As Double
                m = f1asize.Length
                ' Decimal kilobytes, with the thousands separator and no decimals. For example,
                ' 1,234,567 bytes shows as "1,235 KB". Below 500 bytes the number rounds to zero
                ' and shows as "0 KB".
                l = m / 1000
                doc_h.Rows(i).Cells(1).Value = Format(l, "#,0") & " KB"
            Else
                doc_h.Rows(i).Cells(1).Value = "-"
            End If

            If nl(i).SelectNodes("ドキュメントファイル形式").Count <> 0 Then
                doc_h.Rows(i).Cells(3).Value = nl(i).SelectSingleNode("ドキュメントファイル形式").InnerText
            Else
                doc_h.Rows(i).Cells(3).Value = "-"
            End If

        Next
        ' Each row is 30 pixels tall and the header 25, plus 2 for the edges. For example, 3 rows
        ' give a height of 3 × 30 + 27 = 117.
        z = doc_h.RowCount
        With doc_h
            .Size = New Size(340, z * 30 + 27)
        End With
        doc_p.Controls.Add(doc_h)
    End Sub


    ''' <summary>
    ''' Handles every data cell, but not header cells, whose row or column index is -1.
    ''' </summary>
    Sub doc_h_CellPainting(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellPaintingEventArgs) Handles doc_h.CellPainting
        If e.ColumnIndex >= 0 And e.RowIndex >= 0 Then

            'フォーカス枠以外を描画する
            Dim paintParts As DataGridViewPaintParts = e.PaintParts And Not DataGridViewPaintParts.Focus

            ' Paints into the clip bounds passed in, so only the area the grid asked to repaint is
            ' drawn.
            e.Paint(e.ClipBounds, paintParts)

            e.Handled = True '描画が完了したことを知らせる
        End If


    End Sub

    ''' <summary>
    ''' Opens the document behind a clicked link with the program the shell associates with its file
    ''' type.
    ''' </summary>
    Private Sub doc_h_CellContentClick(ByVal sender As Object, _
        ByVal e As DataGridViewCellEventArgs) Handles doc_h.CellContentClick

        Dim dataGridView1 As DataGridView = DirectCast(sender, DataGridView)

        'RowIndexが0以上の時、クリックされたセルのファイルを開く
        If e.RowIndex >= 0 And dataGridView1.Columns(e.ColumnIndex).Name = "ファイル名" Then


            ' Reads the hidden file-name column two places to the right of the link column.
            Dim fname As String = dataGridView1.Item(e.ColumnIndex + 2, e.RowIndex).Value


            Dim filename As String
            If Dir(openfile) = "SURVEY.XML" Then
                filename = (root & "\DOC\" + fname)
            Else
                filename = (root & "\SURVEY\DOC\" + fname)
            End If

            ' The path must stay inside the document folder and the file must exist. Otherwise the
            ' user gets a "not found" message, even when the path merely points outside the
            ' folder.
            If IsDocFile(filename) AndAlso IO.File.Exists(filename) Then


                Try
                    ' Any failure to launch, such as no program associated with the file type, is
                    ' caught and reported to the user instead of propagating.
                    System.Diagnostics.Process.Start(filename)
                Catch ex As Exception
                    MsgBox("このファイルは開けません。", MsgBoxStyle.Information, "ファイルを開く")
                End Try

            Else
                MsgBox("指定されたファイルが存在しません。", MsgBoxStyle.Information, "ファイルを開く")
            End If

        End If

        ' Moves focus off the grid after each click, whether or not a file was opened.
        TableLayoutPanel5.Select()

    End Sub


    ''' <summary>
    ''' safile is cleared on every mouse click. It keeps a path only after a right click on a link
    ''' cell whose path resolves inside the document folder, which is the only case that shows the
    ''' context menu.
    ''' </summary>
    Private Sub doc_h_CellMouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellMouseEventArgs) Handles doc_h.CellMouseClick

        safile = ""
        Dim dataGridView1 As DataGridView = DirectCast(sender, DataGridView)
        If e.Button = Windows.Forms.MouseButtons.Right Then
            '右クリック
            If e.RowIndex >= 0 And dataGridView1.Columns(e.ColumnIndex).Name = "ファイル名" Then


                Dim fname As String = dataGridView1.Item(e.ColumnIndex + 2, e.RowIndex).Value


                If Dir(openfile) = "SURVEY.XML" Then
                    safile = (root & "\DOC\" + fname)
                Else
                    safile = (root & "\SURVEY\DOC\" + fname)
                End If

                If IsDocFile(safile) Then
                    ContextMenuStrip1.Show(System.Windows.Forms.Control.MousePosition)
                Else
                    safile = ""
                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' Both paths are resolved to absolute form, which removes ".." segments, before the
    ''' comparison. A trailing separator is added so that a sibling folder such as root\DOCX does
    ''' not pass as being inside root\DOC. The comparison ignores case. Any exception, for example
    ''' from an empty path or invalid characters, gives False.
    ''' </summary>
    Private Function IsDocFile(ByVal path As String) As Boolean
        Try
            Dim docDir As String
            If Dir(openfile) = "SURVEY.XML" Then
                docDir = root & "\DOC"
            Else
                docDir = root & "\SURVEY\DOC"
            End If
            Dim basePath As String = IO.Path.GetFullPath(docDir).TrimEnd(IO.Path.DirectorySeparatorChar, IO.Path.AltDirectorySeparatorChar) & IO.Path.DirectorySeparatorChar
            Dim fullPath As String = IO.Path.GetFullPath(path)
            Return fullPath.StartsWith(basePath, StringComparison.OrdinalIgnoreCase)
        Catch ex As Exception
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Each of the nine section handlers shows exactly one panel, hides the other eight and gives
    ''' focus to the shown panel. They don't test Checked, so they also run when a button is
    ''' unchecked. Only this handler swallows exceptions.
    ''' </summary>
    Private Sub skubun1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles skubun1.CheckedChanged
        Try
            kihon_p.Visible = True
            kiten_p.Visible = False
            suijyun_p.Visible = False
            chikei_p.Visible = False
            rosen_p.Visible = False
            kasen_p.Visible = False
            youchi_p.Visible = False
            oyo_p.Visible = False
            doc_p.Visible = False
            kihon_p.Select()
        Catch ex As Exception

        End Try
    End Sub

    Private Sub skubun2_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles skubun2.CheckedChanged
        kihon_p.Visible = False
        kiten_p.Visible = True
        suijyun_p.Visible = False
        chikei_p.Visible = False
        rosen_p.Visible = False
        kasen_p.Visible = False
        youchi_p.Visible = False
        oyo_p.Visible = False
        doc_p.Visible = False
        kiten_p.Select()
    End Sub

    Private Sub skubun3_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles skubun3.CheckedChanged
        kihon_p.Visible = False
        kiten_p.Visible = False
        suijyun_p.Visible = True
        chikei_p.Visible = False
        rosen_p.Visible = False
        kasen_p.Visible = False
        youchi_p.Visible = False
        oyo_p.Visible = False
        doc_p.Visible = False
        suijyun_p.Select()
    End Sub

    Private Sub skubun4_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles skubun4.CheckedChanged
        kihon_p.Visible = False
        kiten_p.Visible = False
        suijyun_p.Visible = False
        chikei_p.Visible = True
        rosen_p.Visible = False
        kasen_p.Visible = False
        youchi_p.Visible = False
        oyo_p.Visible = False
        doc_p.Visible = False
        chikei_p.Select()
    End Sub

    Private Sub skubun5_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles skubun5.CheckedChanged
        kihon_p.Visible = False
        kiten_p.Visible = False
        suijyun_p.Visible = False
        chikei_p.Visible = False
        rosen_p.Visible = True
        kasen_p.Visible = False
        youchi_p.Visible = False
        oyo_p.Visible = False
        doc_p.Visible = False
        rosen_p.Select()
    End Sub

    Private Sub skubun6_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles skubun6.CheckedChanged
        kihon_p.Visible = False
        kiten_p.Visible = False
        suijyun_p.Visible = False
        chikei_p.Visible = False
        rosen_p.Visible = False
        kasen_p.Visible = True
        youchi_p.Visible = False
        oyo_p.Visible = False
        doc_p.Visible = False
        kasen_p.Select()
    End Sub

    Private Sub skubun7_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles skubun7.CheckedChanged
        kihon_p.Visible = False
        kiten_p.Visible = False
        suijyun_p.Visible = False
        chikei_p.Visible = False
        rosen_p.Visible = False
        kasen_p.Visible = False
        youchi_p.Visible = True
        oyo_p.Visible = False
        doc_p.Visible = False
        youchi_p.Select()
    End Sub

    ''' <summary>
    ''' skubun9 shows oyo_p, while skubun8 below shows doc_p.
    ''' </summary>
    Private Sub skubun9_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles skubun9.CheckedChanged
        kihon_p.Visible = False
        kiten_p.Visible = False
        suijyun_p.Visible = False
        chikei_p.Visible = False
        rosen_p.Visible = False
        kasen_p.Visible = False
        youchi_p.Visible = False
        oyo_p.Visible = True
        doc_p.Visible = False
        oyo_p.Select()
    End Sub

    ''' <summary>
    ''' Shows the document panel that doc2 fills.
    ''' </summary>
    Private Sub skubun8_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles skubun8.CheckedChanged
        kihon_p.Visible = False
        kiten_p.Visible = False
        suijyun_p.Visible = False
        chikei_p.Visible = False
        rosen_p.Visible = False
        kasen_p.Visible = False
        youchi_p.Visible = False
        oyo_p.Visible = False
        doc_p.Visible = True
        doc_p.Select()
    End Sub

End Class
