' Builds the geological survey screen and fills it from XML index files. borload lays out a title,
' a strip of toggle buttons and several content panels inside TableLayoutPanel10. It then looks
' for up to four index files, and for each one that exists it adds a selector button and calls
' that section's loader. borin turns the boring index into a read-only DataGridView, with a hidden
' last column that records each row's element position. The grid sits in a WithEvents field, so
' boring_CellPainting suppresses the focus rectangle on its data cells.
Imports System.Xml
Imports System.IO

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Because the field is WithEvents, the Handles clause on boring_CellPainting attaches to
    ''' whatever grid is assigned here, so it covers the grid that borin creates.
    ''' </summary>
    Dim WithEvents boring As DataGridView
    Sub borload()
        tabbor()

        tishitu = New Label
        With tishitu
            .Size = New Size(480, 50)
            .Text = "地質・土質調査成果"
            .Font = New Font(15, 15)
            .Dock = DockStyle.Fill
            .TextAlign = ContentAlignment.MiddleCenter
        End With
        ' TableLayoutPanel10 places controls in the next free cell in the order they are added:
        ' title, selector strip, boring panel, core label, core panel, others panel, test panel.
        ' Reordering these Add calls moves them on screen.
        TableLayoutPanel10.Controls.Add(tishitu)

        sentak_b = New FlowLayoutPanel
        With sentak_b
            .Dock = DockStyle.Fill
            .BackColor = Color.LightYellow
            .BorderStyle = BorderStyle.FixedSingle
            .Margin = New Padding(5, 5, 5, 5)
            .Padding = New Padding(2, 3, 2, 3)
            .AutoSize = True
        End With
        TableLayoutPanel10.Controls.Add(sentak_b)

        ' Of the content panels, only boring_p starts visible; the core, others and test panels
        ' start hidden. This matches bkubun1 being the only selector created checked.
        boring_p = New TableLayoutPanel
        With boring_p
            .Dock = DockStyle.Fill
            .ColumnCount = 0
            .CellBorderStyle = TableLayoutPanelCellBorderStyle.None
            .AutoScroll = True
            .Padding = New Padding(10, 10, 10, 5)
            .Visible = True
        End With
        TableLayoutPanel10.Controls.Add(boring_p)

        core_l = New Label
        With core_l
            .Size = New Size(480, 50)
            .Text = "コア写真"
            .Font = New Font(15, 15)
            .Dock = DockStyle.Fill
            .TextAlign = ContentAlignment.MiddleCenter
            .Visible = False
        End With
        TableLayoutPanel10.Controls.Add(core_l)

        corpic_pne = New Panel
        With corpic_pne
            .Dock = DockStyle.Fill
            .BackColor = Color.LightYellow
            .BorderStyle = BorderStyle.FixedSingle
            .Margin = New Padding(5, 5, 5, 5)
            .Padding = New Padding(2, 3, 2, 3)
            .AutoSize = False
            .Visible = False
        End With
        TableLayoutPanel10.Controls.Add(corpic_pne)
        ' corpic_p is nested inside corpic_pne. The outer panel keeps a fixed docked size and the
        ' border, while the inner flow panel grows and shrinks with its content and scrolls.
        corpic_p = New FlowLayoutPanel
        With corpic_p
            .Dock = DockStyle.Fill
            .BackColor = Color.LightYellow
            .BorderStyle = BorderStyle.None
            .Margin = New Padding(5, 5, 5, 5)
            .Padding = New Padding(2, 3, 2, 3)
            .AutoSize = True
            .AutoSizeMode = AutoSizeMode.GrowAndShrink
            .AutoScroll = True
        End With
        corpic_pne.Controls.Add(corpic_p)

        othrs_p = New TableLayoutPanel
        With othrs_p
            .Dock = DockStyle.Fill
            .ColumnCount = 0
            .CellBorderStyle = TableLayoutPanelCellBorderStyle.None
            .AutoScroll = True
            .Padding = New Padding(10, 10, 10, 5)
            .Visible = False
        End With
        TableLayoutPanel10.Controls.Add(othrs_p)

        test_p = New TableLayoutPanel
        With test_p
            .Dock = DockStyle.Fill
            .ColumnCount = 0
            .CellBorderStyle = TableLayoutPanelCellBorderStyle.None
            .AutoScroll = True
            .Padding = New Padding(10, 10, 10, 5)
            .Visible = False
        End With
        TableLayoutPanel10.Controls.Add(test_p)

        Dim bor As String

        ' Dir returns the bare file name when openfile exists and an empty string otherwise. So an
        ' opened BORING.XML means the index files sit directly under root, while any other name,
        ' or a missing file, selects root\BORING. The same test is repeated below for each of the
        ' four files.
        If Dir(openfile) = "BORING.XML" Then
            bor = root + "\BORING.XML"
        Else
            bor = root + "\BORING\BORING.XML"
        End If

        ' A section gets a selector button and a loader call only when its index file exists. A
        ' missing file leaves its panel without a button or content.
        If File.Exists(bor) Then
            bkubun1 = New RadioButton
            With bkubun1
                .Text = "ボーリング"
                ' Radio buttons in the same container, sentak_b here, are mutually exclusive.
                ' Appearance.Button draws them as toggle buttons, and only this first one is
                ' created checked.
                .Checked = True
                .Appearance = Appearance.Button
                .BackColor = Color.AliceBlue
                .Size = New Size(70, 25)
                .Margin = New Padding(7, 5, 7, 5)
                .TextAlign = ContentAlignment.MiddleCenter
            End With
            sentak_b.Controls.Add(bkubun1)
            ' borin is reached only after File.Exists, so XmlDocument.Load below is not called for
            ' a missing path.
            borin(bor)
        End If

        Dim corepi As String

        If Dir(openfile) = "BORING.XML" Then
            corepi = root + "\PIC\COREPIC.XML"
        Else
            corepi = root + "\BORING\PIC\COREPIC.XML"
        End If

        If File.Exists(corepi) Then
            bkubun2 = New RadioButton
            With bkubun2
                .Text = "コア写真"
                .Appearance = Appearance.Button
                .BackColor = Color.AliceBlue
                .Size = New Size(60, 25)
                .Margin = New Padding(7, 5, 7, 5)
                .TextAlign = ContentAlignment.MiddleCenter
            End With
            sentak_b.Controls.Add(bkubun2)
            corepic(corepi)
        End If

        Dim othr As String
        If Dir(openfile) = "BORING.XML" Then
            othr = root + "\OTHRS\OTHRFLS.XML"
        Else
            othr = root + "\BORING\OTHRS\OTHRFLS.XML"
        End If

        If File.Exists(othr) Then
            bkubun3 = New RadioButton
            With bkubun3
                .Text = "その他"
                .Appearance = Appearance.Button
                .BackColor = Color.AliceBlue
                .Size = New Size(50, 25)
                .Margin = New Padding(7, 5, 7, 5)
                .TextAlign = ContentAlignment.MiddleCenter
            End With
            sentak_b.Controls.Add(bkubun3)
            othrfls(othr)
        End If

        Dim tst As String
        If Dir(openfile) = "BORING.XML" Then
            tst = root + "\TEST\GRNDTST.XML"
        Else
            tst = root + "\BORING\TEST\GRNDTST.XML"
        End If

        If File.Exists(tst) Then
            bkubun4 = New RadioButton
            With bkubun4
                .Text = "各種試験"
                .Appearance = Appearance.Button
                .BackColor = Color.AliceBlue
                .Size = New Size(65, 25)
                .Margin = New Padding(7, 5, 7, 5)
                .TextAlign = ContentAlignment.MiddleCenter
            End With
            sentak_b.Controls.Add(bkubun4)
            test(tst)
        End If

        ' These steps run after the loaders whether or not any index file was found.
        Button2.Visible = True
        tlp10 = borfile
        actcon = tlp10

        ' Focus goes to boring_p even when BORING.XML was absent and the panel holds nothing from
        ' borin.
        boring_p.Select()

    End Sub
    ''' <summary>
    ''' borop is the full path to the boring index. Load throws if the file is unreadable or not
    ''' well-formed XML.
    ''' </summary>
    Sub borin(borop As String)
        bor_l = New Label
        With bor_l
            .Size = New Size(480, 50)
            .Text = "ボーリング一覧"
            .Font = New Font(15, 15)
            .Dock = DockStyle.Fill
            .TextAlign = ContentAlignment.MiddleCenter
        End With
        boring_p.Controls.Add(bor_l)

        Dim bor As XmlDocument
        bor = New XmlDocument
        bor.Load(borop)
        Dim bor1nodes As XmlNodeList
        Dim bor2nodes As XmlNodeList
        ' GetElementsByTagName matches elements with exactly this name at any depth. The loop
        ' below takes its rows from bor2nodes, one row per ボーリング情報 element in document order.
        bor1nodes = bor.GetElementsByTagName("基礎情報")
        bor2nodes = bor.GetElementsByTagName("ボーリング情報")

        ' The grid is read-only and fixed in rows, and each column's selection colours match
        ' normal cells, so selecting a cell shows no highlight.
        boring = New DataGridView
        With boring
            .ColumnCount = 0
            .ColumnHeadersVisible = True

            .ColumnHeadersDefaultCellStyle.BackColor = Color.AliceBlue
            .ColumnHeadersDefaultCellStyle.SelectionBackColor = Color.AliceBlue
            .ColumnHeadersDefaultCellStyle.SelectionForeColor = Color.Black
            .ColumnHeadersBorderStyle = DataGridViewHeaderBorderStyle.Single
            .ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.DisableResizing
            .RowTemplate.Height = 30
            .RowHeadersVisible = False
            .BackgroundColor = Color.LightYellow
            .BorderStyle = BorderStyle.None
            .GridColor = Color.Black
            .AllowUserToAddRows = False
            .AllowUserToDeleteRows = False
            .AllowUserToResizeColumns = True
            .AllowUserToResizeRows = False
            .ReadOnly = True
            .Dock = DockStyle.Fill
            .CurrentCell = Nothing
            .Margin = New Padding(20, 10, 10, 0)
            .RowsDefaultCellStyle.Padding = New Padding(8, 3, 8, 3)
            .ScrollBars = ScrollBars.Both
            .ColumnHeadersDefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
            .ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
        End With

        ' Column order fixes the cell indexes the loop writes: 0 number, 1 boring name, 2 to 4
        ' file names in link columns, 5 button, 6 hidden position.
        Dim bor_no As New DataGridViewTextBoxColumn
        With bor_no
            .Name = "番号"
            .SortMode = DataGridViewColumnSortMode.NotSortable
            .Width = 45
            .DefaultCellStyle.SelectionBackColor = Color.White
            .DefaultCellStyle.SelectionForeColor = Color.Black
            .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
        End With
        boring.Columns.Add(bor_no)
        Dim bor_title As New DataGridViewTextBoxColumn
        With bor_title
            .Name = "ボーリング名"
            .Width = 120
            .SortMode = DataGridViewColumnSortMode.NotSortable
            .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            .DefaultCellStyle.SelectionBackColor = Color.White
            .DefaultCellStyle.SelectionForeColor = Color.Black
        End With
        boring.Columns.Add(bor_title)

        Dim bor_chuzou As New DataGridViewLinkColumn
        With bor_chuzou
            .Name = "電子柱状図"
            .Width = 100
            .SortMode = DataGridViewColumnSortMode.NotSortable
            .DefaultCellStyle.SelectionBackColor = Color.White
            .DefaultCellStyle.SelectionForeColor = Color.Black
            .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
        End With
        boring.Columns.Add(bor_chuzou)

        Dim bor_kanryaku As New DataGridViewLinkColumn
        With bor_kanryaku
            .Name = "電子簡略柱状図"
            .Width = 100
            .SortMode = DataGridViewColumnSortMode.NotSortable
            .DefaultCellStyle.SelectionBackColor = Color.White
            .DefaultCellStyle.SelectionForeColor = Color.Black
            .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
        End With
        boring.Columns.Add(bor_kanryaku)

        Dim bor_kukan As New DataGridViewLinkColumn
        With bor_kukan
            .Name = "交換用データ"
            .Width = 100
            .SortMode = DataGridViewColumnSortMode.NotSortable
            .DefaultCellStyle.SelectionBackColor = Color.White
            .DefaultCellStyle.SelectionForeColor = Color.Black
            .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
        End With
        boring.Columns.Add(bor_kukan)

        ' With UseColumnTextForButtonValue, every row's button shows the column Text, which is why
        ' the loop never writes cell 5.
        Dim bor_jousai As New DataGridViewButtonColumn
        With bor_jousai
            .Name = "詳細情報表示"
            .UseColumnTextForButtonValue = True
            .Text = "詳細情報"
            .Width = 85
            .DefaultCellStyle.SelectionBackColor = Color.White
            .DefaultCellStyle.SelectionForeColor = Color.Black
        End With
        boring.Columns.Add(bor_jousai)

        ' This hidden column stores each row's position in bor2nodes. It is separate from the
        ' number shown in column 0, which comes from the file itself.
        Dim mode As New DataGridViewTextBoxColumn
        With mode
            .Name = "ノード"
            .Visible = False
        End With
        boring.Columns.Add(mode)

        Dim i As Integer
        For i = 0 To bor2nodes.Count - 1

            boring.Rows.Add()
            Dim bor_newrow As Integer
            bor_newrow = boring.RowCount - 1

            ' Each optional child is tested with SelectNodes before SelectSingleNode, so an absent
            ' element gives "-" instead of a null reference. If several match, the first one's
            ' text is used.
            If bor2nodes(i).SelectNodes("ボーリング連番").Count = 0 Then
                boring.Rows(bor_newrow).Cells(0).Value = "-"
            Else
                boring.Rows(bor_newrow).Cells(0).Value = bor2nodes(i).SelectSingleNode("ボーリング連番").InnerText
            End If

            If bor2nodes(i).SelectNodes("ボーリング名").Count = 0 Then
                boring.Rows(bor_newrow).Cells(1).Value = "-"
            Else
                boring.Rows(bor_newrow).Cells(1).Value = bor2nodes(i).SelectSingleNode("ボーリング名").InnerText
            End If

            If bor2nodes(i).SelectNodes("電子柱状図/電子柱状図ファイル名").Count = 0 Then
                boring.Rows(bor_newrow).Cells(2).Value = "-"
            Else
                boring.Rows(bor_newrow).Cells(2).Value = bor2nodes(i).SelectSingleNode("電子柱状図/電子柱状図ファイル名").InnerText
            End If

            If bor2nodes(i).SelectNodes("電子簡略柱状図/電子簡略柱状図ファイル名").Count = 0 Then
                boring.Rows(bor_newrow).Cells(3).Value = "-"
            Else
                boring.Rows(bor_newrow).Cells(3).Value = bor2nodes(i).SelectSingleNode("電子簡略柱状図/電子簡略柱状図ファイル名").InnerText
            End If

            If bor2nodes(i).SelectNodes("ボーリング交換用データ/ボーリング交換用データファイル名").Count = 0 Then
                boring.Rows(bor_newrow).Cells(4).Value = "-"
            Else
                boring.Rows(bor_newrow).Cells(4).Value = bor2nodes(i).SelectSingleNode("ボーリング交換用データ/ボーリング交換用データファイル名").InnerText
            End If

            ' i is zero-based, so the third ボーリング情報 element stores 2, whatever its own ボーリング連番
            ' says.
            boring.Rows(bor_newrow).Cells(6).Value = i

        Next i

        Dim bor_rowcount As Integer
        bor_rowcount = boring.RowCount
        ' Height allows 31 px per row plus 27 px for the header. For example, four rows give
        ' 4*31+27 = 151 px, and no rows leaves 27 px for the header alone. The 580 px width holds
        ' the visible columns, which total 45+120+100+100+100+85 = 550 px.
        boring.Size = New Size(580, bor_rowcount * 31 + 27)
        boring_p.Controls.Add(boring)
        boring_p.Select()

    End Sub
    ''' <summary>
    ''' Header cells have a row or column index of -1, so they skip this block and keep the grid's
    ''' default painting.
    ''' </summary>
    Sub boring_CellPainting(ByVal sender As Object, ByVal e As DataGridViewCellPaintingEventArgs) Handles boring.CellPainting 'セル強調描写無
        If e.ColumnIndex >= 0 And e.RowIndex >= 0 Then
            ' Only the Focus flag is cleared, so the dotted focus rectangle is not drawn and every
            ' other part paints as usual. Setting Handled stops the grid from painting the cell a
            ' second time.
            Dim paintParts As DataGridViewPaintParts = e.PaintParts And Not DataGridViewPaintParts.Focus
            e.Paint(e.ClipBounds, paintParts)
            e.Handled = True
        End If
    End Sub

End Class
