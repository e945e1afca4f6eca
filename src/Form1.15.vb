' Shows and filters the meeting-record list in the meet grid, and opens detail windows for a
' clicked record. Clicking a cell reads the record's position from column 0 of its row, reloads
' the XML file at meetfile, and takes that record's 打合せ簿情報 element in document order. It then
' fills either Form2 with its original files or Form3 with a labelled detail table. The
' radio-button handlers set RowFilter on the default view of the DataTable bound to meet. Each
' filter replaces the previous one, and h22 chooses which set of category values each button
' filters on.
Imports System.Xml

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    '開いているファイルを入れる変数

    ''' <summary>
    ''' Every data cell is painted with all parts except the focus rectangle and marked Handled.
    ''' Header cells have a negative index and keep the default painting.
    ''' </summary>
    Public Sub meet_CellPainting(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellPaintingEventArgs) _
    Handles meet.CellPainting
        ' Both tests are evaluated, since And does not short-circuit. Only a cell with both
        ' indices at zero or above gets the custom painting.
        If e.ColumnIndex >= 0 And e.RowIndex >= 0 Then
            ' Masks off just the Focus bit. For example, if PaintParts is All, the result is every
            ' part except the dotted focus rectangle.
            Dim flags As DataGridViewPaintParts = _
                e.PaintParts And Not DataGridViewPaintParts.Focus
            e.Paint(e.ClipBounds, flags)
            ' Without Handled the grid would paint the cell again by default, and that pass would
            ' bring back the focus rectangle.
            e.Handled = True
        End If
    End Sub

    '打合せ簿の豆ビュー
    Private Sub meet_CellContentClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) _
    Handles meet.CellContentClick

        ' A failing statement, such as a lookup on a missing element, ends the handler with an
        ' error message, and no partly filled form opens.
        On Error GoTo CellClickFailed

        ' Column names and cell values are read through the sender, while the row's column 0 is
        ' read through meet directly.
        Dim dgv As DataGridView = CType(sender, DataGridView)

        ' Only a data-row click in the column named 打合せ簿名称 opens the file list. The second check
        ' below handles a different column, so one click opens at most one form.
        If e.RowIndex >= 0 And dgv.Columns(e.ColumnIndex).Name = "打合せ簿名称" Then
            Dim f2 As New Form2 '打合せ簿豆ビュー用フォーム
            ' The clicked cell holds the record name, which becomes the caption of the small
            ' viewer.
            f2.Label3.Text = dgv(e.ColumnIndex, e.RowIndex).Value
            ' The XML lookup relies on column 0 holding the record's zero-based position among all
            ' 打合せ簿情報 elements. It does not use e.RowIndex, because a RowFilter can hide rows and
            ' shift the grid positions away from document order.
            Dim itemp As Integer = meet.Rows(e.RowIndex).Cells(0).Value

            Dim xmldoc As New XmlDocument()
            ' Setting XmlResolver to Nothing stops the loader from fetching external resources
            ' such as DTDs referenced by the file.
            xmldoc.XmlResolver = Nothing

            ' The file is parsed again on every click, so the view reflects the file on disk as it
            ' is now, not as it was when the grid was filled.
            xmldoc.Load(meetfile)
            ' GetElementsByTagName returns matches at any depth, in document order. That order is
            ' what itemp indexes into.
            Dim newnode = xmldoc.GetElementsByTagName("打合せ簿情報")


            '選択された打合せ簿原本情報の本数分処理を繰り返す
            If newnode(itemp).SelectNodes("オリジナルファイル情報").Count = 0 Then
                ' A single message row stands in for the list when the record has no original-file
                ' entries, so the viewer never opens empty.
                f2.DataGridView1.Rows.Add("オリジナルファイル情報がありません", "", "")
            Else
                ' Produces one grid row per オリジナルファイル情報 element of the record.
                For k As Integer = 0 To newnode(itemp).SelectNodes("オリジナルファイル情報").Count - 1

                    Dim filename2, filepath2, filetyp2 As String
                    ' The display name prefers the Japanese name and falls back to the stored file
                    ' name. It falls back when the Japanese element is missing or its text is
                    ' empty.
                    If newnode(itemp).SelectNodes("オリジナルファイル情報").Item(k).SelectNodes("打合せ簿オリジナルファイル日本語名").Count = 0 Then
                        ' If 打合せ簿オリジナルファイル名 is also missing, Item(0) returns Nothing and reading
                        ' InnerText fails. Control then jumps to CellClickFailed.
                        filepath2 = newnode(itemp).SelectNodes("オリジナルファイル情報").Item(k).SelectNodes("打合せ簿オリジナルファイル名").Item(0).InnerText
                    Else
                        If newnode(itemp).SelectNodes("オリジナルファイル情報").Item(k).SelectNodes("打合せ簿オリジナルファイル日本語名").Item(0).InnerText = "" Then
                            filepath2 = newnode(itemp).SelectNodes("オリジナルファイル情報").Item(k).SelectNodes("打合せ簿オリジナルファイル名").Item(0).InnerText
                        Else
                            filepath2 = newnode(itemp).SelectNodes("オリジナルファイル情報").Item(k).SelectNodes("打合せ簿オリジナルファイル日本語名").Item(0).InnerText
                        End If
                    End If
                    ' The stored file name, not the display name, drives both the type column and
                    ' the path. This keeps them correct even when a Japanese name is shown.
                    filename2 = newnode(itemp).SelectNodes("オリジナルファイル情報").Item(k).SelectNodes("打合せ簿オリジナルファイル名").Item(0).InnerText
                    ' The type comes from the last three characters of the name. For example,
                    ' "A.XLS" gives "XLS", which maps to "EXCEL". "A.PDF" falls to Case Else and
                    ' shows "PDF" unchanged.
                    Dim out As String = Strings.Right(filename2, 3)
                    Select Case out
                        Case "XLS"
                            filetyp2 = "EXCEL"
                        Case "DOC"
                            filetyp2 = "WORD"
                        Case "JTD"
                            filetyp2 = "一太郎"
                        Case Else
                            filetyp2 = out
                    End Select
                    Dim filepass2 As String

                    ' Dir returns just the file-name part of openfile when that file exists. When
                    ' the opened file is MEET.XML itself, root is taken as the folder that
                    ' directly contains ORG. Otherwise root is treated as the parent of a MEET
                    ' folder.
                    If Dir(openfile) = "MEET.XML" Then
                        filepass2 = root & "\ORG\" & filename2
                    Else
                        ' Avoids a doubled separator. For example, a root of "X:\" gives
                        ' "X:\MEET\ORG\name", and a root of "X:\DATA" gives
                        ' "X:\DATA\MEET\ORG\name".
                        If Strings.Right(root, 1) = "\" Then
                            filepass2 = root & "MEET\ORG\" & filename2
                        Else
                            filepass2 = root & "\MEET\ORG\" & filename2
                        End If
                    End If

                    ' Columns are display name, type label and full path. The path is built from
                    ' the stored file name, so it stays usable even when a Japanese name is
                    ' displayed.
                    f2.DataGridView1.Rows.Add(filepath2, filetyp2, filepass2)
                Next

            End If

            ' Show is modeless, so the handler continues to meet.Select while the viewer stays
            ' open.
            f2.Show()

        End If

        ' The detail view opens only for the 詳細情報表示 column. The record is found the same way as
        ' above, and the title is read from the 打合せ簿名称 cell of the same row.
        If e.RowIndex >= 0 And dgv.Columns(e.ColumnIndex).Name = "詳細情報表示" Then

            Dim f3 As New Form3
            ' The title comes from the 打合せ簿名称 column of this row, whichever detail cell was
            ' clicked.
            f3.Label1.Text = dgv("打合せ簿名称", e.RowIndex).Value
            Dim j As Integer
            Dim step1 As Integer

            ' Same positional lookup as the file viewer: column 0 gives the index into the
            ' document-order list of 打合せ簿情報 elements.
            Dim itemp As Integer = meet.Rows(e.RowIndex).Cells(0).Value
            Dim xmldoc As New XmlDocument()
            xmldoc.XmlResolver = Nothing

            xmldoc.Load(meetfile)
            Dim newnode = xmldoc.GetElementsByTagName("打合せ簿情報")

            Dim irow As Integer

            Dim strI As String

            ' Each optional section is skipped entirely when its element is absent, which is why
            ' several Then branches are empty.
            If newnode(itemp).SelectNodes("関連資料").Count = 0 Then
            Else

                ' Section heading rows split the heading text across the first two columns, such
                ' as "関" and "連資料", and leave the value cell empty. The value cell is then tinted
                ' light yellow.
                f3.DataGridView2.Rows.Add("関", "連資料", "")
                ' irow is the grid's row count after the Add. Styling row irow - 1 colours the
                ' last row of the grid.
                irow = f3.DataGridView2.RowCount
                f3.DataGridView2.Item(2, irow - 1).Style.BackColor = Color.LightYellow
                f3.DataGridView2.Item(2, irow - 1).Style.SelectionBackColor = Color.LightYellow

                ' Only the first 関連資料 element is read. A missing drawing list still produces one
                ' row showing "-", and each drawing file name present gets its own row.
                If newnode(itemp).SelectNodes("関連資料").Item(0).SelectNodes("図面ファイル名").Count = 0 Then
                    f3.DataGridView2.Rows.Add("", "図面ファイル名", "-")
                    irow = f3.DataGridView2.RowCount
                    f3.DataGridView2.Item(1, irow - 1).Style.BackColor = Color.Orange
                    f3.DataGridView2.Item(1, irow - 1).Style.SelectionBackColor = Color.Orange
                Else
                    For j = 0 To newnode(itemp).SelectNodes("関連資料").Item(0).SelectNodes("図面ファイル名").Count - 1
                        f3.DataGridView2.Rows.Add("", "図面ファイル名", newnode(itemp).SelectNodes("関連資料").Item(0).SelectNodes("図面ファイル名").Item(j).InnerText)
                        irow = f3.DataGridView2.RowCount
                        f3.DataGridView2.Item(1, irow - 1).Style.BackColor = Color.Orange
                        f3.DataGridView2.Item(1, irow - 1).Style.SelectionBackColor = Color.Orange
                    Next
                End If

                ' Serial numbers follow the drawing-file pattern: a "-" row when there are none,
                ' otherwise one orange-labelled row per number.
                If newnode(itemp).SelectNodes("関連資料").Item(0).SelectNodes("シリアル番号").Count = 0 Then
                    f3.DataGridView2.Rows.Add("", "シリアル番号", "-")
                    irow = f3.DataGridView2.RowCount
                    f3.DataGridView2.Item(1, irow - 1).Style.BackColor = Color.Orange
                    f3.DataGridView2.Item(1, irow - 1).Style.SelectionBackColor = Color.Orange
                Else
                    For j = 0 To newnode(itemp).SelectNodes("関連資料").Item(0).SelectNodes("シリアル番号").Count - 1
                        f3.DataGridView2.Rows.Add("", "シリアル番号", newnode(itemp).SelectNodes("関連資料").Item(0).SelectNodes("シリアル番号").Item(j).InnerText)
                        irow = f3.DataGridView2.RowCount
                        f3.DataGridView2.Item(1, irow - 1).Style.BackColor = Color.Orange
                        f3.DataGridView2.Item(1, irow - 1).Style.SelectionBackColor = Color.Orange
                    Next
                End If

            End If

            ' Only the first 完了日付 is shown, and it gets its own heading-style row with the date in
            ' the value cell.
            If newnode(itemp).SelectNodes("完了日付").Count = 0 Then
            Else

                f3.DataGridView2.Rows.Add("完", "了日付", newnode(itemp).SelectNodes("完了日付").Item(0).InnerText)
            End If

            If newnode(itemp).SelectNodes("その他").Count = 0 Then
            Else
                ' This heading tints the whole row through DefaultCellStyle, not just one cell.
                ' The selection colours are set to match, so a selected heading looks the same as
                ' an unselected one.
                f3.DataGridView2.Rows.Add("そ", "の他", "")

                irow = f3.DataGridView2.RowCount

                With f3.DataGridView2
                    .Rows.Item(irow - 1).DefaultCellStyle.BackColor = Color.SeaShell
                    .Rows.Item(irow - 1).DefaultCellStyle.SelectionBackColor = Color.SeaShell
                    .Rows.Item(irow - 1).DefaultCellStyle.SelectionForeColor = Color.Black
                End With

                ' h22 chooses which element name holds the contractor's description. Only one of
                ' the two names is ever read for a record, and the other is ignored even if
                ' present.
                If h22 = True Then  '平成２２年度の場合は受注者説明文
                    If newnode(itemp).SelectNodes("その他").Item(0).SelectNodes("受注者説明文").Count = 0 Then
                    Else
                        f3.DataGridView2.Rows.Add("受", "注者説明文", newnode(itemp).SelectNodes("その他").Item(0).SelectNodes("受注者説明文").Item(0).InnerText)
                    End If

                Else '平成２１年度の場合は請負者説明文
                    If newnode(itemp).SelectNodes("その他").Item(0).SelectNodes("請負者説明文").Count = 0 Then
                    Else
                        f3.DataGridView2.Rows.Add("請", "負者説明文", newnode(itemp).SelectNodes("その他").Item(0).SelectNodes("請負者説明文").Item(0).InnerText)
                    End If


                End If


                ' The ordering party's description is read in both h22 modes, and only its first
                ' element is used.
                If newnode(itemp).SelectNodes("その他").Item(0).SelectNodes("発注者説明文").Count = 0 Then
                Else
                    f3.DataGridView2.Rows.Add("発", "注者説明文", newnode(itemp).SelectNodes("その他").Item(0).SelectNodes("発注者説明文").Item(0).InnerText)
                End If

                ' Every 予備 element is listed, each on a row with the same split label.
                If newnode(itemp).SelectNodes("その他").Item(0).SelectNodes("予備").Count = 0 Then
                Else
                    For j = 0 To newnode(itemp).SelectNodes("その他").Item(0).SelectNodes("予備").Count - 1
                        f3.DataGridView2.Rows.Add("予", "備", newnode(itemp).SelectNodes("その他").Item(0).SelectNodes("予備").Item(j).InnerText)
                    Next
                End If


            End If

            ' The original-file section ends the table. It gives one numbered sub-block per file,
            ' followed by that file's classifications.
            If newnode(itemp).SelectNodes("オリジナルファイル情報").Count = 0 Then
            Else



                f3.DataGridView2.Rows.Add("オ", "リジナルファイル情報", "")
                irow = f3.DataGridView2.RowCount


                With f3.DataGridView2
                    .Rows.Item(irow - 1).DefaultCellStyle.BackColor = Color.SeaShell
                    .Rows.Item(irow - 1).DefaultCellStyle.SelectionBackColor = Color.SeaShell
                    .Rows.Item(irow - 1).DefaultCellStyle.SelectionForeColor = Color.Black
                End With

                ' Each file's sub-block starts with a numbered row, then rows for file name,
                ' Japanese name, creating software and content. Any 工種区分 entries follow after
                ' those.
                For j = 0 To newnode(itemp).SelectNodes("オリジナルファイル情報").Count - 1

                    '0始まりをごまかす 

                    step1 = j + 1
                    ' The one-based number feeds both the sub-heading and the classification
                    ' label. For example, j = 0 produces "オリジナルファイル 1".
                    strI = step1.ToString

                    f3.DataGridView2.Rows.Add("オ", "リジナルファイル " & strI, "")
                    irow = f3.DataGridView2.RowCount
                    f3.DataGridView2.Item(2, irow - 1).Style.BackColor = Color.LightYellow
                    f3.DataGridView2.Item(2, irow - 1).Style.SelectionBackColor = Color.LightYellow

                    ' Here a missing file name shows "-" instead of failing. The Form2 path, by
                    ' contrast, reads the same element without checking and would jump to the
                    ' error label.
                    If newnode(itemp).SelectNodes("オリジナルファイル情報").Item(j).SelectNodes("打合せ簿オリジナルファイル名").Count = 0 Then
                        f3.DataGridView2.Rows.Add("", "ファイル名", "-")
                        irow = f3.DataGridView2.RowCount
                        f3.DataGridView2.Item(1, irow - 1).Style.BackColor = Color.Orange
                        f3.DataGridView2.Item(1, irow - 1).Style.SelectionBackColor = Color.Orange
                    Else
                        f3.DataGridView2.Rows.Add("", "ファイル名", newnode(itemp).SelectNodes("オリジナルファイル情報").Item(j).SelectNodes("打合せ簿オリジナルファイル名").Item(0).InnerText)
                        irow = f3.DataGridView2.RowCount
                        f3.DataGridView2.Item(1, irow - 1).Style.BackColor = Color.Orange
                        f3.DataGridView2.Item(1, irow - 1).Style.SelectionBackColor = Color.Orange
                    End If

                    ' The Japanese-name row is omitted entirely when the element is absent. The
                    ' other file fields show a "-" placeholder instead.
                    If newnode(itemp).SelectNodes("オリジナルファイル情報").Item(j).SelectNodes("打合せ簿オリジナルファイル日本語名").Count = 0 Then
                    Else
                        f3.DataGridView2.Rows.Add("", "日本語名", newnode(itemp).SelectNodes("オリジナルファイル情報").Item(j).SelectNodes("打合せ簿オリジナルファイル日本語名").Item(0).InnerText)
                        irow = f3.DataGridView2.RowCount
                        f3.DataGridView2.Item(1, irow - 1).Style.BackColor = Color.Orange
                        f3.DataGridView2.Item(1, irow - 1).Style.SelectionBackColor = Color.Orange
                    End If

                    ' Creating software and content both follow the placeholder pattern. They show
                    ' "-" when missing, otherwise the first element's text, with an orange label
                    ' either way.
                    If newnode(itemp).SelectNodes("オリジナルファイル情報").Item(j).SelectNodes("打合せ簿オリジナルファイル作成ソフトバージョン情報").Count = 0 Then
                        f3.DataGridView2.Rows.Add("", "作成ソフト", "-")
                        irow = f3.DataGridView2.RowCount
                        f3.DataGridView2.Item(1, irow - 1).Style.BackColor = Color.Orange
                        f3.DataGridView2.Item(1, irow - 1).Style.SelectionBackColor = Color.Orange
                    Else
                        f3.DataGridView2.Rows.Add("", "作成ソフト", newnode(itemp).SelectNodes("オリジナルファイル情報").Item(j).SelectNodes("打合せ簿オリジナルファイル作成ソフトバージョン情報").Item(0).InnerText)
                        irow = f3.DataGridView2.RowCount
                        f3.DataGridView2.Item(1, irow - 1).Style.BackColor = Color.Orange
                        f3.DataGridView2.Item(1, irow - 1).Style.SelectionBackColor = Color.Orange
                    End If


                    If newnode(itemp).SelectNodes("オリジナルファイル情報").Item(j).SelectNodes("オリジナルファイル内容").Count = 0 Then
                        f3.DataGridView2.Rows.Add("", "ファイル内容", "-")
                        irow = f3.DataGridView2.RowCount
                        f3.DataGridView2.Item(1, irow - 1).Style.BackColor = Color.Orange
                        f3.DataGridView2.Item(1, irow - 1).Style.SelectionBackColor = Color.Orange
                    Else
                        f3.DataGridView2.Rows.Add("", "ファイル内容", newnode(itemp).SelectNodes("オリジナルファイル情報").Item(j).SelectNodes("オリジナルファイル内容").Item(0).InnerText)
                        irow = f3.DataGridView2.RowCount
                        f3.DataGridView2.Item(1, irow - 1).Style.BackColor = Color.Orange
                        f3.DataGridView2.Item(1, irow - 1).Style.SelectionBackColor = Color.Orange
                    End If

                    ' Each 工種区分 gets a pale-goldenrod heading row followed by three item rows. The
                    ' heading is labelled with the file number strI, not with l. For example, a
                    ' second file with two classifications shows "工種区分2" twice.
                    If newnode(itemp).SelectNodes("オリジナルファイル情報").Item(j).SelectNodes("工種区分").Count = 0 Then
                    Else
                        For l As Integer = 0 To newnode(itemp).SelectNodes("オリジナルファイル情報").Item(j).SelectNodes("工種区分").Count - 1

                            f3.DataGridView2.Rows.Add("", "工種区分" & strI, "")
                            irow = f3.DataGridView2.RowCount
                            f3.DataGridView2.Item(1, irow - 1).Style.BackColor = Color.PaleGoldenrod
                            f3.DataGridView2.Item(1, irow - 1).Style.SelectionBackColor = Color.PaleGoldenrod
                            f3.DataGridView2.Item(2, irow - 1).Style.BackColor = Color.PaleGoldenrod
                            f3.DataGridView2.Item(2, irow - 1).Style.SelectionBackColor = Color.PaleGoldenrod

                            ' 工種, 種別 and 細別 are each read from the first matching child of the
                            ' current classification. A missing one shows "-".
                            If newnode(itemp).SelectNodes("オリジナルファイル情報").Item(j).SelectNodes("工種区分").Item(l).SelectNodes("工種").Count = 0 Then
                                f3.DataGridView2.Rows.Add("", "工種", "-")
                                irow = f3.DataGridView2.RowCount
                                f3.DataGridView2.Item(1, irow - 1).Style.BackColor = Color.Orange
                                f3.DataGridView2.Item(1, irow - 1).Style.SelectionBackColor = Color.Orange
                            Else
                                f3.DataGridView2.Rows.Add("", "工種", newnode(itemp).SelectNodes("オリジナルファイル情報").Item(j).SelectNodes("工種区分").Item(l).SelectNodes("工種").Item(0).InnerText)
                                irow = f3.DataGridView2.RowCount
                                f3.DataGridView2.Item(1, irow - 1).Style.BackColor = Color.Orange
                                f3.DataGridView2.Item(1, irow - 1).Style.SelectionBackColor = Color.Orange
                            End If


                            If newnode(itemp).SelectNodes("オリジナルファイル情報").Item(j).SelectNodes("工種区分").Item(l).SelectNodes("種別").Count = 0 Then
                                f3.DataGridView2.Rows.Add("", "種別", "-")
                                irow = f3.DataGridView2.RowCount
                                f3.DataGridView2.Item(1, irow - 1).Style.BackColor = Color.Orange
                                f3.DataGridView2.Item(1, irow - 1).Style.SelectionBackColor = Color.Orange
                            Else
                                f3.DataGridView2.Rows.Add("", "種別", newnode(itemp).SelectNodes("オリジナルファイル情報").Item(j).SelectNodes("工種区分").Item(l).SelectNodes("種別").Item(0).InnerText)
                                irow = f3.DataGridView2.RowCount
                                f3.DataGridView2.Item(1, irow - 1).Style.BackColor = Color.Orange
                                f3.DataGridView2.Item(1, irow - 1).Style.SelectionBackColor = Color.Orange
                            End If


                            If newnode(itemp).SelectNodes("オリジナルファイル情報").Item(j).SelectNodes("工種区分").Item(l).SelectNodes("細別").Count = 0 Then
                                f3.DataGridView2.Rows.Add("", "細別", "-")
                                irow = f3.DataGridView2.RowCount
                                f3.DataGridView2.Item(1, irow - 1).Style.BackColor = Color.Orange
                                f3.DataGridView2.Item(1, irow - 1).Style.SelectionBackColor = Color.Orange
                            Else
                                f3.DataGridView2.Rows.Add("", "細別", newnode(itemp).SelectNodes("オリジナルファイル情報").Item(j).SelectNodes("工種区分").Item(l).SelectNodes("細別").Item(0).InnerText)
                                irow = f3.DataGridView2.RowCount
                                f3.DataGridView2.Item(1, irow - 1).Style.BackColor = Color.Orange
                                f3.DataGridView2.Item(1, irow - 1).Style.SelectionBackColor = Color.Orange
                            End If

                        Next
                    End If
                Next

            End If

            ' Form3 is also shown modelessly, after every row has been added and styled.
            f3.Show()

        End If
        ' Puts input focus back on the grid control within this form after either viewer has
        ' opened, or after a click that opened nothing.
        meet.Select()
        ' Keeps the normal path from falling through into the error label below.
        Exit Sub
