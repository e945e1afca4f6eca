' Builds the thumbnail and album views of the photo grid's visible rows a batch at a time, and
' switches the lower-right area between the grid, thumbnail and album views. The form fields now_i
' (last row index handled), now_cou (number of tiles added) and finish carry the position from one
' batch to the next. finish is True while a batch runs or once every row is handled, and False
' when more rows remain. The resize, scroll and wheel handlers resume building only in that False
' state. The radio-button handlers raise the cancel flags, free the old tiles, then call picselect
' or albselect for a fresh view. Click handlers on the tiles give the panel focus, open the detail
' view on double-click, or set safile and show the context menu on right-click.
Imports System.Xml
Imports System.IO
Partial Public Class Form1
    Inherits System.Windows.Forms.Form

#Region "写真一覧表示"
    ''' <summary>
    ''' Resumes the thumbnail build at row now_i + 1. finish is set True first so that resume
    ''' handlers reached through Application.DoEvents cannot start a second pass during this one.
    ''' </summary>
    Private Sub re_picselect()   '右下を表示したときの再表示 

        finish = True

        Dim count As Integer
        count = photo.RowCount
        Dim tate As Integer
        ' Each tile is 200 pixels wide plus 5 pixels of margin on each side, so 210 pixels per
        ' column. A batch ends after tate * 2 new tiles. For example, a width of 850 gives tate 4,
        ' so eight tiles are added per call.
        tate = thum.Width \ 210
        Dim yoko As Double
        yoko = Math.Ceiling(thum.Height / 210)
        Dim bai As Integer
        bai = tate * yoko
        Dim pas1 As Integer
        ' now_cou at entry, so the batch limit counts only the tiles added in this call.
        pas1 = now_cou
        Dim i As Integer
        For i = now_i + 1 To count - 1
            Dim dgri As Integer
            ' Column 11 holds the index into the thumbnail path array. It is read for hidden rows
            ' too.
            dgri = photo.Rows(i).Cells(11).Value

            If photo.Rows(i).Visible = True Then

                now_cou = now_cou + 1

                ' Each control is named with its row index i. pic_MouseClick and pic_DoubleClick
                ' read the Name back to find the photo row.
                thumpne(i) = New System.Windows.Forms.Panel
                With thumpne(i)
                    .BackColor = Color.White
                    .Size = New System.Drawing.Size(200, 200)
                    .Padding = New System.Windows.Forms.Padding(5, 5, 5, 5)
                    .Margin = New System.Windows.Forms.Padding(5, 5, 5, 5)
                    .BorderStyle = BorderStyle.FixedSingle
                    .Name = i


                End With
                ' Rows highlighted BlanchedAlmond in the grid get the same colour on their tile.
                If photo.Rows(i).DefaultCellStyle.BackColor = Color.BlanchedAlmond Then
                    thumpne(i).BackColor = Color.BlanchedAlmond

                End If
                pic(i) = New System.Windows.Forms.PictureBox
                With pic(i)
                    .BackColor = Color.White
                    .Size = New System.Drawing.Size(180, 135)
                    .WaitOnLoad = True
                    .BorderStyle = BorderStyle.FixedSingle
                    .Location = New System.Drawing.Size(10, 5)
                    .SizeMode = PictureBoxSizeMode.StretchImage
                    .Name = i
                End With
                thumpne(i).Controls.Add(pic(i))


                picname(i) = New System.Windows.Forms.Label
                With picname(i)

                    .ForeColor = Color.Black
                    .Size = New System.Drawing.Size(200, 30)
                    .Location = New System.Drawing.Size(0, 140)
                    .TextAlign = System.Drawing.ContentAlignment.MiddleCenter
                    .Name = i
                End With
                picname(i).Text = photo.Rows(i).Cells(1).Value

                picbasyo(i) = New System.Windows.Forms.Label
                With picbasyo(i)
                    .ForeColor = Color.Black
                    .Size = New System.Drawing.Size(200, 20)
                    .Location = New System.Drawing.Size(0, 170)
                    .TextAlign = System.Drawing.ContentAlignment.MiddleCenter
                    .Name = i

                End With
                picbasyo(i).Text = photo.Rows(i).Cells(8).Value
                AddHandler pic(i).DoubleClick, AddressOf pic_DoubleClick
                AddHandler pic(i).MouseClick, AddressOf pic_MouseClick
                AddHandler thumpne(i).Click, AddressOf thumpne_Click
                AddHandler picname(i).Click, AddressOf picname_Click
                AddHandler picbasyo(i).Click, AddressOf picbasyo_Click


                thumpne(i).Controls.Add(picname(i))
                thumpne(i).Controls.Add(picbasyo(i))

                Dim Id As String

                ' With no thumbnail file, placeholder text is drawn instead: "NoFile" when column
                ' 9 is "-", otherwise "DISC" followed by the column 9 value.
                If thumbnail(dgri) = "NoFile" Or thumbnail(dgri) Is Nothing Then
                    If photo.Rows(i).Cells(9).Value = "-" Then
                        Id = "NoFile"
                    Else
                        Id = "DISC" + photo.Rows(i).Cells(9).Value
                    End If
                    Dim font = New Font("HG創英角ｺﾞｼｯｸUB", 40)
                    Dim g As Graphics = AutoGraphics(pic(i)) '初期化とバッファリング処理
                    ''文字を描く 
                    g.DrawString(Id, font, Brushes.DarkGray, 5, 50)
                    font.Dispose()
                    '後処理
                    g.Dispose() 'Graphics の破棄

                Else

                    ' The stream stays open until the thumbnail is derived and drawn, because
                    ' Image.FromStream reads from it. Image data validation is turned off.
                    Using stm As IO.FileStream = IO.File.OpenRead(thumbnail(dgri))

                        Dim img As Image = Image.FromStream(stm, False, False)

                        ' The 250x190 thumbnail is then stretched into the 180x135 picture box by
                        ' the DrawImage call below.
                        Dim img_tb As Image = img.GetThumbnailImage(250, 190 _
                        , New Image.GetThumbnailImageAbort(AddressOf dummy) _
                        , IntPtr.Zero)


                        Dim g As Graphics = AutoGraphics(pic(i)) '初期化とバッファリング処理

                        ''画像を描く 
                        g.DrawImage(img_tb, 0, 0, pic(i).Width, pic(i).Height)
                        img_tb.Dispose()
                        img.Dispose()
                        '後処理
                        g.Dispose() 'Graphics の破棄

                    End Using
                End If

                ' Lets the tile paint and lets other handlers run mid-loop. A radio-button handler
                ' may clear the arrays or raise the cancel flags here, which the next checks
                ' detect.
                Application.DoEvents()

                ' The arrays are set to Nothing when the view is switched during DoEvents.
                ' Stopping here avoids adding a tile to a cleared panel.
                If thumpne Is Nothing Then Exit Sub

                thum.Controls.Add(thumpne(i))

            Else
            End If
            ' The check runs after every row, hidden or not. On reaching the batch limit, the
            ' position is saved and finish is set False so the next resume continues after row i.
            If now_cou >= pas1 + tate * 2 Then
                now_i = i
                finish = False
                Exit Sub
            End If

            ' cancelFlg_th is set by the grid and album radio handlers to stop this loop.
            If cancelFlg_th Then

                Exit Sub
            End If

        Next i

    End Sub

