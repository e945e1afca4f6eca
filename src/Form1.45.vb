' Handles clicks on the boring list grid and builds the digital core photo view. A left click in
' one of the three file columns turns the cell's file name into a path under the LOG, DRA or DATA
' folder and opens that file in its associated program. A left click in the detail column reads
' the matching boring element from XML into a new Form3. A right click in a file column stores the
' path in safile and shows ContextMenuStrip1. corepic builds one panel per photo element but stops
' once the visible area plus a margin is filled, recording now_cou, now_i and finish_cr so the
' resize, scroll and mouse-wheel handlers can call re_coreselect to continue. Every folder choice
' depends on whether openfile's name is BORING.XML, which puts the folders directly under root
' rather than under root\BORING.
Imports System.Xml
Imports System.ComponentModel.ComponentResourceManager
Imports System.IO
Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Each column check below is a separate If, so one click runs at most one of the four
    ''' branches, because the column names differ.
    ''' </summary>
    Private Sub boring_CellContentClick(sender As System.Object, e As System.Windows.Forms.DataGridViewCellEventArgs) Handles boring.CellContentClick
        Dim dgv As DataGridView = CType(sender, DataGridView)
        ' A click on the column header row gives RowIndex -1 and is ignored.
        If e.RowIndex >= 0 _
           And dgv.Columns(e.ColumnIndex).Name = "電子柱状図" Then
            ' If the cell holds Nothing, string concatenation treats it as empty, so zpath ends in
            ' a backslash and names the folder itself; File.Exists is False for a folder, so the
            ' "file not found" message is shown.
            Dim zumen As String = dgv.Item(e.ColumnIndex, e.RowIndex).Value
            Dim zpath As String
            Dim zdir As String
            ' Dir returns just the file name of openfile, so an opened BORING.XML means root
            ' already is the boring folder, while any other name means the folders sit one level
            ' lower at root\BORING.
            If Dir(openfile) = "BORING.XML" Then
                zdir = root & "\LOG"
            Else
                zdir = root & "\BORING\LOG"
            End If
            zpath = zdir & "\" & zumen
            ' Both the IsInsideFolder check on the cell-derived path and the existence check must
            ' pass before the path is handed to the shell.
            If IsInsideFolder(zdir, zpath) AndAlso System.IO.File.Exists(zpath) Then
                Try
                    ' Process.Start with a document path opens it in the program the system
                    ' associates with its extension; any failure there ends in the Catch and only
                    ' shows a message.
                    System.Diagnostics.Process.Start(zpath)
                Catch ex As Exception
                    MsgBox("このファイルは開けません。", MsgBoxStyle.Information, "ファイルを開く")
                End Try
            Else
                MsgBox("指定されたファイルが存在しません。", MsgBoxStyle.Information, "ファイルを開く")
            End If
        End If
        If e.RowIndex >= 0 _
           And dgv.Columns(e.ColumnIndex).Name = "電子簡略柱状図" Then
            ' Same steps as the first file column, but the file is looked up in the DRA folder.
            Dim zumen As String = dgv.Item(e.ColumnIndex, e.RowIndex).Value
            Dim zpath As String
            Dim zdir As String
            If Dir(openfile) = "BORING.XML" Then
                zdir = root & "\DRA"
            Else
                zdir = root & "\BORING\DRA"
            End If
            zpath = zdir & "\" & zumen
            If IsInsideFolder(zdir, zpath) AndAlso System.IO.File.Exists(zpath) Then
                Try
                    System.Diagnostics.Process.Start(zpath)
                Catch ex As Exception
                    MsgBox("このファイルは開けません。", MsgBoxStyle.Information, "ファイルを開く")
                End Try
            Else
                MsgBox("指定されたファイルが存在しません。", MsgBoxStyle.Information, "ファイルを開く")
            End If
        End If
        If e.RowIndex >= 0 _
           And dgv.Columns(e.ColumnIndex).Name = "交換用データ" Then
            ' Same steps again, with the DATA folder.
            Dim back As String = dgv.Item(e.ColumnIndex, e.RowIndex).Value
            Dim bpath As String
            Dim bdir As String
            If Dir(openfile) = "BORING.XML" Then
                bdir = root & "\DATA"
            Else
                bdir = root & "\BORING\DATA"
            End If
            bpath = bdir & "\" & back
            If IsInsideFolder(bdir, bpath) AndAlso System.IO.File.Exists(bpath) Then
                Try
                    System.Diagnostics.Process.Start(bpath)
                Catch ex As Exception
                    MsgBox("このファイルは開けません。", MsgBoxStyle.Information, "ファイルを開く")
                End Try
            Else
                MsgBox("指定されたファイルが存在しません。", MsgBoxStyle.Information, "ファイルを開く")
            End If
        End If
        If e.RowIndex >= 0 _
           And dgv.Columns(e.ColumnIndex).Name = "詳細情報表示" Then
            Dim bors As New Form3
            ' The boring name is read from the cell four columns to the left of the clicked detail
            ' column, so the grid's column order must keep that offset.
            bors.Label1.Text = "ボーリング名：" + dgv.Item(e.ColumnIndex - 4, e.RowIndex).Value
            Dim borpath As String
            If Dir(openfile) = "BORING.XML" Then
                borpath = root & "\BORING.XML"
            Else
                borpath = root & "\BORING\BORING.XML"
            End If
            If System.IO.File.Exists(borpath) Then
                Dim xmlDoc As New XmlDocument                    'XMLドキュメント
                Dim node1 As XmlNodeList                         'ノード
                ' The value in cell 6 is used as the zero-based index into the ボーリング情報 elements,
                ' so the grid's row order does not have to match the XML order.
                Dim i As Integer = boring.Rows(e.RowIndex).Cells(6).Value  'DataGridViewの何行目か

                xmlDoc.Load(borfile)

                node1 = xmlDoc.GetElementsByTagName("ボーリング情報")

                ' Every detail item follows one pattern: a missing element adds a row with "-",
                ' and a present one adds its text with a unit or format; the label is split across
                ' two columns, first character then the rest.
                If node1(i).SelectNodes("経度").Count = 0 Then
                    bors.DataGridView2.Rows.Add("経", "度", "-")
                Else
                    Dim kei_do As String = ""
                    Dim kei_fu As String = ""
                    Dim kei_bi As String = ""
                    If node1(i).SelectNodes("経度/経度_度").Count = 0 Then
                    Else
                        kei_do = node1(i).SelectSingleNode("経度/経度_度").InnerText
                    End If
                    If node1(i).SelectNodes("経度/経度_分").Count = 0 Then
                    Else
                        kei_fu = node1(i).SelectNodes("経度").Item(0).SelectSingleNode("経度_分").InnerText
                    End If
                    If node1(i).SelectNodes("経度/経度_秒").Count = 0 Then
                    Else
                        kei_bi = node1(i).SelectNodes("経度").Item(0).SelectSingleNode("経度_秒").InnerText
                    End If
                    ' Missing parts stay empty, so degrees 139, minutes 45 and seconds 30 give
                    ' 139°45’30", while a missing minutes element gives 139°’30".
                    bors.DataGridView2.Rows.Add("経", "度", kei_do + "°" + kei_fu + "’" + kei_bi + """")
                End If

                If node1(i).SelectNodes("緯度").Count = 0 Then
                    bors.DataGridView2.Rows.Add("緯", "度", "-")
                Else
                    Dim i_do As String = ""
                    Dim i_fu As String = ""
                    Dim i_bi As String = ""
                    If node1(i).SelectNodes("緯度/緯度_度").Count = 0 Then
                    Else
                        i_do = node1(i).SelectNodes("緯度").Item(0).SelectSingleNode("緯度_度").InnerText
                    End If
                    If node1(i).SelectNodes("緯度/緯度_分").Count = 0 Then
                    Else
                        i_fu = node1(i).SelectNodes("緯度").Item(0).SelectSingleNode("緯度_分").InnerText
                    End If
                    If node1(i).SelectNodes("緯度/緯度_秒").Count = 0 Then
                    Else
                        i_bi = node1(i).SelectNodes("緯度").Item(0).SelectSingleNode("緯度_秒").InnerText
                    End If
                    bors.DataGridView2.Rows.Add("緯", "度", i_do + "°" + i_fu + "’" + i_bi + """")
                End If

                If node1(i).SelectNodes("測地系").Count = 0 Then
                    bors.DataGridView2.Rows.Add("測", "地系", "-")
                Else
                    ' A value of 1 is labelled as the world geodetic system and 0 as the Japanese
                    ' geodetic system; any other text is shown as it is.
                    If node1(i)("測地系").InnerText = "1" Then
                        bors.DataGridView2.Rows.Add("測", "地系", "1 ：世界測地系")
                    ElseIf node1(i)("測地系").InnerText = "0" Then
                        bors.DataGridView2.Rows.Add("測", "地系", "0 ：日本測地系")
                    Else
                        bors.DataGridView2.Rows.Add("測", "地系", node1(i)("測地系").InnerText)
                    End If
                End If

                If node1(i).SelectNodes("孔口標高").Count = 0 Then
                    bors.DataGridView2.Rows.Add("孔", "口標高", "-")
                Else
                    ' For example, an elevation of 12.5 is shown as EL 12.5 m.
                    bors.DataGridView2.Rows.Add("孔", "口標高", "EL " + node1(i)("孔口標高").InnerText + " m")
                End If

                If node1(i).SelectNodes("掘進長").Count = 0 Then
                    bors.DataGridView2.Rows.Add("掘", "進長", "-")
                Else
                    bors.DataGridView2.Rows.Add("掘", "進長", node1(i)("掘進長").InnerText + " m")
                End If

                If node1(i).SelectNodes("柱状図区分").Count = 0 Then
                    bors.DataGridView2.Rows.Add("柱", "状図区分", "-")
                Else
                    bors.DataGridView2.Rows.Add("柱", "状図区分", node1(i)("柱状図区分").InnerText)
                End If

                ' Unlike the other items, a missing comment adds no row at all.
                If node1(i).SelectNodes("ボーリングコメント").Count = 0 Then
                Else
                    bors.DataGridView2.Rows.Add("ボ", "ーリングコメント", node1(i)("ボーリングコメント").InnerText)
                End If
            End If
            ' The form is shown even when the XML file is absent, with only the name label filled
            ' and an empty detail grid.
            bors.Show()
        End If
        ' Focus moves to TableLayoutPanel10 after every cell click, whichever column was hit.
        TableLayoutPanel10.Select()
    End Sub
    Private Sub boring_CellMouseClick(sender As System.Object, e As System.Windows.Forms.DataGridViewCellMouseEventArgs) Handles boring.CellMouseClick
        ' Clearing safile at the start means that, after any click, it holds a path only if this
        ' click showed the context menu.
        safile = ""
        Dim dgv As DataGridView = CType(sender, DataGridView)
        If e.Button = MouseButtons.Right Then
            If e.RowIndex >= 0 _
               And dgv.Columns(e.ColumnIndex).Name = "電子柱状図" Then
                Dim zumen As String = dgv.Item(e.ColumnIndex, e.RowIndex).Value
                Dim sadir As String
                If Dir(openfile) = "BORING.XML" Then
                    sadir = root & "\LOG"
                Else
                    sadir = root & "\BORING\LOG"
                End If
                safile = sadir & "\" & zumen
                ' The menu is shown only when IsInsideFolder accepts the path; whether the file
                ' exists is not checked here.
                If IsInsideFolder(sadir, safile) Then
                    Me.ContextMenuStrip1.Show(Control.MousePosition)
                Else
                    safile = ""
                End If
            End If
            If e.RowIndex >= 0 _
               And dgv.Columns(e.ColumnIndex).Name = "電子簡略柱状図" Then
                Dim dra As String = dgv.Item(e.ColumnIndex, e.RowIndex).Value
                Dim sadir As String
                If Dir(openfile) = "BORING.XML" Then
                    sadir = root & "\DRA"
                Else
                    sadir = root & "\BORING\DRA"
                End If
                safile = sadir & "\" & dra
                If IsInsideFolder(sadir, safile) Then
                    Me.ContextMenuStrip1.Show(Control.MousePosition)
                Else
                    safile = ""
                End If
            End If
            If e.RowIndex >= 0 _
               And dgv.Columns(e.ColumnIndex).Name = "交換用データ" Then
                Dim back As String = dgv.Item(e.ColumnIndex, e.RowIndex).Value
                Dim sadir As String
                If Dir(openfile) = "BORING.XML" Then
                    sadir = root & "\DATA"
                Else
                    sadir = root & "\BORING\DATA"
                End If
                safile = sadir & "\" & back
                If IsInsideFolder(sadir, safile) Then
                    Me.ContextMenuStrip1.Show(Control.MousePosition)
                Else
                    safile = ""
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Builds photo panels from the XML at coreop, each with a thumbnail and a two-column data
    ''' grid, adding them to corpic_p one at a time.
    ''' </summary>
    Public Sub corepic(coreop As String)
        Dim xmlDoc As New XmlDocument                    'XMLドキュメント
        Dim node As XmlNodeList                          'ノード
        xmlDoc.Load(coreop)
        node = xmlDoc.GetElementsByTagName("デジタルコア写真情報")
        ' finish_cr starts True and is set to False only if the loop stops early for lack of
        ' visible room; the resize, scroll and wheel handlers read it to decide whether to resume.
        cancelFlg_cr = False
        finish_cr = True
        now_cou = 0
        last_cou = 0
        now_i = 0
        Dim lastrow As Integer = node.Count
        ' ReDim with upper bound lastrow gives lastrow + 1 slots, one more than the loop fills.
        ReDim corepne(lastrow)               'デジタルコア写真情報用Panel配列
        ReDim core(lastrow)
        ReDim coredata(lastrow)
        ReDim corethumb(lastrow)
        Dim cou As Integer = 0
        ' Integer division counts how many 510-pixel-wide panels fit across; with a width of 1100
        ' that is 2, and a width under 510 gives 0.
        Dim wide As Integer = TableLayoutPanel10.Width \ (500 + 10) '10はpaddingとmargin分
        ' With a height of 600 this is Ceiling(600 / 260) = 3 rows, so a partly visible row still
        ' counts.
        Dim heigh As Double = Math.Ceiling(TableLayoutPanel10.Height / (200 + 10 + 40 + 10)) '40はDataGridView2列x20行目の高さ
        Dim total As Integer = wide * heigh
        For i As Integer = 0 To lastrow - 1
            cou = cou + 1
            corepne(i) = New Panel ' デジタルコア写真情報表示用の四角
            With corepne(i)
                .BackColor = Color.White
                .Size = New Size(500, 240)
                .Padding = New Padding(5, 5, 5, 5)
                .Margin = New Padding(5, 5, 5, 5)
                .BorderStyle = BorderStyle.FixedSingle          'Borderを作成
            End With
            core(i) = New PictureBox 'デジタルコア写真情報表示用写真の場所
            With core(i)
                .BackColor = Color.White
                .Size = New Size(250, 190)
                .WaitOnLoad = True
                .BorderStyle = BorderStyle.FixedSingle          'Borderを作成
                .Location = New Size(10, 20)
                .SizeMode = PictureBoxSizeMode.StretchImage
            End With
            corepne(i).Controls.Add(core(i))
            coredata(i) = New DataGridView ' デジタルコア写真情報表示用データグリッドビュー
            With coredata(i)
                .Location = New Size(270, 10)
                .Size = New Size(225, 220)
                .ColumnCount = 2
                .Columns(0).HeaderText = "項目"
                .Columns(1).HeaderText = "値"
                .ColumnHeadersVisible = False
                .RowHeadersVisible = False
                .DefaultCellStyle.BackColor = Color.White
                .Columns(1).DefaultCellStyle.SelectionBackColor = Color.White
                .Columns(1).DefaultCellStyle.SelectionForeColor = Color.Black
                .Columns(0).Width = 90
                .Columns(1).Width = 115
                .Columns(0).DefaultCellStyle.BackColor = Color.LightCyan
                .Columns(0).DefaultCellStyle.SelectionBackColor = Color.LightCyan
                .Columns(0).DefaultCellStyle.SelectionForeColor = Color.Black
                .RowHeadersVisible = False
                .BackgroundColor = Color.White
                .BorderStyle = BorderStyle.None
                .GridColor = Color.Black '罫線の色を黒に
                .AllowUserToAddRows = False '行の追加を不可
                .AllowUserToDeleteRows = False '行の削除を不可
                .AllowUserToResizeColumns = False  '列のサイズ変更可の変更を不可
                .AllowUserToResizeRows = False 　'行のサイズ変更許可を不可
                .ReadOnly = True  '編集を不可
                .CurrentCell = Nothing
                .ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
            End With
            ' Each data row shows "-" when its element is missing; a file name starting with R
            ' also changes the panel colour.
            If node(i).SelectNodes("写真ファイル名").Count = 0 Then
                coredata(i).Rows.Add("写真ファイル名", "-")
            Else
                coredata(i).Rows.Add("写真ファイル名", node(i)("写真ファイル名").InnerText)
                If Microsoft.VisualBasic.Left(node(i)("写真ファイル名").InnerText, 1) = "R" Then
                    ' A panel whose photo file name starts with R gets a BlanchedAlmond panel and
                    ' grid background to set it apart.
                    corepne(i).BackColor = Color.BlanchedAlmond
                    coredata(i).BackgroundColor = Color.BlanchedAlmond
                End If
            End If
            If node(i).SelectNodes("ボーリング名").Count = 0 Then
                coredata(i).Rows.Add("ボーリング名", "-")
            Else
                coredata(i).Rows.Add("ボーリング名", node(i)("ボーリング名").InnerText)
            End If
            If node(i).SelectNodes("ボーリング連番").Count = 0 Then
                coredata(i).Rows.Add("ボーリング連番", "-")
            Else
                coredata(i).Rows.Add("ボーリング連番", node(i)("ボーリング連番").InnerText)
            End If
            If node(i).SelectNodes("コア上端深度").Count = 0 Then
                coredata(i).Rows.Add("コア上端深度", "-")
            Else
                coredata(i).Rows.Add("コア上端深度", node(i)("コア上端深度").InnerText + " m")
            End If
            If node(i).SelectNodes("コア下端深度").Count = 0 Then
                coredata(i).Rows.Add("コア下端深度", "-")
            Else
                coredata(i).Rows.Add("コア下端深度", node(i)("コア下端深度").InnerText + " m")
            End If
            If node(i).SelectNodes("撮影年月日").Count = 0 Then
                coredata(i).Rows.Add("撮影年月日", "-")
            Else
                coredata(i).Rows.Add("撮影年月日", node(i)("撮影年月日").InnerText)
            End If
            If node(i).SelectNodes("撮影時間").Count = 0 Then
                coredata(i).Rows.Add("撮影時間", "-")
            Else
                coredata(i).Rows.Add("撮影時間", node(i)("撮影時間").InnerText)
            End If
            If node(i).SelectNodes("撮影日天候").Count = 0 Then
                coredata(i).Rows.Add("撮影日天候", "-")
            Else
                coredata(i).Rows.Add("撮影日天候", node(i)("撮影日天候").InnerText)
            End If
            If node(i).SelectNodes("撮影箇所").Count = 0 Then
                coredata(i).Rows.Add("撮影箇所", "-")
            Else
                coredata(i).Rows.Add("撮影箇所", node(i)("撮影箇所").InnerText)
            End If
            ' As in the detail form, a missing comment adds no row.
            If node(i).SelectNodes("コア写真コメント").Count = 0 Then
            Else
                coredata(i).Rows.Add("コア写真コメント", node(i)("コア写真コメント").InnerText)
            End If
            AddHandler core(i).DoubleClick, AddressOf core_DoubleClick
            AddHandler core(i).Click, AddressOf core_Click
            AddHandler corepne(i).Click, AddressOf corepne_Click
            corepne(i).Controls.Add(coredata(i))
            Dim fn As String
            ' The same photo file name is read again here to build the image path; when it is
            ' missing, the path is the PIC folder itself, which fails File.Exists.
            If node(i).SelectNodes("写真ファイル名").Count = 0 Then
                fn = ""
            Else
                fn = node(i)("写真ファイル名").InnerText
            End If
            Dim corepath As String
            If Dir(openfile) = "BORING.XML" Then
                corepath = root & "\PIC\" & fn
            Else
                corepath = root & "\BORING\PIC\" & fn
            End If
            If System.IO.File.Exists(corepath) Then
                corethumb(i) = corepath
                ' The PictureBox Name carries the full photo path whether or not the file exists.
                core(i).Name = corepath
            Else
                corethumb(i) = "NoFile"
                core(i).Name = corepath
            End If
            If corethumb(i) = "NoFile" Or corethumb(i) Is Nothing Then
                Dim nofi As String = "NoFile"
                ' A missing photo is shown as the text NoFile drawn in a large dark grey font
                ' instead of a thumbnail.
                Dim fo As Object = New Font("HG創英角ｺﾞｼｯｸUB", 40)
                With AutoGraphics(core(i))
                    .DrawString(nofi, fo, Brushes.DarkGray, 5, 50)
                    fo.Dispose()
                    .Dispose()
                End With
            Else
                ' The Using block releases the file handle as soon as the thumbnail is made;
                ' FromStream is called with embedded colour management and image validation both
                ' turned off.
                Using thumbFile As IO.FileStream = IO.File.OpenRead(corethumb(i))
                    Dim bmp As Image

                    bmp = Image.FromStream(thumbFile, False, False)
                    Dim myCraTimeImage As Image =
                    bmp.GetThumbnailImage(250, 190, AddressOf dummy, IntPtr.Zero)
                    ' Only the small thumbnail is kept, so the full-size bitmap is disposed at
                    ' once.
                    bmp.Dispose()
                    With AutoGraphics(core(i))
                        .DrawImage(myCraTimeImage, 0, 0, myCraTimeImage.Width, myCraTimeImage.Height)
                        myCraTimeImage.Dispose()
                        .Dispose()
                    End With


                End Using
            End If
            ' DoEvents lets pending UI events run between panels, which paints the panels added so
            ' far and lets any handler that sets cancelFlg_cr run before the check below.
            Application.DoEvents()
            'まずは最初の画面に表示するだけ出力する。
            corpic_p.Controls.Add(corepne(i))       ' デジタルコア写真情報Panelを追加
            ' With the 1100 by 600 example, total is 6 and the loop stops when cou reaches 6 + 2 +
            ' 4 = 12, leaving now_cou 12 and now_i 11 for re_coreselect to continue from.
            If cou >= total + (wide + 4) Then
                now_cou = cou
                now_i = i
                finish_cr = False
                Exit For
            End If
            ' A cancel leaves finish_cr True, so the resize, scroll and wheel handlers do not
            ' resume loading.
            If cancelFlg_cr Then
                Exit For
            End If
        Next i
        ' Forcing a collection after creating many images and graphics objects frees their memory
        ' before the user goes on.
        GC.Collect()
        GC.WaitForPendingFinalizers()
        ' Resetting the flag lets the next run start without an old cancel request.
        cancelFlg_cr = False
        ' Selecting corpic_p gives it focus for scroll and wheel input.
        corpic_p.Select()
    End Sub
    ''' <summary>
    ''' A resize may reveal room for more panels, so loading resumes only while corepic has left
    ''' work unfinished.
    ''' </summary>
    Private Sub corpic_pne_Resize(sender As Object, e As EventArgs) Handles corpic_pne.Resize
        If finish_cr Then Exit Sub
        re_coreselect()
    End Sub
    Private Sub corpic_p_Scroll(sender As Object, e As ScrollEventArgs) Handles corpic_p.Scroll
        ' スクロールが終わったら行う処理

        If e.ScrollOrientation = ScrollOrientation.VerticalScroll Then
            ' 縦方向
            If e.NewValue - e.OldValue < 0 Then
                ' 〜上へのスクロール
            Else
                ' 〜下へのスクロール
                If finish_cr Then Exit Sub
                ' Only a downward vertical scroll resumes loading; a change of zero counts as
                ' downward, because the test above is strictly less than zero.
                re_coreselect()
                ' 〜下へのスクロール終了
            End If
        End If
    End Sub

    Private Sub corpic_p_MouseWheel(sender As Object, e As MouseEventArgs) Handles corpic_p.MouseWheel
        ' A positive Delta is an upward wheel turn and is ignored; zero or a negative value
        ' resumes loading like a downward scroll.
        If e.Delta > 0 Then Exit Sub
        If finish_cr Then Exit Sub
        re_coreselect()
    End Sub

End Class
