' Handles two survey grids on the form: one lists survey records and opens a detail window for a
' record, the other lists result files and opens them or offers them through a context menu.
' Detail rows are read from the XML file named by survfile, and file paths are built from root
' plus a folder and a file name taken from the clicked row. Paths are built from openfile, root
' and survfile, which belong to the form, and the right-click handler leaves its path in safile
' for ContextMenuStrip1.
Option Explicit On


Imports System.IO
Imports System.Xml

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Draws each data cell with every part except the focus rectangle, so a selected cell shows no
    ''' dotted outline; header cells have index -1 and keep default painting.
    ''' </summary>
    Private Sub kiten_h_CellPainting(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellPaintingEventArgs)

        If e.ColumnIndex >= 0 And e.RowIndex >= 0 Then

            '描画が必要な時.

            'パーツを描画しないようにする
            Const paintExclude As DataGridViewPaintParts = DataGridViewPaintParts.Focus

            ' Setting Handled stops the grid from painting the cell again over this result.
            Dim Parts As DataGridViewPaintParts = e.PaintParts And Not paintExclude
            'セルを描画する
            e.Paint(e.ClipBounds, Parts)


            '描画が完了 
            e.Handled = True

        End If

    End Sub


    Private Sub kiten_h_CellClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs)

        Dim dgv As DataGridView = CType(sender, DataGridView)
        Dim nmini As XmlNodeList
        Dim number As Integer
        Dim xDoc As XmlDocument
        Dim picsyu As String
        Dim analog As String
        Dim sinki As String

        ' Columns are found by position relative to the clicked column: the title is four columns
        ' left and the record index one column left, so the grid's column order must stay fixed.
        If e.RowIndex >= 0 And dgv.Columns(e.ColumnIndex).Name = "測量情報詳細" Then

            Dim myForm3 As New Form3()
            myForm3.Label1.Text = "測量情報詳細：" + dgv.Item((e.ColumnIndex - 4), e.RowIndex).Value

            ' Any failure here, such as a missing file, an index out of range or a non-numeric
            ' cell, is reported in a message. The form is still shown with the rows added so far.
            Try
                'XMLファイルを読み込む
                xDoc = New XmlDocument()

                ' The cell value is a zero-based index into the document's 測量情報 elements; for
                ' example, 2 selects the third one.
                number = dgv.Item((e.ColumnIndex - 1), e.RowIndex).Value

                'SURVEY.XMLファイルを読み込む 
                xDoc.Load(survfile)

                'ノードの取得
                nmini = xDoc.GetElementsByTagName("測量情報")

                ' Each detail row has three cells: the first character of the label, the rest of
                ' the label, and the value. The four folder and map-level fields show "-" when the
                ' element is absent, while the later fields are simply left out when absent or
                ' empty.
                If nmini(number).SelectNodes("測量記録フォルダパス名").Count = 0 Then

                    myForm3.DataGridView2.Rows.Add("測", "量記録フォルダ", "-")

                Else

                    myForm3.DataGridView2.Rows.Add("測", "量記録フォルダ", nmini(number)("測量記録フォルダパス名").InnerText)

                End If

                If nmini(number).SelectNodes("測量成果フォルダパス名").Count = 0 Then

                    myForm3.DataGridView2.Rows.Add("測", "量成果フォルダ", "-")

                Else

                    myForm3.DataGridView2.Rows.Add("測", "量成果フォルダ", nmini(number)("測量成果フォルダパス名").InnerText)

                End If

                If nmini(number).SelectNodes("その他データフォルダパス名").Count = 0 Then

                    myForm3.DataGridView2.Rows.Add("そ", "の他データフォルダ", "-")

                Else

                    myForm3.DataGridView2.Rows.Add("そ", "の他データフォルダ", nmini(number)("その他データフォルダパス名").InnerText)

                End If

                If nmini(number).SelectNodes("等級精度/地図情報レベル").Count = 0 Then

                    myForm3.DataGridView2.Rows.Add("地", "図情報レベル", "-")

                Else

                    ' This element sits one level down under 等級精度, so a path query is used; the
                    ' element indexer only finds direct children.
                    myForm3.DataGridView2.Rows.Add("地", "図情報レベル", nmini(number).SelectNodes("等級精度/地図情報レベル").Item(0).InnerText)

                End If

                If nmini(number).SelectNodes("画像種別").Count = 0 Then

                    '画像種別なし

                Else

                    '画像種別あり
                    picsyu = nmini(number)("画像種別").InnerText

                    ' Code 1 and 2 get a readable label after the number; an empty value adds no
                    ' row, and any other value is shown as it is.
                    If picsyu = "1" Then
                        myForm3.DataGridView2.Rows.Add("画", "像種別", picsyu & " ：白黒")
                    ElseIf picsyu = "2" Then
                        myForm3.DataGridView2.Rows.Add("画", "像種別", picsyu & " ：カラー")
                    ElseIf picsyu = "" Then
                    Else
                        myForm3.DataGridView2.Rows.Add("画", "像種別", picsyu)
                    End If

                End If

                If nmini(number).SelectNodes("解像度").Count = 0 Then

                    '解像度なし

                Else

                    '解像度あり
                    If nmini(number)("解像度").InnerText = "" Then
                    Else
                        ' The unit is appended to the raw text without checking that it is
                        ' numeric.
                        myForm3.DataGridView2.Rows.Add("解", "像度", nmini(number)("解像度").InnerText & " m")

                    End If

                End If

                If nmini(number).SelectNodes("アナログデジタル区分").Count = 0 Then

                    'アナログデジタル区分なし

                Else

                    'アナログデジタル区分あり
                    analog = nmini(number)("アナログデジタル区分").InnerText

                    If analog = "1" Then
                        myForm3.DataGridView2.Rows.Add("ア", "ナログデジタル区分", analog & " ：アナログ")
                    ElseIf analog = "2" Then
                        myForm3.DataGridView2.Rows.Add("ア", "ナログデジタル区分", analog & " ：デジタル")
                    ElseIf analog = "" Then
                    Else
                        myForm3.DataGridView2.Rows.Add("ア", "ナログデジタル区分", analog)
                    End If

                End If

                If nmini(number).SelectNodes("新規修正区分").Count = 0 Then

                    '新規修正区分なし

                Else

                    '新規修正区分あり
                    sinki = nmini(number)("新規修正区分").InnerText

                    ' This field has three known codes rather than two; unknown codes are shown
                    ' unchanged.
                    If sinki = "1" Then
                        myForm3.DataGridView2.Rows.Add("新", "規修正区分", sinki & " ：新規測量")
                    ElseIf sinki = "2" Then
                        myForm3.DataGridView2.Rows.Add("新", "規修正区分", sinki & " ：修正測量")
                    ElseIf sinki = "3" Then
                        myForm3.DataGridView2.Rows.Add("新", "規修正区分", sinki & " ：定期測量")
                    ElseIf sinki = "" Then
                    Else
                        myForm3.DataGridView2.Rows.Add("新", "規修正区分", sinki)
                    End If

                End If

                If nmini(number).SelectNodes("面積").Count = 0 Then

                Else

                    If nmini(number)("面積").InnerText = "" Then
                    Else
                        myForm3.DataGridView2.Rows.Add("面", "積", nmini(number)("面積").InnerText & " km2")
                    End If

                End If

                If nmini(number).SelectNodes("距離").Count = 0 Then

                Else

                    If nmini(number)("距離").InnerText = "" Then
                    Else
                        myForm3.DataGridView2.Rows.Add("距", "離", nmini(number)("距離").InnerText & " km")
                    End If

                End If

                If nmini(number).SelectNodes("点数").Count = 0 Then

                Else

                    If nmini(number)("点数").InnerText = "" Then
                    Else
                        myForm3.DataGridView2.Rows.Add("点", "数", nmini(number)("点数").InnerText)
                    End If

                End If

                If nmini(number).SelectNodes("モデル数").Count = 0 Then

                Else

                    If nmini(number)("モデル数").InnerText = "" Then
                    Else
                        myForm3.DataGridView2.Rows.Add("モ", "デル数", nmini(number)("モデル数").InnerText)
                    End If

                End If

            Catch ex As Exception
                MsgBox("測量情報を読み込めません。", MsgBoxStyle.Information, "測量情報詳細")
            End Try

            ' The form is shown even after an error, so it may hold only part of the rows.
            myForm3.Show()

        End If

    End Sub

    Private Sub kiten_h2_CellPainting(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellPaintingEventArgs)

        Dim dgv As DataGridView = CType(sender, DataGridView)
        Dim myRows As Integer = dgv.Rows.Count

        ' From here on, an error in any statement is skipped and the next one runs, including the
        ' painting below.
        On Error Resume Next
        ' Bottom lines are removed from every cell, and a top line is restored only where the cell
        ' has a value. A run of empty cells under a filled one therefore reads as one block with
        ' the filled one.
        e.AdvancedBorderStyle.Bottom = DataGridViewAdvancedCellBorderStyle.None
        If e.Value = "" Then
        Else
            e.AdvancedBorderStyle.Top = dgv.AdvancedCellBorderStyle.Top
        End If

        ' Rows.Count - 1 is the last row's index; that row gets its bottom line back so the grid
        ' is closed at the bottom.
        If e.RowIndex = myRows - 1 Then
            e.AdvancedBorderStyle.Bottom = dgv.AdvancedCellBorderStyle.Bottom
        End If

        If e.ColumnIndex >= 0 And e.RowIndex >= 0 Then

            '描画が必要な時.

            'パーツを描画しないようにする
            Const paintExclude As DataGridViewPaintParts = DataGridViewPaintParts.Focus

            Dim Parts As DataGridViewPaintParts = e.PaintParts And Not paintExclude
            'セルを描画する
            e.Paint(e.ClipBounds, Parts)

            '描画が完了 
            e.Handled = True

        End If

    End Sub

    Private Sub kiten_h2_CellClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs)

        Dim dgv As DataGridView = CType(sender, DataGridView)
        Dim safilename As String
        Dim folder As String
        Dim navi1 As String

        ' The file name is in the clicked column and its folder six columns to the right; the
        ' folder is joined directly to the name, so it must end with its own separator.
        If e.RowIndex >= 0 And dgv.Columns(e.ColumnIndex).Name = "成果ファイル名" Then

            safilename = dgv.Item(e.ColumnIndex, e.RowIndex).Value
            folder = dgv.Item((e.ColumnIndex + 6), e.RowIndex).Value

            ' Dir returns the bare file name when openfile exists. When the opened file is
            ' SURVEY.XML, root is taken as already being the SURVEY folder; otherwise SURVEY is
            ' added. For example, root C:\d, folder A\ and name x.pdf give
            ' C:\d\SURVEY\KITEN\A\x.pdf.
            If Dir(openfile) = "SURVEY.XML" Then
                navi1 = root + "\KITEN\" + folder + safilename
            Else
                navi1 = root + "\SURVEY\KITEN\" + folder + safilename
            End If

            If File.Exists(navi1) Then

                'ファイル実行
                Try
                    ' The path is passed to Process.Start; any failure is shown as a message
                    ' instead of ending the handler.
                    System.Diagnostics.Process.Start(navi1)
                Catch ex As Exception
                    MsgBox("このファイルは開けません。", MsgBoxStyle.Information, "ファイルを開く")
                End Try

            Else
                MsgBox("指定されたファイルが存在しません。", MsgBoxStyle.Information, "ファイルを開く")
            End If

            '実行終わり

        End If

    End Sub

    Private Sub kiten_h2_CellMouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellMouseEventArgs)

        ' safile is cleared first, so a click that is not a right-click on a file name leaves no
        ' stale path for the menu.
        safile = ""

        Dim dgv As DataGridView = CType(sender, DataGridView)
        Dim safilename As String
        Dim folder As String

        If e.Button = Windows.Forms.MouseButtons.Right Then

            If e.RowIndex >= 0 And dgv.Columns(e.ColumnIndex).Name = "成果ファイル名" Then

                safilename = dgv.Item(e.ColumnIndex, e.RowIndex).Value
                folder = dgv.Item((e.ColumnIndex + 6), e.RowIndex).Value

                ' The path is built the same way as in kiten_h2_CellClick, but the file's
                ' existence is not checked here.
                If Dir(openfile) = "SURVEY.XML" Then
                    safile = root + "\KITEN\" + folder + safilename
                Else
                    safile = root + "\SURVEY\KITEN\" + folder + safilename
                End If

                ' The menu opens at the screen cursor position while safile holds the chosen
                ' file's path.
                ContextMenuStrip1.Show(MousePosition)

            End If

        End If

    End Sub
End Class