#End Region
#Region "アルバム表示"
    ''' <summary>
    ''' Album resume triggers. They run only while finish is False, meaning rows remain and no batch
    ''' is running.
    ''' </summary>
    Private Sub album_Resize(sender As Object, e As EventArgs) Handles album.Resize

        If finish = True Then Exit Sub
        re_albselect()
    End Sub
    Private Sub album_Scroll(sender As Object, e As ScrollEventArgs) Handles album.Scroll
        If e.ScrollOrientation = System.Windows.Forms.ScrollOrientation.VerticalScroll Then
            ' Scrolling upward never loads more cards.
            If e.NewValue - e.OldValue < 0 Then Exit Sub
            If finish = True Then Exit Sub
            re_albselect()
        End If
    End Sub
    Private Sub album_MouseWheel(sender As Object, e As MouseEventArgs) Handles album.MouseWheel

        ' A positive delta means the wheel turned upward, which is ignored.
        If e.Delta > 0 Then Exit Sub
        If finish = True Then Exit Sub

        re_albselect()

    End Sub

    ''' <summary>
    ''' The album version of the batch loop. Each card is 500 pixels wide plus 10 of margin, giving
    ''' 510 per column, and a batch is tate * 4 cards. For example, a width of 1100 gives tate 2 and
    ''' eight cards. cancelFlg_al is cleared at both the start and the end.
    ''' </summary>
    Private Sub re_albselect()   '右下を表示したときの再表示 

        cancelFlg_al = False

        finish = True

        Dim count As Integer
        count = photo.RowCount

        Dim pichai As Integer

        pichai = 0
        Dim tate As Integer
        tate = album.Width \ 510
        Dim yoko As Double
        yoko = Math.Ceiling(album.Height / 240)
        Dim bai As Integer
        bai = tate * yoko
        Dim pas1 As Integer
        pas1 = now_cou
        Dim i As Integer
        For i = now_i + 1 To count - 1
            Dim dgri As Integer
            dgri = photo.Rows(i).Cells(11).Value
            If photo.Rows(i).Visible = True Then

                now_cou = now_cou + 1

                albpne(i) = New System.Windows.Forms.Panel
                With albpne(i)
                    .BackColor = Color.White
                    .Size = New System.Drawing.Size(500, 230)
                    .Padding = New System.Windows.Forms.Padding(5, 5, 5, 5)
                    .Margin = New System.Windows.Forms.Padding(5, 5, 5, 5)
                    .BorderStyle = BorderStyle.FixedSingle

                End With
                alb(i) = New System.Windows.Forms.PictureBox
                With alb(i)
                    .BackColor = Color.White
                    .Size = New System.Drawing.Size(250, 190)
                    .WaitOnLoad = True
                    .BorderStyle = BorderStyle.FixedSingle
                    .Location = New System.Drawing.Size(10, 20)
                    .SizeMode = PictureBoxSizeMode.StretchImage
                    .Name = i
                End With

                albpne(i).Controls.Add(alb(i))


                ' A read-only two-column grid on each card lists nine fields from photo columns 0
                ' through 8.
                albdita(i) = New System.Windows.Forms.DataGridView
                With albdita(i)
                    .Location = New Size(270, 10)
                    .Size = New System.Drawing.Size(225, 210)
                    .ColumnCount = 2 ' 列数
                    .Columns(0).HeaderText = "項目"
                    .Columns(1).HeaderText = "値"
                    .ColumnHeadersVisible = False
                    .RowHeadersVisible = False
                    .DefaultCellStyle.BackColor = Color.White
                    .Columns(1).DefaultCellStyle.SelectionBackColor = Color.White
                    .Columns(1).DefaultCellStyle.SelectionForeColor = Color.Black
                    .Columns(0).Width = 70
                    .Columns(1).Width = 135
                    .Columns(0).DefaultCellStyle.BackColor = Color.LightCyan
                    .Columns(0).DefaultCellStyle.SelectionBackColor = Color.LightCyan
                    .Columns(0).DefaultCellStyle.SelectionForeColor = Color.Black
                    .RowHeadersVisible = False
                    .BackgroundColor = Color.White
                    .BorderStyle = BorderStyle.None ' なし
                    .GridColor = Color.Black ' 枠線を

                    .AllowUserToAddRows = False ' 行の追加をユーザー操作で禁止
                    .AllowUserToDeleteRows = False ' 行の削除をユーザー操作で禁止
                    .AllowUserToResizeColumns = False ' 列の幅変更をユーザー操作で禁止
                    .AllowUserToResizeRows = False ' 行の高さ変更をユーザー操作で禁止
                    .ReadOnly = True ' すべてのセルを読み取り専用に(編集禁止)
                    ' Clears the current cell so no cell starts out highlighted.
                    .CurrentCell = Nothing ' セル選択をさせない

                End With
                If photo.Rows(i).DefaultCellStyle.BackColor = Color.BlanchedAlmond Then
                    albpne(i).BackColor = Color.BlanchedAlmond
                    albdita(i).BackgroundColor = Color.BlanchedAlmond
                End If

                albdita(i).Rows.Add("シリアル番号", photo.Rows(i).Cells(0).Value)
                albdita(i).Rows.Add("写真タイトル", photo.Rows(i).Cells(1).Value)
                albdita(i).Rows.Add("大分類", photo.Rows(i).Cells(2).Value)
                albdita(i).Rows.Add("写真区分", photo.Rows(i).Cells(3).Value)
                albdita(i).Rows.Add("工種", photo.Rows(i).Cells(4).Value)
                albdita(i).Rows.Add("種別", photo.Rows(i).Cells(5).Value)
                albdita(i).Rows.Add("細別", photo.Rows(i).Cells(6).Value)
                albdita(i).Rows.Add("撮影日", photo.Rows(i).Cells(7).Value)
                albdita(i).Rows.Add("撮影箇所", photo.Rows(i).Cells(8).Value)

                AddHandler alb(i).DoubleClick, AddressOf pic_DoubleClick
                ' Only the picture is named with the row index. Its right-click handler relies on
                ' that name.
                AddHandler alb(i).MouseClick, AddressOf alb_MouseClick
                AddHandler albpne(i).Click, AddressOf albpne_Click
                albpne(i).Controls.Add(albdita(i))

                Dim Id As String

                If thumbnail(dgri) = "NoFile" Or thumbnail(dgri) Is Nothing Then
                    If photo.Rows(i).Cells(9).Value = "-" Then
                        Id = "NoFile"
                    Else
                        Id = "DISC" + photo.Rows(i).Cells(9).Value
                    End If
                    Dim font = New Font("HG創英角ｺﾞｼｯｸUB", 40)
                    Dim g As Graphics = AutoGraphics(alb(i)) '初期化とバッファリング処理
                    ''文字を描く 
                    g.DrawString(Id, font, Brushes.DarkGray, 5, 50)
                    font.Dispose()
                    '後処理
                    g.Dispose() 'Graphics の破棄

                Else


                    Using stm As IO.FileStream = IO.File.OpenRead(thumbnail(dgri))

                        Dim img As Image = Image.FromStream(stm, False, False)
                        Dim img_tb As Image = img.GetThumbnailImage(250, 190 _
                        , New Image.GetThumbnailImageAbort(AddressOf dummy) _
                        , IntPtr.Zero)


                        Dim g As Graphics = AutoGraphics(alb(i)) '初期化とバッファリング処理

                        ''画像を描く 
                        g.DrawImage(img_tb, 0, 0, img_tb.Width, img_tb.Height)
                        img_tb.Dispose()
                        img.Dispose()
                        '後処理
                        g.Dispose() 'Graphics の破棄

                    End Using
                End If


                Application.DoEvents()
                ' Exit For, not Exit Sub, so the collection and the flag reset after the loop
                ' still run.
                If albpne Is Nothing Then Exit For
                album.Controls.Add(albpne(i))
            Else

            End If
            ' On reaching the batch limit, the position is saved and finish is set False so a
            ' later scroll, wheel or resize continues from row i + 1.
            If now_cou >= pas1 + tate * 4 Then
                now_i = i
                finish = False
                Exit For
            End If

            If cancelFlg_al Then
                Exit For
            End If

        Next i
        ' Forces a collection after each batch so discarded images and controls are finalised.
        GC.Collect()
        GC.WaitForPendingFinalizers()
        cancelFlg_al = False
    End Sub

#End Region

#Region "ラジオボタンで右下を変更"
    ''' <summary>
    ''' Stops both builders, frees the tiles of both panels and drops their arrays, then shows the
    ''' grid. Any exception in this sequence is swallowed.
    ''' </summary>
    Private Sub pkubun1_CheckedChanged(sender As Object, e As EventArgs) Handles pkubun1.CheckedChanged


        cancelFlg_th = True
        cancelFlg_al = True
        finish = True
        Try

            If pkubun1.Checked = True Then
                DisposeTiles(thum)
                thum.Controls.Clear()
                pic = Nothing
                thumpne = Nothing
                picname = Nothing
                DisposeTiles(album)
                album.Controls.Clear()
                albpne = Nothing
                alb = Nothing
                albdita = Nothing
                GC.Collect()
                GC.WaitForPendingFinalizers()
                thum.Visible = False
                album.Visible = False
                photo.Visible = True

            End If

        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Only the album builder is cancelled before the thumbnail panel is cleared and rebuilt
    ''' through picselect.
    ''' </summary>
    Private Sub pkubun2_CheckedChanged(sender As Object, e As EventArgs) Handles pkubun2.CheckedChanged

        cancelFlg_al = True
        finish = True


        If pkubun2.Checked = True Then
            photo.Visible = False
            album.Visible = False
            DisposeTiles(thum)
            thum.Controls.Clear()

            pic = Nothing
            thumpne = Nothing
            picname = Nothing
            GC.Collect()
            GC.WaitForPendingFinalizers()
            thum.Visible = True
            ' Focus goes to the thumbnail panel before it is rebuilt.
            thum.Select()
            picselect()

        End If
    End Sub


    ''' <summary>
    ''' Only the thumbnail builder is cancelled before the album panel is cleared and rebuilt
    ''' through albselect.
    ''' </summary>
    Private Sub pkubun3_CheckedChanged(sender As Object, e As EventArgs) Handles pkubun3.CheckedChanged

        cancelFlg_th = True
        finish = True
        If pkubun3.Checked = True Then
            photo.Visible = False
            thum.Visible = False
            DisposeTiles(album)
            album.Controls.Clear()

            albpne = Nothing
            alb = Nothing
            albdita = Nothing
            GC.Collect()
            GC.WaitForPendingFinalizers()
            album.Visible = True
            ' Focus goes to the album panel so its MouseWheel handler above receives wheel input.
            album.Select()
            albselect()

        End If
    End Sub

#End Region
    ''' <summary>
    ''' Clicking empty panel space gives the panel focus. The tile click handlers below do the same.
    ''' </summary>
    Private Sub TH_ButtonClick(sender As Object, e As EventArgs) Handles thum.Click
        thum.Select()
    End Sub
    Private Sub AL_ButtonClick(sender As Object, e As EventArgs) Handles album.Click
        album.Select()
    End Sub
    ''' <summary>
    ''' On right-click, column 10 of the photo row named by the control gives the picture file name.
    ''' Dir(openfile) returns the opened file's name when the file exists. If that name is
    ''' PHOTO.XML, pictures are under root\PIC, otherwise under root\PHOTO\PIC. The full path is
    ''' stored in safile before the menu opens at the cursor.
    ''' </summary>
    Private Sub pic_MouseClick(sender As Object, e As MouseEventArgs)
        If e.Button = Windows.Forms.MouseButtons.Right Then
            Dim tag__ As String
            tag__ = CType(photo.Rows(sender.name).Cells(10).Value, String)

            If Dir(openfile) = "PHOTO.XML" Then
                safile = root + "\PIC\" + tag__
            Else
                safile = root + "\PHOTO\PIC\" + tag__
            End If

            ContextMenuStrip1.Show(MousePosition)
        Else
            thum.Select()
        End If

    End Sub
    Private Sub thumpne_Click(sender As Object, e As EventArgs)

        thum.Select()
    End Sub

    Private Sub picname_Click(sender As Object, e As EventArgs)
        thum.Select()
    End Sub
    Private Sub picbasyo_Click(sender As Object, e As EventArgs)
        thum.Select()
    End Sub
    ''' <summary>
    ''' Same as pic_MouseClick, but a left click focuses the album panel instead.
    ''' </summary>
    Private Sub alb_MouseClick(sender As Object, e As MouseEventArgs)
        If e.Button = Windows.Forms.MouseButtons.Right Then

            Dim tag__ As String
            tag__ = CType(photo.Rows(sender.name).Cells(10).Value, String)


            If Dir(openfile) = "PHOTO.XML" Then
                safile = root + "\PIC\" + tag__
            Else
                safile = root + "\PHOTO\PIC\" + tag__
            End If
            ContextMenuStrip1.Show(MousePosition)
        Else
            album.Select()
        End If

    End Sub
    Private Sub albpne_Click(sender As Object, e As EventArgs)

        album.Select()
    End Sub

    ''' <summary>
    ''' Shared by thumbnail and album pictures. The control's Name, which is its row index, becomes
    ''' pic_num for pic_syousai.
    ''' </summary>
    Private Sub pic_DoubleClick(ByVal sender As Object, ByVal e As EventArgs)
        pic_num = sender.name
        pic_syousai()

    End Sub
    ''' <summary>
    ''' Row index -1 is the header row, so double-clicking a header opens nothing.
    ''' </summary>
    Private Sub hyou_DoubleClick(ByVal sender As Object, ByVal e As DataGridViewCellEventArgs)
        pic_num = e.RowIndex
        If pic_num < 0 Then Exit Sub

        pic_syousai()

    End Sub

    ''' <summary>
    ''' The grid variant of the right-click menu. It reads column 10 from the clicked grid itself
    ''' rather than from photo, and ignores header clicks.
    ''' </summary>
    Private Sub hyou_CellMouseClick(sender As Object, e As DataGridViewCellMouseEventArgs)

        Dim Dg As DataGridView

        Dg = sender

        If e.Button = Windows.Forms.MouseButtons.Right Then

            If e.RowIndex >= 0 Then
                Dim tag__ As String
                tag__ = CType(Dg.Item(10, e.RowIndex).Value, String)

                If Dir(openfile) = "PHOTO.XML" Then
                    safile = root + "\PIC\" + tag__
                Else
                    safile = root + "\PHOTO\PIC\" + tag__
                End If
                ContextMenuStrip1.Show(MousePosition)
            End If
        End If
    End Sub

End Class
