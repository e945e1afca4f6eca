' Event handlers for two grids. The first grid lists survey entries; its detail-button column
' opens a Form3 filled with fields read from the XML file in survfile. The second grid lists
' result files. A left click on the file-name column opens the file with the shell, and a right
' click stores the path in safile and shows ContextMenuStrip1. Both click paths build the folder
' the same way, from root and the shape of openfile. Both paint handlers take over drawing of data
' cells.
Imports System.IO
Imports System.Runtime.InteropServices
Imports System.Xml

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Data cells are drawn with every part except the border. Setting Handled stops the grid from
    ''' drawing its default border afterwards. Header cells (index -1) keep default painting.
    ''' </summary>
    Private Sub rosen_h_CellPainting(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellPaintingEventArgs)

        If e.ColumnIndex >= 0 And e.RowIndex >= 0 Then
            'ペイントパーツから境界線パーツを取り除く
            Dim paint As DataGridViewPaintParts = _
                e.PaintParts And Not DataGridViewPaintParts.Border
            'ボタンを描画する
            e.Paint(e.ClipBounds, paint)
            e.Handled = True
        End If

    End Sub

    Private Sub rosen_h_CellClick(ByVal sender As Object, ByVal e As DataGridViewCellEventArgs)

        Dim senderGrid As DataGridView = DirectCast(sender, DataGridView)
        '特定の列かつ、行番号が0以上（ヘッダーでない）かを調べる
        If e.RowIndex >= 0 And senderGrid.Columns(e.ColumnIndex).Name = "測量情報詳細" Then
            '成果閲覧ボタンがクリックされたとき、表示や案内等を行う
            Dim frm4 As New Form3
            ' The title comes from the cell four columns left of the button column, so the column
            ' order must stay fixed.
            frm4.Label1.Text = "測量情報詳細：" + senderGrid(e.ColumnIndex - 4, e.RowIndex).Value

            Try

                Dim xml As New XmlDocument
                ' The cell one column left must hold the zero-based position of the entry among
                ' all 測量情報 elements in document order. A non-numeric value throws and lands in the
                ' Catch.
                Dim srow As Integer = senderGrid(e.ColumnIndex - 1, e.RowIndex).Value '選択行数

                ' The file is reloaded on every click, so each detail window reflects the file as
                ' it is on disk at that moment.
                xml.Load(survfile)
                Dim xns As XmlNodeList
                xns = xml.GetElementsByTagName("測量情報")

                If xns(srow).SelectNodes("測量記録フォルダパス名").Count = 0 Then
                    ' Each row holds three cells: the label's first character, the rest of the
                    ' label, and the value. The first four fields show "-" when the element is
                    ' absent.
                    frm4.DataGridView2.Rows.Add({"測", "量記録フォルダ", "-"})
                Else
                    frm4.DataGridView2.Rows.Add({"測", "量記録フォルダ", xns(srow)("測量記録フォルダパス名").InnerText})
                End If
                If xns(srow).SelectNodes("測量成果フォルダパス名").Count = 0 Then
                    frm4.DataGridView2.Rows.Add({"測", "量成果フォルダ", "-"})
                Else
                    frm4.DataGridView2.Rows.Add({"測", "量成果フォルダ", xns(srow)("測量成果フォルダパス名").InnerText})
                End If
                If xns(srow).SelectNodes("その他データフォルダパス名").Count = 0 Then
                    frm4.DataGridView2.Rows.Add({"そ", "の他データフォルダ", "-"})
                Else
                    frm4.DataGridView2.Rows.Add({"そ", "の他データフォルダ", xns(srow)("その他データフォルダパス名").InnerText})
                End If
                If xns(srow).SelectNodes("等級精度/地図情報レベル").Count = 0 Then
                    frm4.DataGridView2.Rows.Add({"地", "図情報レベル", "-"})
                Else
                    ' This path is nested, so it goes through SelectNodes and Item(0). The element
                    ' indexer used elsewhere only finds direct children.
                    frm4.DataGridView2.Rows.Add({"地", "図情報レベル", xns(srow).SelectNodes("等級精度/地図情報レベル").Item(0).InnerText})
                End If
                ' From here on, a field that is absent or empty adds no row at all, rather than a
                ' "-" row.
                If xns(srow).SelectNodes("画像種別").Count = 0 Then
                Else
                    ' Known codes get a label. For example, "2" becomes "2 ：カラー". An empty value
                    ' is skipped, and any other value is shown raw.
                    Select Case xns(srow)("画像種別").InnerText
                        Case "1"
                            frm4.DataGridView2.Rows.Add({"画", "像種別", xns(srow)("画像種別").InnerText + " ：白黒"})
                        Case "2"
                            frm4.DataGridView2.Rows.Add({"画", "像種別", xns(srow)("画像種別").InnerText + " ：カラー"})
                        Case ""
                        Case Else
                            frm4.DataGridView2.Rows.Add({"画", "像種別", xns(srow)("画像種別").InnerText})
                    End Select
                End If
                If xns(srow).SelectNodes("解像度").Count = 0 Then
                Else
                    If xns(srow)("解像度").InnerText = "" Then
                    Else
                        ' A unit suffix is appended. For example, "0.4" shows as "0.4 m".
                        frm4.DataGridView2.Rows.Add({"解", "像度", xns(srow)("解像度").InnerText + " m"})
                    End If
                End If
                If xns(srow).SelectNodes("アナログデジタル区分").Count = 0 Then
                Else
                    Dim ana As String = xns(srow)("アナログデジタル区分").InnerText
                    If ana = "1" Then
                        frm4.DataGridView2.Rows.Add({"ア", "ナログデジタル区分", ana + " ：アナログ"})
                    ElseIf ana = "2" Then
                        frm4.DataGridView2.Rows.Add({"ア", "ナログデジタル区分", ana + " ：デジタル"})
                    Else
                        If ana = "" Then
                        Else
                            frm4.DataGridView2.Rows.Add({"ア", "ナログデジタル区分", ana})
                        End If
                    End If
                End If
                If xns(srow).SelectNodes("新規修正区分").Count = 0 Then
                Else
                    Dim rev As String = xns(srow)("新規修正区分").InnerText
                    ' Codes 1 to 3 are labelled the same way as the image type. Other non-empty
                    ' codes pass through unchanged.
                    If rev = "1" Then
                        frm4.DataGridView2.Rows.Add({"新", "規修正区分", rev + " ：新規測量"})
                    ElseIf rev = "2" Then
                        frm4.DataGridView2.Rows.Add({"新", "規修正区分", rev + " ：修正測量"})
                    ElseIf rev = "3" Then
                        frm4.DataGridView2.Rows.Add({"新", "規修正区分", rev + " ：定期測量"})
                    Else
                        If rev = "" Then
                        Else
                            frm4.DataGridView2.Rows.Add({"新", "規修正区分", rev})
                        End If
                    End If
                End If
                If xns(srow).SelectNodes("面積").Count = 0 Then
                Else
                    If xns(srow)("面積").InnerText = "" Then
                    Else
                        frm4.DataGridView2.Rows.Add({"面", "積", xns(srow)("面積").InnerText + " km2"})
                    End If
                End If
                If xns(srow).SelectNodes("距離").Count = 0 Then
                Else
                    If xns(srow)("距離").InnerText = "" Then
                    Else
                        frm4.DataGridView2.Rows.Add({"距", "離", xns(srow)("距離").InnerText + " km"})
                    End If
                End If
                If xns(srow).SelectNodes("点数").Count = 0 Then
                Else
                    If xns(srow)("点数").InnerText = "" Then
                    Else
                        frm4.DataGridView2.Rows.Add({"点", "数", xns(srow)("点数").InnerText})
                    End If
                End If
                If xns(srow).SelectNodes("モデル数").Count = 0 Then
                Else
                    If xns(srow)("モデル数").InnerText = "" Then
                    Else
                        frm4.DataGridView2.Rows.Add({"モ", "デル数", xns(srow)("モデル数").InnerText})
                    End If
                End If
            Catch ex As Exception
                ' Any failure lands here: an unreadable file, bad XML, or an srow beyond the entry
                ' count (which leaves xns(srow) as Nothing). Rows added before the failure remain.
                MsgBox("測量情報を読み込めません。", MsgBoxStyle.Information, "測量情報詳細")
            End Try
            ' The window opens even after an error, showing whatever rows were filled.
            frm4.Show() '結果を表示
        End If

    End Sub

    ''' <summary>
    ''' Every cell loses its bottom border. The top border is restored only when the cell has a
    ''' value, and the last row regains its bottom border. As a result, empty cells merge visually
    ''' with the non-empty cell above them.
    ''' </summary>
    Private Sub rosen_h2_CellPainting(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellPaintingEventArgs)
        Dim senderGrid As DataGridView = DirectCast(sender, DataGridView)
        Dim maxrow As Integer = senderGrid.Rows.Count
        ' Any error in the border steps is skipped, and drawing continues with the next statement.
        On Error Resume Next

        e.AdvancedBorderStyle.Bottom = DataGridViewAdvancedCellBorderStyle.None

        If e.Value = "" Then
        Else
            e.AdvancedBorderStyle.Top = senderGrid.AdvancedCellBorderStyle.Top
        End If

        ' With no rows, maxrow is 0, so the header row (index -1) is the one that gets the bottom
        ' border.
        If e.RowIndex = maxrow - 1 Then
            e.AdvancedBorderStyle.Bottom = senderGrid.AdvancedCellBorderStyle.Bottom
        End If

        If e.ColumnIndex >= 0 And e.RowIndex >= 0 Then
            ' Data cells are drawn without the focus rectangle. The border changes made above
            ' still apply.
            Dim paint_rosen As DataGridViewPaintParts = e.PaintParts And Not DataGridViewPaintParts.Focus
            'ボタンを描画する
            e.Paint(e.ClipBounds, paint_rosen)
            e.Handled = True
        End If


    End Sub

    Private Sub rosen_h2_CellClick(ByVal sender As Object, ByVal e As DataGridViewCellEventArgs)

        Dim senderGrid As DataGridView = DirectCast(sender, DataGridView)
        '特定の列かつ、行番号が0以上（ヘッダーでない）かを調べる
        If e.RowIndex >= 0 And senderGrid.Columns(e.ColumnIndex).Name = "成果ファイル名" Then
            Dim cellfile As String = senderGrid(e.ColumnIndex, e.RowIndex).Value
            ' The sub-folder comes from six columns right. It is joined directly to the file name,
            ' so it must end in a backslash.
            Dim cellroot As String = senderGrid(e.ColumnIndex + 6, e.RowIndex).Value
            Dim rosenfile As String
            Dim rosenbase As String

            ' Dir returns the file name of openfile. When that name is SURVEY.XML, root already is
            ' the survey folder. Otherwise ROSEN sits under a SURVEY sub-folder. For example, root
            ' "D:\w", folder "A\" and file "b.pdf" give "D:\w\SURVEY\ROSEN\A\b.pdf".
            If Dir(openfile) = "SURVEY.XML" Then
                rosenbase = root + "\ROSEN\"
            Else
                rosenbase = root + "\SURVEY\ROSEN\"
            End If
            rosenfile = rosenbase + cellroot + cellfile
            ' AndAlso means File.Exists is only checked after IsInsideFolder passes. If either
            ' fails, the same "not found" message is shown.
            If IsInsideFolder(rosenbase, rosenfile) AndAlso File.Exists(rosenfile) = True Then 'ファイルがあるか
                Try
                    ' The file opens with whatever program the shell associates with it. A launch
                    ' failure only shows a message.
                    System.Diagnostics.Process.Start(rosenfile)
                Catch ex As Exception
                    MsgBox("このファイルは開けません。", vbInformation, "ファイルを開く")
                End Try
            Else
                MsgBox("指定されたファイルが存在しません。", vbInformation, "ファイルを開く")
            End If
        End If
    End Sub

    Private Sub rosen_h2_CellMouseClick(ByVal sender As Object, ByVal e As DataGridViewCellMouseEventArgs)
        ' safile is cleared on every mouse click, whatever the button or cell. It therefore holds
        ' a path only right after a right click on a file-name cell that passes IsInsideFolder.
        safile = ""
        Dim senderGrid As DataGridView = DirectCast(sender, DataGridView)

        If e.Button = Windows.Forms.MouseButtons.Right Then
            If e.RowIndex >= 0 And senderGrid.Columns(e.ColumnIndex).Name = "成果ファイル名" Then
                Dim cellfile As String = senderGrid(e.ColumnIndex, e.RowIndex).Value
                Dim cellroot As String = senderGrid(e.ColumnIndex + 6, e.RowIndex).Value
                Dim rosenbase As String
                If Dir(openfile) = "SURVEY.XML" Then
                    rosenbase = root + "\ROSEN\"
                Else
                    rosenbase = root + "\SURVEY\ROSEN\"
                End If

                ' Unlike the left click, this path does not check that the file exists. Only
                ' IsInsideFolder decides whether the menu appears.
                If IsInsideFolder(rosenbase, rosenbase + cellroot + cellfile) Then
                    safile = rosenbase + cellroot + cellfile
                    Me.ContextMenuStrip1.Show(Control.MousePosition)
                End If
            End If
        End If

    End Sub

End Class
