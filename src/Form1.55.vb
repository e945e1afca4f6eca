' Two grids backed by XML files under root\K_BOOK are handled here. A click on a cell in the
' keisan grid reads the matching 計算書情報 element of BC.XML and opens either a file list in Form2 or
' a detail list in Form3. bi() builds the sekouzu grid from the 施工図情報 elements of BI.XML. Each
' sekouzu row keeps its zero-based element index in column 4, and the click handler reads the same
' column 4 of keisan to choose its element. sekouzu_CellPainting draws sekouzu's data cells
' without the focus rectangle.
Imports System.Xml


Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    'index.htmlの「設計図」クリック時に起きるイベント
    Private Sub keisan_CellContentClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles keisan.CellContentClick
        ' Handles clicks in the document grid. A click in the name column opens a file list, and a
        ' click on the detail button opens the detail window. Any failure, such as a missing
        ' BC.XML, an index beyond the node list or an absent element, jumps to the handler at the
        ' end, which reports it and opens no window.
        On Error GoTo CellClickFailed
        'クリックされたセルを取得
        Dim senkousyo As DataGridView = CType(sender, DataGridView)

        ' A new Form2 is created on every click, but it is filled and shown only when the name
        ' column was clicked.
        Dim FileListForm As New Form2

        ' kTo2 and m each hold the zero-based position of the chosen 計算書情報 element in the node
        ' list, one per branch.
        Dim kTo2, kTo3 As Integer
        Dim XmlNodelist As XmlNodeList
        Dim strXMLPath As String

        Dim CK_XmlNodelist As XmlNodeList 'XMLのデータを保持
        Dim CK_strXMLPath As String     'xmlの場所


        'A・・・オリジナルファイル情報
        Dim filename, word_name, Extension, sakuseisoft, fileNaiyo, cyousyo_path As String

        'i・・・オリジナルファイル名
        Dim n, m As Integer
        Dim F_jiko As Form3

        '詳細情報ページ変更
        Dim r As Integer
        Dim BCk_XmlNodelist As XmlNodeList
        Dim BCk_strXMLPath As String

        'オリジナルファイル情報そのもの
        Dim chazuke As String

        'clickした「計算書名称」セルの値を取得
        If e.RowIndex >= 0 And senkousyo.Columns(e.ColumnIndex).Name = "計算書名称" Then


            ' Form2's label shows the clicked name cell, so each opened list is titled with its
            ' document name.
            FileListForm.Label3.Text = CStr(senkousyo.Item(e.ColumnIndex, e.RowIndex).Value)
            'ファイルリストフォームの名前に，セルの値をいれこむ

            'XML情報を引き出す
            CK_strXMLPath = root & "\K_BOOK\B_CHECK\BC.XML"
            ' XmlDocument オブジェクトを作成する
            Dim xmlDoc22 As New System.Xml.XmlDocument()
            ' With no resolver, Load does not fetch external resources the file refers to, such as
            ' a DTD.
            xmlDoc22.XmlResolver = Nothing
            xmlDoc22.Load(CK_strXMLPath)

            ' 計算書情報タグ
            CK_XmlNodelist = xmlDoc22.GetElementsByTagName("計算書情報")
            ' The element index comes from column 4 of the clicked row, not from the row position.
            ' An empty or non-numeric cell fails in CInt. An index at or past Count gives Nothing
            ' from the node list. Either case ends in the error handler.
            kTo2 = CInt(Me.keisan.Rows(e.RowIndex).Cells(4).Value)
            'ルート・cellの行番号と同じ番号の＜施工図情報＞を取得
            ' 例えば最初の行をクリックしたらkTo2=0，４行目をクリックしたらkTo2=3
            If CK_XmlNodelist(kTo2).SelectNodes("オリジナルファイル情報").Count = 0 Then
                ' One placeholder row fills the three columns that the else branch also fills, so
                ' the list is never empty.
                FileListForm.DataGridView1.Rows.Add("オリジナルファイル情報がありません", "", "")
            Else
                ' 書類の個数分の繰り返し         
                For i = 0 To CK_XmlNodelist(kTo2).SelectNodes("オリジナルファイル情報").Count - 1

                    'オリジナルファイル日本語名が存在しないとき
                    If CK_XmlNodelist(kTo2).SelectNodes("オリジナルファイル情報").Item(i).SelectNodes("計算書オリジナルファイル日本語名").Count = 0 Then
                        ' When no Japanese name element exists, the display name falls back to the
                        ' file name. The same fallback applies below when the element exists but
                        ' is empty.
                        word_name = CK_XmlNodelist(kTo2).SelectNodes("オリジナルファイル情報").Item(i).SelectNodes("計算書オリジナルファイル名").Item(0).InnerText
                        'オリジナルファイル日本語名が存在するが，空白のとき
                    Else
                        If CK_XmlNodelist(kTo2).SelectNodes("オリジナルファイル情報").Item(i).SelectNodes("計算書オリジナルファイル日本語名").Item(0).InnerText = "" Then
                            word_name = CK_XmlNodelist(kTo2).SelectNodes("オリジナルファイル情報").Item(i).SelectNodes("計算書オリジナルファイル名").Item(0).InnerText
                        Else
                            word_name = CK_XmlNodelist(kTo2).SelectNodes("オリジナルファイル情報").Item(i).SelectNodes("計算書オリジナルファイル日本語名").Item(0).InnerText
                        End If
                    End If

                    ' The file name element is required here: without it Item(0) is Nothing,
                    ' InnerText fails, and the handler shows the error with no window.
                    filename = CK_XmlNodelist(kTo2).SelectNodes("オリジナルファイル情報").Item(i).SelectNodes("計算書オリジナルファイル名").Item(0).InnerText
                    'ファイル名をいれる

                    cyousyo_path = root & "\K_BOOK\B_CHECK\" & filename


                    ' Only the last three characters are taken, for example CALC01.XLS gives XLS,
                    ' shown as EXCEL, and report.XLSX gives LSX, shown as is.
                    Extension = Microsoft.VisualBasic.Right(filename, 3) '拡張子
                    ' The listed cases are upper-case extensions. Any other suffix, including a
                    ' lower-case one, falls to Case Else and is shown in the software column as it
                    ' stands.
                    Select Case Extension
                        Case "XLS"
                            sakuseisoft = "EXCEL"
                        Case "DOC"
                            sakuseisoft = "WORD"
                        Case "JTD"
                            sakuseisoft = "一太郎"
                        Case Else
                            sakuseisoft = Extension
                    End Select

                    ' Each row is display name, software, and full path under B_CHECK. The path is
                    ' built from the file name, not the display name.
                    FileListForm.DataGridView1.Rows.Add(word_name, sakuseisoft, cyousyo_path)
                    'word_name，ファイル名を出力
                Next
            End If

            ' Show is not modal, so each click opens another independent list window.
            FileListForm.Show() 'form2を表示
        End If

        ' This is a separate If, not ElseIf. Both branches could run only if one column carried
        ' both names, which column names in a grid do not allow.
        If e.RowIndex >= 0 And senkousyo.Columns(e.ColumnIndex).Name = "詳細情報表示" Then

            ' A fresh Form3 per click means each detail window holds only the rows added below.
            F_jiko = New Form3

            ' The title comes from the cell one column left of the button, not from the clicked
            ' button cell.
            F_jiko.Label1.Text = CStr(senkousyo.Item(e.ColumnIndex - 1, e.RowIndex).Value)
            'ファイルリストフォームの名前に，セルの値をいれこむ

            'XML情報を引き出す
            BCk_strXMLPath = root & "\K_BOOK\B_CHECK\BC.XML"
            ' XmlDocument オブジェクトを作成する
            Dim BCxmlDoc22 As New System.Xml.XmlDocument()
            ' Same loading as the other branch: BC.XML is read again on every detail click, so
            ' edits to the file show up without a restart.
            BCxmlDoc22.XmlResolver = Nothing
            BCxmlDoc22.Load(BCk_strXMLPath)

            ' 計算書情報タグ
            BCk_XmlNodelist = BCxmlDoc22.GetElementsByTagName("計算書情報")
            ' As with kTo2, the stored column 4 value, not the row position, picks the 計算書情報
            ' element.
            m = CInt(Me.keisan.Rows(e.RowIndex).Cells(4).Value)

            'ルート・cellの行番号と同じ番号の＜施工図情報＞を取得
            ' 例えば最初の行をクリックしたらm=0，４行目をクリックしたらm=3
            If BCk_XmlNodelist(m).SelectNodes("その他").Count = 0 Then
            Else

                'その他が存在するときの処理
                F_jiko.DataGridView2.Rows.Add("そ", "の他", "")

                '背景色の変更
                n = F_jiko.DataGridView2.RowCount
                ' The row just added is taken as the last row, RowCount - 1. That holds only while
                ' DataGridView2 shows no new-row placeholder after it.
                With F_jiko.DataGridView2
                    ' Section header rows such as その他 are tinted SeaShell even when selected, so
                    ' selection does not hide the header look.
                    .Rows(n - 1).DefaultCellStyle.BackColor = Color.SeaShell
                    .Rows(n - 1).DefaultCellStyle.SelectionBackColor = Color.SeaShell
                    .Rows(n - 1).DefaultCellStyle.SelectionForeColor = Color.Black
                End With

                'その他の中の要素の処理

                '請負者説明文
                If BCk_XmlNodelist(m).SelectNodes("その他").Item(0).SelectNodes("請負者説明文").Count = 0 Then
                Else
                    'データ網拡張
                    F_jiko.DataGridView2.Rows.Add("受", "注者説明文", BCk_XmlNodelist(m).SelectNodes("その他").Item(0).SelectNodes("請負者説明文").Item(0).InnerText)
                End If

                '発注者説明文
                If BCk_XmlNodelist(m).SelectNodes("その他").Item(0).SelectNodes("発注者説明文").Count = 0 Then
                Else
                    'データ網拡張
                    F_jiko.DataGridView2.Rows.Add("発", "注者説明文", BCk_XmlNodelist(m).SelectNodes("その他").Item(0).SelectNodes("発注者説明文").Item(0).InnerText)
                End If

                '予備
                If BCk_XmlNodelist(m).SelectNodes("その他").Item(0).SelectNodes("予備").Count = 0 Then
                Else
                    ' Every 予備 element gets its own row, in document order. Only the first その他
                    ' element is read for these three children.
                    For r = 0 To BCk_XmlNodelist(m).SelectNodes("その他").Item(0).SelectNodes("予備").Count - 1
                        'データ網拡張
                        F_jiko.DataGridView2.Rows.Add("予", "備", BCk_XmlNodelist(m).SelectNodes("その他").Item(0).SelectNodes("予備").Item(r).InnerText)

                    Next
                End If
            End If

            '図番の行追加
            If BCk_XmlNodelist(m).SelectNodes("オリジナルファイル情報").Count = 0 Then
                'って言う要素がなければ終了
            Else
                '実行する場合の図面名称処理
                F_jiko.DataGridView2.Rows.Add("オ", "リジナルファイル情報", "")

                '背景色の変更
                n = F_jiko.DataGridView2.RowCount
                ' Same header styling as the その他 section, for the オリジナルファイル情報 section header.
                With F_jiko.DataGridView2
                    .Rows(n - 1).DefaultCellStyle.BackColor = Color.SeaShell
                    .Rows(n - 1).DefaultCellStyle.SelectionBackColor = Color.SeaShell
                    .Rows(n - 1).DefaultCellStyle.SelectionForeColor = Color.Black
                End With

                '個数分のループ
                For i = 0 To BCk_XmlNodelist(m).SelectNodes("オリジナルファイル情報").Count - 1
                    ' The counter is one-based for display: the first element is labelled
                    ' オリジナルファイル 1.
                    chazuke = CStr(i + 1)
                    'データ網拡張
                    F_jiko.DataGridView2.Rows.Add("オ", "リジナルファイル " + chazuke, "")
                    ' As above, the last row is the one just added; its value column is tinted to
                    ' mark where each file's group starts.
                    n = F_jiko.DataGridView2.RowCount
                    ' Only column 2 of the per-file row is tinted; its label columns keep the
                    ' default style.
                    F_jiko.DataGridView2.Item(2, n - 1).Style.BackColor = Color.LightYellow
                    F_jiko.DataGridView2.Item(2, n - 1).Style.SelectionBackColor = Color.LightYellow


                    '計算書オリジナルファイル名
                    If BCk_XmlNodelist(m).SelectNodes("オリジナルファイル情報").Item(i).SelectNodes("計算書オリジナルファイル名").Count = 0 Then
                        ' A missing file name still produces a row, with a dash as the value, so
                        ' every file group keeps the same layout.
                        F_jiko.DataGridView2.Rows.Add("", "ファイル名", "-")
                        '計算書オリジナルファイル名があったら表示しよう
                        n = F_jiko.DataGridView2.RowCount
                        ' Column 1 holds the field label, and it is tinted orange in each field
                        ' row whether the value is present or shown as a dash.
                        F_jiko.DataGridView2.Item(1, n - 1).Style.BackColor = Color.Orange
                        F_jiko.DataGridView2.Item(1, n - 1).Style.SelectionBackColor = Color.Orange
                        '概要
                    Else
                        'データ網拡張
                        F_jiko.DataGridView2.Rows.Add("", "ファイル名", BCk_XmlNodelist(m).SelectNodes("オリジナルファイル情報").Item(i).SelectNodes("計算書オリジナルファイル名").Item(0).InnerText)
                        '計算書オリジナルファイル名があったら表示しよう
                        n = F_jiko.DataGridView2.RowCount
                        ' Same orange label as the missing case, so both outcomes look alike apart
                        ' from the value.
                        F_jiko.DataGridView2.Item(1, n - 1).Style.BackColor = Color.Orange
                        F_jiko.DataGridView2.Item(1, n - 1).Style.SelectionBackColor = Color.Orange

                    End If

                    '計算書オリジナルファイル日本語名
                    If BCk_XmlNodelist(m).SelectNodes("オリジナルファイル情報").Item(i).SelectNodes("計算書オリジナルファイル日本語名").Count = 0 Then
                        '計算書オリジナルファイル日本語名と言う要素が存在しなければ終了                   
                    Else
                        'データ網拡張
                        F_jiko.DataGridView2.Rows.Add("", "日本語名", BCk_XmlNodelist(m).SelectNodes("オリジナルファイル情報").Item(i).SelectNodes("計算書オリジナルファイル日本語名").Item(0).InnerText)
                        '計算書オリジナルファイル名があったら表示しよう
                        n = F_jiko.DataGridView2.RowCount
                        ' Unlike the other fields, a missing Japanese name adds no dash row, so
                        ' groups without one are one row shorter.
                        F_jiko.DataGridView2.Item(1, n - 1).Style.BackColor = Color.Orange
                        F_jiko.DataGridView2.Item(1, n - 1).Style.SelectionBackColor = Color.Orange
                    End If

                    '計算書オリジナルファイル作成ソフト名
                    If BCk_XmlNodelist(m).SelectNodes("オリジナルファイル情報").Item(i).SelectNodes("計算書オリジナルファイル作成ソフトバージョン情報").Count = 0 Then
                        ' The software field reads the version-information element and falls back
                        ' to a dash when that element is absent.
                        F_jiko.DataGridView2.Rows.Add("", "作成ソフト", "-")
                        '概要
                        n = F_jiko.DataGridView2.RowCount
                        ' Orange label styling matches the other field rows.
                        F_jiko.DataGridView2.Item(1, n - 1).Style.BackColor = Color.Orange
                        F_jiko.DataGridView2.Item(1, n - 1).Style.SelectionBackColor = Color.Orange

                    Else
                        'データ網拡張
                        F_jiko.DataGridView2.Rows.Add("", "作成ソフト", BCk_XmlNodelist(m).SelectNodes("オリジナルファイル情報").Item(i).SelectNodes("計算書オリジナルファイル作成ソフトバージョン情報").Item(0).InnerText)
                        '概要
                        n = F_jiko.DataGridView2.RowCount
                        ' Only the first version-information element is shown, even if several
                        ' exist.
                        F_jiko.DataGridView2.Item(1, n - 1).Style.BackColor = Color.Orange
                        F_jiko.DataGridView2.Item(1, n - 1).Style.SelectionBackColor = Color.Orange

                    End If

                    'オリジナルファイル内容
                    If BCk_XmlNodelist(m).SelectNodes("オリジナルファイル情報").Item(i).SelectNodes("オリジナルファイル内容").Count = 0 Then
                        'データ網拡張
                        F_jiko.DataGridView2.Rows.Add("", "ファイル内容", "-")
                        ' The dash row for missing content is styled the same way as the other
                        ' field rows.
                        n = F_jiko.DataGridView2.RowCount
                        ' Column 1 is the label column for every field row.
                        F_jiko.DataGridView2.Item(1, n - 1).Style.BackColor = Color.Orange
                        F_jiko.DataGridView2.Item(1, n - 1).Style.SelectionBackColor = Color.Orange
                    Else
                        'データ網拡張

                        F_jiko.DataGridView2.Rows.Add("", "ファイル内容", BCk_XmlNodelist(m).SelectNodes("オリジナルファイル情報").Item(i).SelectNodes("オリジナルファイル内容").Item(0).InnerText)
                        '概要
                        n = F_jiko.DataGridView2.RowCount
                        ' Only the first content element is shown.
                        F_jiko.DataGridView2.Item(1, n - 1).Style.BackColor = Color.Orange
                        F_jiko.DataGridView2.Item(1, n - 1).Style.SelectionBackColor = Color.Orange
                    End If

                    '施設コード
                    If BCk_XmlNodelist(m).SelectNodes("オリジナルファイル情報").Item(i).SelectNodes("施設コード").Count = 0 Then
                        'データ網拡張
                        F_jiko.DataGridView2.Rows.Add("", "施設コード", "-")
                        '概要
                        n = F_jiko.DataGridView2.RowCount
                        ' A missing facility code gives one dash row, as for the other fields.
                        F_jiko.DataGridView2.Item(1, n - 1).Style.BackColor = Color.Orange
                        F_jiko.DataGridView2.Item(1, n - 1).Style.SelectionBackColor = Color.Orange

                    Else
                        '複数の施設コードが存在
                        For j = 0 To BCk_XmlNodelist(m).SelectNodes("オリジナルファイル情報").Item(i).SelectNodes("施設コード").Count - 1
                            'データ網拡張
                            F_jiko.DataGridView2.Rows.Add("", "施設コード", BCk_XmlNodelist(m).SelectNodes("オリジナルファイル情報").Item(i).SelectNodes("施設コード").Item(j).InnerText)
                            ' Each facility code element adds its own labelled row. For example,
                            ' two codes give two 施設コード rows, each with an orange label.
                            n = F_jiko.DataGridView2.RowCount
                            F_jiko.DataGridView2.Item(1, n - 1).Style.BackColor = Color.Orange
                            F_jiko.DataGridView2.Item(1, n - 1).Style.SelectionBackColor = Color.Orange
                        Next
                    End If
                Next
            End If
            ' The window is shown only after every row is added; with neither section present it
            ' opens with just its title.
            F_jiko.Show()
        End If
        ' Focus moves off the grid after every click that loads without error.
        Me.TableLayoutPanel9.Select()

        ' Exit Sub stops a successful run before it reaches the handler label below.
        Exit Sub
