' Handlers for the main form. A content click in the torisetu grid reloads BM.XML from the
' K_BOOK\B_MANUAL folder under root and picks a 取扱説明書情報 element by the index in the clicked row's
' fifth cell. A click in the 取扱説明書名称 column fills and opens a Form2 with one row per original
' file, and a click in the 詳細情報表示 column fills and opens a Form3 with a detail table. The kkubun
' handlers switch which one of seven panels is visible. Button3 opens a web page built from ido
' and keido, and the exit menu item quits after confirmation.
Imports System.Xml

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Each click builds new Form2 or Form3 instances from a fresh parse of BM.XML, so edits to the
    ''' file on disk show on the next click. Nothing is cached between clicks.
    ''' </summary>
    Private Sub torisetu_CellContentClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles torisetu.CellContentClick
        ' A failing statement ends this handler with an error message. A missing BM.XML, an
        ' absent element or a bad cell value shows no partly filled Form2 or Form3.
        On Error GoTo CellClickFailed
        ' The grid is taken from sender rather than from the torisetu field, but the XML index
        ' below is still read from torisetu, so both refer to the same grid only when this handler
        ' serves torisetu alone.
        Dim DataGridView As DataGridView = DirectCast(sender, DataGridView)  'sender As System.Windows.Forms.DataGridView
        ''請負者説明文None時の処理を追加 2016/6/14 ****************************
        Dim newform2 As New Form2 'Form2画面のインスタンス生成
        '取扱説明書名称取得し表示
        If e.RowIndex >= 0 And DataGridView.Columns(e.ColumnIndex).Name = "取扱説明書名称" Then
            ' The clicked cell's text becomes Form2's title label. The XML element is not matched
            ' by this name but by the index read below.
            newform2.Label3.Text = DataGridView(e.ColumnIndex, e.RowIndex).Value

            ' root has no trailing separator added here, so it must not already end in a
            ' backslash, or the path gets a doubled separator.
            Dim torisetuXml As String = root & "\K_BOOK\B_MANUAL\" & "BM.XML"
            Dim manual As New XmlDocument
            ' Load throws if the file is missing or not well-formed XML, and On Error jumps to the
            ' message box before Form2 is shown.
            manual.Load(torisetuXml)
            Dim torisetus As XmlNodeList = manual.GetElementsByTagName("取扱説明書情報")
            Dim i As Integer
            ' The fifth cell (index 4) holds the position of this row's 取扱説明書情報 element in
            ' document order, counting from 0. If it is past the last element, Item returns
            ' Nothing and the next line raises, which the error handler reports.
            Dim row As Integer = torisetu.Rows(e.RowIndex).Cells(4).Value
            ' Select node and get first instance of node.
            If torisetus.Item(row).SelectNodes("オリジナルファイル情報").Count = 0 Then
                newform2.DataGridView1.Rows.Add("オリジナルファイル情報がありません", "", "")
            Else
                ' The node list is re-queried on every use. Each オリジナルファイル情報 child gives exactly
                ' one Form2 row, in document order.
                For i = 0 To torisetus.Item(row).SelectNodes("オリジナルファイル情報").Count - 1
                    Dim fname As String
                    Dim temp As String
                    Dim soft As String
                    Dim fpath As String
                    ' The display name is the Japanese name when that element exists and has
                    ' non-empty text. Otherwise it is the file name. If the file name element is
                    ' also absent, Item(0) is Nothing and the error handler ends the click.
                    If torisetus.Item(row).SelectNodes("オリジナルファイル情報").Item(i).SelectNodes("取扱説明書オリジナルファイル日本語名").Count = 0 Then
                        fname = torisetus.Item(row).SelectNodes("オリジナルファイル情報").Item(i).SelectNodes("取扱説明書オリジナルファイル名").Item(0).InnerText
                    Else
                        If torisetus.Item(row).SelectNodes("オリジナルファイル情報").Item(i).SelectNodes("取扱説明書オリジナルファイル日本語名").Item(0).InnerText = "" Then
                            fname = torisetus.Item(row).SelectNodes("オリジナルファイル情報").Item(i).SelectNodes("取扱説明書オリジナルファイル名").Item(0).InnerText
                        Else
                            fname = torisetus.Item(row).SelectNodes("オリジナルファイル情報").Item(i).SelectNodes("取扱説明書オリジナルファイル日本語名").Item(0).InnerText
                        End If
                    End If
                    ' temp is always the stored file name, even when fname shows the Japanese
                    ' name, because both the extension and the path below are derived from it.
                    temp = torisetus.Item(row).SelectNodes("オリジナルファイル情報").Item(i).SelectNodes("取扱説明書オリジナルファイル名").Item(0).InnerText
                    ' The last three characters are taken as the extension, e.g. "MANUAL.XLS"
                    ' gives "XLS". A name shorter than three characters is returned whole.
                    soft = Microsoft.VisualBasic.Right(temp, 3)

                    ' Only XLS, DOC and JTD are mapped to a software name. Any other suffix, such
                    ' as "PDF", is shown as it is in the second column.
                    Select Case soft
                        Case = "XLS"
                            soft = "EXCEL"
                        Case = "DOC"
                            soft = "WORD"
                        Case = "JTD"
                            soft = "一太郎"
                        Case Else
                    End Select

                    ' The file is expected to sit next to BM.XML. With temp = "A.DOC" the path is
                    ' root & "\K_BOOK\B_MANUAL\A.DOC".
                    fpath = root & "\K_BOOK\B_MANUAL\" & temp

                    ' The three values fill Form2's columns in order: display name, software, full
                    ' path.
                    newform2.DataGridView1.Rows.Add(fname, soft, fpath)
                Next
            End If


            ' Show is modeless, so each click opens another Form2 alongside earlier ones.
            newform2.Show()
        End If

        '詳細情報の表示
        If e.RowIndex >= 0 And DataGridView.Columns(e.ColumnIndex).Name = "詳細情報表示" Then
            ' The detail form reads the same XML element as the name column, using the same
            ' fifth-cell index.
            Dim newform3 As New Form3 'Form3画面のインスタンス生成
            ' The title comes from the column just left of the clicked one. This relies on 詳細情報表示
            ' sitting immediately after the name column.
            newform3.Label1.Text = DataGridView(e.ColumnIndex - 1, e.RowIndex).Value

            Dim torisetuXml As String = root & "\K_BOOK\B_MANUAL\" & "BM.XML"
            Dim manual As New XmlDocument
            manual.Load(torisetuXml)
            Dim torisetus As XmlNodeList = manual.GetElementsByTagName("取扱説明書情報")
            Dim row As Integer = torisetu.Rows(e.RowIndex).Cells(4).Value
            ''請負者説明文にnoneがあった場合の処理を追加*************************************************************************
            ' Select node and get first instance of node.
            If torisetus.Item(row).SelectNodes("その他").Count = 0 Then
            Else
                Dim i As Integer
                '行追加
                newform3.DataGridView2.Rows.Add("そ", "の他", "")
                ' RowCount is read right after Add, so i - 1 indexes that section header row when
                ' it is the grid's last row. i is reused as the loop counter further down.
                i = newform3.DataGridView2.RowCount '現在の行数を取得
                '追加した行の色変更
                With newform3.DataGridView2
                    .Rows(i - 1).DefaultCellStyle.BackColor = Color.SeaShell
                    .Rows(i - 1).DefaultCellStyle.SelectionBackColor = Color.SeaShell
                    .Rows(i - 1).DefaultCellStyle.SelectionForeColor = Color.Black
                End With
                ' Only the first その他 child is read. For 請負者説明文 and 発注者説明文, only the first element
                ' of each is shown, and a missing one adds no row at all.
                If torisetus.Item(row).SelectNodes("その他").Item(0).SelectNodes("請負者説明文").Count = 0 Then
                Else
                    newform3.DataGridView2.Rows.Add("受", "注者説明文",
                                                    torisetus.Item(row).SelectNodes("その他").Item(0).SelectNodes("請負者説明文").Item(0).InnerText)
                End If

                If torisetus.Item(row).SelectNodes("その他").Item(0).SelectNodes("発注者説明文").Count = 0 Then
                Else
                    newform3.DataGridView2.Rows.Add("発", "注者説明文",
                                                    torisetus.Item(row).SelectNodes("その他").Item(0).SelectNodes("発注者説明文").Item(0).InnerText)
                End If


                ' Unlike the two description texts, every 予備 element gets its own row, e.g. three
                ' 予備 children give three rows.
                If torisetus.Item(row).SelectNodes("その他").Item(0).SelectNodes("予備").Count = 0 Then
                Else
                    For i = 0 To torisetus.Item(row).SelectNodes("その他").Item(0).SelectNodes("予備").Count - 1

                        newform3.DataGridView2.Rows.Add("予", "備",
                                                        torisetus.Item(row).SelectNodes("その他").Item(0).SelectNodes("予備").Item(i).InnerText)
                    Next
                End If
            End If

            '取扱説明書オリジナルファイル情報
            If torisetus.Item(row).SelectNodes("オリジナルファイル情報").Count = 0 Then
            Else
                Dim i As Integer
                ' This is the section header for original files, colored like the その他 header so
                ' the two sections stand apart.
                newform3.DataGridView2.Rows.Add("オ", "リジナルファイル情報", "")
                i = newform3.DataGridView2.RowCount '現在の行数を取得
                '追加した行の色変更
                With newform3.DataGridView2
                    .Rows(i - 1).DefaultCellStyle.BackColor = Color.SeaShell
                    .Rows(i - 1).DefaultCellStyle.SelectionBackColor = Color.SeaShell
                    .Rows(i - 1).DefaultCellStyle.SelectionForeColor = Color.Black
                End With

                ' Each file gets a numbered header row followed by its field rows. The field-name
                ' cells (column 1) are orange and the numbered header's value cell (column 2) is
                ' light yellow.
                For i = 0 To torisetus.Item(row).SelectNodes("オリジナルファイル情報").Count - 1

                    Dim j As Integer
                    ' The displayed number is 1-based: i = 0 shows "オリジナルファイル 1", and the third
                    ' file shows 3.
                    j = i + 1
                    Dim repeater As String = j.ToString


                    'オリジナルファイル番号表示
                    newform3.DataGridView2.Rows.Add("オ", "リジナルファイル " & repeater, "")
                    ' j is reused after each Add to point at the newest row for coloring, so it no
                    ' longer holds the file number.
                    j = newform3.DataGridView2.RowCount
                    '追加した行の色変更
                    newform3.DataGridView2(2, j - 1).Style.BackColor = Color.LightYellow
                    newform3.DataGridView2(2, j - 1).Style.SelectionBackColor = Color.LightYellow

                    '取扱説明書オリジナルファイル名
                    If torisetus.Item(row).SelectNodes("オリジナルファイル情報").Item(i).SelectNodes("取扱説明書オリジナルファイル名").Count = 0 Then
                        ' A missing element still gets a row with "-", so every file shows the
                        ' same set of labels. The Japanese name is the one field that is skipped
                        ' entirely when absent.
                        newform3.DataGridView2.Rows.Add("", "ファイル名", "-")
                        j = newform3.DataGridView2.RowCount
                        '追加した行の色変更
                        newform3.DataGridView2(1, j - 1).Style.BackColor = Color.Orange
                        newform3.DataGridView2(1, j - 1).Style.SelectionBackColor = Color.Orange
                    Else
                        newform3.DataGridView2.Rows.Add("", "ファイル名", torisetus.Item(row).SelectNodes("オリジナルファイル情報").Item(i).SelectNodes("取扱説明書オリジナルファイル名").Item(0).InnerText)
                        j = newform3.DataGridView2.RowCount
                        '追加した行の色変更
                        newform3.DataGridView2(1, j - 1).Style.BackColor = Color.Orange
                        newform3.DataGridView2(1, j - 1).Style.SelectionBackColor = Color.Orange
                    End If

                    '取扱説明書オリジナルファイル日本語名
                    If torisetus.Item(row).SelectNodes("オリジナルファイル情報").Item(i).SelectNodes("取扱説明書オリジナルファイル日本語名").Count = 0 Then
                    Else
                        ' When present, only the first 日本語名 element is shown, even if it is empty.
                        newform3.DataGridView2.Rows.Add("", "日本語名", torisetus.Item(row).SelectNodes("オリジナルファイル情報").Item(i).SelectNodes("取扱説明書オリジナルファイル日本語名").Item(0).InnerText)
                        j = newform3.DataGridView2.RowCount
                        '追加した行の色変更
                        newform3.DataGridView2(1, j - 1).Style.BackColor = Color.Orange
                        newform3.DataGridView2(1, j - 1).Style.SelectionBackColor = Color.Orange
                    End If

                    '取扱説明書オリジナルファイル作成ソフトバージョン情報
                    If torisetus.Item(row).SelectNodes("オリジナルファイル情報").Item(i).SelectNodes("取扱説明書オリジナルファイル作成ソフトバージョン情報").Count = 0 Then
                        ' 作成ソフト, ファイル内容, 施設コード and 機器コード follow the same pattern: "-" when absent,
                        ' otherwise the element's text with an orange label cell.
                        newform3.DataGridView2.Rows.Add("", "作成ソフト", "-")
                        j = newform3.DataGridView2.RowCount
                        '追加した行の色変更
                        newform3.DataGridView2(1, j - 1).Style.BackColor = Color.Orange
                        newform3.DataGridView2(1, j - 1).Style.SelectionBackColor = Color.Orange
                    Else
                        newform3.DataGridView2.Rows.Add("", "作成ソフト", torisetus.Item(row).SelectNodes("オリジナルファイル情報").Item(i).SelectNodes("取扱説明書オリジナルファイル作成ソフトバージョン情報").Item(0).InnerText)
                        j = newform3.DataGridView2.RowCount
                        '追加した行の色変更
                        newform3.DataGridView2(1, j - 1).Style.BackColor = Color.Orange
                        newform3.DataGridView2(1, j - 1).Style.SelectionBackColor = Color.Orange
                    End If

                    'オリジナルファイル内容
                    If torisetus.Item(row).SelectNodes("オリジナルファイル情報").Item(i).SelectNodes("オリジナルファイル内容").Count = 0 Then
                        newform3.DataGridView2.Rows.Add("", "ファイル内容", "-")
                        j = newform3.DataGridView2.RowCount
                        '追加した行の色変更
                        newform3.DataGridView2(1, j - 1).Style.BackColor = Color.Orange
                        newform3.DataGridView2(1, j - 1).Style.SelectionBackColor = Color.Orange
                    Else
                        newform3.DataGridView2.Rows.Add("", "ファイル内容", torisetus.Item(row).SelectNodes("オリジナルファイル情報").Item(i).SelectNodes("オリジナルファイル内容").Item(0).InnerText)
                        j = newform3.DataGridView2.RowCount
                        '追加した行の色変更
                        newform3.DataGridView2(1, j - 1).Style.BackColor = Color.Orange
                        newform3.DataGridView2(1, j - 1).Style.SelectionBackColor = Color.Orange
                    End If

                    '施設コード
                    If torisetus.Item(row).SelectNodes("オリジナルファイル情報").Item(i).SelectNodes("施設コード").Count = 0 Then
                        newform3.DataGridView2.Rows.Add("", "施設コード", "-")
                        j = newform3.DataGridView2.RowCount
                        '追加した行の色変更
                        newform3.DataGridView2(1, j - 1).Style.BackColor = Color.Orange
                        newform3.DataGridView2(1, j - 1).Style.SelectionBackColor = Color.Orange
                    Else
                        Dim k As Integer
                        ' Each 施設コード element becomes its own row, e.g. two codes give two 施設コード
                        ' rows. k and m are separate counters so they do not disturb i and j.
                        For k = 0 To torisetus.Item(row).SelectNodes("オリジナルファイル情報").Item(i).SelectNodes("施設コード").Count - 1
                            newform3.DataGridView2.Rows.Add("", "施設コード", torisetus.Item(row).SelectNodes("オリジナルファイル情報").Item(i).SelectNodes("施設コード").Item(k).InnerText)
                            j = newform3.DataGridView2.RowCount
                            '追加した行の色変更
                            newform3.DataGridView2(1, j - 1).Style.BackColor = Color.Orange
                            newform3.DataGridView2(1, j - 1).Style.SelectionBackColor = Color.Orange
                        Next
                    End If
                    '機器コード
                    If torisetus.Item(row).SelectNodes("オリジナルファイル情報").Item(i).SelectNodes("機器コード").Count = 0 Then
                        newform3.DataGridView2.Rows.Add("", "機器コード", "-")
                        j = newform3.DataGridView2.RowCount
                        '追加した行の色変更
                        newform3.DataGridView2(1, j - 1).Style.BackColor = Color.Orange
                        newform3.DataGridView2(1, j - 1).Style.SelectionBackColor = Color.Orange
                    Else
                        Dim m As Integer
                        For m = 0 To torisetus.Item(row).SelectNodes("オリジナルファイル情報").Item(i).SelectNodes("機器コード").Count - 1
                            newform3.DataGridView2.Rows.Add("", "機器コード", torisetus.Item(row).SelectNodes("オリジナルファイル情報").Item(i).SelectNodes("機器コード").Item(m).InnerText)
                            j = newform3.DataGridView2.RowCount
                            '追加した行の色変更
                            newform3.DataGridView2(1, j - 1).Style.BackColor = Color.Orange
                            newform3.DataGridView2(1, j - 1).Style.SelectionBackColor = Color.Orange
                        Next
                    End If

                Next i

            End If

            ' Form3 is shown modeless, even when no section was added and the grid stays empty.
            newform3.Show()

        End If
        ' This runs after every cell click that completes, whichever column was clicked.
        TableLayoutPanel9.Select()
        ' Exit Sub keeps a completed click from falling into the error label.
        Exit Sub
