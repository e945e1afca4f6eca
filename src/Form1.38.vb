' Handles painting and clicks for the river-data grids on Form1. Painting hides the focus
' rectangle, and in the second grid blank cells look merged with the cell above. Clicking a
' survey-detail cell reloads the survey XML and fills a Form3 grid with that entry's folders and
' attributes. Clicking a result-file cell opens the file, and right-clicking stores its path in
' safile and shows a context menu. Both file handlers build the path the same way from root, the
' open file's name and two grid columns, and use it only once IsInFolder places it under the base
' folder.
Imports System.Windows.Forms
Imports System.Xml
Imports System.IO

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    '--- 河川データ
    Private Sub kasen_h_CellPainting(ByVal sender As Object, ByVal e As DataGridViewCellPaintingEventArgs)
        ' Only data cells are custom-painted; header cells (index -1) keep the grid's default
        ' painting.
        If e.ColumnIndex >= 0 And e.RowIndex >= 0 Then
            ' Removing the Focus flag paints every part except the dotted focus outline, and
            ' Handled = True stops the grid from painting the cell a second time with it.
            Dim paintParts As DataGridViewPaintParts = _
                e.PaintParts And Not DataGridViewPaintParts.Focus
            e.Paint(e.ClipBounds, paintParts)
            e.Handled = True
        End If
    End Sub

    Private Sub kasen_h_CellClick(ByVal sender As Object, ByVal e As DataGridViewCellEventArgs)
        Dim dgv As DataGridView = DirectCast(sender, DataGridView)
        If e.RowIndex >= 0 And _
            dgv.Columns(e.ColumnIndex).Name = "測量情報詳細" Then
            Dim f As New Form3()
            ' The title comes from the cell four columns left of the clicked one and the survey
            ' index from the cell one column left, so the grid's column order must keep these
            ' offsets; for example, a click in column 5 reads columns 1 and 4.
            f.Label1.Text = "測量情報詳細：" + dgv(e.ColumnIndex - 4, e.RowIndex).Value
            Try
                Dim xmlDoc As New XmlDocument()
                ' n is a zero-based position among all 測量情報 elements of survfile in document
                ' order, and the file is reloaded on every click.
                Dim n As Integer = dgv(e.ColumnIndex - 1, e.RowIndex).Value
                xmlDoc.Load(survfile)
                Dim survNode As XmlNodeList = xmlDoc.GetElementsByTagName("測量情報")
                ' Each field is tested with SelectNodes first because Item gives Nothing for a
                ' missing child; for the three folders and the map level a missing element still
                ' adds a row showing "-".
                If survNode(n).SelectNodes("測量記録フォルダパス名").Count = 0 Then
                    f.DataGridView2.Rows.Add("測", "量記録フォルダ", "-")
                Else
                    f.DataGridView2.Rows.Add("測", _
                                             "量記録フォルダ", _
                                             survNode(n).Item("測量記録フォルダパス名").InnerText)
                End If
                If survNode(n).SelectNodes("測量成果フォルダパス名").Count = 0 Then
                    f.DataGridView2.Rows.Add("測", "量成果フォルダ", "-")
                Else
                    f.DataGridView2.Rows.Add("測", _
                                             "量成果フォルダ", _
                                             survNode(n).Item("測量成果フォルダパス名").InnerText)
                End If
                If survNode(n).SelectNodes("その他データフォルダパス名").Count = 0 Then
                    f.DataGridView2.Rows.Add("そ", "の他データフォルダ", "-")
                Else
                    f.DataGridView2.Rows.Add("そ", _
                                             "の他データフォルダ", _
                                             survNode(n).Item("その他データフォルダパス名").InnerText)
                End If
                ' The map level sits under 等級精度, so a path query is used and its first match is
                ' shown.
                If survNode(n).SelectNodes("等級精度/地図情報レベル").Count = 0 Then
                    f.DataGridView2.Rows.Add("地", "図情報レベル", "-")
                Else
                    f.DataGridView2.Rows.Add("地", _
                                             "図情報レベル", _
                                             survNode(n).SelectNodes("等級精度/地図情報レベル").Item(0).InnerText)
                End If
                ' From here on, a missing element or empty text adds no row; a known code gains a
                ' label, so "2" shows as "2 ：カラー", and any other non-empty code is shown as it is.
                If survNode(n).SelectNodes("画像種別").Count = 0 Then
                Else
                    Dim se As String = survNode(n).Item("画像種別").InnerText
                    If se = "1" Then
                        f.DataGridView2.Rows.Add("画", "像種別", _
                                                 se + " ：白黒")
                    ElseIf se = "2" Then
                        f.DataGridView2.Rows.Add("画", "像種別", _
                                                 se + " ：カラー")
                    ElseIf se = "" Then
                    Else
                        f.DataGridView2.Rows.Add("画", "像種別", se)
                    End If
                End If
                ' Resolution, area and distance show the raw text with a unit appended, for
                ' example "0.5" becomes "0.5 m"; the text is not checked as a number.
                If survNode(n).SelectNodes("解像度").Count = 0 Then
                Else
                    If survNode(n).Item("解像度").InnerText = "" Then
                    Else
                        f.DataGridView2.Rows.Add("解", "像度", _
                                                 survNode(n).Item("解像度").InnerText + " m")
                    End If
                End If
                If survNode(n).SelectNodes("アナログデジタル区分").Count = 0 Then
                Else
                    Dim se As String = survNode(n).Item("アナログデジタル区分").InnerText
                    If se = "1" Then
                        f.DataGridView2.Rows.Add("ア", "ナログデジタル区分", _
                                                 se + " ：アナログ")
                    ElseIf se = "2" Then
                        f.DataGridView2.Rows.Add("ア", "ナログデジタル区分", _
                                                 se + " ：デジタル")
                    ElseIf se = "" Then
                    Else
                        f.DataGridView2.Rows.Add("ア", "ナログデジタル区分", _
                                                 se)
                    End If
                End If
                ' This field has three known codes, with 3 marking a periodic survey.
                If survNode(n).SelectNodes("新規修正区分").Count = 0 Then
                Else
                    Dim se As String = survNode(n).Item("新規修正区分").InnerText
                    If se = "1" Then
                        f.DataGridView2.Rows.Add("新", "規修正区分", _
                                                 se + " ：新規測量")
                    ElseIf se = "2" Then
                        f.DataGridView2.Rows.Add("新", "規修正区分", _
                                                 se + " ：修正測量")
                    ElseIf se = "3" Then
                        f.DataGridView2.Rows.Add("新", "規修正区分", _
                                                 se + " ：定期測量")
                    ElseIf se = "" Then
                    Else
                        f.DataGridView2.Rows.Add("新", "規修正区分", _
                                                 se)
                    End If
                End If
                If survNode(n).SelectNodes("面積").Count = 0 Then
                Else
                    If survNode(n).Item("面積").InnerText = "" Then
                    Else
                        f.DataGridView2.Rows.Add("面", "積", _
                                                 survNode(n).Item("面積").InnerText + " km2")
                    End If
                End If
                If survNode(n).SelectNodes("距離").Count = 0 Then
                Else
                    If survNode(n).Item("距離").InnerText = "" Then
                    Else
                        f.DataGridView2.Rows.Add("距", "離", _
                                                 survNode(n).Item("距離").InnerText + " km")
                    End If
                End If
                If survNode(n).SelectNodes("点数").Count = 0 Then
                Else
                    If survNode(n).Item("点数").InnerText = "" Then
                    Else
                        f.DataGridView2.Rows.Add("点", "数", _
                                                 survNode(n).Item("点数").InnerText)
                    End If
                End If
                If survNode(n).SelectNodes("モデル数").Count = 0 Then
                Else
                    If survNode(n).Item("モデル数").InnerText = "" Then
                    Else
                        f.DataGridView2.Rows.Add("モ", "デル数", _
                                                 survNode(n).Item("モデル数").InnerText)
                    End If
                End If

            Catch ex As Exception
                ' An unreadable file, a non-numeric index or an index with no matching element
                ' ends up here; rows already added stay in place.
                MsgBox("測量情報を読み込めません。", MsgBoxStyle.Information, "測量情報詳細")
            End Try
            ' The detail form is shown without blocking, even after an error.
            f.Show()
        End If
    End Sub

    Private Sub kasen_h2_CellPainting(ByVal sender As Object, ByVal e As DataGridViewCellPaintingEventArgs)
        Dim dgv As DataGridView = DirectCast(sender, DataGridView)
        ' The row count is read once so the last row can be recognised below.
        Dim hyouRows As Integer = dgv.Rows.Count

        ' Any error in the border steps below is skipped and painting continues.
        On Error Resume Next

        ' Every bottom border is removed, and a top border is drawn only above non-empty cells, so
        ' a value written once and left blank in the following rows reads as one merged block.
        e.AdvancedBorderStyle.Bottom = DataGridViewAdvancedCellBorderStyle.None

        If e.Value = "" Then

        Else
            e.AdvancedBorderStyle.Top = dgv.AdvancedCellBorderStyle.Top
        End If

        ' The last row gets the grid's bottom border back to close the table.
        If e.RowIndex = hyouRows - 1 Then
            e.AdvancedBorderStyle.Bottom = dgv.AdvancedCellBorderStyle.Bottom
        End If

        If e.ColumnIndex >= 0 And e.RowIndex >= 0 Then
            Dim paintParts As DataGridViewPaintParts = _
                e.PaintParts And Not DataGridViewPaintParts.Focus
            e.Paint(e.ClipBounds, paintParts)
            e.Handled = True
        End If
    End Sub

    Private Sub kasen_h2_CellClick(ByVal sender As Object, ByVal e As DataGridViewCellEventArgs)
        Dim dgv As DataGridView = DirectCast(sender, DataGridView)
        If e.RowIndex >= 0 And _
            dgv.Columns(e.ColumnIndex).Name = "成果ファイル名" Then
            ' The file name is in the clicked column and its relative folder is six columns to the
            ' right; the two are joined directly, so the folder text must end with a separator.
            Dim linkf As String = dgv(e.ColumnIndex, e.RowIndex).Value
            Dim lpath As String = dgv(e.ColumnIndex + 6, e.RowIndex).Value
            Dim afile As String
            Dim baseDir As String
            ' When the opened file is SURVEY.XML, root is the SURVEY folder itself. Otherwise,
            ' including when Dir finds no file and returns "", the SURVEY folder is added under
            ' root.
            If Dir(openfile) = "SURVEY.XML" Then
                baseDir = root + "\KASEN\"
                afile = root + "\KASEN\" + lpath + linkf

            Else
                baseDir = root + "\SURVEY\KASEN\"
                afile = root + "\SURVEY\KASEN\" + lpath + linkf

            End If
            ' The file is opened only if it exists and its resolved path stays under baseDir;
            ' Process.Start passes it to the application registered for its type.
            If IsInFolder(baseDir, afile) AndAlso File.Exists(afile) Then
                Try
                    System.Diagnostics.Process.Start(afile)

                Catch ex As Exception
                    ' Reached when the shell cannot open the file, for example when no application
                    ' is registered for its type.
                    MsgBox("このファイルは開けません。", MsgBoxStyle.Information, _
                           "ファイルを開く")
                End Try
            Else
                MsgBox("指定されたファイルが存在しません。", MsgBoxStyle.Information, _
                       "ファイルを開く")
            End If
        End If
    End Sub

    Private Sub kasen_h2_CellMouseClick(ByVal sender As Object, ByVal e As DataGridViewCellMouseEventArgs)
        ' safile is cleared on every click, with any button, so a menu action never reuses an
        ' earlier cell's path.
        safile = ""
        Dim dgv As DataGridView = DirectCast(sender, DataGridView)
        If e.Button = System.Windows.Forms.MouseButtons.Right Then
            If e.RowIndex >= 0 And _
                dgv.Columns(e.ColumnIndex).Name = "成果ファイル名" Then

                Dim linkf As String = dgv(e.ColumnIndex, e.RowIndex).Value
                ' Uses the same column offsets and base folders as kasen_h2_CellClick.
                Dim lpath As String = dgv(e.ColumnIndex + 6, e.RowIndex).Value

                Dim baseDir As String
                Dim target As String
                If Dir(openfile) = "SURVEY.XML" Then
                    baseDir = root + "\KASEN\"
                    target = root + "\KASEN\" + lpath + linkf
                Else
                    baseDir = root + "\SURVEY\KASEN\"
                    target = root + "\SURVEY\KASEN\" + lpath + linkf
                End If
                ' A path that resolves outside baseDir leaves safile empty, but the menu is still
                ' shown.
                If IsInFolder(baseDir, target) Then
                    safile = target
                End If
                ' The menu opens at the current mouse position in screen coordinates.
                ContextMenuStrip1.Show(MousePosition)
            End If
        End If
    End Sub

    Private Function IsInFolder(ByVal baseDir As String, ByVal target As String) As Boolean
        Try
            ' The base gets exactly one trailing separator so the prefix test respects folder
            ' boundaries: C:\d\KASEN does not match C:\d\KASEN2\a.pdf. GetFullPath resolves "..",
            ' so a relative folder that climbs out of the base fails the test, and case is
            ' ignored.
            Dim basePath As String = Path.GetFullPath(baseDir).TrimEnd(Path.DirectorySeparatorChar, Path.AltDirectorySeparatorChar) + Path.DirectorySeparatorChar
            Dim fullPath As String = Path.GetFullPath(target)
            Return fullPath.StartsWith(basePath, StringComparison.OrdinalIgnoreCase)
        Catch ex As Exception
            ' A path that GetFullPath rejects, for example one with invalid characters, counts as
            ' outside the folder.
            Return False
        End Try
    End Function

End Class
