Imports System.Xml
Imports Microsoft.VisualBasic.FileIO.FileSystem
Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    '用地者情報(契約別)
    Private Sub youchi_h_CellPainting(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellPaintingEventArgs)
        ' Header cells (row or column index -1) fall through to default painting. Every data cell
        ' is painted with all of its parts except the border, so no grid lines appear between data
        ' cells.
        If e.ColumnIndex >= 0 And e.RowIndex >= 0 Then   '縦線を書かない
            Dim paintParts As DataGridViewPaintParts = e.PaintParts And Not DataGridViewPaintParts.Border
            e.Paint(e.ClipBounds, paintParts)
            e.Handled = True
        End If
    End Sub

    '契約別
    Private Sub youchi_h_CellClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs)
        Dim datagridview As DataGridView = CType(sender, DataGridView)

        ' Only clicks in the 測量情報詳細 column open the detail window. The handler relies on a fixed
        ' column layout: the title text sits four columns to the left and the record's serial
        ' number one column to the left.
        If e.RowIndex >= 0 And datagridview.Columns(e.ColumnIndex).Name = "測量情報詳細" Then
            Dim view As New Form3       'フォーム３の生成
            view.Label1.Text = "測量情報詳細：" + datagridview.Item(e.ColumnIndex - 4, e.RowIndex).Value
            Try '測量記録デ〜タ個別情報
                Dim xmlDoc As New XmlDocument
                ' sindex is the zero-based position of the record among all 測量情報 elements in
                ' survfile, converted implicitly from the cell value. A non-numeric or
                ' out-of-range value throws and is reported by the Catch below.
                Dim sindex As Integer = datagridview.Item(e.ColumnIndex - 1, e.RowIndex).Value '該当する契約の通し番号
                ' The survey file is read again on every click, so the window always shows the
                ' file's current contents.
                xmlDoc.Load(survfile)
                Dim xmlNodeList As XmlNodeList = xmlDoc.GetElementsByTagName("測量情報")

                ' SelectNodes with a bare name counts only direct child elements, and Item returns
                ' the first such child. Each of the three folder rows is always added, with "-"
                ' when the element is absent.
                If xmlNodeList(sindex).SelectNodes("測量記録フォルダパス名").Count = 0 Then
                    view.DataGridView2.Rows.Add("測", "量記録フォルダ", "-")
                Else
                    view.DataGridView2.Rows.Add("測", "量記録フォルダ", xmlNodeList(sindex).Item("測量記録フォルダパス名").InnerText)
                End If
                If xmlNodeList(sindex).SelectNodes("測量成果フォルダパス名").Count = 0 Then
                    view.DataGridView2.Rows.Add("測", "量成果フォルダ", "-")
                Else
                    view.DataGridView2.Rows.Add("測", "量成果フォルダ", xmlNodeList(sindex).Item("測量成果フォルダパス名").InnerText)
                End If
                If xmlNodeList(sindex).SelectNodes("その他データフォルダパス名").Count = 0 Then
                    view.DataGridView2.Rows.Add("そ", "の他データフォルダ", "-")
                Else
                    view.DataGridView2.Rows.Add("そ", "の他データフォルダ", xmlNodeList(sindex).Item("その他データフォルダパス名").InnerText)
                End If

                ' The map level is nested under 等級精度. Item only reaches direct children, so the
                ' nested path is read through SelectNodes(...).Item(0).
                If xmlNodeList(sindex).SelectNodes("等級精度/地図情報レベル").Count = 0 Then
                    view.DataGridView2.Rows.Add("地", "図情報レベル", "-")
                Else
                    view.DataGridView2.Rows.Add("地", "図情報レベル", xmlNodeList(sindex).SelectNodes("等級精度/地図情報レベル").Item(0).InnerText)
                End If

                ' From here on, a row is added only when the element exists and is not empty. Code
                ' values get a label, so "1" shows as "1 ：白黒". Any other non-empty code is shown
                ' as it is.
                If xmlNodeList(sindex).SelectNodes("画像種別").Count = 0 Then
                Else
                    Dim gazoshubet As String = xmlNodeList(sindex).Item("画像種別").InnerText
                    If gazoshubet = "1" Then
                        view.DataGridView2.Rows.Add("画", "像種別", gazoshubet + " ：白黒")
                    ElseIf gazoshubet = "2" Then
                        view.DataGridView2.Rows.Add("画", "像種別", gazoshubet + " ：カラー")
                    ElseIf gazoshubet = "" Then
                    Else
                        view.DataGridView2.Rows.Add("画", "像種別", gazoshubet)
                    End If
                End If

                ' Numeric fields get a unit appended to the raw text, so "0.5" is shown as "0.5
                ' m".
                If xmlNodeList(sindex).SelectNodes("解像度").Count = 0 Then
                Else
                    If xmlNodeList(sindex).Item("解像度").InnerText = "" Then

                    Else
                        view.DataGridView2.Rows.Add("解", "像度", xmlNodeList(sindex).Item("解像度").InnerText + " m")
                    End If
                End If

                If xmlNodeList(sindex).SelectNodes("アナログデジタル区分").Count = 0 Then
                Else
                    Dim adkubun As String = xmlNodeList(sindex).Item("アナログデジタル区分").InnerText
                    If adkubun = "1" Then
                        view.DataGridView2.Rows.Add("ア", "ナログデジタル区分", adkubun + " ：アナログ")
                    ElseIf adkubun = "2" Then
                        view.DataGridView2.Rows.Add("ア", "ナログデジタル区分", adkubun + " ：デジタル")
                    ElseIf adkubun = "" Then
                    Else
                        view.DataGridView2.Rows.Add("ア", "ナログデジタル区分", adkubun)
                    End If
                End If

                If xmlNodeList(sindex).SelectNodes("新規修正区分").Count = 0 Then
                Else
                    Dim sinsyu As String = xmlNodeList(sindex).Item("新規修正区分").InnerText
                    If sinsyu = "1" Then
                        view.DataGridView2.Rows.Add("新", "規修正区分", sinsyu + " ：新規測量")
                    ElseIf sinsyu = "2" Then
                        view.DataGridView2.Rows.Add("新", "規修正区分", sinsyu + " ：修正測量")
                    ElseIf sinsyu = "3" Then
                        view.DataGridView2.Rows.Add("新", "規修正区分", sinsyu + " ：定期測量")
                    ElseIf sinsyu = "" Then
                    Else
                        view.DataGridView2.Rows.Add("新", "規修正区分", sinsyu)
                    End If
                End If

                If xmlNodeList(sindex).SelectNodes("面積").Count = 0 Then
                Else
                    If xmlNodeList(sindex).Item("面積").InnerText = "" Then

                    Else
                        view.DataGridView2.Rows.Add("面", "積", xmlNodeList(sindex).Item("面積").InnerText + " km2")
                    End If
                End If

                If xmlNodeList(sindex).SelectNodes("距離").Count = 0 Then
                Else
                    If xmlNodeList(sindex).Item("距離").InnerText = "" Then

                    Else
                        view.DataGridView2.Rows.Add("距", "離", xmlNodeList(sindex).Item("距離").InnerText + " km")
                    End If
                End If

                If xmlNodeList(sindex).SelectNodes("点数").Count = 0 Then
                Else
                    If xmlNodeList(sindex).Item("点数").InnerText = "" Then

                    Else
                        view.DataGridView2.Rows.Add("点", "数", xmlNodeList(sindex).Item("点数").InnerText)
                    End If
                End If

                If xmlNodeList(sindex).SelectNodes("モデル数").Count = 0 Then
                Else
                    If xmlNodeList(sindex).Item("モデル数").InnerText = "" Then

                    Else
                        view.DataGridView2.Rows.Add("モ", "デル数", xmlNodeList(sindex).Item("モデル数").InnerText)
                    End If
                End If

            Catch ex As Exception
                ' Rows added before the failing step stay in DataGridView2, so the window can show
                ' a partial list.
                MsgBox("測量情報を読み込めません。", MsgBoxStyle.Information, "測量情報詳細")
            End Try
            ' The window is shown even after an error, because Show is outside the Try.
            view.Show()
        End If
    End Sub

    '成果別
    Private Sub youchi_h2_CellPainting(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellPaintingEventArgs)
        Dim datagridview As DataGridView = CType(sender, DataGridView)          'DataGridView1
        ' row_count - 1 is the index of the grid's last row. It is used to restore the bottom
        ' border only there.
        Dim row_count As Integer = datagridview.Rows.Count

        ' Any runtime error in the rest of this handler is skipped, and painting continues with
        ' the next statement.
        On Error Resume Next

        ' Cells lose their bottom border. Cells with text get the grid's top border back, while
        ' empty cells don't, so an empty cell has no line between it and the row above. For
        ' example, a file listed under a blank group cell joins the group above.
        e.AdvancedBorderStyle.Bottom = DataGridViewAdvancedCellBorderStyle.None

        If e.Value = "" Then
        Else
            e.AdvancedBorderStyle.Top = datagridview.AdvancedCellBorderStyle.Top
        End If

        If e.RowIndex = row_count - 1 Then
            e.AdvancedBorderStyle.Bottom = datagridview.AdvancedCellBorderStyle.Bottom
        End If

        ' The border style set above is used only when the grid paints the cell itself, which here
        ' is the header cells. Data cells are painted without their border part.
        If e.ColumnIndex >= 0 And e.RowIndex >= 0 Then   '縦線を書かない
            Dim paintParts As DataGridViewPaintParts = e.PaintParts And Not DataGridViewPaintParts.Border
            e.Paint(e.ClipBounds, paintParts)
            e.Handled = True
        End If
    End Sub

    Private Sub youchi_h2_CellClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs)

        Dim datagridview As DataGridView = CType(sender, DataGridView)

        ' Only the 成果ファイル名 column opens a file. The folder comes from the column six places to the
        ' right.
        If e.RowIndex >= 0 And datagridview.Columns(e.ColumnIndex).Name = "成果ファイル名" Then
            Dim cfile As String = datagridview.Item(e.ColumnIndex, e.RowIndex).Value        'ファイル名
            Dim myfol As String = datagridview.Item(e.ColumnIndex + 6, e.RowIndex).Value    'インデックスファイルかファイルくず入かで階層が変わる
            Dim tfile As String
            ' Dir returns only the file-name part of openfile. An exact match with "SURVEY.XML"
            ' selects the layout without the SURVEY level. For example, with root "D:\D", myfol
            ' "A\" and cfile "x.pdf", the path becomes D:\D\YOUCHI\A\x.pdf; otherwise it becomes
            ' D:\D\SURVEY\YOUCHI\A\x.pdf. myfol and cfile are joined directly, so any separator
            ' between them must come from the folder cell.
            If Dir(openfile) = "SURVEY.XML" Then        'ファイルくず入の場合
                tfile = root + "\YOUCHI\" + myfol + cfile
            Else                                        'インデックス使用のnindexの場合
                tfile = root + "\SURVEY\YOUCHI\" + myfol + cfile
            End If
            ' The file is checked first so that a missing file gets its own message. A file that
            ' exists but can't be started gets the Catch message instead.
            If IO.File.Exists(tfile) Then   'ファイルが存在する場合、オープン
                Try
                    ' The path is handed to the shell, which opens it with the application
                    ' associated with its type.
                    Process.Start(tfile)
                Catch ex As Exception
                    MsgBox("このファイルは開けません。", MsgBoxStyle.Information, "ファイルを開く")
                End Try
            Else                            'ファイルが存在しない場合
                MsgBox("指定されたファイルが存在しません。", MsgBoxStyle.Information, "ファイルを開く")
            End If
        End If

    End Sub


    'ファイルへのパス取得
    Private Sub youchi_h2_CellMouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellMouseEventArgs)
        ' safile is cleared on every mouse click, whatever the button or cell. A path is left in
        ' it only after a right-click on a file-name cell.
        safile = ""
        Dim datagridview As DataGridView = CType(sender, DataGridView)
        If e.Button = Windows.Forms.MouseButtons.Right Then
            If e.RowIndex >= 0 And datagridview.Columns(e.ColumnIndex).Name = "成果ファイル名" Then
                Dim cfile As String = datagridview.Item(e.ColumnIndex, e.RowIndex).Value        'ファイル名
                Dim myfol As String = datagridview.Item(e.ColumnIndex + 6, e.RowIndex).Value    'インデックスファイルかファイルくず入かで階層が変わる
                ' The path is built with the same two layouts as in youchi_h2_CellClick, so the
                ' menu refers to the same file that a left click would open.
                If Dir(openfile) = "SURVEY.XML" Then        'ファイルくず入の場合
                    safile = root + "\YOUCHI\" + myfol + cfile
                Else                                        'インデックス使用のnindexの場合
                    safile = root + "\SURVEY\YOUCHI\" + myfol + cfile
                End If
                ' The menu appears at the screen position of the cursor, after safile has been
                ' set.
                ContextMenuStrip1.Show(Control.MousePosition)
            End If
        End If
    End Sub

End Class