CellClickFailed:
        ' Err.Description is the message of whatever statement failed, for example a missing
        ' element reached through Item(0).
        MessageBox.Show(Err.Description)
    End Sub

    ''' <summary>
    ''' The first button of the management-category group removes any filter, so every row shows
    ''' again.
    ''' </summary>
    Private Sub kubun1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles kubun1.CheckedChanged
        Dim myTable As DataTable
        ' The grid is expected to be bound directly to a DataTable. RowFilter is set on that
        ' table's DefaultView, which is the view the bound grid displays.
        myTable = meet.DataSource
        Dim myView As DataView
        myView = myTable.DefaultView
        ' Assigning Nothing clears the filter expression. This also clears any filter set from the
        ' type or form-kind groups.
        myView.RowFilter = Nothing
    End Sub

    Private Sub kubun2_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles kubun2.CheckedChanged
        Dim myTable As DataTable
        myTable = meet.DataSource
        Dim myView As DataView
        myView = myTable.DefaultView
        ' h22 selects one of two value sets, so the same button filters on a different 管理区分 in
        ' each mode. For example, kubun2 shows 施工計画 rows when h22 is True and 施工管理 rows otherwise.
        If h22 = True Then
            myView.RowFilter = "管理区分='施工計画'"
        Else
            myView.RowFilter = "管理区分='施工管理'"
        End If
    End Sub

    Private Sub kubun3_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles kubun3.CheckedChanged
        Dim myTable As DataTable
        myTable = meet.DataSource
        Dim myView As DataView
        myView = myTable.DefaultView
        ' Through kubun9 the two modes list partly the same categories in different button
        ' positions. For example, 安全管理 is kubun5 in one mode and kubun3 in the other.
        If h22 = True Then
            myView.RowFilter = "管理区分='施工体制'"
        Else
            myView.RowFilter = "管理区分='安全管理'"
        End If
    End Sub

    Private Sub kubun4_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles kubun4.CheckedChanged
        Dim myTable As DataTable
        myTable = meet.DataSource
        Dim myView As DataView
        myView = myTable.DefaultView
        If h22 = True Then
            myView.RowFilter = "管理区分='施工管理'"
        Else
            myView.RowFilter = "管理区分='出来形管理'"
        End If

    End Sub

    Private Sub kubun5_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles kubun5.CheckedChanged
        Dim myTable As DataTable
        myTable = meet.DataSource
        Dim myView As DataView
        myView = myTable.DefaultView
        If h22 = True Then
            myView.RowFilter = "管理区分='安全管理'"
        Else
            myView.RowFilter = "管理区分='品質管理'"
        End If
    End Sub

    Private Sub kubun6_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles kubun6.CheckedChanged
        Dim myTable As DataTable
        myTable = meet.DataSource
        Dim myView As DataView
        myView = myTable.DefaultView
        If h22 = True Then
            myView.RowFilter = "管理区分='工程管理'"
        Else
            myView.RowFilter = "管理区分='出来高管理'"
        End If
    End Sub

    Private Sub kubun7_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles kubun7.CheckedChanged
        Dim myTable As DataTable
        myTable = meet.DataSource
        Dim myView As DataView
        myView = myTable.DefaultView
        If h22 = True Then
            myView.RowFilter = "管理区分='出来形管理'"
        Else
            myView.RowFilter = "管理区分='原価管理'"
        End If
    End Sub

    Private Sub kubun8_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles kubun8.CheckedChanged
        Dim myTable As DataTable
        myTable = meet.DataSource
        Dim myView As DataView
        myView = myTable.DefaultView
        If h22 = True Then
            myView.RowFilter = "管理区分='品質管理'"
        Else
            myView.RowFilter = "管理区分='工程管理'"
        End If
    End Sub

    Private Sub kubun9_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles kubun9.CheckedChanged
        Dim myTable As DataTable
        myTable = meet.DataSource
        Dim myView As DataView
        myView = myTable.DefaultView
        If h22 = True Then
            myView.RowFilter = "管理区分='契約変更'"
        Else
            myView.RowFilter = "管理区分='写真管理'"
        End If
    End Sub


    Private Sub kubun10_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles kubun10.CheckedChanged
        Dim myTable As DataTable
        myTable = meet.DataSource
        Dim myView As DataView
        myView = myTable.DefaultView
        If h22 = True Then
            ' The catch-all button shows rows whose 管理区分 is none of the eight values that kubun2
            ' to kubun9 select in the same mode.
            myView.RowFilter = "管理区分 NOT IN('施工計画','施工体制','施工管理','安全管理','工程管理','出来形管理','品質管理','契約変更') "
        Else
            myView.RowFilter = "管理区分 NOT IN('施工管理','安全管理','出来形管理','品質管理','出来高管理','原価管理','工程管理','写真管理') "
        End If
    End Sub

    ''' <summary>
    ''' The first document-type button clears the filter. Like every handler here, it replaces
    ''' whatever filter another group had set, so filters from different groups do not combine.
    ''' </summary>
    Private Sub syurui1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles syurui1.CheckedChanged
        Dim myTable As DataTable
        myTable = meet.DataSource
        Dim myView As DataView
        myView = myTable.DefaultView
        myView.RowFilter = Nothing
    End Sub

    Private Sub syurui2_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles syurui2.CheckedChanged
        Dim myTable As DataTable
        myTable = meet.DataSource
        Dim myView As DataView
        myView = myTable.DefaultView
        ' Filters on the 種類 column with an exact string comparison.
        myView.RowFilter = "種類='指示'"
    End Sub

    Private Sub syurui3_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles syurui3.CheckedChanged
        Dim myTable As DataTable
        myTable = meet.DataSource
        Dim myView As DataView
        myView = myTable.DefaultView
        myView.RowFilter = "種類='承諾'"
    End Sub

    Private Sub syurui4_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles syurui4.CheckedChanged
        Dim myTable As DataTable
        myTable = meet.DataSource
        Dim myView As DataView
        myView = myTable.DefaultView
        myView.RowFilter = "種類='協議'"
    End Sub

    Private Sub syurui5_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles syurui5.CheckedChanged
        Dim myTable As DataTable
        myTable = meet.DataSource
        Dim myView As DataView
        myView = myTable.DefaultView
        myView.RowFilter = "種類='提出'"
    End Sub

    Private Sub syurui6_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles syurui6.CheckedChanged
        Dim myTable As DataTable
        myTable = meet.DataSource
        Dim myView As DataView
        myView = myTable.DefaultView
        ' From syurui6 on, the two modes diverge. With h22 this button selects 報告, otherwise 提示,
        ' and the later buttons shift accordingly.
        If h22 = True Then
            myView.RowFilter = "種類='報告'"
        Else
            myView.RowFilter = "種類='提示'"
        End If
    End Sub

    Private Sub syurui7_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles syurui7.CheckedChanged
        Dim myTable As DataTable
        myTable = meet.DataSource
        Dim myView As DataView
        myView = myTable.DefaultView
        If h22 = True Then
            myView.RowFilter = "種類='通知'"
        Else
            myView.RowFilter = "種類='報告'"
        End If
    End Sub

    Private Sub syurui8_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles syurui8.CheckedChanged
        Dim myTable As DataTable
        myTable = meet.DataSource
        Dim myView As DataView
        myView = myTable.DefaultView
        If h22 = True Then
            myView.RowFilter = "種類='確認'"
        Else
            myView.RowFilter = "種類='通知'"
        End If

    End Sub

    Private Sub syurui9_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles syurui9.CheckedChanged
        Dim myTable As DataTable
        myTable = meet.DataSource
        Dim myView As DataView
        myView = myTable.DefaultView
        If h22 = True Then
            myView.RowFilter = "種類='立会'"
        Else
            ' When h22 is False, this button and syurui10 both select 種類 'その他', so the two give
            ' the same rows.
            myView.RowFilter = "種類='その他'"
        End If
    End Sub

    Private Sub syurui10_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles syurui10.CheckedChanged
        Dim myTable As DataTable
        myTable = meet.DataSource
        Dim myView As DataView
        myView = myTable.DefaultView
        ' syurui10 selects その他 in both modes.
        myView.RowFilter = "種類='その他'"
    End Sub

    ''' <summary>
    ''' The first form-kind button clears the filter and shows all rows.
    ''' </summary>
    Private Sub choh1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles choh1.CheckedChanged
        Dim myTable As DataTable
        myTable = meet.DataSource
        Dim myView As DataView
        myView = myTable.DefaultView
        myView.RowFilter = Nothing
    End Sub

    Private Sub choh2_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles choh2.CheckedChanged
        Dim myTable As DataTable
        myTable = meet.DataSource
        Dim myView As DataView
        myView = myTable.DefaultView
        ' The form-kind filters use the 工事帳票種類 column and are the same in both h22 modes.
        myView.RowFilter = "工事帳票種類='打合せ簿'"
    End Sub

    Private Sub choh3_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles choh3.CheckedChanged
        Dim myTable As DataTable
        myTable = meet.DataSource
        Dim myView As DataView
        myView = myTable.DefaultView
        myView.RowFilter = "工事帳票種類='工事履行報告書'"
    End Sub

    Private Sub choh4_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles choh4.CheckedChanged
        Dim myTable As DataTable
        myTable = meet.DataSource
        Dim myView As DataView
        myView = myTable.DefaultView
        myView.RowFilter = "工事帳票種類='材料確認願'"
    End Sub

    Private Sub choh5_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles choh5.CheckedChanged
        Dim myTable As DataTable
        myTable = meet.DataSource
        Dim myView As DataView
        myView = myTable.DefaultView
        myView.RowFilter = "工事帳票種類='段階確認書'"
    End Sub


End Class