' Any runtime error above jumps here. Windows created before the failure are left unshown, and the
' grid selection is not moved.
CellClickFailed:
        ' The user sees only the error text; nothing is logged or retried.
        MessageBox.Show(Err.Description)
    End Sub

    'フォームのオブジェクト生成
    Private WithEvents sekouzu As DataGridView

    'フォームにオブジェクトを配置
    Public Sub bi()

        ' Controls and data are built in one pass: title label, note label, then the grid filled
        ' from BI.XML.
        Dim i_filename As String, i As Integer
        Dim column2 As New DataGridViewLinkColumn
        Dim column4 As New DataGridViewButtonColumn
        Dim column5 As New DataGridViewTextBoxColumn
        Dim column6 As New DataGridViewTextBoxColumn
        Dim i_XmlNodelist As XmlNodeList
        Dim i_strXMLPath As String
        ' sekou_l and tyu1 are replaced on each call, and each call adds new controls to sekou_p.
        sekou_l = New Label

        '施工図タイトル
        With sekou_l
            ' Dock Fill set below lets the container decide the final size, so this Size only
            ' applies until docking takes effect.
            .Size = New Size(480, 50)
            .Text = "施工図"
            .Font = New Font(15, 15)
            .Dock = DockStyle.Fill
            .TextAlign = ContentAlignment.MiddleCenter
        End With


        ' Controls go into sekou_p in order: title, note, grid. The grid is added last, after its
        ' rows are built.
        Me.sekou_p.Controls.Add(sekou_l)


        'また見のラベル
        tyu1 = New Label

        With tyu1
            .Size = New Size(480, 15)
            .Text = "<詳細>に星印が表示されている場合　☆：その他特記事項有り"
            .Font = New Font(9, 9)
            .Dock = DockStyle.Fill
            .TextAlign = ContentAlignment.MiddleLeft
        End With

        Me.sekou_p.Controls.Add(tyu1)

        ' BI.XML sits under root\K_BOOK\B_INST. If it is missing or malformed, Load throws, and
        ' this method has no handler of its own.
        i_filename = root & "\K_BOOK\B_INST\BI.XML"
        '   施工図情報一覧   BI.XML取り出し

        ' XmlDocument オブジェクトを作成する
        Dim Bi_xmlDoc22 As New System.Xml.XmlDocument()
        ' As in the click handler, external resources referenced by the file are not fetched.
        Bi_xmlDoc22.XmlResolver = Nothing
        Bi_xmlDoc22.Load(i_filename)

        ' 施工図情報タグ
        i_XmlNodelist = Bi_xmlDoc22.GetElementsByTagName("施工図情報")

        ' A new grid is created per call and assigned to the WithEvents field, so the painting
        ' handler attaches to this instance.
        sekouzu = New DataGridView

        '施工図タイトル一覧の中身をつくっていく
        With sekouzu
            ' The first column, created here, is the visible running number. The four added later
            ' take indexes 1 to 4: name link, detail button, star mark, hidden node index.
            .ColumnCount = 1
            .Columns(0).HeaderText = "番号"


            '表の扱い色々

            '列の丸い角をなくす(すべてに適用)
            .ColumnHeadersBorderStyle = DataGridViewHeaderBorderStyle.Single

            'ヘッダの背景色を設定
            .ColumnHeadersDefaultCellStyle.BackColor = Color.LightCyan

            '列ヘッダーの文字の中央揃え
            .ColumnHeadersDefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter

            '列の文字列を中央揃え
            .Columns(0).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter

            '選択時の色
            .Columns(0).DefaultCellStyle.SelectionBackColor = Color.White
            .Columns(0).DefaultCellStyle.SelectionForeColor = Color.Black

            '列の幅設定
            .Columns(0).Width = 50
            '行の高さを変更
            .RowTemplate.Height = 30

            '1列目のヘッダ非表示
            .RowHeadersVisible = False
            'ヘッダの高さを設定する
            .ColumnHeadersHeight = 25

            '全体の背景色
            .BackgroundColor = Color.LightYellow
            '１行おきに背景色を設定する
            .AlternatingRowsDefaultCellStyle.BackColor = Color.AliceBlue
            '選択時の背景色
            .AlternatingRowsDefaultCellStyle.SelectionBackColor = Color.AliceBlue
            '選択時の文字色
            .AlternatingRowsDefaultCellStyle.SelectionForeColor = Color.Black

            '枠線消す
            .BorderStyle = BorderStyle.None

            '罫線の色設定
            .GridColor = Color.Black

            'ユーザー側からの行の追加を無効にする
            .AllowUserToAddRows = False
            'ユーザー側からの行の削除を無効にする
            .AllowUserToDeleteRows = False
            'ユーザー側からの列の幅の変更を無効にする
            .AllowUserToResizeColumns = False
            'ユーザー側からの行の高さの変更を無効にする
            .AllowUserToResizeRows = False
            '列ヘッダーの高さの変更を無効にする
            .ColumnHeadersHeightSizeMode = _
                DataGridViewColumnHeadersHeightSizeMode.DisableResizing
            '読み取り専用（read only）にする
            .ReadOnly = True


            '縮小・拡大に伴い，データグリッドビューを常に画面いっぱいに
            .Dock = System.Windows.Forms.DockStyle.Fill
            ' Clearing the current cell avoids a preselected cell; at this point the grid has no
            ' rows yet.
            .CurrentCell = Nothing

            '余白の設定 左　上　右　下
            .Margin = New Padding(20, 0, 10, 10)
            ' Cell padding adds space inside each cell on top of the 30-pixel row height set
            ' above.
            .RowsDefaultCellStyle.Padding = New Padding(8, 3, 8, 3)

            'スクロールバーを表示
            .ScrollBars = ScrollBars.Both


            '「全てのセル」の値を選択し「Ctrl+C」でコピーしたときの挙動(ＣＳＶ形式)
            .ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText

        End With

        '列の設定追加
        '施工図の列に固有の設定を行う場合，新たなColumn名をつけること

        '「施工図名称」リンク列実装
        With column2
            .Name = "施工図名称"
            .SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
            .AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
            ' With this False, each link cell shows its own value, the drawing name, rather than
            ' one shared text.
            .UseColumnTextForLinkValue = False

            '選択時の色
            .DefaultCellStyle.SelectionBackColor = Color.White
            .DefaultCellStyle.SelectionForeColor = Color.Black

        End With
        sekouzu.Columns.Add(column2)

        '「詳細」ボタン実装
        With column4
            .Name = "詳細情報表示"
            ' With this True, every button shows the same 詳細情報 text, whatever the cell value.
            .UseColumnTextForButtonValue = True
            .Text = "詳細情報"
            .Width = 85

            '選択時の色
            .DefaultCellStyle.SelectionBackColor = Color.White
            .DefaultCellStyle.SelectionForeColor = Color.Black

        End With

        sekouzu.Columns.Add(column4)

        '「その他」テキスト列追加
        With column5
            .Name = "詳細"
            .Width = 50
            .SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable

            '選択時の色
            .DefaultCellStyle.SelectionBackColor = Color.White
            .DefaultCellStyle.SelectionForeColor = Color.Black

        End With

        sekouzu.Columns.Add(column5)

        '「番号」テキスト列追加(ただし非表示）
        With column6
            .Name = "番号"
            ' The hidden column keeps the zero-based element index, so it can be read back later
            ' without being displayed.
            .Visible = False

        End With

        sekouzu.Columns.Add(column6)

        '追加する行数分のループ
        If i_XmlNodelist.Count = 0 Then

        Else
            ' 書類の個数分の繰り返し
            For i = 0 To i_XmlNodelist.Count - 1
                ' The grid starts with no rows and user-added rows are off, so the row just added
                ' is always at index i.
                sekouzu.Rows.Add()

                ' The visible number is one-based: the first 施工図情報 shows 1.
                sekouzu.Rows(i).Cells(0).Value = i + 1
                If i_XmlNodelist(i).SelectNodes("施工図名称").Count = 0 Then
                    ' A missing name shows a dash instead of an empty link.
                    sekouzu.Rows(i).Cells(1).Value = "-"
                Else
                    ' Item returns the first child element with that name, so only the first 施工図名称
                    ' is shown if several exist.
                    sekouzu.Rows(i).Cells(1).Value = i_XmlNodelist(i).Item("施工図名称").InnerText

                End If
                If i_XmlNodelist(i).SelectNodes("その他").Count = 0 Then
                    sekouzu.Rows(i).Cells(3).Value = ""
                Else
                    ' The star marks rows whose element has a その他 child, matching the note label
                    ' above the grid.
                    sekouzu.Rows(i).Cells(3).Value = "☆"
                End If
                ' The zero-based index is stored, for example the third element stores 2. This is
                ' the value that column 4 is read for in the click handler.
                sekouzu.Rows(i).Cells(4).Value = i


            Next
            ' The grid is added only when BI.XML has at least one 施工図情報; otherwise the panel holds
            ' just the two labels.
            Me.sekou_p.Controls.Add(sekouzu)
        End If
    End Sub


    ''' <summary>
    ''' The cell is drawn with every part except the focus rectangle, so a clicked cell shows no
    ''' dotted outline.
    ''' </summary>
    Public Sub sekouzu_CellPainting(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellPaintingEventArgs) Handles sekouzu.CellPainting

        ' Header cells, which have a row or column index of -1, are skipped and keep the grid's
        ' default drawing.
        If e.ColumnIndex >= 0 And e.RowIndex >= 0 Then
            'フォーカス枠以外を描画する
            Dim paintParts As DataGridViewPaintParts = _
              e.PaintParts And Not DataGridViewPaintParts.Focus

            'セルを描画する
            e.Paint(e.ClipBounds, paintParts)

            '描画が完了したことを知らせる
            e.Handled = True
        End If

    End Sub
End Class
