' Builds the construction-plan list on the main form and opens detail windows from it. planload
' reads the XML file named by planfile and adds two heading labels and the DataGridView plan to
' TableLayoutPanel6. It fills one row per 施工計画書情報 element and stores that element's position in
' hidden column 4. On a link or button click, plan_CellContentClick reloads the same file and uses
' the stored position to find the element again. A link click opens Form2 with the element's
' original files, and a button click opens Form3 with its その他 and original-file details.
' plan_CellPainting removes the focus rectangle from data cells, and a checkbox handler narrows
' the meet grid's table to one report type.
Imports System.Windows.Forms
Imports System.Xml

Partial Public Class Form1
    Inherits System.Windows.Forms.Form



    ''' <summary>
    ''' Runs on both checking and unchecking, and sets the same filter either way. It treats
    ''' meet.DataSource as a DataTable. The filter goes on the table's DefaultView, so every control
    ''' bound through that view sees the narrowed rows.
    ''' </summary>
    Private Sub choh6_CheckedChanged(sender As Object, e As EventArgs) Handles choh6.CheckedChanged
        Dim dt As DataTable = meet.DataSource
        Dim dv As DataView = dt.DefaultView
        ' Non-matching rows are hidden from the view, not removed from the table. Only rows whose
        ' 工事帳票種類 equals this exact text stay visible.
        dv.RowFilter = "工事帳票種類='確認・立会願'"
    End Sub

    ''' <summary>
    ''' Has no Handles clause, so it runs only when attached to an event with AddHandler.
    ''' </summary>
    Private Sub meet_Click(sender As Object, e As EventArgs)
        meet.Select()
    End Sub

    ''' <summary>
    ''' Declared WithEvents, so the Handles plan.CellPainting and Handles plan.CellContentClick
    ''' clauses follow whatever grid is assigned here. Each call to planload moves both handlers to
    ''' the newly created grid.
    ''' </summary>
    Private WithEvents plan As DataGridView
    ''' <summary>
    ''' Creates a new heading pair and a new grid on each call and appends them to
    ''' TableLayoutPanel6. On success it records planfile in tlp6 and actcon.
    ''' </summary>
    Private Sub planload()
        tabplan()

        ' From here on, a failing statement is skipped and execution goes on with the next one. A
        ' missing or malformed plan file therefore does not raise to the caller.
        On Error Resume Next
        '通常見出しラベル追加
        '******************************************************************************************************************************
        'sekouラベル
        sekou = New System.Windows.Forms.Label
        With sekou
            .Size = New Size(480, 50)
            .Text = "施工計画書"
            .Font = New System.Drawing.Font(15, 15)
            .Dock = DockStyle.Fill
            .TextAlign = ContentAlignment.MiddleCenter
        End With

        ' The heading is added before the note and the grid, so it comes first in the panel's
        ' order.
        TableLayoutPanel6.Controls.Add(sekou)


        '注釈ラベル
        tyu1 = New System.Windows.Forms.Label

        With tyu1
            .Size = New Size(480, 15)
            .Text = "<詳細>に星印が表示されている場合　☆：その他特記事項有り"
            .Font = New System.Drawing.Font(9, 9)
            .Dock = DockStyle.Fill
            .TextAlign = ContentAlignment.MiddleLeft
        End With

        TableLayoutPanel6.Controls.Add(tyu1)
        '******************************************************************************************************************************

        Dim xml As New XmlDocument
        ' Layout stays suspended while controls are created. Both exits call ResumeLayout(False),
        ' which resumes layout without forcing an immediate pass.
        Me.SuspendLayout()
        xml.Load(planfile)

        ' GetElementsByTagName returns matching elements at any depth in document order. That
        ' order defines row index i below and the index stored in column 4.
        Dim nods As XmlNodeList = xml.GetElementsByTagName("施工計画書情報")


        Dim i As Integer


        'アイテム追加


        plan = New System.Windows.Forms.DataGridView


        With plan

            'カラムの数
            .ColumnCount = 1
            ' Column 0 shows the serial number. Its Name stays unset, so the click handler never
            ' dispatches on it.
            .Columns(0).HeaderText = "番号"

            '枠

            .ColumnHeadersBorderStyle = DataGridViewHeaderBorderStyle.Single

            'ヘッダー背景色
            .ColumnHeadersDefaultCellStyle.BackColor = Color.LightCyan
            'ヘッダー中央
            .ColumnHeadersDefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter

            '列の中央
            .Columns(0).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter

            '選択時色（白）
            .Columns(0).DefaultCellStyle.SelectionBackColor = Color.White
            .Columns(0).DefaultCellStyle.SelectionForeColor = Color.Black


            '列の幅
            .Columns(0).Width = 50

            '行の高さ
            .RowTemplate.Height = 30

            '左の空行を消す
            .RowHeadersVisible = False
            'ヘッダーの行の高さ
            .ColumnHeadersHeight = 25
            'データグリッドビュー全体の背景色
            .BackgroundColor = Color.LightYellow
            'データグリッドビューの中の一行置きの色（明るい水色）
            .AlternatingRowsDefaultCellStyle.BackColor = Color.AliceBlue

            .AlternatingRowsDefaultCellStyle.SelectionBackColor = Color.AliceBlue

            .AlternatingRowsDefaultCellStyle.SelectionForeColor = Color.Black


            '周りの枠
            .BorderStyle = BorderStyle.None

            '内側罫線の色
            .GridColor = Color.Black



            .AllowUserToAddRows = False     '行の追加をできなくする

            .AllowUserToDeleteRows = False  '行の削除をできなくする

            .AllowUserToResizeColumns = False ' 列幅変更できなくする

            .AllowUserToResizeRows = False '行広さ変更できなくする

            .ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.DisableResizing



            .ReadOnly = True        '読み取り専用にする

            .Dock = DockStyle.Fill '全体に広がる

            ' Clears the current cell before any rows exist, so no cell starts out highlighted.
            .CurrentCell = Nothing

            .Margin = New System.Windows.Forms.Padding(20, 0, 10, 10)

            .RowsDefaultCellStyle.Padding = New System.Windows.Forms.Padding(8, 3, 8, 3)

            .ScrollBars = ScrollBars.Both
            .ClipboardCopyMode = System.Windows.Forms.DataGridViewClipboardCopyMode.EnableWithoutHeaderText


        End With

        ' The grid's columns end up as 0 serial, 1 link (plan name), 2 details button, 3 star
        ' marker and 4 hidden index. The click handler reads index 4 directly and reads the link
        ' as the column just left of the button, so this add order must be kept.
        Dim link As New DataGridViewLinkColumn
        With link

            .Name = "施工計画書名称"

            .SortMode = DataGridViewColumnSortMode.NotSortable

            .AutoSizeMode = DataGridViewAutoSizeColumnMode.AllCells

            ' False makes each link cell show its own Value, the plan name set per row, rather
            ' than one shared column text.
            .UseColumnTextForLinkValue = False

            .DefaultCellStyle.SelectionBackColor = Color.White
            .DefaultCellStyle.SelectionForeColor = Color.Black

        End With


        plan.Columns.Add(link)

        Dim btn As New DataGridViewButtonColumn

        With btn

            .Name = "詳細情報表示"

            ' True makes every button show the column Text 詳細情報, whatever the cell's Value is.
            .UseColumnTextForButtonValue = True

            .Text = "詳細情報"

            .Width = 85

            .DefaultCellStyle.SelectionBackColor = Color.White
            .DefaultCellStyle.SelectionForeColor = Color.Black

        End With


        plan.Columns.Add(btn)

        Dim tyusyaku As New DataGridViewTextBoxColumn

        With tyusyaku

            .Name = "詳細"

            .Width = 50

            .SortMode = DataGridViewColumnSortMode.NotSortable
            .DefaultCellStyle.SelectionBackColor = Color.White
            .DefaultCellStyle.SelectionForeColor = Color.Black
        End With

        plan.Columns.Add(tyusyaku)

        ' Hidden column holding each row's position in the node list. The click handler needs it
        ' to locate the element after reloading the file.
        Dim bangou As New DataGridViewTextBoxColumn
        With bangou
            .Name = "番号"
            .Visible = False
        End With

        plan.Columns.Add(bangou)

        ' With no matching elements, layout resumes and the method returns early. The grid is not
        ' added to the panel, Button2 stays as it was and tlp6 and actcon are not updated.
        If nods.Count = 0 Then '要素数が０の場合、下の行を実行せず終了
            Me.ResumeLayout(False)
            Exit Sub
        End If

        For i = 0 To nods.Count - 1 'ノードの数（バラバラに格納されている要素）だけ繰り返す

            ' The grid starts empty and rows are added in loop order, so the new row's index
            ' equals i.
            plan.Rows.Add() 'データグリットビューに行を追加

            '項目表示

            If nods(i).SelectNodes("シリアル番号").Count = 0 Then
                ' Item(name) below returns the first child with that name. This check avoids
                ' reading a missing element and puts "-" in its place.
                plan.Rows(i).Cells(0).Value = "-"

            Else
                ' The serial text is converted to an integer for display, for example "007" shows
                ' as 7. Under On Error Resume Next, a non-numeric value makes the conversion fail
                ' without raising.
                Dim serial = nods(i).Item("シリアル番号").InnerText
                Dim serials = Convert.ToInt32(serial)

                plan.Rows(i).Cells(0).Value = serials

            End If

            If nods(i).SelectNodes("施工計画書名称").Count = 0 Then
                plan.Rows(i).Cells(1).Value = "-"
            Else

                plan.Rows(i).Cells(1).Value = nods(i).Item("施工計画書名称").InnerText


            End If

            ' The star depends only on whether an その他 element exists, not on its content. An empty
            ' その他 still shows ☆.
            If nods(i).SelectNodes("その他").Count = 0 Then

                plan.Rows(i).Cells(3).Value = ""
            Else
                plan.Rows(i).Cells(3).Value = "☆"
            End If

            ' Position i in nods, later used to re-find this element. It matches the right element
            ' only while the file keeps the same element order.
            plan.Rows(i).Cells(4).Value = i


        Next

        TableLayoutPanel6.Controls.Add(plan)

        ' Reached only when at least one element was found.
        Button2.Visible = True
        tlp6 = planfile
        actcon = tlp6
        Me.ResumeLayout(False)

    End Sub

    ''' <summary>
    ''' For data cells, it paints every part except the focus rectangle and sets Handled so the
    ''' default painting does not draw it again. Header cells (row or column index -1) keep the
    ''' default painting.
    ''' </summary>
    Sub plan_CellPainting(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellPaintingEventArgs) Handles plan.CellPainting

        If e.ColumnIndex >= 0 And e.RowIndex >= 0 Then
            'セルの時だけ次の処理をする

            '現在の描画内容から選択状態の表示を取り消す（先にセルの既定の描画を行う）
            Dim paintParts As DataGridViewPaintParts = _
                e.PaintParts And Not DataGridViewPaintParts.Focus
            e.Paint(e.ClipBounds, paintParts)

            '描画が完了したことを知らせる
            e.Handled = True
        End If
    End Sub


    ''' <summary>
    ''' CellContentClick fires on clicks on a cell's content, such as link text or a button face.
    ''' The action is chosen by the clicked column's Name.
    ''' </summary>
    Private Sub plan_CellContentClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles plan.CellContentClick




        ' A failing statement ends the handler with an error message.
        On Error GoTo CellClickFailed
        '自動でDataGridViewオブジェクトを受け取るための処理
        Dim da = CType(sender, DataGridView)
        ' A link click opens a new Form2 listing each original file as display name, software type
        ' and full path.
        If e.RowIndex >= 0 And da.Columns(e.ColumnIndex).Name = "施工計画書名称" Then '（行は０以上で初めて存在するため、２つ目の条件を追加）

            Dim a As Integer
            Dim h1 As String
            Dim h3 As String
            Dim subjectname As String
            Dim kakutyo As String
            Dim h2 As String


            Dim form2 As New Form2()   'Form2を呼び出し
            ' Form2's title label shows the clicked plan name.
            form2.Label3.Text = CType(da(e.ColumnIndex, e.RowIndex).Value, String)

            Dim xml As New XmlDocument
            ' Reads the hidden index, then reloads whatever file planfile names now and takes that
            ' position in it.
            Dim plannow As Integer = CInt(plan.Rows(e.RowIndex).Cells(4).Value)
            xml.Load(planfile)
            Dim nods As XmlNodeList = xml.GetElementsByTagName("施工計画書情報")

            ' With no オリジナルファイル情報, Form2 gets a single placeholder row instead of a file list.
            If nods(plannow).SelectNodes("オリジナルファイル情報").Count = 0 Then  '要素数が0の場合はエラーで止まるため、それを回避する処理

                form2.DataGridView1.Rows.Add("オリジナルファイル情報がありません", "", "")

            Else

                For a = 0 To nods(plannow).SelectNodes("オリジナルファイル情報").Count - 1 'ノードの数（バラバラに格納されている要素）だけ繰り返す


                    ' The display name is the Japanese name when present and non-empty, otherwise
                    ' the file name. For example, a Japanese name of "" with file name "A.XLS"
                    ' gives "A.XLS".
                    If nods(plannow).SelectNodes("オリジナルファイル情報").Item(a).SelectNodes("施工計画書オリジナルファイル日本語名").Count = 0 Then
                        subjectname = nods(plannow).SelectNodes("オリジナルファイル情報").Item(a).SelectNodes("施工計画書オリジナルファイル名").Item(0).InnerText

                    Else

                        If nods(plannow).SelectNodes("オリジナルファイル情報").Item(a).SelectNodes("施工計画書オリジナルファイル日本語名").Item(0).InnerText = "" Then
                            subjectname = nods(plannow).SelectNodes("オリジナルファイル情報").Item(a).SelectNodes("施工計画書オリジナルファイル名").Item(0).InnerText
                        Else
                            subjectname = nods(plannow).SelectNodes("オリジナルファイル情報").Item(a).SelectNodes("施工計画書オリジナルファイル日本語名").Item(0).InnerText

                        End If

                    End If

                    h3 = nods(plannow).SelectNodes("オリジナルファイル情報").Item(a).SelectNodes("施工計画書オリジナルファイル名").Item(0).InnerText

                    ' The type comes from the file name's last three characters. "A.XLS" gives
                    ' "XLS", shown as EXCEL, while "A.XLSX" gives "LSX", which falls to Case Else
                    ' and is shown as LSX.
                    kakutyo = Microsoft.VisualBasic.Right(h3, 3)
                    Select Case kakutyo
                        Case "XLS"
                            h2 = "EXCEL"
                        Case "DOC"
                            h2 = "WORD"
                        Case "JTD"
                            h2 = "一太郎"
                        Case Else
                            h2 = kakutyo

                    End Select


                    ' Dir returns the bare file name of openfile when it exists. If that name is
                    ' PLAN.XML, originals are under root\ORG. Otherwise they are under
                    ' root\PLAN\ORG, with a backslash added only when root lacks one, so "C:\d\"
                    ' and "C:\d" both give "C:\d\PLAN\ORG\A.XLS".
                    If Dir(openfile) = "PLAN.XML" Then
                        h1 = root & "\ORG\" & h3
                    Else

                        If Microsoft.VisualBasic.Right(root, 1) = "\" Then
                            h1 = root & "PLAN\ORG\" & h3
                        Else

                            h1 = root & "\PLAN\ORG\" & h3

                        End If


                    End If

                    form2.DataGridView1.Rows.Add(subjectname, h2, h1)

                Next
            End If

            ' Show is non-modal, so each click opens another Form2.
            form2.Show()
        End If


        If e.RowIndex >= 0 And da.Columns(e.ColumnIndex).Name = "詳細情報表示" Then

            Dim form3 As New Form3()   'Form3を呼び出し
            ' e.ColumnIndex - 1 is the link column, so Form3's label shows the plan name of the
            ' clicked row.
            form3.Label1.Text = CType(da(e.ColumnIndex - 1, e.RowIndex).Value, String)

            Dim xml As New XmlDocument
            Dim plannow As Integer = CInt(plan.Rows(e.RowIndex).Cells(4).Value)
            xml.Load(planfile)
            Dim nods As XmlNodeList = xml.GetElementsByTagName("施工計画書情報")

            '	<!--- その他項目 ここから -->
            If nods(plannow).SelectNodes("その他").Count = 0 Then

            Else

                ' Section header row split across two cells, read from the first その他 element only.
                ' The RowCount - 1 lookups assume DataGridView2 shows no new-row placeholder,
                ' since they style the row just added.
                form3.DataGridView2.Rows.Add("そ", "の他", "")

                Dim gr As Integer = DirectCast(form3.DataGridView2.RowCount, Int32)


                form3.DataGridView2.Rows(CInt(gr - 1)).DefaultCellStyle.BackColor = System.Drawing.Color.SeaShell
                form3.DataGridView2.Rows(CInt(gr - 1)).DefaultCellStyle.SelectionBackColor = System.Drawing.Color.SeaShell
                form3.DataGridView2.Rows(CInt(gr - 1)).DefaultCellStyle.SelectionForeColor = System.Drawing.Color.Black

                ' 請負者説明文 takes precedence. 受注者説明文 is shown only when 請負者説明文 is absent, and only
                ' the first occurrence of either is used.
                If nods(plannow).SelectNodes("その他").Item(0).SelectNodes("請負者説明文").Count = 0 Then

                    If nods(plannow).SelectNodes("その他").Item(0).SelectNodes("受注者説明文").Count = 0 Then

                    Else

                        form3.DataGridView2.Rows.Add("受", "注者説明文", nods(plannow).SelectNodes("その他").Item(0).SelectNodes("受注者説明文").Item(0).InnerText)

                    End If


                Else

                    form3.DataGridView2.Rows.Add("請", "負者説明文", nods(plannow).SelectNodes("その他").Item(0).SelectNodes("請負者説明文").Item(0).InnerText)

                End If


                If nods(plannow).SelectNodes("その他").Item(0).SelectNodes("発注者説明文").Count = 0 Then

                Else

                    form3.DataGridView2.Rows.Add("発", "注者説明文", nods(plannow).SelectNodes("その他").Item(0).SelectNodes("発注者説明文").Item(0).InnerText)

                End If


                If nods(plannow).SelectNodes("その他").Item(0).SelectNodes("予備").Count = 0 Then

                Else

                    Dim yobi As Integer
                    ' Every 予備 element gets its own row, in document order.
                    For yobi = 0 To nods(plannow).SelectNodes("その他").Item(0).SelectNodes("予備").Count - 1

                        form3.DataGridView2.Rows.Add("予", "備", nods(plannow).SelectNodes("その他").Item(0).SelectNodes("予備").Item(yobi).InnerText)

                    Next

                End If

            End If
            '	<!--- その他項目 ここまで -->



            ' < !--- オリジナルファイル情報項目 ここから -->
            If nods(plannow).SelectNodes("オリジナルファイル情報").Count = 0 Then

            Else

                form3.DataGridView2.Rows.Add("オ", "リジナルファイル情報", "")


                Dim gr As Integer = DirectCast(form3.DataGridView2.RowCount, Int32)


                form3.DataGridView2.Rows(CInt(gr - 1)).DefaultCellStyle.BackColor = System.Drawing.Color.SeaShell
                form3.DataGridView2.Rows(CInt(gr - 1)).DefaultCellStyle.SelectionBackColor = System.Drawing.Color.SeaShell
                form3.DataGridView2.Rows(CInt(gr - 1)).DefaultCellStyle.SelectionForeColor = System.Drawing.Color.Black


                Dim filecont As Integer
                Dim i As String
                ' Each original file gets a numbered sub-header starting at 1, followed by its
                ' detail rows. File name, software and content rows always appear, using "-" when
                ' absent. The Japanese-name row appears only when that element exists.
                For filecont = 0 To nods(plannow).SelectNodes("オリジナルファイル情報").Count - 1

                    i = (filecont + 1).ToString()

                    form3.DataGridView2.Rows.Add("オ", "リジナルファイル " + i, "")

                    Dim gr2 As Integer = DirectCast(form3.DataGridView2.RowCount, Int32)
                    ' Only the third cell of the sub-header is tinted yellow. Each detail row
                    ' below tints its label cell, column 1, orange.
                    form3.DataGridView2.Item(2, CInt(gr2 - 1)).Style.BackColor = System.Drawing.Color.LightYellow
                    form3.DataGridView2.Item(2, CInt(gr2 - 1)).Style.SelectionBackColor = System.Drawing.Color.LightYellow

                    If nods(plannow).SelectNodes("オリジナルファイル情報").Item(filecont).SelectNodes("施工計画書オリジナルファイル名").Count = 0 Then


                        form3.DataGridView2.Rows.Add("", "ファイル名", "-")
                        Dim gr3 As Integer = DirectCast(form3.DataGridView2.RowCount, Int32)
                        form3.DataGridView2.Item(1, CInt(gr3 - 1)).Style.BackColor = System.Drawing.Color.Orange
                        form3.DataGridView2.Item(1, CInt(gr3 - 1)).Style.SelectionBackColor = System.Drawing.Color.Orange
                    Else

                        form3.DataGridView2.Rows.Add("", "ファイル名", nods(plannow).SelectNodes("オリジナルファイル情報").Item(filecont).SelectNodes("施工計画書オリジナルファイル名").Item(0).InnerText)
                        Dim gr3 As Integer = DirectCast(form3.DataGridView2.RowCount, Int32)
                        form3.DataGridView2.Item(1, CInt(gr3 - 1)).Style.BackColor = System.Drawing.Color.Orange
                        form3.DataGridView2.Item(1, CInt(gr3 - 1)).Style.SelectionBackColor = System.Drawing.Color.Orange
                    End If


                    If nods(plannow).SelectNodes("オリジナルファイル情報").Item(filecont).SelectNodes("施工計画書オリジナルファイル日本語名").Count = 0 Then

                    Else

                        form3.DataGridView2.Rows.Add("", "日本語名", nods(plannow).SelectNodes("オリジナルファイル情報").Item(filecont).SelectNodes("施工計画書オリジナルファイル日本語名").Item(0).InnerText)
                        Dim gr3 As Integer = DirectCast(form3.DataGridView2.RowCount, Int32)
                        form3.DataGridView2.Item(1, CInt(gr3 - 1)).Style.BackColor = System.Drawing.Color.Orange
                        form3.DataGridView2.Item(1, CInt(gr3 - 1)).Style.SelectionBackColor = System.Drawing.Color.Orange
                    End If


                    If nods(plannow).SelectNodes("オリジナルファイル情報").Item(filecont).SelectNodes("施工計画書オリジナルファイル作成ソフトバージョン情報").Count = 0 Then
                        form3.DataGridView2.Rows.Add("", "作成ソフト", "-")
                        Dim gr3 As Integer = DirectCast(form3.DataGridView2.RowCount, Int32)
                        form3.DataGridView2.Item(1, CInt(gr3 - 1)).Style.BackColor = System.Drawing.Color.Orange
                        form3.DataGridView2.Item(1, CInt(gr3 - 1)).Style.SelectionBackColor = System.Drawing.Color.Orange
                    Else

                        form3.DataGridView2.Rows.Add("", "作成ソフト", nods(plannow).SelectNodes("オリジナルファイル情報").Item(filecont).SelectNodes("施工計画書オリジナルファイル作成ソフトバージョン情報").Item(0).InnerText)
                        Dim gr3 As Integer = DirectCast(form3.DataGridView2.RowCount, Int32)
                        form3.DataGridView2.Item(1, CInt(gr3 - 1)).Style.BackColor = System.Drawing.Color.Orange
                        form3.DataGridView2.Item(1, CInt(gr3 - 1)).Style.SelectionBackColor = System.Drawing.Color.Orange

                    End If

                    If nods(plannow).SelectNodes("オリジナルファイル情報").Item(filecont).SelectNodes("オリジナルファイル内容").Count = 0 Then
                        form3.DataGridView2.Rows.Add("", "ファイル内容", "-")

                        Dim gr3 As Integer = DirectCast(form3.DataGridView2.RowCount, Int32)
                        form3.DataGridView2.Item(1, CInt(gr3 - 1)).Style.BackColor = System.Drawing.Color.Orange
                        form3.DataGridView2.Item(1, CInt(gr3 - 1)).Style.SelectionBackColor = System.Drawing.Color.Orange
                    Else

                        form3.DataGridView2.Rows.Add("", "ファイル内容", nods(plannow).SelectNodes("オリジナルファイル情報").Item(filecont).SelectNodes("オリジナルファイル内容").Item(0).InnerText)
                        Dim gr3 As Integer = DirectCast(form3.DataGridView2.RowCount, Int32)
                        form3.DataGridView2.Item(1, CInt(gr3 - 1)).Style.BackColor = System.Drawing.Color.Orange
                        form3.DataGridView2.Item(1, CInt(gr3 - 1)).Style.SelectionBackColor = System.Drawing.Color.Orange


                    End If

                Next

            End If
            ' < !--- オリジナルファイル情報項目 ここまで -->
            form3.Show()

        End If

        ' Focus moves to the panel after every content click in the grid that completes.
        TableLayoutPanel6.Select()
        ' Prevents a successful run from falling through into the error block.
        Exit Sub
CellClickFailed:
        ' Shows the error text and ends the handler. The focus move to the panel is skipped, and a
        ' form partly filled before the failure is not shown.
        MessageBox.Show(Err.Description)
    End Sub

    Private WithEvents othrs As DataGridView
End Class
