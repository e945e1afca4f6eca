' Handles the survey file list screen through paint and click events for two DataGridViews. For
' the first grid, a click in the 測量情報詳細 column reloads the XML at survfile. It then picks one 測量情報
' element by the index in a neighbouring cell and fills a new Form3's DataGridView2 with one row
' per property. For the second grid, painting hides borders so rows with empty cells look merged
' with the row above. A 成果ファイル名 click builds a path under root from two cells of the row; a left
' click opens the file, while a right click stores the path in the shared safile field and shows
' ContextMenuStrip1.
Imports System.IO
Imports System.Xml

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

#Region "測量ファイル一覧画面　表示処理"

    Private Sub chikei_h_CellPainting(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellPaintingEventArgs)

        '成果数テーブル⑬　→　詳細ボタン
        If e.ColumnIndex >= 0 And e.RowIndex >= 0 Then

            ' Dropping the Focus flag keeps the dotted focus rectangle from being drawn on a
            ' clicked cell. Header cells have a negative index and keep default painting.
            Dim paintParts As DataGridViewPaintParts = e.PaintParts And Not DataGridViewPaintParts.Focus

            e.Paint(e.ClipBounds, paintParts)

            ' Handled stops the grid from painting the cell again by default, which would bring
            ' the focus rectangle back.
            e.Handled = True

        End If

    End Sub

    '測量ファイル一覧　詳細ボタンクリック時画面表示
    Private Sub chikei_h_CellClick(ByVal sender As Object, _
        ByVal e As System.Windows.Forms.DataGridViewCellEventArgs)
        ' The window title shows the cell four columns left of the detail button.
        Dim dgv As DataGridView = CType(sender, DataGridView)

        '🔵　何の列でもよいので、クリックされた時だけ反応 forから移植
        If e.RowIndex >= 0 AndAlso e.ColumnIndex >= 0 AndAlso dgv.Columns(e.ColumnIndex).Name = "測量情報詳細" Then

            '表示用の新しいウィンドウを生成する
            Dim newWin As New Form3()
            'フォームのタイトルを設定する
            newWin.Label1.Text = "測量情報詳細：" + dgv(e.ColumnIndex - 4, e.RowIndex).Value

            '--------------------------------------------------------------

            Try

                '  xmlファイル読むためー：宣言開始
                Dim xmlDoc As XmlDocument = New XmlDocument()
                ' With no resolver, external DTDs and entities referenced by the file are not
                ' fetched while loading.
                xmlDoc.XmlResolver = Nothing
                '  xmlファイル読むための変数：測量情報の番号
                Dim chikei_s As Integer
                '  xmlファイル読むための変数：第3ノード(測量情報)
                Dim nodeList_v1 As XmlNodeList


                ' The cell one column left of the detail button holds the survey's zero-based
                ' position among the 測量情報 elements. If it is out of range, the exception is caught,
                ' reported in a message, and the window opens with only the rows added so far.
                chikei_s = dgv(e.ColumnIndex - 1, e.RowIndex).Value

                ' The file is reloaded on every click, so the details reflect its current contents
                ' rather than what the list showed when it was filled.
                xmlDoc.Load(survfile)


                Dim pic_type As String
                Dim reso_type As String
                Dim ana_type As String
                Dim sin_type As String

                ' GetElementsByTagName returns every 測量情報 element at any depth, in document order.
                ' chikei_s indexes this list, so it must match the order the list grid was filled
                ' in.
                nodeList_v1 = xmlDoc.GetElementsByTagName("測量情報")


                '🔵測量情報ツリー
                If nodeList_v1(chikei_s).SelectNodes("測量記録フォルダパス名").Count = 0 Then
                    ' Each row has three cells: the label's first character, the rest of the
                    ' label, and the value. The three folder rows and the map level row are always
                    ' added, with "-" when the element is missing.
                    newWin.DataGridView2.Rows.Add("測", "量記録フォルダ", "-")
                Else
                    ' When the element exists its InnerText is shown even if empty; unlike the
                    ' later rows, no empty check is made here.
                    newWin.DataGridView2.Rows.Add("測", "量記録フォルダ", nodeList_v1(chikei_s)("測量記録フォルダパス名").InnerText)
                End If


                If nodeList_v1(chikei_s).SelectNodes("測量成果フォルダパス名").Count = 0 Then
                    newWin.DataGridView2.Rows.Add("測", "量成果フォルダ", "-")
                Else
                    newWin.DataGridView2.Rows.Add("測", "量成果フォルダ", nodeList_v1(chikei_s)("測量成果フォルダパス名").InnerText)
                End If


                If nodeList_v1(chikei_s).SelectNodes("その他データフォルダパス名").Count = 0 Then
                    newWin.DataGridView2.Rows.Add("そ", "の他データフォルダ", "-")
                Else
                    newWin.DataGridView2.Rows.Add("そ", "の他データフォルダ", nodeList_v1(chikei_s)("その他データフォルダパス名").InnerText)
                End If


                If nodeList_v1(chikei_s).SelectNodes("等級精度/地図情報レベル").Count = 0 Then
                    newWin.DataGridView2.Rows.Add("地", "図情報レベル", "-")
                Else
                    ' The default indexer only finds direct children, so the nested 等級精度/地図情報レベル
                    ' path goes through SelectNodes and takes the first match.
                    newWin.DataGridView2.Rows.Add("地", "図情報レベル", nodeList_v1(chikei_s).SelectNodes("等級精度/地図情報レベル").Item(0).InnerText)
                End If


                '******************************画像種別
                If nodeList_v1(chikei_s).SelectNodes("画像種別").Count = 0 Then
                Else
                    ' Code values become labelled text, e.g. "2" shows as "2 ：カラー". An unknown
                    ' code is shown as is, and an empty one adds no row.
                    pic_type = nodeList_v1(chikei_s)("画像種別").InnerText
                    If pic_type = "1" Then
                        newWin.DataGridView2.Rows.Add("画", "像種別", pic_type & " ：白黒")
                    ElseIf pic_type = "2" Then
                        newWin.DataGridView2.Rows.Add("画", "像種別", pic_type & " ：カラー")
                    ElseIf pic_type = "" Then
                    Else
                        newWin.DataGridView2.Rows.Add("画", "像種別", pic_type)
                    End If
                End If


                If nodeList_v1(chikei_s).SelectNodes("解像度").Count = 0 Then
                Else
                    If nodeList_v1(chikei_s)("解像度").InnerText = "" Then
                    Else
                        ' From here on a missing or empty element adds no row at all. Numeric
                        ' values get a unit suffix, e.g. "0.5" becomes "0.5 m".
                        newWin.DataGridView2.Rows.Add("解", "像度", nodeList_v1(chikei_s)("解像度").InnerText + " m")
                    End If
                End If


                If nodeList_v1(chikei_s).SelectNodes("アナログデジタル区分").Count = 0 Then
                Else
                    ana_type = nodeList_v1(chikei_s)("アナログデジタル区分").InnerText
                    If ana_type = "1" Then
                        newWin.DataGridView2.Rows.Add("ア", "ナログデジタル区分", ana_type & " ：アナログ")
                    ElseIf ana_type = "2" Then
                        newWin.DataGridView2.Rows.Add("ア", "ナログデジタル区分", ana_type & " ：デジタル")
                    ElseIf ana_type = "" Then
                    Else
                        newWin.DataGridView2.Rows.Add("ア", "ナログデジタル区分", ana_type)
                    End If
                End If


                If nodeList_v1(chikei_s).SelectNodes("新規修正区分").Count = 0 Then
                Else
                    sin_type = nodeList_v1(chikei_s)("新規修正区分").InnerText
                    ' This field has three known codes: 1 new, 2 revised, 3 periodic survey. Any
                    ' other non-empty value is shown raw.
                    If sin_type = "1" Then
                        newWin.DataGridView2.Rows.Add("新", "規修正区分", sin_type & " ：新規測量")
                    ElseIf sin_type = "2" Then
                        newWin.DataGridView2.Rows.Add("新", "規修正区分", sin_type & " ：修正測量")
                    ElseIf sin_type = "3" Then
                        newWin.DataGridView2.Rows.Add("新", "規修正区分", sin_type & " ：定期測量")
                    ElseIf sin_type = "" Then
                    Else
                        newWin.DataGridView2.Rows.Add("新", "規修正区分", sin_type)
                    End If
                End If

                If nodeList_v1(chikei_s).SelectNodes("面積").Count = 0 Then
                Else
                    If nodeList_v1(chikei_s)("面積").InnerText = "" Then
                    Else
                        ' Area is shown in square kilometres, e.g. "12.3" becomes "12.3 km2".
                        newWin.DataGridView2.Rows.Add("面", "積", nodeList_v1(chikei_s)("面積").InnerText & " km2")
                    End If
                End If


                If nodeList_v1(chikei_s).SelectNodes("距離").Count = 0 Then
                Else
                    If nodeList_v1(chikei_s)("距離").InnerText = "" Then
                    Else
                        newWin.DataGridView2.Rows.Add("距", "離", nodeList_v1(chikei_s)("距離").InnerText & " km")
                    End If
                End If
                If nodeList_v1(chikei_s).SelectNodes("点数").Count = 0 Then
                Else
                    If nodeList_v1(chikei_s)("点数").InnerText = "" Then
                    Else
                        newWin.DataGridView2.Rows.Add("点", "数", nodeList_v1(chikei_s)("点数").InnerText)
                    End If
                End If
                If nodeList_v1(chikei_s).SelectNodes("モデル数").Count = 0 Then
                Else
                    If nodeList_v1(chikei_s)("モデル数").InnerText = "" Then
                    Else
                        newWin.DataGridView2.Rows.Add("モ", "デル数", nodeList_v1(chikei_s)("モデル数").InnerText)
                    End If
                End If


            Catch ex As Exception
                ' Any failure is reported here, such as a missing file, malformed XML or an
                ' out-of-range index. Rows added before the failure stay, and the window is still
                ' shown afterwards.
                MsgBox("測量情報を読み込めません。", MsgBoxStyle.Information, "測量情報詳細")
            End Try

            '新しいウィンドウを表示する
            newWin.Show()

        End If

    End Sub

    Private Sub chikei_h2_CellPainting(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellPaintingEventArgs)

        Dim dgv As DataGridView = CType(sender, DataGridView)
        ' Row count is taken once per paint so the last row can be recognised, e.g. with 5 rows
        ' the last index is 4.
        Dim rowx As Integer = dgv.Rows.Count

        'セルの下側の罫線を消す
        On Error Resume Next
        ' On Error Resume Next skips any statement that throws and carries on painting. Removing
        ' every bottom border and adding a top border only for non-empty values makes a run of
        ' empty cells read as one block with the filled cell above.
        e.AdvancedBorderStyle.Bottom = DataGridViewAdvancedCellBorderStyle.None

        '値が空でない場合、上の罫線を引く
        If e.Value = "" Then
        Else
            e.AdvancedBorderStyle.Top = _
                dgv.AdvancedCellBorderStyle.Top
        End If


        'もし最終行なら、線をかく
        If e.RowIndex = rowx - 1 Then
            ' The final row gets its bottom border back so the table is closed off.
            e.AdvancedBorderStyle.Bottom = dgv.AdvancedCellBorderStyle.Bottom
        End If


        '成果数テーブル⑯　→　詳細ボタン
        If e.ColumnIndex >= 0 And e.RowIndex >= 0 Then

            ' As in the first grid, data cells are painted without the focus rectangle, and
            ' Handled prevents a second default paint.
            Dim paintParts As DataGridViewPaintParts = e.PaintParts And Not DataGridViewPaintParts.Focus

            e.Paint(e.ClipBounds, paintParts)

            e.Handled = True

        End If

    End Sub



    '測量ファイル一覧　成果ファイルリンクから該当ファイル起動
    Private Sub chikei_h2_CellClick(ByVal sender As Object, _
        ByVal e As System.Windows.Forms.DataGridViewCellEventArgs)
        Dim dgv As DataGridView = CType(sender, DataGridView)
        Dim safile As String

        '🔵　何の列でもよいので、クリックされた時だけ反応
        If e.RowIndex >= 0 AndAlso e.ColumnIndex >= 0 AndAlso dgv.Columns(e.ColumnIndex).Name = "成果ファイル名" Then

            Dim file7 As String = dgv(e.ColumnIndex, e.RowIndex).Value
            ' The cell six columns right of the file name holds the folder part of the path,
            ' placed between the base folder and the file name.
            Dim file8 As String = dgv(e.ColumnIndex + 6, e.RowIndex).Value
            Dim baseDir As String

            ' Dir returns the bare file name when openfile exists. If the opened file is
            ' SURVEY.XML, CHIKEI sits directly under root; otherwise it sits under root\SURVEY.
            If Dir(openfile) = "SURVEY.XML" Then
                baseDir = root & "\CHIKEI\"
            Else
                baseDir = root & "\SURVEY\CHIKEI\"
            End If
            ' E.g. root "D:\X" with a non-SURVEY.XML file, folder "F1\" and name "A.PDF" gives
            ' "D:\X\SURVEY\CHIKEI\F1\A.PDF". No separator is added between the pieces.
            safile = baseDir & file8 & file7

            ' The file is launched only if IsInsideFolder accepts the path for this base folder
            ' and the file exists; otherwise the not-found message is shown.
            If IsInsideFolder(baseDir, safile) AndAlso File.Exists(safile) Then
                Try
                    'ファイルを実行する
                    System.Diagnostics.Process.Start(safile)
                Catch ex As Exception
                    ' Errors from Process.Start, such as no program registered for the file type,
                    ' end here instead of escaping the event handler.
                    MsgBox("このファイルは開けません。", vbInformation, "ファイルを開く")
                End Try
            Else
                MsgBox("指定されたファイルが存在しません。", vbInformation, "ファイルを開く")
            End If


        End If

    End Sub

    '測量ファイル一覧　成果ファイル右クリック時メニュー表示
    Private Sub chikei_h2_CellMouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellMouseEventArgs)

        ' safile is a class field, not a local, and is cleared on every mouse click, left clicks
        ' included. So it holds a path only after the latest right-click on a 成果ファイル名 cell, and
        ' only when that path was accepted.
        safile = ""

        Dim dgv As DataGridView = CType(sender, DataGridView)
        If e.Button = MouseButtons.Right Then

            '🔵　何の列でもよいので、クリックされた時だけ反応
            If e.RowIndex >= 0 AndAlso e.ColumnIndex >= 0 AndAlso dgv.Columns(e.ColumnIndex).Name = "成果ファイル名" Then

                Dim file7 As String = dgv(e.ColumnIndex, e.RowIndex).Value
                ' The path is built exactly as in the left-click handler, so both clicks resolve
                ' the same file for a row.
                Dim file8 As String = dgv(e.ColumnIndex + 6, e.RowIndex).Value
                Dim baseDir As String
                If Dir(openfile) = "SURVEY.XML" Then
                    baseDir = root & "\CHIKEI\"
                Else
                    baseDir = root & "\SURVEY\CHIKEI\"
                End If
                safile = baseDir & file8 & file7
                ' A rejected path leaves safile empty, but the context menu is still shown.
                If Not IsInsideFolder(baseDir, safile) Then
                    safile = ""
                End If

                '右クリック　表示させる
                ContextMenuStrip1.Show(MousePosition)


            End If
        End If

    End Sub

#End Region

End Class