CellClickFailed:
        ' Err.Description is the message of whatever raised, such as a missing file or a Nothing
        ' node. Any form already built but not yet shown is simply dropped.
        MessageBox.Show(Err.Description)

    End Sub

    ''' <summary>
    ''' The handler does not read Checked, so it runs both when kkubun1 is checked and when it is
    ''' unchecked. Whichever kkubun event fires last decides the visible panel. An exception is
    ''' swallowed and leaves the panels as far as the assignments got.
    ''' </summary>
    Private Sub kkubun1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles kkubun1.CheckedChanged
        Try
            kihon_p.Visible = False
            jissi_p.Visible = True
            keisan_p.Visible = False
            sekou_p.Visible = False
            kiki_p.Visible = False
            kiroku_p.Visible = False
            torisetu_p.Visible = False
            jissi_p.Select()
        Catch ex As Exception
        End Try
    End Sub


    ''' <summary>
    ''' Same pattern as kkubun1: it hides the other six panels and shows and focuses keisan_p.
    ''' kihon_p is hidden by all six handlers and shown by none.
    ''' </summary>
    Private Sub kkubun2_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles kkubun2.CheckedChanged
        Try
            kihon_p.Visible = False
            jissi_p.Visible = False
            keisan_p.Visible = True
            sekou_p.Visible = False
            kiki_p.Visible = False
            kiroku_p.Visible = False
            torisetu_p.Visible = False
            keisan_p.Select()
        Catch ex As Exception
        End Try
    End Sub

    Private Sub kkubun3_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles kkubun3.CheckedChanged
        Try
            kihon_p.Visible = False
            jissi_p.Visible = False
            keisan_p.Visible = False
            sekou_p.Visible = True
            kiki_p.Visible = False
            kiroku_p.Visible = False
            torisetu_p.Visible = False
            sekou_p.Select()
        Catch ex As Exception
        End Try
    End Sub

    Private Sub kkubun4_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles kkubun4.CheckedChanged
        Try
            kihon_p.Visible = False
            jissi_p.Visible = False
            keisan_p.Visible = False
            sekou_p.Visible = False
            kiki_p.Visible = True
            kiroku_p.Visible = False
            torisetu_p.Visible = False
            kiki_p.Select()
        Catch ex As Exception
        End Try
    End Sub

    Private Sub kkubun5_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles kkubun5.CheckedChanged
        Try
            kihon_p.Visible = False
            jissi_p.Visible = False
            keisan_p.Visible = False
            sekou_p.Visible = False
            kiki_p.Visible = False
            kiroku_p.Visible = True
            torisetu_p.Visible = False
            kiroku_p.Select()
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' torisetu_p holds the torisetu grid whose clicks are handled at the top of this class.
    ''' </summary>
    Private Sub kkubun6_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles kkubun6.CheckedChanged
        Try
            kihon_p.Visible = False
            jissi_p.Visible = False
            keisan_p.Visible = False
            sekou_p.Visible = False
            kiki_p.Visible = False
            kiroku_p.Visible = False
            torisetu_p.Visible = True
            torisetu_p.Select()
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' ido and keido are inserted into the query string as they are, without encoding.
    ''' Process.Start passes the URL to the system's default handler, and an exception from it is
    ''' not caught here.
    ''' </summary>
    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        System.Diagnostics.Process.Start _
            ("http://watchizu.gsi.go.jp/watchizu.html?b=" + ido + "&l=" + keido)
    End Sub


    Private Sub 終了ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 終了ToolStripMenuItem.Click
        ' The exit only proceeds on Yes. Answering No returns to the form unchanged.
        Dim result As DialogResult = MessageBox.Show("電子納品閲覧ツールを終了します", "終了", _
                                                 MessageBoxButtons.YesNo, MessageBoxIcon.Question)
        ' Application.Exit closes all open forms, including any Form2 or Form3 windows opened from
        ' the grid.
        If result = Windows.Forms.DialogResult.Yes Then
            Application.Exit()
        Else
        End If

    End Sub

End Class
