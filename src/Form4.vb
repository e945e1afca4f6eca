' Shows one photo in a large zoomable box and an optional reference drawing in a small box, with
' buttons to zoom, rotate, brighten, darken and step through the rows of Form1.photo. The
' constructor only stores paths and the row index, and OnLoad then calls InitializeImage.
' InitializeImage loads each file into m_image or d_image, fits it to its box's width, and draws a
' scaled copy through DrawImage or DrawImage_d. The navigation buttons choose a visible row and
' set pic_n. pic_next then re-reads the XML at photfile_p, rebuilds both paths from root_p,
' reloads the images and refills DataGridView1 with that record's fields. Zoom and rotate change
' m_image and redraw it, brightness works on the scaled copy, and pb1_im tracks which file the
' large box holds.
Imports System.Windows.Forms  'PictureBox'
Imports System.Drawing  '画像の描画'
Imports System.Drawing.Drawing2D '補間方法'
Imports System.ComponentModel  'CancelEventArgs'
Imports System.IO 'ファイル容量用'
Imports System.Xml

Public Class Form4
    Dim c As Integer
    ''' <summary>
    ''' Full photo path. An empty string makes OnLoad skip loading, and pic_next rewrites it on
    ''' every navigation.
    ''' </summary>
    Dim op_file As String = "" '写真ファイルトータル'
    ''' <summary>
    ''' Text drawn into PictureBox1 in place of the photo when the photo file does not exist.
    ''' </summary>
    Dim dis_number As String = "" 'ディスク番号'
    Dim dra_open As String = "" '参考図ファイルトータル'

    '画像の表示'
    Dim m_image As Image '写真ファイル'
    ''' <summary>
    ''' Displayed width divided by the bitmap's pixel width. It starts at the value that fits
    ''' PictureBox1's width and is then multiplied by each accepted zoom step.
    ''' </summary>
    Dim m_scale As Single '縮小率'
    Dim d_image As Image '参考図ファイル'
    Dim d_scale As Single '参考図縮小率'
    ''' <summary>
    ''' Compared with op_file and dra_open to tell which of the two files is currently shown in the
    ''' large box.
    ''' </summary>
    Dim pb1_im As String = "" '現在表示されているのが写真ならop_file'
    Dim pb2_im As String = "" '現在表示されているのが参考図ならdra_open'
    ''' <summary>
    ''' Row index in Form1.photo of the current record. Every navigation search starts from it.
    ''' </summary>
    Dim pic_n As Integer '写真番号'
    ''' <summary>
    ''' Only its file name, as returned by Dir, is used; it selects the folder layout in pic_next.
    ''' </summary>
    Dim openfile_p As String '現在開いているPHOTO.XML,INDEX_X.XMLのパス'
    Dim photfile_p As String 'PHOTFILEのパス'
    Dim root_p As String 'ROOTのパス'

    ''' <summary>
    ''' Each zoom step multiplies m_scale by 1.2 (in) or 0.8 (out).
    ''' </summary>
    Dim m_ratio As Single = 0.2 ' 拡大・縮小率 '
    ''' <summary>
    ''' Bounds checked in ChangeScale against both the scaled width and the scaled height.
    ''' </summary>
    Const nMinSize As Integer = 32 ' 最小....32ピクセル '
    Const nMaxSize As Integer = 16384 ' 最大....16384ピクセル'

    ''' <summary>
    ''' Running brightness offset. Brighten adds to it on every call and nothing else changes it, so
    ''' repeated presses accumulate.
    ''' </summary>
    Dim Alpha As Integer = 0
    Dim pi_name As String '写真ファイル名'
    Dim disc As String = "" '写真を含むDISCの名前'
    Dim dra_name As String '参考図ファイル名'

    ''' <summary>
    ''' The fields must be set here before the form is shown, because OnLoad reads them. pb1_im
    ''' starts equal to op_file, so the photo begins in the large box.
    ''' </summary>
    Public Sub New(ByVal pi_file As String, ByVal disc As String, ByVal dra_file As String, ByVal pic_num As Integer, ByVal openfile As String, ByVal photfile As String, ByVal root As String)
        ' この呼び出しはデザイナーで必要です。 '
        InitializeComponent()

        ' InitializeComponent() 呼び出しの後で初期化処理を追加します。 '
        op_file = pi_file '写真ファイルパス'
        dis_number = disc 'ディスク番号'
        dra_open = dra_file '参考図ファイルパス'
        pb1_im = op_file
        pb2_im = dra_open
        pic_n = pic_num
        openfile_p = openfile
        photfile_p = photfile
        root_p = root
    End Sub

    Protected Overrides Sub OnLoad(ByVal e As EventArgs)
        ' Keeps Panel2's size fixed when the form resizes, so extra space goes to the photo side.
        SplitContainer2.FixedPanel = FixedPanel.Panel2

        ' InitializeImage handles both the photo and the drawing, so either non-empty path
        ' triggers loading of both; with both set it runs twice.
        If (op_file <> "") Then
            'ファイルパスが空でなければ描画処理を行う'
            InitializeImage()
        End If

        If (dra_open <> "") Then
            'ファイルパスが空でなければ描画処理を行う'
            InitializeImage()
        End If
    End Sub

    'Form4が閉じられる前に行われる処理'
    Protected Overrides Sub OnClosing(ByVal e As CancelEventArgs)
        '写真ファイルのメモリを解放する'
        If Not IsNothing(m_image) Then
            ' A Bitmap created from a file keeps that file open until disposed, so this releases
            ' it when the form closes.
            m_image.Dispose()
        End If

        '参考図ファイルのメモリを解放する'
        If Not IsNothing(d_image) Then
            d_image.Dispose()
        End If
    End Sub

    '初期化処理'
    Public Sub InitializeImage()
        '写真ファイルの存在チェック'
        If (IO.File.Exists(op_file) = False) Then
            ' Clearing Image makes AutoGraphics create a fresh blank bitmap the size of the box
            ' for the disc text.
            PictureBox1.Image = Nothing
            m_image = Nothing

            'ディスク番号をPictureBox1に表示する'
            Dim font As New Font("HG創英角ｺﾞｼｯｸUB", 40)
            Dim gr As Graphics = AutoGraphics(PictureBox1)
            ' The disc label is drawn at (5, 50) in dark gray on the blank bitmap.
            gr.DrawString(dis_number, font, Brushes.DarkGray, 5, 50)
            font.Dispose()
            gr.Dispose()
            Label3.Text = ""

        Else
            '写真ファイルの大きさを記録しておく'
            m_image = New Bitmap(op_file.Replace("\"c, Path.DirectorySeparatorChar))
            ' The Integer sizes become strings for concatenation; a 4000×3000 image shows
            ' "画像の大きさ：4000×3000".
            Dim px_w As String = m_image.Width
            Dim px_h As String = m_image.Height
            ' Fit to width. With PictureBox1 800 wide and a 4000-pixel image, the scale is 0.2
            ' (VB's / yields a fractional result), so a 3000-pixel height is drawn 600 high.
            m_scale = PictureBox1.Width / m_image.Width
            Label3.Text = "画像の大きさ：" + px_w + "×" + px_h

            DrawImage()
        End If

        '参考図ファイルの存在チェック'
        If (IO.File.Exists(dra_open) = False) Then
            ' Without a drawing, the hint text is cleared and the small box is hidden.
            Label4.Text = ""
            PictureBox2.Visible = False

        Else
            '参考図ファイルの大きさを記録しておく'
            d_image = New Bitmap(dra_open.Replace("\"c, Path.DirectorySeparatorChar))

            ' Same fit-to-width rule as the photo, using PictureBox2's width.
            d_scale = PictureBox2.Width / d_image.Width

            Label4.Text = "※参考図をダブルクリックすると写真と入れ替わります。"
            PictureBox2.Visible = True
            DrawImage_d()
        End If
    End Sub

    '写真ファイルの描画・更新'
    Private Sub DrawImage()
        ' Nothing is drawn when the photo failed to exist, leaving the disc text in place.
        If (IsNothing(m_image)) Then
            Exit Sub
        End If

        '描画矩形の設定'
        Dim rect As New RectangleF(0, 0 _
            , CSng(m_image.Width * m_scale) _
            , CSng(m_image.Height * m_scale))

        '新しいBitmapオブジェクトを作って，倍率設定された画像を描画する'
        Dim tmpbmp As New Bitmap(CInt(rect.Width), CInt(rect.Height))
        ' The scaled copy becomes the box's image at its natural size, so Panel1 scrolls whenever
        ' it is larger than the panel.
        Dim gra As Graphics = Graphics.FromImage(tmpbmp)
        gra.InterpolationMode = InterpolationMode.HighQualityBicubic
        gra.DrawImage(m_image, rect)
        gra.Dispose()

        With PictureBox1
            'すでにある場合は開放する'

            If (Not IsNothing(.Image)) Then
                ' Disposes the previous scaled copy (or the disc-text bitmap), never m_image
                ' itself, before replacing it.
                .Image.Dispose()
            End If

            ' AutoScrollPosition is zero or negative when scrolled, so placing the box there keeps
            ' its corner at the top-left of the scrollable area.
            .Left = Panel1.AutoScrollPosition.X
            .Top = Panel1.AutoScrollPosition.Y
            .Width = tmpbmp.Width
            .Height = tmpbmp.Height
            .Image = tmpbmp
        End With
        ' Gives the box focus so it receives the mouse clicks used for zooming.
        PictureBox1.Select()
    End Sub

    '参考図の描画・更新'
    Private Sub DrawImage_d()
        '画像が読み込まれていないときは、何もしない'
        If IsNothing(d_image) Then Exit Sub

        '描画矩形の設定'
        Dim drect As New RectangleF(0, 0 _
            , CSng(d_image.Width * d_scale) _
            , CSng(d_image.Height * d_scale))

        '新しいBitmapオブジェクトを作って，倍率設定された画像を描画する'
        Dim tmp2bmp As New Bitmap(CInt(drect.Width), CInt(drect.Height))
        ' Same scaled-copy technique as DrawImage, for the drawing in Panel2.
        Dim gr As Graphics = Graphics.FromImage(tmp2bmp)
        gr.InterpolationMode = InterpolationMode.HighQualityBicubic
        gr.DrawImage(d_image, drect)
        gr.Dispose()

        With PictureBox2
            'すでにある場合は開放する'
            If (Not IsNothing(.Image)) Then
                ' Disposes the previous scaled drawing copy before replacing it.
                .Image.Dispose()
            End If

            .Left = Panel2.AutoScrollPosition.X
            .Top = Panel2.AutoScrollPosition.Y
            .Width = tmp2bmp.Width
            .Height = tmp2bmp.Height
            .Image = tmp2bmp
        End With
    End Sub

    '倍率の変更'
    Private Sub ChangeScale(ByVal ratio As Single)
        ' Zoom does nothing while no photo is loaded.
        If (IsNothing(m_image)) Then
            Exit Sub
        End If

        '仮の倍率を算出する'
        Dim tmpScale As Single = m_scale * ratio

        '適正倍率の場合は描画処理を行う'
        If (m_image.Width * tmpScale >= nMinSize AndAlso _
            m_image.Height * tmpScale >= nMinSize AndAlso _
            m_image.Width * tmpScale <= nMaxSize AndAlso _
            m_image.Height * tmpScale <= nMaxSize) Then
            ' A rejected step leaves m_scale unchanged, so the image stays at its last valid size.
            m_scale = tmpScale
            DrawImage()
        End If
    End Sub

    '写真ファイルの回転'
    Private Sub ChangeState(ByVal state As RotateFlipType)
        If (Not IsNothing(m_image)) Then
            ' RotateFlip changes m_image itself, so the rotation survives later zooms. m_scale is
            ' not recomputed: 4000×3000 at 0.2 becomes 600×800 after a quarter turn.
            m_image.RotateFlip(state)
            DrawImage()
        End If
    End Sub

    '写真ファイルの明るさ'
    Private Function Brighten(ByVal Source As System.Drawing.Image, ByVal Alpha2 As Integer) As System.Drawing.Bitmap
        ' イメージが無ければ例外'
        If IsNothing(Source) Then
            ' Callers pass PictureBox1.Image, which is empty only when no image has been drawn.
            Throw New NullReferenceException("画像がありません。")
        End If
        ' 黒→透明　白→不透明'
        Alpha = Alpha2 + Alpha
        ' The source is copied unscaled onto a new bitmap, and then a translucent rectangle covers
        ' it.
        Dim D As New System.Drawing.Bitmap(Source.Width, Source.Height)
        Dim G As System.Drawing.Graphics = System.Drawing.Graphics.FromImage(D)
        G.DrawImage(Source, New System.Drawing.Point(0, 0)) '元のイメージを表示'

        Dim B As System.Drawing.SolidBrush
        ' Beyond ±255 the fill is fully opaque, so the picture becomes solid black or solid white;
        ' for example, -300 gives solid black.
        If Alpha < -255 Then '下限は-255まで'
            B = New System.Drawing.SolidBrush(System.Drawing.Color.FromArgb(255, 0, 0, 0))
            G.FillRectangle(B, Source.GetBounds(Drawing.GraphicsUnit.Pixel))
        ElseIf Alpha > 255 Then '上限は255まで'
            B = New System.Drawing.SolidBrush(System.Drawing.Color.FromArgb(255, 255, 255, 255))
            G.FillRectangle(B, Source.GetBounds(Drawing.GraphicsUnit.Pixel))
        ElseIf Alpha > 0 Then '明るくする'
            ' White with alpha equal to the offset; at 100 the white covers about 100/255, roughly
            ' 39%.
            B = New System.Drawing.SolidBrush(System.Drawing.Color.FromArgb(Alpha, 255, 255, 255))
            G.FillRectangle(B, Source.GetBounds(Drawing.GraphicsUnit.Pixel))
        Else '暗くする'
            B = New System.Drawing.SolidBrush(System.Drawing.Color.FromArgb(-Alpha, 0, 0, 0))
            G.FillRectangle(B, Source.GetBounds(Drawing.GraphicsUnit.Pixel))
        End If
        ' The caller assigns the returned bitmap to PictureBox1.Image.
        Return D
    End Function

    ' ボタンのイベント '
    Private Sub B1_ButtonClick(ByVal sender As Object, ByVal e As EventArgs) Handles Button1.Click
        ' 1 + 0.2 enlarges by 20% per click, subject to ChangeScale's size limits.
        ChangeScale(1 + m_ratio) ' 拡大 '
        PictureBox1.Select() '描画された画像処理用に選択'
    End Sub

    Private Sub PB_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBox1.MouseClick
        ' Right click shrinks, and any other button enlarges.
        If (e.Button = Windows.Forms.MouseButtons.Right) Then
            ChangeScale(1 - m_ratio) ' 右クリックで縮小 '
        Else
            ChangeScale(1 + m_ratio) '左クリックで拡大'
        End If

        PictureBox1.Select()
    End Sub


    Private Sub B2_ButtonClick(ByVal sender As Object, ByVal e As EventArgs) Handles Button2.Click
        ChangeScale(1 - m_ratio) ' 縮小 '
        PictureBox1.Select() '描画された画像処理用に選択'
    End Sub

    Private Sub B3_ButtonClick(ByVal sender As Object, ByVal e As EventArgs) Handles Button3.Click
        ' Rotate270FlipNone turns the picture 90° counter-clockwise.
        ChangeState(RotateFlipType.Rotate270FlipNone) ' 回転（左90°）'
        PictureBox1.Select() '描画された画像処理用に選択'
    End Sub

    Private Sub B4_ButtonClick(ByVal sender As Object, ByVal e As EventArgs) Handles Button4.Click
        ChangeState(RotateFlipType.Rotate90FlipNone) ' 回転（右90°）'
        PictureBox1.Select() '描画された画像処理用に選択'
    End Sub

    Private Sub B5_ButtonClick(ByVal sender As Object, ByVal e As EventArgs) Handles Button5.Click
        ' DrawImage first replaces the box image with a fresh scaled copy of m_image. Brighten
        ' therefore starts from the unadjusted picture, and only the accumulated Alpha decides the
        ' result instead of overlays stacking.
        DrawImage() ' 明るく'
        PictureBox1.Image = Brighten(PictureBox1.Image, 50)
        PictureBox1.Refresh()
        PictureBox1.Select() '描画された画像処理用に選択'
    End Sub

    Private Sub B10_ButtonClick(ByVal sender As Object, ByVal e As EventArgs) Handles Button10.Click
        ' Same as brightening, with -50 added to the running offset.
        DrawImage() ' 暗く'
        PictureBox1.Image = Brighten(PictureBox1.Image, -50)
        PictureBox1.Refresh()
        PictureBox1.Select() '描画された画像処理用に選択'
    End Sub

    Private Sub B7_ButtonClick(ByVal sender As Object, ByVal e As EventArgs) Handles Button7.Click
        '次の写真に切り替える'
        Dim p_total As Integer = Form1.photo.Rows.Count
        Dim p_dif As Integer = p_total - pic_n

        ' Scans forward from the row after the current one. The first visible row becomes current;
        ' if none is found, nothing changes.
        For i As Integer = pic_n + 1 To p_total - 1

            '非表示（検索対象外）の行はスキップ'
            If (Form1.photo.Rows.Item(i).Visible = False) Then
                Continue For
            End If

            'データグリッドビューの行が非表示でない時に呼ばれる'
            pic_n = i
            pic_next()
            Exit Sub
        Next
    End Sub

    Private Sub B6_ButtonClick(ByVal sender As Object, ByVal e As EventArgs) Handles Button6.Click
        '前の写真に切り替える'
        Dim p_total As Integer = Form1.photo.Rows.Count
        Dim p_dif As Integer = p_total - pic_n

        ' i counts upward from -(pic_n-1) to 0, so -(i) runs pic_n-1 down to 0, giving the nearest
        ' visible row before the current one. With pic_n 5 it tries 4, 3, 2, 1, 0; with pic_n 0
        ' the loop does not run.
        For i As Integer = -(pic_n - 1) To 0
            '非表示（検索対象外）の行はスキップ'
            If (Form1.photo.Rows.Item(-(i)).Visible = False) Then
                Continue For
            End If

            'データグリッドビューの行が非表示でない時に呼ばれる'
            pic_n = -(i)
            pic_next()
            Exit Sub
        Next
    End Sub

    Private Sub B8_ButtonClick(ByVal sender As Object, ByVal e As EventArgs) Handles Button8.Click
        '最初の写真に切り替える'
        Dim p_total As Integer = Form1.photo.Rows.Count
        Dim p_dif As Integer = p_total - pic_n

        ' Tries rows from 0 up to just before the current one. The first visible row wins, and if
        ' none is visible the current row stays.
        For i As Integer = 0 To pic_n - 1

            '非表示（検索対象外）の行はスキップ'
            If (Form1.photo.Rows.Item(i).Visible = False) Then
                Continue For
            End If

            'データグリッドビューの行が非表示でない時に呼ばれる'
            pic_n = i
            pic_next()
            Exit Sub
        Next

    End Sub

    Private Sub B9_ButtonClick(ByVal sender As Object, ByVal e As EventArgs) Handles Button9.Click
        '最後の写真に切り替える'
        Dim p_total As Integer = Form1.photo.Rows.Count
        Dim p_dif As Integer = p_total - pic_n

        ' Negated bounds make -(i) run from the last row down to pic_n+1. With 10 rows and pic_n 3
        ' it tries 9, 8, …, 4, so the last visible row after the current one wins.
        For i As Integer = -(p_total - 1) To -(pic_n + 1)
            '非表示（検索対象外）の行はスキップ'
            If (Form1.photo.Rows.Item(-(i)).Visible = False) Then
                Continue For
            End If

            'データグリッドビューの行が非表示でない時に呼ばれる'
            pic_n = -(i)
            pic_next()
            Exit Sub
        Next
    End Sub
    Private Sub pic_next()

        ' The whole XML file is reloaded on every navigation.
        Dim f As New XmlDocument()
        f.Load(photfile_p)
        '"写真情報"要素ノードを取得する'
        Dim elFiles As XmlNodeList = f.GetElementsByTagName("写真情報")

        Dim row_n As Integer = pic_n
        ' Column 11 of the grid row holds the record's position among the 写真情報 elements, and that
        ' position is used instead of the grid row index.
        Dim i As Integer = Form1.photo.Rows.Item(row_n).Cells(11).Value '写真情報のINDEX番号'
        Dim j As Integer

        ' A missing file-name element gives an empty name. The path then names only the folder,
        ' File.Exists fails, and the disc text is shown.
        If elFiles(i).SelectSingleNode("写真ファイル情報").SelectNodes("写真ファイル名").Count = 0 Then
            pi_name = ""
        Else
            pi_name = elFiles(i).SelectSingleNode("写真ファイル情報").SelectSingleNode("写真ファイル名").InnerText

        End If

        ' The drawing name comes only from the first 付加情報 element; an empty one makes dra_open a
        ' folder path, which hides the drawing.
        If elFiles(i).SelectNodes("付加情報").Count = 0 Then
            dra_name = ""
        Else
            If elFiles(i).SelectNodes("付加情報").Item(0).SelectNodes("参考図ファイル名").Count = 0 Then
                dra_name = ""
            Else
                If elFiles(i).SelectNodes("付加情報").Item(0).SelectSingleNode("参考図ファイル名").InnerText = "" Then dra_name = "" Else dra_name = elFiles(i).SelectNodes("付加情報").Item(0).SelectSingleNode("参考図ファイル名").InnerText
            End If
        End If

        '閲覧ファイルのパスを記録しておく。'
        If Dir(openfile_p) = "PHOTO.XML" Then
            op_file = root_p + "\PIC\" + pi_name
            dra_open = root_p + "\DRA\" + dra_name
        ElseIf Dir(openfile_p) = "INDEX_C.XML" Or Dir(openfile_p) = "INDEX_D.XML" Or Dir(openfile_p) = "INDEX_ED.XML" Or Dir(openfile_p) = "INDEX_EC.XML" Or Dir(openfile_p) = "INDEX_MD.XML" Or Dir(openfile_p) = "INDEX_MC.XML" Then
            op_file = root_p + "\PHOTO\PIC\" + pi_name
            dra_open = root_p + "\PHOTO\DRA\" + dra_name
        Else
            op_file = "" 'なし'
            dra_open = "" 'なし'
        End If

        'op_fileがない場合'
        If IO.File.Exists(op_file) Then
        Else
            ' The disc text becomes "DISC" plus the media number, or "NoFile" when the record has
            ' none.
            If elFiles(i).SelectNodes("写真ファイル情報/メディア番号").Count = 0 Then
                disc = "NoFile"
            Else
                disc = "DISC" + elFiles(i).SelectSingleNode("写真ファイル情報").SelectSingleNode("メディア番号").InnerText
            End If
            dis_number = disc

        End If

        ' The photo goes back into the large box, and InitializeImage reloads both files from the
        ' new paths.
        pb1_im = op_file
        InitializeImage()

        '写真ファイル容量の表示処理'
        If System.IO.File.Exists(op_file) Then
            Dim fi As New FileInfo(op_file)
            Dim filesize As Long
            filesize = fi.Length
            Dim fsize As Double
            ' Divides by 1000, not 1024. For example, 1,536,000 bytes shows "1,536 KB", and a size
            ' under 500 bytes shows "0 KB".
            fsize = filesize / 1000
            Label2.Text = ("ファイルサイズ：" & Format(fsize, "#,0") & " KB")
        Else
            Label2.Text = ("")
        End If

        ' The detail grid is rebuilt from scratch. Each section starts with a heading row colored
        ' SeaShell both normally and when selected, so selection does not change its look.
        DataGridView1.Rows.Clear()
        DataGridView1.Rows.Add("写真ファイル情報", "")
        ' RowCount-1 is the row just added, which receives the heading style.
        Dim n As Integer = DataGridView1.RowCount
        With DataGridView1
            .Rows(n - 1).DefaultCellStyle.BackColor = Color.SeaShell
            .Rows(n - 1).DefaultCellStyle.SelectionBackColor = Color.SeaShell
            .Rows(n - 1).DefaultCellStyle.SelectionForeColor = Color.Black
        End With
        ' Missing elements show "-". Some optional ones, such as 写真ファイル日本語名 and 撮影箇所, are left out
        ' entirely when absent.
        If elFiles(i).SelectNodes("写真ファイル情報/シリアル番号").Count = 0 Then
            DataGridView1.Rows.Add("シリアル番号", "-")
        Else
            DataGridView1.Rows.Add("シリアル番号", elFiles(i).SelectSingleNode("写真ファイル情報").SelectSingleNode("シリアル番号").InnerText)
        End If

        If elFiles(i).SelectNodes("写真ファイル情報/写真ファイル名").Count = 0 Then
            DataGridView1.Rows.Add("写真ファイル名", "-")
        Else
            DataGridView1.Rows.Add("写真ファイル名", elFiles(i).SelectSingleNode("写真ファイル情報").SelectSingleNode("写真ファイル名").InnerText)
        End If

        If elFiles(i).SelectNodes("写真ファイル情報/写真ファイル日本語名").Count = 0 Then

        Else
            DataGridView1.Rows.Add("写真ファイル日本語名", elFiles(i).SelectSingleNode("写真ファイル情報").SelectSingleNode("写真ファイル日本語名").InnerText)

        End If

        If elFiles(i).SelectNodes("写真ファイル情報/メディア番号").Count = 0 Then
            DataGridView1.Rows.Add("メディア番号", "-")
        Else
            DataGridView1.Rows.Add("メディア番号", elFiles(i).SelectSingleNode("写真ファイル情報").SelectSingleNode("メディア番号").InnerText)
        End If

        DataGridView1.Rows.Add("撮影工種区分", "")
        n = DataGridView1.RowCount
        With DataGridView1
            .Rows(n - 1).DefaultCellStyle.BackColor = Color.SeaShell
            .Rows(n - 1).DefaultCellStyle.SelectionBackColor = Color.SeaShell
            .Rows(n - 1).DefaultCellStyle.SelectionForeColor = Color.Black
        End With
        If elFiles(i).SelectNodes("撮影工種区分/写真-大分類").Count = 0 Then
            DataGridView1.Rows.Add("写真-大分類", "-")
        Else
            DataGridView1.Rows.Add("写真-大分類", elFiles(i).SelectSingleNode("撮影工種区分").SelectSingleNode("写真-大分類").InnerText)
        End If

        If elFiles(i).SelectNodes("撮影工種区分/写真区分").Count = 0 Then
            DataGridView1.Rows.Add("写真区分", "-")
        Else
            DataGridView1.Rows.Add("写真区分", elFiles(i).SelectSingleNode("撮影工種区分").SelectSingleNode("写真区分").InnerText)
        End If
        If elFiles(i).SelectNodes("撮影工種区分/工種").Count = 0 Then
            DataGridView1.Rows.Add("工種", "-")
        Else
            DataGridView1.Rows.Add("工種", elFiles(i).SelectSingleNode("撮影工種区分").SelectSingleNode("工種").InnerText)
        End If

        If elFiles(i).SelectNodes("撮影工種区分/種別").Count = 0 Then
            DataGridView1.Rows.Add("種別", "-")
        Else
            DataGridView1.Rows.Add("種別", elFiles(i).SelectSingleNode("撮影工種区分").SelectSingleNode("種別").InnerText)
        End If

        If elFiles(i).SelectNodes("撮影工種区分/細別").Count = 0 Then
            DataGridView1.Rows.Add("細別", "-")
        Else
            DataGridView1.Rows.Add("細別", elFiles(i).SelectSingleNode("撮影工種区分").SelectSingleNode("細別").InnerText)
        End If

        ' The photo title also goes to Label1, which is cleared when there is none.
        If elFiles(i).SelectNodes("撮影工種区分/写真タイトル").Count = 0 Then
            DataGridView1.Rows.Add("写真タイトル", "-")
            Label1.Text = ""
        Else
            DataGridView1.Rows.Add("写真タイトル", elFiles(i).SelectSingleNode("撮影工種区分").SelectSingleNode("写真タイトル").InnerText)
            Label1.Text = elFiles(i).SelectSingleNode("撮影工種区分").SelectSingleNode("写真タイトル").InnerText
        End If
        If elFiles(i).SelectNodes("撮影工種区分/工種区分予備").Count = 0 Then

        Else
            ' Every 工種区分予備 element gets its own row.
            For j = 0 To elFiles(i).SelectSingleNode("撮影工種区分").SelectNodes("工種区分予備").Count - 1
                DataGridView1.Rows.Add("工種区分予備", elFiles(i).SelectSingleNode("撮影工種区分").SelectNodes("工種区分予備").Item(j).InnerText)
            Next
        End If

        DataGridView1.Rows.Add("撮影情報", "")
        n = DataGridView1.RowCount
        With DataGridView1
            .Rows(n - 1).DefaultCellStyle.BackColor = Color.SeaShell
            .Rows(n - 1).DefaultCellStyle.SelectionBackColor = Color.SeaShell
            .Rows(n - 1).DefaultCellStyle.SelectionForeColor = Color.Black
        End With
        If elFiles(i).SelectNodes("撮影情報/撮影箇所").Count = 0 Then


        Else
            DataGridView1.Rows.Add("撮影箇所", elFiles(i).SelectSingleNode("撮影情報").SelectSingleNode("撮影箇所").InnerText)

        End If
        If elFiles(i).SelectNodes("撮影情報/撮影年月日").Count = 0 Then
            DataGridView1.Rows.Add("撮影年月日", "-")
        Else
            DataGridView1.Rows.Add("撮影年月日", elFiles(i).SelectSingleNode("撮影情報").SelectSingleNode("撮影年月日").InnerText)
        End If

        If elFiles(i).SelectNodes("付加情報").Count = 0 Then
        Else
            ' Each 付加情報 element gets a numbered heading starting at 1, followed by its own fields.
            For j = 0 To elFiles(i).SelectNodes("付加情報").Count - 1

                Dim tuika_no As Integer = j + 1
                Dim pic_c As String = tuika_no.ToString
                DataGridView1.Rows.Add("付加情報 " + pic_c, "")
                n = DataGridView1.RowCount

                With DataGridView1
                    .Rows(n - 1).DefaultCellStyle.BackColor = Color.SeaShell
                    .Rows(n - 1).DefaultCellStyle.SelectionBackColor = Color.SeaShell
                    .Rows(n - 1).DefaultCellStyle.SelectionForeColor = Color.Black
                End With
                If elFiles(i).SelectNodes("付加情報").Item(j).SelectNodes("参考図ファイル名").Count = 0 Then
                    DataGridView1.Rows.Add("参考図ファイル名", "-")
                Else
                    DataGridView1.Rows.Add("参考図ファイル名", elFiles(i).SelectNodes("付加情報").Item(j).SelectSingleNode("参考図ファイル名").InnerText)
                End If

                If elFiles(i).SelectNodes("付加情報").Item(j).SelectNodes("参考図ファイル日本語名").Count = 0 Then
                Else
                    DataGridView1.Rows.Add("参考図ファイル日本語名", elFiles(i).SelectNodes("付加情報").Item(j).SelectSingleNode("参考図ファイル日本語名").InnerText)
                End If

                If elFiles(i).SelectNodes("付加情報").Item(j).SelectNodes("参考図タイトル").Count = 0 Then
                    DataGridView1.Rows.Add("参考図タイトル", "-")
                Else
                    DataGridView1.Rows.Add("参考図タイトル", elFiles(i).SelectNodes("付加情報").Item(j).SelectSingleNode("参考図タイトル").InnerText)
                End If

                If elFiles(i).SelectNodes("付加情報").Item(j).SelectNodes("付加情報予備").Count = 0 Then

                Else
                    For k As Integer = 0 To elFiles(i).SelectNodes("付加情報").Item(j).SelectNodes("付加情報予備").Count - 1
                        DataGridView1.Rows.Add("付加情報予備", elFiles(i).SelectNodes("付加情報").Item(j).SelectNodes("付加情報予備").Item(k).InnerText)
                    Next

                End If
            Next
        End If

        ' The その他 heading is added only when at least one of its three elements exists.
        If elFiles(i).SelectNodes("代表写真").Count = 0 And elFiles(i).SelectNodes("施工管理値").Count = 0 And elFiles(i).SelectNodes("請負者説明文").Count = 0 Then
            Exit Sub
        End If

        DataGridView1.Rows.Add("その他", "")
        n = DataGridView1.RowCount
        With DataGridView1
            .Rows(n - 1).DefaultCellStyle.BackColor = Color.SeaShell
            .Rows(n - 1).DefaultCellStyle.SelectionBackColor = Color.SeaShell
            .Rows(n - 1).DefaultCellStyle.SelectionForeColor = Color.Black
        End With

        If elFiles(i).SelectNodes("代表写真").Count = 0 Then

        Else
            DataGridView1.Rows.Add("代表写真", elFiles(i).SelectSingleNode("代表写真").InnerText)
        End If

        If elFiles(i).SelectNodes("施工管理値").Count = 0 Then

        Else
            DataGridView1.Rows.Add("施工管理値", elFiles(i).SelectSingleNode("施工管理値").InnerText)
        End If
        If elFiles(i).SelectNodes("請負者説明文").Count = 0 Then

        Else
            DataGridView1.Rows.Add("請負者説明文", elFiles(i).SelectSingleNode("請負者説明文").InnerText)
        End If
    End Sub

    Public Function AutoGraphics(ByVal picSource As PictureBox) As Graphics
        ' A blank bitmap the size of the client area is created only when the box has no image, so
        ' there is always a surface to draw on. The caller must dispose the returned Graphics.
        If (picSource.Image Is Nothing) Then picSource.Image = New Bitmap(picSource.ClientRectangle.Width, picSource.ClientRectangle.Height)
        Return Graphics.FromImage(picSource.Image)
    End Function

    '参考図をダブルクリックした時の処理'
    Private Sub PB2_DoubleClick(ByVal sender As Object, ByVal e As EventArgs) Handles PictureBox2.DoubleClick
        ' pb1_im records which file is in the large box, and each double-click swaps the two. Both
        ' images are reloaded from disk and refitted to width, so rotation and zoom are reset.
        ' With the photo file missing there is nothing to swap.
        If (IO.File.Exists(op_file) = False) Then Exit Sub
        If (pb1_im = op_file) Then
            m_image = New Bitmap(dra_open.Replace("\"c, Path.DirectorySeparatorChar))
            m_scale = PictureBox1.Width / m_image.Width
            DrawImage()

            d_image = New Bitmap(op_file.Replace("\"c, Path.DirectorySeparatorChar))
            d_scale = PictureBox2.Width / d_image.Width
            DrawImage_d()

            pb1_im = dra_open

        ElseIf (pb1_im = dra_open) Then
            m_image = New Bitmap(op_file.Replace("\"c, Path.DirectorySeparatorChar))
            m_scale = PictureBox1.Width / m_image.Width
            DrawImage()

            d_image = New Bitmap(dra_open.Replace("\"c, Path.DirectorySeparatorChar))
            d_scale = PictureBox2.Width / d_image.Width
            DrawImage_d()

            pb1_im = op_file
        End If

    End Sub

    Public Sub DataGridView_CellPainting(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellPaintingEventArgs) Handles DataGridView1.CellPainting
        'セルの右境界線を消す'
        If e.ColumnIndex = 0 And (e.CellStyle.BackColor = Color.Yellow Or e.CellStyle.BackColor = Color.SeaShell) Then
            e.AdvancedBorderStyle.Right = DataGridViewAdvancedCellBorderStyle.None
        End If

        ' Painting every part except Focus and then setting Handled suppresses the default
        ' painting, so no focus rectangle is drawn. Header cells, with index -1, are painted
        ' normally.
        If e.ColumnIndex >= 0 And e.RowIndex >= 0 Then
            'フォーカス枠を描画しない'
            Dim paintParts As DataGridViewPaintParts = (e.PaintParts And Not DataGridViewPaintParts.Focus)

            '描画する'
            e.Paint(e.ClipBounds, paintParts)


            e.Handled = True
        End If
    End Sub

    Private Sub Form4_Closed(ByVal sender As Object, ByVal e As FormClosedEventArgs) Handles MyBase.FormClosed
        ' Disposing once the form has closed releases its controls, so this instance cannot be
        ' shown again.
        Me.Dispose()
    End Sub

End Class
