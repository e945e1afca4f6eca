' Handlers for two DataGridViews that display survey records: one opens a detail window for a
' chosen record, the other draws grouped file-name cells and opens or selects result files. The
' detail handler uses the clicked row's index cell to pick a 測量情報 element from the XML at survfile
' and copies its fields into Form3's grid. The file handlers join root, a folder chosen from the
' name of the opened file, a subfolder cell and a file-name cell into one path. IsUnderRoot checks
' that path before it is opened or stored in safile, which the context menu uses afterwards.
Imports System.IO
Imports System.Xml
Imports System.Security.Cryptography
Imports System.Drawing.Drawing2D 'Pen Brushを使用するのに必要

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    '【測】列セル合併用(未使用)
    Private Sub suijyun_h_CellPainting(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellPaintingEventArgs)
        'ColumnIndexが0以上ならば
        If e.ColumnIndex >= 0 And e.RowIndex >= 0 Then
            'PaintPartsの値からDatagridViewPaintParts.Focusの値を削除する
            Dim paintParts As DataGridViewPaintParts = (e.PaintParts And Not DataGridViewPaintParts.Focus)
            '既定の描画を行わない
            e.Paint(e.ClipBounds, paintParts)
            ' Paint has already drawn every part except the focus rectangle, so marking the event
            ' handled stops the grid's default painting and no focus outline appears.
            e.Handled = True
        End If
    End Sub
    '【測】詳細セル選択時
    Private Sub suijyun_h_CellClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs)
        'clickされたセルの値を表示
        Dim dgv As DataGridView = CType(sender, DataGridView)
        ' Header clicks report an index of -1, so the bounds checks keep header clicks from
        ' opening the window.
        If e.RowIndex >= 0 AndAlso e.ColumnIndex >= 0 AndAlso dgv.Columns(e.ColumnIndex).Name = "測量情報詳細" Then
            Dim form3 As New Form3
            ' The record title is read from the cell four columns left of the detail column, so
            ' the column order must keep that offset.
            form3.Label1.Text = "測量情報詳細：" + dgv(e.ColumnIndex - 4, e.RowIndex).Value
            '測量情報項目抽出
            Dim xmlDoc As XmlDocument
            Dim suijunyobi As Integer
            Dim suijunNodes As XmlNodeList
            '選択されたセルの行数を読み込み
            Try
                ' Any error below is reported in a message. Rows added before the error are kept,
                ' and the window still opens with them.
                xmlDoc = New XmlDocument
                ' The cell just left of the detail column holds a zero-based position among all
                ' 測量情報 elements in document order; a value of 2 selects the third one.
                suijunyobi = CType(dgv(e.ColumnIndex - 1, e.RowIndex).Value, Integer)
                '変更元のXMLファイルの読み込み
                xmlDoc.Load(survfile)
                '全ての"測量情報"ノードを対象とする
                suijunNodes = xmlDoc.GetElementsByTagName("測量情報")
                '測量記録フォルダパス名の出力結果
                If suijunNodes(suijunyobi).SelectNodes("測量記録フォルダパス名").Count = 0 Then
                    ' The item name is split across the first two columns as its first character
                    ' and the rest; these first four items always get a row, with "-" when the
                    ' element is missing.
                    form3.DataGridView2.Rows.Add("測", "量記録フォルダ", "-")
                Else
                    ' The indexer returns the first child element with that name; the Count check
                    ' above guarantees it exists.
                    form3.DataGridView2.Rows.Add("測", "量記録フォルダ", suijunNodes(suijunyobi)("測量記録フォルダパス名").InnerText)
                End If
                '測量成果フォルダパス名の出力結果
                If suijunNodes(suijunyobi).SelectNodes("測量成果フォルダパス名").Count = 0 Then
                    form3.DataGridView2.Rows.Add("測", "量成果フォルダ", "-")
                Else
                    form3.DataGridView2.Rows.Add("測", "量成果フォルダ", suijunNodes(suijunyobi)("測量成果フォルダパス名").InnerText)
                End If
                'その他データフォルダパス名の出力結果
                If suijunNodes(suijunyobi).SelectNodes("その他データフォルダパス名").Count = 0 Then
                    form3.DataGridView2.Rows.Add("そ", "の他データフォルダ", "-")
                Else
                    form3.DataGridView2.Rows.Add("そ", "の他データフォルダ", suijunNodes(suijunyobi)("その他データフォルダパス名").InnerText)
                End If
                '地図情報レベルの出力結果
                If suijunNodes(suijunyobi).SelectNodes("等級精度/地図情報レベル").Count = 0 Then
                    form3.DataGridView2.Rows.Add("地", "図情報レベル", "-")
                Else
                    ' The level sits one element deeper, under 等級精度, so the path query is used and
                    ' its first match is taken.
                    form3.DataGridView2.Rows.Add("地", "図情報レベル", suijunNodes(suijunyobi).SelectNodes("等級精度/地図情報レベル").Item(0).InnerText)
                End If
                '画像種別の出力
                If suijunNodes(suijunyobi).SelectNodes("画像種別").Count = 0 Then
                Else
                    ' Unlike the folder items, a missing or empty 画像種別 adds no row at all.
                    Dim eizou As String
                    eizou = suijunNodes(suijunyobi)("画像種別").InnerText
                    ' The code values are given a label: "1" becomes "1 ：白黒" and "2" becomes "2
                    ' ：カラー"; any other non-empty value is shown as it is.
                    If eizou = "1" Then
                        form3.DataGridView2.Rows.Add("画", "像種別", eizou + " ：白黒")
                    ElseIf eizou = "2" Then
                        form3.DataGridView2.Rows.Add("画", "像種別", eizou + " ：カラー")
                    ElseIf eizou = "" Then
                    Else
                        form3.DataGridView2.Rows.Add("画", "像種別", eizou)
                    End If
                End If
                '解像度の出力結果
                If suijunNodes(suijunyobi).SelectNodes("解像度").Count = 0 Then
                Else
                    If suijunNodes(suijunyobi)("解像度").InnerText = "" Then
                    Else
                        ' The unit is appended to the raw text, so "0.5" is shown as "0.5 m".
                        form3.DataGridView2.Rows.Add("解", "像度", suijunNodes(suijunyobi)("解像度").InnerText + " m")
                    End If
                End If
                'アナログデジタル区分の出力
                If suijunNodes(suijunyobi).SelectNodes("アナログデジタル区分").Count = 0 Then
                Else
                    Dim adk As String
                    adk = suijunNodes(suijunyobi)("アナログデジタル区分").InnerText
                    ' Code "1" is labelled analog and "2" digital; other non-empty codes are shown
                    ' unlabelled.
                    If adk = "1" Then
                        form3.DataGridView2.Rows.Add("ア", "ナログデジタル区分", adk + " ：アナログ")
                    ElseIf adk = "2" Then
                        form3.DataGridView2.Rows.Add("ア", "ナログデジタル区分", adk + " ：デジタル")
                    ElseIf adk = "" Then
                    Else
                        form3.DataGridView2.Rows.Add("ア", "ナログデジタル区分", adk)
                    End If
                End If
                '新規修正区分の出力
                If suijunNodes(suijunyobi).SelectNodes("新規修正区分").Count = 0 Then
                Else
                    Dim sinki As String
                    sinki = suijunNodes(suijunyobi)("新規修正区分").InnerText
                    ' This field has three known codes; for example "3" is shown as "3 ：定期測量".
                    If sinki = "1" Then
                        form3.DataGridView2.Rows.Add("新", "規修正区分", sinki + " ：新規測量")
                    ElseIf sinki = "2" Then
                        form3.DataGridView2.Rows.Add("新", "規修正区分", sinki + " ：修正測量")
                    ElseIf sinki = "3" Then
                        form3.DataGridView2.Rows.Add("新", "規修正区分", sinki + " ：定期測量")
                    ElseIf sinki = "" Then
                    Else
                        form3.DataGridView2.Rows.Add("新", "規修正区分", sinki)
                    End If
                End If
                '面積の出力結果
                If suijunNodes(suijunyobi).SelectNodes("面積").Count = 0 Then
                Else
                    If suijunNodes(suijunyobi)("面積").InnerText = "" Then
                    Else
                        ' The value is shown with the unit km2 appended; an empty element is
                        ' skipped.
                        form3.DataGridView2.Rows.Add("面", "積", suijunNodes(suijunyobi)("面積").InnerText + " km2")
                    End If
                End If
                '距離の出力結果
                If suijunNodes(suijunyobi).SelectNodes("距離").Count = 0 Then
                Else
                    If suijunNodes(suijunyobi)("距離").InnerText = "" Then
                    Else
                        form3.DataGridView2.Rows.Add("距", "離", suijunNodes(suijunyobi)("距離").InnerText + " km")
                    End If
                End If
                '点数の出力結果
                If suijunNodes(suijunyobi).SelectNodes("点数").Count = 0 Then
                Else
                    If suijunNodes(suijunyobi)("点数").InnerText = "" Then
                    Else
                        ' Counts are shown without a unit.
                        form3.DataGridView2.Rows.Add("点", "数", suijunNodes(suijunyobi)("点数").InnerText)
                    End If
                End If
                'モデル数の出力結果
                If suijunNodes(suijunyobi).SelectNodes("モデル数").Count = 0 Then
                Else
                    If suijunNodes(suijunyobi)("モデル数").InnerText = "" Then
                    Else
                        form3.DataGridView2.Rows.Add("モ", "デル数", suijunNodes(suijunyobi)("モデル数").InnerText)
                    End If
                End If


            Catch ex As Exception
                ' An unreadable file, a non-numeric index cell or an index past the last 測量情報
                ' element (the list then yields Nothing) all end up here.
                MsgBox("測量情報を読み込めません。", MsgBoxStyle.Information, "測量情報詳細")
            End Try
            ' The window is non-modal and opens even after an error.
            form3.Show()
        End If
        '------------------------------------------------------------------------------------------------------------
    End Sub
    '【測】ファイル名ダブルクリック複数件ファイル列結合用関数
    Private Sub suijyun_h2_CellPainting(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellPaintingEventArgs)
        ' Each cell loses its bottom border and gets a top border only when it has a value, so a
        ' non-empty cell followed by empty cells looks like one merged cell; the last row gets its
        ' bottom border back to close the group.
        Dim dgv As DataGridView = CType(sender, DataGridView)
        '表の行数をrowcountという変数に代入
        Dim rowcount As Integer = dgv.Rows.Count
        'エラー時は処理を中止して次の処理へ
        On Error Resume Next
        'セルの下の境界線を消す
        e.AdvancedBorderStyle.Bottom = DataGridViewAdvancedCellBorderStyle.None
        'もし値が空なら上の罫線を表示しない
        If e.Value = "" Then
        Else
            '表の描画で使われている上の罫線を表示
            e.AdvancedBorderStyle.Top = dgv.AdvancedCellBorderStyle.Top
        End If
        '一番下の行だったら
        If e.RowIndex = rowcount - 1 Then
            '下の罫線表示
            e.AdvancedBorderStyle.Bottom = dgv.AdvancedCellBorderStyle.Bottom
        End If
        '-------------------------------------------------------------------------------------------
        'ColumnIndexが0以上の場合
        If e.ColumnIndex >= 0 And e.RowIndex >= 0 Then
            'PaintPartsの値からDatagridViewPaintParts.Focusの値を削除する
            Dim paintParts As DataGridViewPaintParts = (e.PaintParts And Not DataGridViewPaintParts.Focus)
            '既定の描画を行わない
            e.Paint(e.ClipBounds, paintParts)
            ' As in the first paint handler, the focus rectangle is left out and default painting
            ' is suppressed.
            e.Handled = True
        End If
    End Sub
    '【測】ファイル名クリック複数件ファイルオープン
    Private Sub suijyun_h2_CellClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs)
        ' The final path joins the subfolder cell directly to the file name, so the subfolder
        ' value must end with a separator.
        Dim targetfile As String
        Dim setukumo As String
        Dim namehen As String
        Dim dgv As DataGridView = CType(sender, DataGridView)
        '列名を指定
        If e.RowIndex >= 0 AndAlso e.ColumnIndex >= 0 AndAlso dgv.Columns(e.ColumnIndex).Name = "成果ファイル名" Then
            '行数を取得
            'セルの値を取得
            namehen = CType(dgv(e.ColumnIndex, e.RowIndex).Value, String)
            '成果ファイルの場所まで
            setukumo = CType(dgv(e.ColumnIndex + 6, e.RowIndex).Value, String)
            ' Dir returns only the name of the opened file when it exists; when it is SURVEY.XML,
            ' root already holds the SUIJUN folder, otherwise the folder is under root\SURVEY.
            If Dir(openfile, FileAttribute.Normal) = "SURVEY.XML" Then
                ' For example, root "D:\DATA", subfolder "A\" and name "X.PDF" give
                ' "D:\DATA\SUIJUN\A\X.PDF".
                targetfile = CType(root + "\SUIJUN\" + setukumo + namehen, String)
            Else
                targetfile = CType(root + "\SURVEY\SUIJUN\" + setukumo + namehen, String)
            End If
            '表示するファイルの存在確認
            If IsUnderRoot(targetfile) AndAlso System.IO.File.Exists(targetfile) Then
                Try
                    ' The file opens in whatever program the system associates with it.
                    Process.Start(targetfile)
                Catch ex As Exception
                    MsgBox("このファイルは開けません。",
                            MsgBoxStyle.OkOnly Or MsgBoxStyle.Information, "ファイルを開く")
                End Try
            Else
                ' A path outside root gets the same message as a file that does not exist.
                MsgBox("指定されたファイルが存在しません。",
                        MsgBoxStyle.OkOnly Or MsgBoxStyle.Information, "ファイルを開く")
            End If
        End If
    End Sub

    '測量パネル・面図パネルファイル右クリックメニュー表示
    Private Sub suijyun_h2_CellMouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellMouseEventArgs)
        'クリックされたのがファイルセルだったら
        'ファイルのフルパスをセルから取得して
        'Form1のsafileに格納
        Dim setukumo As String
        ' safile is cleared before any check, so a left click or a click on another cell leaves it
        ' empty for the context menu.
        Dim namehen As String
        'safileをクリア
        safile = ""
        Dim dgv As DataGridView = CType(sender, DataGridView)
        'もし右クリックなら
        If e.Button = Windows.Forms.MouseButtons.Right Then
            '列名を指定
            If e.RowIndex >= 0 AndAlso e.ColumnIndex >= 0 AndAlso dgv.Columns(e.ColumnIndex).Name = "成果ファイル名" Then
                '行数を取得
                'セルの値を取得
                namehen = CType(dgv(e.ColumnIndex, e.RowIndex).Value, String)
                '成果ファイルの場所まで
                setukumo = CType(dgv(e.ColumnIndex + 6, e.RowIndex).Value, String)
                Dim candidate As String
                If Dir(openfile, FileAttribute.Normal) = "SURVEY.XML" Then
                    candidate = CType(root + "\SUIJUN\" + setukumo + namehen, String)
                Else
                    candidate = CType(root + "\SURVEY\SUIJUN\" + setukumo + namehen, String)
                End If
                ' Only paths inside root are stored; otherwise safile stays empty, but the menu is
                ' still shown.
                If IsUnderRoot(candidate) Then
                    safile = candidate
                End If
                'コンテキストメニュー表示
                Me.ContextMenuStrip1.Show(Windows.Forms.Control.MousePosition)
            End If
        End If
    End Sub

    '指定パスがrootフォルダ配下にあるか確認
    Private Function IsUnderRoot(ByVal target As String) As Boolean
        Try
            ' Adding "\" before resolving makes the base end with a separator, so root "D:\DATA"
            ' does not match "D:\DATA2\x".
            Dim basePath As String = Path.GetFullPath(root + "\")
            ' This adds the separator in case the resolved base does not already end with one.
            If Not basePath.EndsWith(Path.DirectorySeparatorChar.ToString()) Then
                basePath += Path.DirectorySeparatorChar
            End If
            ' Resolving collapses ".." segments, so "D:\DATA\SUIJUN\..\..\x" becomes "D:\x" and
            ' fails the prefix test.
            Dim fullPath As String = Path.GetFullPath(target)
            ' Case is ignored, so "d:\data\..." still matches root "D:\DATA".
            Return fullPath.StartsWith(basePath, StringComparison.OrdinalIgnoreCase)
        Catch ex As Exception
            ' Paths that cannot be resolved count as outside root, so callers treat them as
            ' missing or leave safile empty.
            Return False
        End Try
    End Function
End Class
