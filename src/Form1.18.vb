' Builds the ledger-browsing grid from the ledger XML file and draws its first column as merged
' cells. ragiload adds two caption labels, reads each サブフォルダ情報 element, and writes one grid row
' per 台帳情報 child, or a single placeholder row for a folder without any. Hidden columns on each row
' store the folder and item indexes. The final row count goes into row_r, which the painting
' handler reads to find the last row. The CellFormatting and CellPainting handlers both call
' IsTheSameCellValue2 to blank and un-border a first-column cell that repeats the one above, so
' each folder name shows once over its rows.
Imports System
Imports System.Windows
Imports System.Drawing
Imports System.ComponentModel
Imports System.Windows.Forms
Imports System.Xml
Imports System.Xml.Serialization
Imports System.Resources

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Declared WithEvents so the Handles clauses below follow whatever grid is assigned here; the
    ''' New DataGridView created in ragiload gets the formatting and painting handlers attached
    ''' automatically.
    ''' </summary>
    Dim WithEvents ragister As DataGridView

    Private Sub ragiload()
        Dim row_draw As String

        Call tabragi()  '台帳閲覧タブを選択(市町村別にタブを設定)

        ' From here on a statement that raises an error is skipped and execution continues with
        ' the next line. For example, a NullReferenceException from .InnerText on a missing child
        ' node below skips only that statement and does not end the method.
        On Error Resume Next

        daicho = New Label
        With daicho       '台帳登録が無い場合の表示
            .Size = New Size(480, 50)
            .Text = "台帳関係資料"
            .Font = New Font(15, 15)
            .Dock = DockStyle.Fill

            .TextAlign = ContentAlignment.MiddleCenter
        End With
        TableLayoutPanel11.Controls.Add(daicho)

        tyu1 = New Label
        With tyu1
            .Size = New Size(480, 15)
            ' The star in this caption matches the ☆ that the row loop writes into the 詳細 column
            ' for items that have an その他 element.
            row_draw = "<詳細>に星印が表示されている場合　" & "☆" & "：その他特記事項有り"
            .Text = row_draw
            .Font = New Font(9, 9)
            .Dock = DockStyle.Fill

            .TextAlign = ContentAlignment.MiddleLeft
        End With
        TableLayoutPanel11.Controls.Add(tyu1)

        Dim xmlrgs As New System.Xml.XmlDocument
        ' Layout stays suspended while the labels, the file load and the grid are built; both
        ' exits resume it with ResumeLayout(False), which does not force an immediate layout pass.
        Me.SuspendLayout()
        LoadTelling(xmlrgs, ragifile, "台帳管理ファイルを読み込めません。", "台帳")


        ' GetElementsByTagName finds every サブフォルダ情報 element at any depth, in document order; the
        ' position ii in this list is what the hidden フォルダノード column records.
        Dim folders1 As XmlNodeList = xmlrgs.GetElementsByTagName("サブフォルダ情報")

        ragister = New DataGridView
        With ragister
            ' Setting ColumnCount to 1 creates column 0 for the folder name. The columns added
            ' below take index 1 (資料名 link), 2 and 3 (hidden node indexes), 4 (詳細情報 button) and 5
            ' (詳細 star), and the row code writes cells by these numbers.
            .ColumnCount = 1
            .Columns(0).HeaderText = "サブフォルダ名"

            '列ヘッダーの境界線の表示方法を変更する
            .ColumnHeadersBorderStyle = DataGridViewHeaderBorderStyle.Single
            '列ヘッダーの背景色を変更する 
            .ColumnHeadersDefaultCellStyle.BackColor = Color.LightCyan
            '列ヘッダーの文字の配置を中央にする
            .ColumnHeadersDefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
            '各セルの文字の配置を中央にする
            .Columns(0).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter

            '選択されたセルの背景色を白にする
            .Columns(0).DefaultCellStyle.SelectionBackColor = Color.White
            '選択されたセルの文字色を黒にする
            .Columns(0).DefaultCellStyle.SelectionForeColor = Color.Black

            'セルの文字列の長さに合わせて、列の幅を自動調節する
            .Columns(0).AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
            '行の高さを変更する
            .RowTemplate.Height = 30
            '行ヘッダーを非表示にする
            .RowHeadersVisible = False

            '列ヘッダーの高さを変更する
            .ColumnHeadersHeight = 25
            'DataGridViewの背景色を変更する
            .BackgroundColor = Color.LightYellow

            '行の背景色を変更する
            .AlternatingRowsDefaultCellStyle.BackColor = Color.AliceBlue

            '選択されたセルの背景色を変更する
            .AlternatingRowsDefaultCellStyle.SelectionBackColor = Color.AliceBlue
            '選択されたセルの文字色を黒にする
            .AlternatingRowsDefaultCellStyle.SelectionForeColor = Color.Black

            '境界線を非表示にする
            .BorderStyle = BorderStyle.None
            'グリッド線の色を変更する
            .GridColor = Color.Black
            .AllowUserToAddRows = False       '新しい行を追加できないようにする
            .AllowUserToDeleteRows = False     '行を削除できないようにする
            .AllowUserToResizeColumns = False    '列の大きさを変更できないようにする
            .AllowUserToResizeRows = False     '行の大きさを変更できないようにする
            .ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.DisableResizing        '列ヘッダーの高さを自動的に調節できないようにする
            .ReadOnly = True
            .Dock = DockStyle.Fill

            'セルを選択できないようにする
            .CurrentCell = Nothing
            'DataGridViewの外側の余白を設定
            .Margin = New System.Windows.Forms.Padding(20, 0, 10, 10)
            'セル内の余白を設定
            .RowsDefaultCellStyle.Padding = New System.Windows.Forms.Padding(8, 3, 8, 3)
            'DataGridViewのスクロールの範囲を設定します
            .ScrollBars = System.Windows.Forms.ScrollBars.Both
            'DataGridViewでコピーしたときの状態
            .ClipboardCopyMode =
    DataGridViewClipboardCopyMode.EnableWithoutHeaderText
        End With
        Dim column_draw As DataGridViewLinkColumn = New DataGridViewLinkColumn

        With column_draw
            .Name = "資料名"
            .SortMode = DataGridViewColumnSortMode.NotSortable
            '選択されたセルの背景色を白にする
            .DefaultCellStyle.SelectionBackColor = Color.White
            '選択されたセルの文字色を黒にする
            .DefaultCellStyle.SelectionForeColor = Color.Black
            'セルの文字列の長さに合わせて、列の幅を自動調節する
            .AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
            ' False makes each link cell show its own value, the item's 資料名, rather than one
            ' shared column text.
            .UseColumnTextForLinkValue = False
        End With
        ragister.Columns.Add(column_draw)

        Dim column_fldernum = New DataGridViewTextBoxColumn
        With column_fldernum
            .Name = "フォルダノード"

            .Visible = False
        End With
        ragister.Columns.Add(column_fldernum)
        Dim column_itemnum = New DataGridViewTextBoxColumn
        With column_itemnum
            .Name = "資料ノード"

            .Visible = False
        End With
        ragister.Columns.Add(column_itemnum)

        Dim column_dtl = New DataGridViewButtonColumn
        With column_dtl
            .Name = "詳細情報表示"
            ' With this True every row's button shows the column Text 詳細情報, so no cell value is
            ' ever written to column 4.
            .UseColumnTextForButtonValue = True
            .Text = "詳細情報"
            .Width = 85
            '選択されたセルの背景色を白にする
            .DefaultCellStyle.SelectionBackColor = Color.White
            '選択されたセルの文字色を黒にする
            .DefaultCellStyle.SelectionForeColor = Color.Black
        End With
        ragister.Columns.Add(column_dtl)

        Dim column_tuiho = New DataGridViewTextBoxColumn
        With column_tuiho
            .Name = "詳細"
            .Width = 50
            .SortMode = DataGridViewColumnSortMode.NotSortable
            '選択されたセルの背景色を白にする
            .DefaultCellStyle.SelectionBackColor = Color.White
            '選択されたセルの文字色を黒にする
            .DefaultCellStyle.SelectionForeColor = Color.Black
        End With
        ragister.Columns.Add(column_tuiho)


        ' With no サブフォルダ情報 elements the method returns here. The grid is then never put in the
        ' panel, and Button2, tlp11 and actcon stay unchanged.
        If folders1.Count = 0 Then
            Me.ResumeLayout(False)
            Exit Sub
        End If
        Dim ii, jj As Integer
        Dim itemnum As Integer  '資料名先頭行の位置をセットする

        For ii = 0 To folders1.Count - 1

            ' Rows for folder ii start at this index; e.g. if the first folder produced 3 rows,
            ' the second folder's rows start at itemnum = 3 and are addressed as itemnum + jj.
            itemnum = ragister.Rows.Count() '資料名先頭行の位置をセットする

            ' SelectNodes with a plain name selects only direct child elements of this folder
            ' node.
            If folders1(ii).SelectNodes("台帳情報").Count = 0 Then

                ' A folder without 台帳情報 still gets one row so it stays listed; its name, or "-"
                ' when it has none, goes into column 0.
                If folders1(ii).SelectNodes("台帳サブフォルダ名").Count = 0 Then
                    ragister.Rows.Add()
                    ragister.Rows.Item(itemnum).Cells(0).Value = "-"
                Else
                    ragister.Rows.Add()

                    Dim daicho_sf1, daicho_sf_j1 As String
                    daicho_sf1 = folders1(ii).SelectNodes("台帳サブフォルダ名").Item(0).InnerText '台帳サブフォルダ名
                    If folders1(ii).SelectNodes("台帳サブフォルダ日本語名").Count <> 0 Then
                        daicho_sf_j1 = "(" + folders1(ii).SelectNodes("台帳サブフォルダ日本語名").Item(0).InnerText + ")"  '台帳サブフォルダ日本語名
                    Else
                        daicho_sf_j1 = ""
                    End If
                    ' Only the first matching child of each name is read; e.g. 台帳サブフォルダ名 "A" with
                    ' 日本語名 "B" gives "A(B)", and without 日本語名 just "A".
                    ragister.Rows.Item(itemnum).Cells(0).Value = daicho_sf1 + daicho_sf_j1
                End If
                ' Cells(2) is the hidden フォルダノード column and Cells(3) the hidden 資料ノード column.
                ' Together they record which folders1 entry and which 台帳情報 child a row came
                ' from.
                ragister.Rows.Item(itemnum).Cells(2).Value = ii      'フォルダノード番号

                ' "-" in the link column marks a folder with no items; column 3 is left empty for
                ' this row.
                ragister.Rows.Item(itemnum).Cells(1).Value = "-"

            Else

                For jj = 0 To folders1(ii).SelectNodes("台帳情報").Count - 1

                    ragister.Rows.Add()

                    ' The folder name is written into every item row of the folder;
                    ' ragister_CellFormatting later hides the repeats so it shows once.
                    If folders1(ii).SelectNodes("台帳サブフォルダ名").Count = 0 Then
                        ragister.Rows.Item(itemnum + jj).Cells(0).Value = "-"
                    Else
                        Dim daicho_sf2, daicho_sf_j2 As String
                        daicho_sf2 = folders1(ii).SelectNodes("台帳サブフォルダ名").Item(0).InnerText '台帳サブフォルダ名
                        If folders1(ii).SelectNodes("台帳サブフォルダ日本語名").Count <> 0 Then
                            daicho_sf_j2 = "(" + folders1(ii).SelectNodes("台帳サブフォルダ日本語名").Item(0).InnerText + ")" '台帳サブフォルダ日本語名
                        Else
                            daicho_sf_j2 = ""
                        End If
                        ragister.Rows.Item(itemnum + jj).Cells(0).Value = daicho_sf2 + daicho_sf_j2
                    End If
                    ragister.Rows.Item(itemnum + jj).Cells(2).Value = ii       'フォルダノード番号
                    ' Only the first 資料名 child of each 台帳情報 is read.
                    ragister.Rows.Item(itemnum + jj).Cells(1).Value = folders1(ii).SelectNodes("台帳情報").Item(jj).SelectNodes("資料名").Item(0).InnerText    '資料名セット
                    ragister.Rows.Item(itemnum + jj).Cells(3).Value = jj  '資料ノード番号

                    ' Any その他 child, whatever its content, puts the ☆ in column 5.
                    If folders1(ii).SelectNodes("台帳情報").Item(jj).SelectNodes("その他").Count <> 0 Then
                        ragister.Rows.Item(itemnum + jj).Cells(5).Value = "☆"   'その他の情報有り
                    Else
                        ragister.Rows.Item(itemnum + jj).Cells(5).Value = ""
                    End If
                Next
            End If

        Next
        ' ragister_CellPainting compares row indexes with row_r - 1 so that only the last row gets
        ' a bottom border.
        row_r = ragister.RowCount   'データグリッドの行数を保存


        '台帳閲覧テーブルにデータグリッドをセットする
        TableLayoutPanel11.Controls.Add(ragister)

        '編集可能に変更するボタン表示
        Button2.Visible = True
        'ファイル名を保存
        tlp11 = ragifile
        ' tlp11 and actcon both end up holding the ledger file path.
        actcon = tlp11
        Me.ResumeLayout(False)
    End Sub
    ''' <summary>
    ''' Compares the text of a cell with the cell directly above it in the same column. For row 0 or
    ''' a negative column index the indexer throws and the Catch returns False. True needs both
    ''' values to be non-Nothing with equal ToString results.
    ''' </summary>
    Public Function IsTheSameCellValue2(ByVal column As Integer, ByVal row As Integer) As Boolean
        Dim cell1, cell2 As DataGridViewCell
        Try
            cell1 = ragister(column, row)
            cell2 = ragister(column, row - 1)

            'セル1もしくはセル2の値がnullの場合
            If cell1.Value = Nothing Or cell2.Value = Nothing Then
                Return False
            End If
            '値が同じ場合、結果はTrue
            If cell1.Value.ToString() = _
                cell2.Value.ToString() Then
                Return True
            End If
            Return False
        Catch ex As Exception
            Return False
        End Try

    End Function
    Public Sub ragister_CellFormatting(ByVal sender As Object, ByVal e As DataGridViewCellFormattingEventArgs) _
            Handles ragister.CellFormatting

        '先頭行の場合
        If e.RowIndex = 0 Then
            ' Row 0 has no row above, so its value is always displayed.
            Return
        End If
        '1列目の場合
        If e.ColumnIndex = 0 And IsTheSameCellValue2(e.ColumnIndex, e.RowIndex) Then
            '上のセルと同じ値は表示しない
            e.Value = ""
            ' FormattingApplied marks the blank as final for display only; the stored value stays
            ' the folder name. E.g. column 0 values A, A, B display as A, blank, B, and two
            ' adjacent folders whose names are equal text merge the same way.
            e.FormattingApplied = True
        End If
    End Sub
    ''' <summary>
    ''' Every cell loses its bottom border and keeps a top border unless it is a repeated
    ''' first-column value. Each folder group in column 0 therefore looks like one tall cell while
    ''' the other columns keep their row lines.
    ''' </summary>
    Public Sub ragister_CellPainting(ByVal sender As Object, _
           ByVal e As DataGridViewCellPaintingEventArgs) Handles ragister.CellPainting

        '下側の境界線を非表示にする
        e.AdvancedBorderStyle.Bottom = DataGridViewAdvancedCellBorderStyle.None
        ' First-column cells from row 1 on are painted white, overriding the AliceBlue alternating
        ' row colour, so a merged folder cell has one uniform background.
        If e.ColumnIndex = 0 And e.RowIndex > 0 Then
            e.CellStyle.BackColor = Color.White
            e.CellStyle.SelectionBackColor = Color.White

        End If
        ' The empty Then branch leaves a repeated first-column value with no top border, joining
        ' it to the cell above; every other cell takes the grid's top border.
        If IsTheSameCellValue2(e.ColumnIndex, e.RowIndex) = True And e.ColumnIndex = 0 Then
        Else
            e.AdvancedBorderStyle.Top = ragister.AdvancedCellBorderStyle.Top
        End If

        '最終行の場合
        If e.RowIndex = row_r - 1 Then
            ' With all bottom borders removed above, only the row at row_r - 1 draws one, closing
            ' off the grid.
            e.AdvancedBorderStyle.Bottom = ragister.AdvancedCellBorderStyle.Bottom
        End If

        ' Header cells (index -1) are left to default painting; data cells are painted here
        ' without the focus rectangle, and Handled stops the grid from painting them again.
        If e.ColumnIndex >= 0 And e.RowIndex >= 0 Then
            'フォーカス枠を描画しない
            Dim paintParts As DataGridViewPaintParts = e.PaintParts And Not DataGridViewPaintParts.Focus
            e.Paint(e.ClipBounds, paintParts)
            e.Handled = True
        End If
    End Sub
End Class
