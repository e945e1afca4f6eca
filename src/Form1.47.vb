' Builds a read-only grid that lists soil tests and ground surveys from an XML file and adds it to
' the panel test_p under a title label, then custom-paints its cell borders. test reads every 試験情報
' element and writes one row per 各種試験情報 child. Hidden columns keep the element indexes and the
' data sheet file name beside each visible row. testh_CellPainting runs for each cell of testh. It
' drops the line between rows whose cell is empty, so follow-up rows look merged with the row
' above.
Imports System.Xml.Serialization
Imports System.Net.NetworkInformation
Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' testop is the path of the XML file to load. test_p, test_l and testh are form fields shared
    ''' with the painting handler and any other code that reads the grid.
    ''' </summary>
    Public Sub test(testop As String)
        ' The title label goes into test_p before the grid, so it comes first in the panel's
        ' control order.
        test_l = New Label With
            {.Size = New Size(480, 50),
             .Text = "土質試験・地盤調査一覧",
             .Font = New Font(CStr(15), 15),
             .Dock = DockStyle.Fill,
             .TextAlign = ContentAlignment.MiddleCenter}
        test_p.Controls.Add(test_l)

        Dim uxml As New System.Xml.XmlDocument
        Dim nodelist As System.Xml.XmlNodeList

        ' With no resolver, the document loads without fetching any external DTD or entity it
        ' refers to.
        uxml.XmlResolver = Nothing
        uxml.Load(testop)

        ' GetElementsByTagName matches 試験情報 at any depth, in document order. The position i in
        ' this list is later saved in each row, so other code can find the element again.
        nodelist = uxml.GetElementsByTagName("試験情報")

        ' A new grid is made on every call. Because testh_CellPainting handles testh's event,
        ' assigning the new grid here also connects that handler to it.
        testh = New DataGridView
        With testh
            .ColumnCount = 0
            .ColumnHeadersVisible = True
            .ColumnHeadersDefaultCellStyle.BackColor = Color.AliceBlue
            '一部の行選択時に、DataGridView の列ヘッダーの背景色が変わるのを防ぐ
            .ColumnHeadersDefaultCellStyle.SelectionBackColor = Color.AliceBlue
            .ColumnHeadersDefaultCellStyle.SelectionForeColor = Color.Black
            .ColumnHeadersBorderStyle = DataGridViewHeaderBorderStyle.[Single]
            .ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.DisableResizing
            .RowTemplate.Height = 30
            .RowHeadersVisible = False
            .BackgroundColor = System.Drawing.Color.LightYellow
            .BorderStyle = BorderStyle.None
            .GridColor = Color.Black
            ' Since users cannot add rows, the grid has no trailing new-row placeholder. That is
            ' why RowCount - 1 below is always the row just added.
            .AllowUserToAddRows = False
            .AllowUserToDeleteRows = False
            .AllowUserToResizeColumns = True
            .AllowUserToResizeRows = False
            .ReadOnly = True
            .Dock = DockStyle.Fill
            .CurrentCell = Nothing
            .Margin = New System.Windows.Forms.Padding(20, 10, 10, 0)
            .RowsDefaultCellStyle.Padding = New System.Windows.Forms.Padding(8, 3, 8, 3)
            .ScrollBars = ScrollBars.Both
            .ColumnHeadersDefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
            .ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
        End With


        '列の追加
        Dim column As DataGridViewTextBoxColumn = New DataGridViewTextBoxColumn
        ' The order in which columns are added fixes the Cells(0)…Cells(7) indexes used in the
        ' fill loop: 0 site name, 1 folder, 2 test node index, 3 test name link, 4 file name, 5
        ' sub-node index, 6 test code, 7 button. Adding or moving a column shifts them all.
        With column
            .Name = "地点名"
            .SortMode = DataGridViewColumnSortMode.NotSortable
            .Width = 100
            .DefaultCellStyle.SelectionBackColor = Color.White
            .DefaultCellStyle.SelectionForeColor = Color.Black
            .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
        End With
        testh.Columns.Add(column)

        ' The hidden columns carry data for each row without showing it.
        column = New DataGridViewTextBoxColumn
        With column
            .Name = "フォルダ名"
            .Visible = False
        End With
        testh.Columns.Add(column)

        column = New DataGridViewTextBoxColumn
        With column
            .Name = "試験ノード"
            .Visible = False
        End With
        testh.Columns.Add(column)

        Dim column2 As DataGridViewLinkColumn = New DataGridViewLinkColumn
        With column2
            .Name = "試験名称"
            .Width = 220
            .SortMode = DataGridViewColumnSortMode.NotSortable
            .DefaultCellStyle.SelectionBackColor = Color.White
            .DefaultCellStyle.SelectionForeColor = Color.Black
            .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft
        End With
        testh.Columns.Add(column2)

        column = New DataGridViewTextBoxColumn
        With column
            .Name = "ファイル名"
            .Visible = False
        End With
        testh.Columns.Add(column)

        column = New DataGridViewTextBoxColumn
        With column
            .Name = "各種ノード"
            .Visible = False
        End With
        testh.Columns.Add(column)

        column = New DataGridViewTextBoxColumn
        With column
            .Name = "試験コード"
            .SortMode = DataGridViewColumnSortMode.NotSortable
            .Width = 90
            .DefaultCellStyle.SelectionBackColor = Color.White
            .DefaultCellStyle.SelectionForeColor = Color.Black
            .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
        End With
        testh.Columns.Add(column)

        ' Because UseColumnTextForButtonValue is set, every button shows 詳細情報 and the cell itself
        ' holds no value.
        Dim column1 As DataGridViewButtonColumn = New DataGridViewButtonColumn
        With column1
            .Name = "詳細情報表示"
            .UseColumnTextForButtonValue = True
            .Text = "詳細情報"
            .Width = 85
            .DefaultCellStyle.SelectionBackColor = Color.White
            .DefaultCellStyle.SelectionForeColor = Color.Black
        End With
        testh.Columns.Add(column1)

        ' Each 試験情報 element gives one row per 各種試験情報 child, or a single row of dashes when it has
        ' none.
        For i As Integer = 0 To nodelist.Count - 1
            testh.Rows.Add()
            Dim n As Integer = testh.RowCount - 1
            ' 地点名 is only checked for existence. An empty element gives an empty cell, not "-".
            If nodelist.Item(i).SelectNodes("地点名").Count = 0 Then
                testh.Rows(n).Cells(0).Value = "-"
            Else
                testh.Rows(n).Cells(0).Value = nodelist.Item(i).SelectSingleNode("地点名").InnerText
            End If
            If nodelist.Item(i).SelectNodes("フォルダ名").Count = 0 Then
                testh.Rows(n).Cells(1).Value = "-"
            Else
                testh.Rows(n).Cells(1).Value = nodelist.Item(i).SelectSingleNode("フォルダ名").InnerText
            End If
            ' Holds the element's index i from nodelist.
            testh.Rows(n).Cells(2).Value = i
            ' o counts only direct 各種試験情報 children, because SelectNodes is given a relative name.
            Dim o As Integer = nodelist.Item(i).SelectNodes("各種試験情報").Count
            If o = 0 Then
                testh.Rows(n).Cells(3).Value = "-"
                testh.Rows(n).Cells(4).Value = "-"
                testh.Rows(n).Cells(5).Value = "-"
                testh.Rows(n).Cells(6).Value = "-"
            Else
                ' The first child (j = 0) fills the row already added for this element. Each later
                ' child adds a new row.
                For j As Integer = 0 To o - 1
                    If j = 0 Then
                        If nodelist.Item(i).SelectNodes("各種試験情報").Item(j).SelectNodes("試験名称").Count = 0 Then
                            testh.Rows(n).Cells(3).Value = "-"
                        Else
                            ' For name, file and code, an empty element is shown as "-" just like
                            ' a missing one.
                            If nodelist.Item(i).SelectNodes("各種試験情報").Item(j).SelectSingleNode("試験名称").InnerText = "" Then
                                testh.Rows(n).Cells(3).Value = "-"
                            Else
                                testh.Rows(n).Cells(3).Value = nodelist.Item(i).SelectNodes("各種試験情報").Item(j).SelectSingleNode("試験名称").InnerText
                            End If
                        End If
                        If nodelist.Item(i).SelectNodes("各種試験情報").Item(j).SelectNodes("電子データシートファイル名").Count = 0 Then
                            testh.Rows(n).Cells(4).Value = "-"
                        Else
                            If nodelist.Item(i).SelectNodes("各種試験情報").Item(j).SelectSingleNode("電子データシートファイル名").InnerText = "" Then
                                testh.Rows(n).Cells(4).Value = "-"
                            Else
                                testh.Rows(n).Cells(4).Value = nodelist.Item(i).SelectNodes("各種試験情報").Item(j).SelectSingleNode("電子データシートファイル名").InnerText
                            End If
                        End If
                        ' Holds the child index j, so (i, j) points to the exact 各種試験情報 node.
                        testh.Rows(n).Cells(5).Value = j
                        If nodelist.Item(i).SelectNodes("各種試験情報").Item(j).SelectNodes("試験コード").Count = 0 Then
                            testh.Rows(n).Cells(6).Value = "-"
                        Else
                            If nodelist.Item(i).SelectNodes("各種試験情報").Item(j).SelectSingleNode("試験コード").InnerText = "" Then
                                testh.Rows(n).Cells(6).Value = "-"
                            Else
                                testh.Rows(n).Cells(6).Value = nodelist.Item(i).SelectNodes("各種試験情報").Item(j).SelectSingleNode("試験コード").InnerText
                            End If
                        End If
                    Else
                        ' Follow-up rows copy only the folder and node index from the row above
                        ' and leave the site name empty. For example, an element with three
                        ' children gives rows "A", "", "". The painting handler then draws no top
                        ' line on the empty cells, so all three appear under site A.
                        testh.Rows.Add()
                        Dim p As Integer = testh.Rows.Count - 1
                        testh.Rows(p).Cells(1).Value = testh.Rows(p - 1).Cells(1).Value
                        testh.Rows(p).Cells(2).Value = testh.Rows(p - 1).Cells(2).Value
                        If nodelist.Item(i).SelectNodes("各種試験情報").Item(j).SelectNodes("試験名称").Count = 0 Then
                            testh.Rows(p).Cells(3).Value = "-"
                        Else
                            If nodelist.Item(i).SelectNodes("各種試験情報").Item(j).SelectSingleNode("試験名称").InnerText = "" Then
                                testh.Rows(p).Cells(3).Value = "-"
                            Else
                                testh.Rows(p).Cells(3).Value = nodelist.Item(i).SelectNodes("各種試験情報").Item(j).SelectSingleNode("試験名称").InnerText
                            End If
                        End If
                        If nodelist.Item(i).SelectNodes("各種試験情報").Item(j).SelectNodes("電子データシートファイル名").Count = 0 Then
                            testh.Rows(p).Cells(4).Value = "-"
                        Else
                            If nodelist.Item(i).SelectNodes("各種試験情報").Item(j).SelectSingleNode("電子データシートファイル名").InnerText = "" Then
                                testh.Rows(p).Cells(4).Value = "-"
                            Else
                                testh.Rows(p).Cells(4).Value = nodelist.Item(i).SelectNodes("各種試験情報").Item(j).SelectSingleNode("電子データシートファイル名").InnerText
                            End If
                        End If
                        testh.Rows(p).Cells(5).Value = j
                        If nodelist.Item(i).SelectNodes("各種試験情報").Item(j).SelectNodes("試験コード").Count = 0 Then
                            testh.Rows(p).Cells(6).Value = "-"
                        Else
                            If nodelist.Item(i).SelectNodes("各種試験情報").Item(j).SelectSingleNode("試験コード").InnerText = "" Then
                                testh.Rows(p).Cells(6).Value = "-"
                            Else
                                testh.Rows(p).Cells(6).Value = nodelist.Item(i).SelectNodes("各種試験情報").Item(j).SelectSingleNode("試験コード").InnerText
                            End If
                        End If
                    End If
                Next
            End If

        Next

        ' Every row is counted here, including the extra rows added for later children.
        Dim total_gyou As Integer = testh.RowCount
        ' Height allows 31 pixels per row plus 27 for the header. For example, 4 rows give 4 × 31
        ' + 27 = 151.
        testh.Size = New Size(580, total_gyou * 31 + 27)
        test_p.Controls.Add(testh)
    End Sub

    ''' <summary>
    ''' Reworks the border style before the cell is drawn. Each cell loses its bottom line. It gets
    ''' a top line only if it holds a value, and the last row gets its bottom line back.
    ''' </summary>
    Public Sub testh_CellPainting(sender As Object, e As System.Windows.Forms.DataGridViewCellPaintingEventArgs) Handles testh.CellPainting
        Dim dgv As DataGridView = CType(sender, DataGridView)
        Dim total_gyou As Integer = dgv.Rows.Count
        ' If any following step fails, the error is ignored and execution moves on to the next
        ' statement, so painting goes ahead.
        On Error Resume Next
        '各セルのパーツを無駄の無いよう再描画する
        'セルの下の罫線を消す
        e.AdvancedBorderStyle.Bottom = DataGridViewAdvancedCellBorderStyle.None
        '値のあるセルのみ上の罫線を表示する
        If e.Value = "" Then
        Else
            '罫線を表示する
            e.AdvancedBorderStyle.Top = dgv.AdvancedCellBorderStyle.Top
        End If
        '最終行か
        If e.RowIndex = total_gyou - 1 Then
            ' Without this, the grid would have no closing line below its final row.
            e.AdvancedBorderStyle.Bottom = dgv.AdvancedCellBorderStyle.Bottom
        End If
        ' Header cells (index -1) are not painted here and are left to default painting. Data
        ' cells are drawn here without the focus rectangle, and Handled stops the default painting
        ' from drawing them again.
        If e.ColumnIndex >= 0 And e.RowIndex >= 0 Then
            '描画するパーツを指定する（ここではフォーカス以外）
            Dim paintParts As DataGridViewPaintParts = e.PaintParts And Not DataGridViewPaintParts.Focus
            'セルを描画する
            e.Paint(e.ClipBounds, paintParts)
            '描画が完了したことを知らせる
            e.Handled = True
        End If
    End Sub
End Class
