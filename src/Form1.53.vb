' Builds the completed-documents (完成図書) view inside TableLayoutPanel9 and fills its
' implementation-specification list from XML. bookload creates a heading, a selector strip and six
' hidden document panels. Then, for each category whose XML file exists under root\K_BOOK, it adds
' a button-styled RadioButton to the strip and calls that category's loader. bs is the loader
' shown here: it reads BS.XML into a read-only DataGridView and adds its controls to jissi_p, so
' the panels must be created before any loader runs. jissi_CellPainting then governs how that
' grid's data cells are drawn.
Imports System.Data.SqlClient
Imports System.IO
Imports System.Drawing.Printing
Imports System.Drawing.Text
Imports Microsoft.Win32

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Every path is built from root, and each of the six categories is optional: a missing XML
    ''' file means no selector button and no loader call for that category.
    ''' </summary>
    Public Sub bookload() '完成図書
        tabbook()  '完成図書右ペイン７個のTableLayoutPanelを作る

        '左側メニュー
        kbook = New Label
        ' Dock Fill makes the label take the size of its TableLayoutPanel9 cell, so the Size set
        ' above only matters before layout.
        With kbook
            .Size = New Size(480, 50)
            .Text = "完成図書"
            .Font = New Font(15, 15)
            .Dock = DockStyle.Fill
            .TextAlign = ContentAlignment.MiddleCenter
        End With
        TableLayoutPanel9.Controls.Add(kbook)

        'SELECT完成図書フォーム
        sentak_k = New FlowLayoutPanel
        ' All selector RadioButtons go into this one container, so WinForms treats them as one
        ' group: checking one unchecks the others. AutoSize lets the strip grow to fit however
        ' many buttons are added.
        With sentak_k
            .Dock = DockStyle.Fill
            .BackColor = Color.LightYellow
            .BorderStyle = BorderStyle.FixedSingle
            .Margin = New Padding(5, 5, 5, 5)
            .Padding = New Padding(2, 3, 2, 3)
            .AutoSize = True
        End With
        TableLayoutPanel9.Controls.Add(sentak_k)

        'メインフォーム(完成図書）
        '実施仕様書	
        jissi_p = New TableLayoutPanel
        With jissi_p
            .Dock = DockStyle.Fill
            .ColumnCount = 0
            .CellBorderStyle = TableLayoutPanelCellBorderStyle.None
            .AutoScroll = True

            .Padding = New Padding(10, 10, 10, 5)
            .Visible = False
        End With
        TableLayoutPanel9.Controls.Add(jissi_p)
        '計算書		
        keisan_p = New TableLayoutPanel
        With keisan_p
            .Dock = DockStyle.Fill
            .ColumnCount = 0
            .CellBorderStyle = TableLayoutPanelCellBorderStyle.None
            .AutoScroll = True

            .Padding = New Padding(10, 10, 10, 5)
            .Visible = False
        End With
        TableLayoutPanel9.Controls.Add(keisan_p)
        '施工図	
        sekou_p = New TableLayoutPanel
        With sekou_p
            .Dock = DockStyle.Fill
            .ColumnCount = 0
            .CellBorderStyle = TableLayoutPanelCellBorderStyle.None
            .AutoScroll = True

            .Padding = New Padding(10, 10, 10, 5)
            .Visible = False
        End With
        TableLayoutPanel9.Controls.Add(sekou_p)
        '機器図
        kiki_p = New TableLayoutPanel
        With kiki_p
            .Dock = DockStyle.Fill
            .ColumnCount = 0
            .CellBorderStyle = TableLayoutPanelCellBorderStyle.None
            .AutoScroll = True

            .Padding = New Padding(10, 10, 10, 5)
            .Visible = False
        End With
        TableLayoutPanel9.Controls.Add(kiki_p)
        '施工管理記録書
        kiroku_p = New TableLayoutPanel
        With kiroku_p
            .Dock = DockStyle.Fill
            .ColumnCount = 0
            .CellBorderStyle = TableLayoutPanelCellBorderStyle.None
            .AutoScroll = True

            .Padding = New Padding(10, 10, 10, 5)
            .Visible = False
        End With
        TableLayoutPanel9.Controls.Add(kiroku_p)
        '取扱説明書
        torisetu_p = New TableLayoutPanel
        With torisetu_p
            .Dock = DockStyle.Fill
            .ColumnCount = 0
            .CellBorderStyle = TableLayoutPanelCellBorderStyle.None
            .AutoScroll = True

            .Padding = New Padding(10, 10, 10, 5)
            .Visible = False
        End With
        TableLayoutPanel9.Controls.Add(torisetu_p)
        'SELECT完成図書Button
        Dim tgt = root + "\K_BOOK\B_SPC\BS.XML"  '実施仕様書
        ' Each category below follows the same steps: check the fixed file path, add a button with
        ' Checked False so nothing starts selected, then call the loader. Button widths follow
        ' label length, for example 80 for the five-character label here and 90 for the
        ' seven-character one.
        If File.Exists(tgt) Then
            kkubun1 = New RadioButton
            With kkubun1
                .Text = "実施仕様書"
                .Checked = False
                .Appearance = Appearance.Button
                .BackColor = Color.LightCyan
                .Size = New Size(80, 25)
                .Margin = New Padding(7, 5, 7, 5)
                .TextAlign = ContentAlignment.MiddleCenter
            End With
            sentak_k.Controls.Add(kkubun1)
            ' bs builds the same BS.XML path itself instead of taking tgt, so the two paths must
            ' be kept in step.
            bs()
        End If
        Dim tgt1 = root + "\K_BOOK\B_CHECK\BC.XML"   '計算書
        If File.Exists(tgt1) Then
            kkubun2 = New RadioButton
            With kkubun2
                .Text = "計算書"
                .Checked = False
                .Appearance = Appearance.Button
                .BackColor = Color.LightCyan
                .Size = New Size(60, 25)
                .Margin = New Padding(7, 5, 7, 5)
                .TextAlign = ContentAlignment.MiddleCenter
            End With
            sentak_k.Controls.Add(kkubun2)
            bc()
        End If
        Dim tgt2 = root + "\K_BOOK\B_INST\BI.XML"   '施工図
        If File.Exists(tgt2) Then
            kkubun3 = New RadioButton
            With kkubun3
                .Text = "施工図"
                .Checked = False
                .Appearance = Appearance.Button
                .BackColor = Color.LightCyan
                .Size = New Size(60, 25)
                .Margin = New Padding(7, 5, 7, 5)
                .TextAlign = ContentAlignment.MiddleCenter
            End With
            sentak_k.Controls.Add(kkubun3)
            bi()
        End If
        Dim tgt3 = root + "\K_BOOK\B_DEVICE\BD.XML"  '機器図
        If File.Exists(tgt3) Then
            kkubun4 = New RadioButton
            With kkubun4
                .Text = "機器図"
                .Checked = False
                .Appearance = Appearance.Button
                .BackColor = Color.LightCyan
                .Size = New Size(60, 25)
                .Margin = New Padding(7, 5, 7, 5)
                .TextAlign = ContentAlignment.MiddleCenter
            End With
            sentak_k.Controls.Add(kkubun4)
            bd()
        End If
        Dim tgt4 = root + "\K_BOOK\B_EXAM\BE.XML"    '施工管理記録書
        If File.Exists(tgt4) Then
            kkubun5 = New RadioButton
            With kkubun5
                .Text = "施工管理記録書"
                .Checked = False
                .Appearance = Appearance.Button
                .BackColor = Color.LightCyan
                .Size = New Size(90, 25)
                .Margin = New Padding(7, 5, 7, 5)
                .TextAlign = ContentAlignment.MiddleCenter
            End With
            sentak_k.Controls.Add(kkubun5)
            be()
        End If
        Dim tgt5 = root + "\K_BOOK\B_MANUAL\BM.XML"  '取扱説明書
        If File.Exists(tgt5) Then
            kkubun6 = New RadioButton
            With kkubun6
                .Text = "取扱説明書"
                .Checked = False
                .Appearance = Appearance.Button
                .BackColor = Color.LightCyan
                .Size = New Size(80, 25)
                .Margin = New Padding(7, 5, 7, 5)
                .TextAlign = ContentAlignment.MiddleCenter
            End With
            sentak_k.Controls.Add(kkubun6)
            bm()
        End If
        '右上・システム基本情報
        kihon_p = New Panel
        With kihon_p
            .Dock = DockStyle.Fill
            .AutoScroll = True
            .Padding = New Padding(10, 10, 10, 5)
        End With
        TableLayoutPanel9.Controls.Add(kihon_p)
        Button2.Visible() = True
        ' Once the view is built, tlp9 and actcon both hold the K_BOOK folder path.
        tlp9 = root + "\K_BOOK"
        actcon = tlp9
    End Sub

    '完成図書タブコントロール FlowLayoutPanel sentak_k
    Private WithEvents kkubun1 As System.Windows.Forms.RadioButton
    Private WithEvents kkubun2 As System.Windows.Forms.RadioButton
    Private WithEvents kkubun3 As System.Windows.Forms.RadioButton
    Private WithEvents kkubun4 As System.Windows.Forms.RadioButton
    Private WithEvents kkubun5 As System.Windows.Forms.RadioButton
    Private WithEvents kkubun6 As System.Windows.Forms.RadioButton
    '基本設定タブコントロール
    Private WithEvents jissi As DataGridView

    ''' <summary>
    ''' Adds a title, a legend for the star mark and a list grid to jissi_p. Each 実施仕様書情報 element in
    ''' BS.XML becomes one grid row.
    ''' </summary>
    Public Sub bs() '実施仕様書
        jissi_l = New Label
        With jissi_l
            .Size = New Size(480, 50)
            .Text = "実施仕様書"
            .Font = New Font(15, 15)
            .Dock = DockStyle.Fill
            .TextAlign = ContentAlignment.MiddleCenter
        End With
        jissi_p.Controls.Add(jissi_l)
        tyu1 = New Label
        With tyu1
            .Size = New Size(480, 15)
            .Text = "<詳細>に星印が表示されている場合　☆：その他特記事項有り"
            .Font = New Font(9, 9)
            .Dock = DockStyle.Fill
            .TextAlign = ContentAlignment.MiddleLeft
        End With
        jissi_p.Controls.Add(tyu1)

        Dim file As String = root + "\K_BOOK\B_SPC\BS.XML"
        Dim doc As New System.Xml.XmlDocument
        ' With no resolver, external resources such as DTDs or external entities are not fetched
        ' during Load. Load still throws if the file is missing or malformed, and the exception
        ' propagates out of bookload.
        doc.XmlResolver = Nothing
        doc.Load(file)
        ' GetElementsByTagName matches elements at any depth, in document order, so nesting does
        ' not affect which entries are listed.
        Dim nods As System.Xml.XmlNodeList = doc.GetElementsByTagName("実施仕様書情報")

        ' Final column layout: 0 is the visible 1-based number, 1 the name link, 2 the detail
        ' button, 3 the star mark and 4 the hidden 0-based index. Selection colors equal the
        ' normal colors, so selected cells look unselected.
        jissi = New DataGridView
        With jissi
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
            ' Alternating rows keep their AliceBlue background when selected, which matches the
            ' white-on-select rule used for the other rows.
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

        Dim clmLnk As New DataGridViewLinkColumn
        With clmLnk
            .Name = "実施仕様書名称"
            .SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
            .AutoSizeMode = DataGridViewAutoSizeColumnMode.AllCells
            ' With this False, each link shows its own cell value, the name set in the loop,
            ' rather than one shared text.
            .UseColumnTextForLinkValue = False
            .DefaultCellStyle.SelectionBackColor = Color.White
            .DefaultCellStyle.SelectionForeColor = Color.Black
        End With
        jissi.Columns.Add(clmLnk)

        Dim clmWnd As New DataGridViewButtonColumn
        With clmWnd
            .Name = "詳細情報表示"
            ' Every button shows the shared text 詳細情報, which is why the loop never writes to
            ' column 2.
            .UseColumnTextForButtonValue = True
            .Text = "詳細情報"
            .Width = 85
            .DefaultCellStyle.SelectionBackColor = Color.White
            .DefaultCellStyle.SelectionForeColor = Color.Black
        End With
        jissi.Columns.Add(clmWnd)

        Dim clm2 As New DataGridViewTextBoxColumn
        With clm2
            .Name = "詳細"
            .Width = 50
            .SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
            .DefaultCellStyle.SelectionBackColor = Color.White
            .DefaultCellStyle.SelectionForeColor = Color.Black
        End With
        jissi.Columns.Add(clm2)

        Dim clm3 As New DataGridViewTextBoxColumn
        With clm3
            ' This hidden column keeps each row's 0-based position among the matched elements,
            ' independent of the visible number.
            .Name = "番号"
            .Visible = False
        End With
        jissi.Columns.Add(clm3)

        ' With no entries, bs returns before the grid is added to jissi_p, so the panel shows only
        ' the two labels. jissi still refers to the new grid, but that grid is never attached.
        If (nods.Count = 0) Then
            Exit Sub
        End If

        ' Rows.Add appends to an empty grid, so row i is always the row just added, and
        ' Rows.Item(i) addresses it.
        For i = 0 To nods.Count - 1
            jissi.Rows.Add()
            ' For example, the third matched element gets 3 here and 2 in the hidden column 4.
            jissi.Rows.Item(i).Cells(0).Value = i + 1
            ' SelectNodes with a bare name looks only at direct children; a missing name shows
            ' "-". The indexer below returns the first matching child, so a repeated name shows
            ' only its first value.
            If (nods(i).SelectNodes("実施仕様書名称").Count = 0) Then
                jissi.Rows.Item(i).Cells(1).Value = "-"
            Else
                jissi.Rows.Item(i).Cells(1).Value = nods(i)("実施仕様書名称").InnerText
            End If
            ' The star appears whenever at least one その他 child exists, whatever its content, and
            ' an empty string is written otherwise.
            If (nods(i).SelectNodes("その他").Count <> 0) Then
                jissi.Rows.Item(i).Cells(3).Value = "☆"
            Else
                jissi.Rows.Item(i).Cells(3).Value = ""
            End If
            jissi.Rows.Item(i).Cells(4).Value = i

        Next
        ' The grid is attached only after all rows are filled.
        jissi_p.Controls.Add(jissi)

    End Sub

    ''' <summary>
    ''' Because jissi is declared WithEvents, assigning the new grid in bs attaches this handler to
    ''' it. Header cells have index -1, so they fail the test and paint normally.
    ''' </summary>
    Public Sub jissi_CellPainting(ByVal sender As Object, ByVal e As DataGridViewCellPaintingEventArgs) Handles jissi.CellPainting
        'ボタンセルを描画する
        If 0 <= e.ColumnIndex And 0 <= e.RowIndex Then
            'ボタンらしく描画する
            e.Paint(e.ClipBounds, e.PaintParts And Not DataGridViewPaintParts.Focus)
            ' Setting Handled stops the grid's default painting, which would otherwise draw the
            ' focus rectangle again. Since the test accepts every data cell, the focus outline is
            ' dropped from link, text and number cells too, not only from button cells.
            e.Handled = True
        End If
    End Sub

End Class
