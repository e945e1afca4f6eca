' Reads the construction-management XML at openfile and builds the cover view from it. The view is
' a works-name label plus a three-column DataGridView with one row per heading, showing each value
' or "-" when the element is absent. The DTD_version attribute sets h20 or h22, and those flags
' choose between row sets, code tables and element names throughout. Coded values are shown with a
' translation by setting codefile and beforcode, calling codechenge and reading aftercode. Once
' the grid is in TableLayoutPanel2, each 基礎情報 folder entry that has its expected name, and whose
' XML exists beside openfile, starts its loader; the run ends by setting tlp2 and actcon and
' showing Button2.
Imports System.Xml
Imports System.IO

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Expects openfile to hold the path of the management XML. It fills fields declared outside
    ''' this method (h20, h22, conname, hyoukouji, keido, ido, row_c, root and the per-folder file
    ''' paths), so code that reads them afterwards depends on this run having finished.
    ''' </summary>
    Private Sub indcload()

        ' A runtime error anywhere below does not stop the method. Indexing a missing element,
        ' reading an absent DTD_version attribute or slicing an empty coordinate string each skips
        ' the failing statement and carries on with the next, so a damaged file still yields a
        ' partial grid instead of an exception.
        On Error Resume Next

        ' i, last and lp count repeated elements in the loops; hrw and kabu hold the final row
        ' count and width used to size the grid.
        Dim hrw, kabu, i, last, lp As Integer                                             '集計行数、工事件名・住所欄の複数数確認
        ' zeh and rd hold the media number and media total, joined as "number/total" for TextBox2.
        Dim zeh, rd As String                                                             '全体枚数
        Dim hyoko As DataGridView                                                         '表紙DBの二番目との名前（連携用）
        ' du, hun and du1 hold the seconds, minutes and degrees fields cut from one coordinate
        ' string; h1-h4 and d1-d4 hold the minute and second fractions. Because these are String,
        ' the Double results assigned to them become text and are parsed back by Double.Parse,
        ' both in the current culture.
        Dim du, d1, d2, d3, d4, du1, hun, h1, h2, h3, h4 As String
        Dim tout, seiku, kitab, minamib As String
        ' Decimal-degree values of the four boundary edges, and the two centre values computed
        ' from them.
        Dim higashido, nishido, minamido, kitado, chudo, chuho As Double
        ' dfai and dtkaki both hold root\DRAWINGS\SPEC. the_file, the_file2 and the_file4 are the
        ' three BORING sub-files that can start borload when BORING.XML itself is missing.
        Dim dfai, dtkaki, the_file, the_file2, the_file4 As String

        Dim xdoc As XmlDocument = New XmlDocument()
        ' With XmlResolver set to Nothing, this XmlDocument does not fetch external resources such
        ' as a referenced DTD when it loads through its own Load methods.
        xdoc.XmlResolver = Nothing
        ' Every lookup below reads xdoc after this call. If it ends up with no root element,
        ' DocumentElement is Nothing, and the version check raises an error that On Error Resume
        ' Next passes over.
        LoadTelling(xdoc, openfile, "工事管理ファイルを読み込めません。", "工事情報")

        ' GetElementsByTagName matches at any depth in the whole document. Most blocks below read
        ' only the first match (index 0), while 予備 and ソフトメーカ用TAG use every match.
        Dim indekey As XmlNodeList = xdoc.GetElementsByTagName("基礎情報")
        Dim indeken As XmlNodeList = xdoc.GetElementsByTagName("工事件名等")
        Dim indeba As XmlNodeList = xdoc.GetElementsByTagName("場所情報")
        Dim indefa As XmlNodeList = xdoc.GetElementsByTagName("施設情報")
        Dim indehac As XmlNodeList = xdoc.GetElementsByTagName("発注者情報")
        Dim indeuke As XmlNodeList = xdoc.GetElementsByTagName("請負者情報")
        Dim indeyob As XmlNodeList = xdoc.GetElementsByTagName("予備")
        Dim indesof As XmlNodeList = xdoc.GetElementsByTagName("ソフトメーカ用TAG")     '9/29追記
        Dim indeuk1 As XmlNodeList = xdoc.GetElementsByTagName("受注者情報")        '追加10/24

        'タグの差異確認（_requires）
        If xdoc.DocumentElement.Attributes("DTD_version").Value = "04" Then
            ' DTD_version "04" sets h20 and "05" sets h22. Any other value, or no attribute, sets
            ' neither flag here, and the code then takes the oldest layout paths, such as the
            ' version-number row instead of the registration-number row.
            h20 = True
        ElseIf xdoc.DocumentElement.Attributes("DTD_version").Value = "05" Then
            h22 = True
        End If

        '工事件名初期設定
        If indeken(0).SelectNodes("工事名称").Count <> 0 Then
            ' SelectNodes with a bare name matches direct children only. The node's default
            ' indexer then returns the first child of that name, or Nothing when there is none,
            ' which is why the Count test comes first.
            TextBox1.Text = indeken(0)("工事名称").InnerText
        End If

        'メディア枚数初期設定（ファイル欄の初期設定にて入力した場合）
        If indekey(0).SelectNodes("メディア番号").Count <> 0 Then
            ' Both media values default to empty so the test below can tell whether each was
            ' present.
            zeh = indekey(0)("メディア番号").InnerText
        Else
            zeh = ""
        End If

        If indekey(0).SelectNodes("メディア総枚数").Count <> 0 Then
            rd = indekey(0)("メディア総枚数").InnerText
        Else
            rd = ""
        End If

        ' TextBox2 is filled only when both values exist. For example, number "1" and total "3"
        ' give "1/3"; if either is missing, the box keeps whatever text it had.
        If zeh = "" Or rd = "" Then
        Else
            TextBox2.Text = zeh & "/" & rd
        End If

        '(工事件名Label)
        conname = New Label
        ' The label fills its TableLayoutPanel2 cell. Its text is set again below, depending on
        ' whether 工事名称 exists.
        With conname
            .Size = New Drawing.Size(480, 100)
            .Text = "工事名称："
            .Font = New Font(15, 15)
            .Dock = DockStyle.Fill
            .TextAlign = ContentAlignment.MiddleCenter
        End With

        '工事件名が工事件名等の中にあれば取り込む
        If indeken(0).SelectNodes("工事名称").Count <> 0 Then
            conname.Text = "工事名称：" & indeken(0)("工事名称").InnerText
        Else
            conname.Text = "工事名称："
        End If

        ' Added before hyoukouji, so the label takes the earlier cell of TableLayoutPanel2.
        TableLayoutPanel2.Controls.Add(conname)

        '(表紙用DBの作成)
        hyoukouji = New DataGridView
        ' Column 0 holds the first character of a heading, column 1 the rest, and column 2 the
        ' value. Every Rows.Add below splits headings this way (工事番号 becomes "工" and "事番号"), and
        ' sub-item rows leave column 0 empty.
        With hyoukouji
            .ColumnCount = 3
            .Anchor = AnchorStyles.Top
            .ColumnHeadersVisible = False
            .RowHeadersVisible = False
            .BackgroundColor = Color.LightYellow
            .BorderStyle = BorderStyle.None
            .AllowUserToAddRows = False
            .AllowUserToDeleteRows = False
            .AllowUserToResizeColumns = False
            .AllowUserToResizeRows = False
            .Dock = DockStyle.Top
            .GridColor = Color.Black
            .CurrentCell = Nothing
            .Margin = New Padding(30, 20, 50, 10)
            ' The selection colours match the normal colours in the two heading columns, so
            ' clicking a heading cell does not change how it looks.
            .Columns(0).DefaultCellStyle.BackColor = Color.LightCyan
            .Columns(0).DefaultCellStyle.SelectionBackColor = Color.LightCyan
            .Columns(0).DefaultCellStyle.SelectionForeColor = Color.Black
            .Columns(0).Width = 13                                                                           'ヘッダー用列
            .Columns(0).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft

            .Columns(1).DefaultCellStyle.BackColor = Color.LightCyan
            .Columns(1).DefaultCellStyle.SelectionBackColor = Color.LightCyan
            .Columns(1).DefaultCellStyle.SelectionForeColor = Color.Black
            .Columns(1).Width = 200

            ' The value column takes all remaining width and wraps long text; row heights follow
            ' the content of displayed cells.
            .Columns(2).AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
            .Columns(2).DefaultCellStyle.WrapMode = DataGridViewTriState.True
            .Columns(2).DefaultCellStyle.SelectionBackColor = Color.White                                    'Column(2)の場合、選択されると背景色が変わり、解除してもその背景色が残ってしまう
            .Columns(2).DefaultCellStyle.SelectionForeColor = Color.Black
            .ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
            .AutoSizeRowsMode = DataGridViewAutoSizeRowsMode.DisplayedCells
        End With

        '工事件名の記入
        hyoko = hyoukouji
        With hyoukouji
            ' Row 0 is the title row for the 工事件名等 section, so it is coloured here directly by
            ' index rather than through a helper.
            .Rows.Add("工", "事件名等", "")
            .Rows(0).DefaultCellStyle.BackColor = Color.Yellow
            .Rows(0).DefaultCellStyle.SelectionBackColor = Color.Yellow
            .Rows(0).DefaultCellStyle.SelectionForeColor = Color.Black
            .Rows(0).Height = 25
        End With

        ' With no 工事件名等 element, every row is a "-" placeholder. The version-number row appears
        ' only when neither flag is set, and the registration-number row only when one of them is.
        If indeken.Count = 0 Then
            With hyoukouji
                .Rows.Add("発", "注年度", "-")
                .Rows.Add("工", "事番号", "-")
                .Rows.Add("工", "事名称", "-")
                If h20 Or h22 Then
                Else
                    .Rows.Add("工", "事実績システムバージョン番号", "-")            '項目追加8/18（文字起こしエラーがあると進めない）
                End If
                If h20 Or h22 Then
                    .Rows.Add("工", "事実績システム登録番号", "-")            '項目追加8/18（文字起こしエラーがあると進めない）
                End If
                .Rows.Add("工", "事分野", "-")
                .Rows.Add("工", "事業種", "-")
                .Rows.Add("工", "種-工法型式", "")
                .Rows.Add("", "工種", "-")      'rows追加算出
                orenge(hyoko)
                .Rows.Add("", "工法型式", "-")      'rows追加算出
                orenge(hyoko)
                .Rows.Add("住", "所情報", "")
                .Rows.Add("", "住所コード", "-")      'rows追加算出
                orenge(hyoko)
                .Rows.Add("", "住所", "-")      'rows追加算出
                orenge(hyoko)
                .Rows.Add("工", "期開始日", "-")
                .Rows.Add("工", "期終了日", "-")
                .Rows.Add("工", "事内容", "-")
            End With
        Else

            ' Only the first 工事件名等 is read. Each item is shown when its child exists and as "-"
            ' otherwise, keeping one row per heading either way.
            If indeken(0).SelectNodes("発注年度").Count <> 0 Then
                hyoukouji.Rows.Add("発", "注年度", indeken(0)("発注年度").InnerText)
            Else
                hyoukouji.Rows.Add("発", "注年度", "-")
            End If
            If indeken(0).SelectNodes("工事番号").Count <> 0 Then
                hyoukouji.Rows.Add("工", "事番号", indeken(0)("工事番号").InnerText)
            Else
                hyoukouji.Rows.Add("工", "事番号", "-")
            End If
            If indeken(0).SelectNodes("工事名称").Count <> 0 Then
                hyoukouji.Rows.Add("工", "事名称", indeken(0)("工事名称").InnerText)
            Else
                hyoukouji.Rows.Add("工", "事名称", "-")
            End If
            ' The version-number row is shown whenever the element exists. When it is missing, the
            ' "-" row is still added unless h22 is set, so h20 files and older ones always get
            ' this row.
            If indeken(0).SelectNodes("工事実績システムバージョン番号").Count <> 0 Then            '項目追加8/18（文字起こしエラーがあると進めない）
                hyoukouji.Rows.Add("工", "事実績システムバージョン番号", indeken(0)("工事実績システムバージョン番号").InnerText)
            Else
                If h22 Then
                Else
                    hyoukouji.Rows.Add("工", "事実績システムバージョン番号", "-")
                End If
            End If
            ' The registration number belongs only to the 04 and 05 layouts, so this row is added
            ' only under h20 or h22, showing "-" when the element is absent.
            If h20 Or h22 Then
                If indeken(0).SelectNodes("工事実績システム登録番号").Count <> 0 Then            'H20の場合落ちるため追加
                    hyoukouji.Rows.Add("工", "事実績システム登録番号", indeken(0)("工事実績システム登録番号").InnerText)
                Else
                    hyoukouji.Rows.Add("工", "事実績システム登録番号", "-")
                End If
            End If
            If indeken(0).SelectNodes("工事分野").Count <> 0 Then
                hyoukouji.Rows.Add("工", "事分野", indeken(0)("工事分野").InnerText)
            Else
                hyoukouji.Rows.Add("工", "事分野", "-")
            End If
            If indeken(0).SelectNodes("工事業種").Count <> 0 Then
                hyoukouji.Rows.Add("工", "事業種", indeken(0)("工事業種").InnerText)
            Else
                hyoukouji.Rows.Add("工", "事業種", "-")
            End If
            ' When there is no 工種-工法型式 element, a single placeholder group is added: a header row
            ' plus "-" rows for 工種 and 工法型式.
            If indeken(0).SelectNodes("工種-工法型式").Count = 0 Then
                With hyoukouji
                    .Rows.Add("工", "種-工法型式", "")
                    lightyellow(hyoko)
                    .Rows.Add("", "工種", "-")      'rows追加算出
                    .Rows.Add("", "工法型式", "-")      'rows追加算出
                End With
            Else

                '工種・工法型式（数）
                For i = 0 To indeken(0).SelectNodes("工種-工法型式").Count - 1

                    '工種-工法型式（項目固定＆色変え＆数）
                    hyoukouji.Rows.Add("工", "種-工法型式", "")
                    ' Each 工種-工法型式 element yields a header row plus one 工種 row and one 工法型式 row,
                    ' so two elements give six rows. SelectSingleNode takes only the first 工種 and
                    ' the first 工法型式 inside each element.
                    lightyellow(hyoko)

                    '工種（有無・色変え）
                    If indeken(0).SelectNodes("工種-工法型式").Item(i).SelectNodes("工種").Count <> 0 Then
                        hyoukouji.Rows.Add("", "工種", indeken(0).SelectNodes("工種-工法型式").Item(i).SelectSingleNode("工種").InnerText)
                    Else
                        hyoukouji.Rows.Add("", "工種", "-")
                    End If
                    orenge(hyoko)

                    '工法型式（有無・色変え）後ほど判定したほうがloadは速い
                    If indeken(0).SelectNodes("工種-工法型式").Item(i).SelectNodes("工法型式").Count <> 0 Then
                        hyoukouji.Rows.Add("", "工法型式", indeken(0).SelectNodes("工種-工法型式").Item(i).SelectSingleNode("工法型式").InnerText)
                    Else
                        hyoukouji.Rows.Add("", "工法型式", "-")
                    End If
                    orenge(hyoko)
                Next

            End If

            '住所情報と工期はそれぞれ単独の先方があり定期維持工事等では書かれていない場合がある
            '住所情報（有無・色変え・数）同様に工期もある
            If indeken(0).SelectNodes("住所情報").Count = 0 Then
                ' Without 住所情報, one placeholder group is added, made of a header and "-" rows for
                ' 住所コード and 住所.
                With hyoukouji
                    .Rows.Add("住", "所情報", "")
                    lightyellow(hyoko)
                    .Rows.Add("", "住所コード", "-")      'rows追加算出
                    .Rows.Add("", "住所", "-")      'rows追加算出
                End With

            Else

                '住所情報（数）
                For i = 0 To indeken(0).SelectNodes("住所情報").Count - 1

                    '住所情報（項目固定＆色変え＆数）
                    hyoukouji.Rows.Add("住", "所情報", "")
                    ' Each 住所情報 gets its own header row, and every 住所コード and 住所 child gets a row
                    ' of its own. For example, one 住所情報 holding two codes and one address gives
                    ' four rows.
                    lightyellow(hyoko)

                    '住所コード（有無・色変え）
                    If indeken(0).SelectNodes("住所情報").Item(i).SelectNodes("住所コード").Count <> 0 Then

                        '(住所コード複数判定)
                        For last = 0 To indeken(0).SelectNodes("住所情報").Item(i).SelectNodes("住所コード").Count - 1

                            '住所コードの中身を比較するし違っていればidentifiercodeへ記入
                            beforcode = indeken(0).SelectNodes("住所情報").Item(i).SelectNodes("住所コード").Item(last).InnerText

                            ' An empty code is shown as it is, with no table lookup and without
                            ' the orenge call that the other value rows get.
                            If beforcode = "" Then
                                hyoukouji.Rows.Add("", "住所コード", indeken(0).SelectNodes("住所情報").Item(i).SelectNodes("住所コード").Item(last).InnerText)
                            Else

                                'identifiercodeへ記入（blackで表示）
                                If h22 Then
                                    ' The address-code table depends on the format: h22 uses
                                    ' INDE_AD2.CSV and every other case uses INDE_ADD.CSV, both
                                    ' under FolderName\CODE.
                                    codefile = FolderName & "\CODE\INDE_AD2.CSV"
                                Else
                                    codefile = FolderName & "\CODE\INDE_ADD.CSV"
                                End If
                                ' codechenge is called after codefile and beforcode are set, and
                                ' aftercode is read straight after it returns. If aftercode Is
                                ' Nothing, the raw code is shown; otherwise the row reads the
                                ' code, " ： " and aftercode.
                                codechenge()

                                If aftercode Is Nothing Then
                                    hyoukouji.Rows.Add("", "住所コード", indeken(0).SelectNodes("住所情報").Item(i).SelectNodes("住所コード").Item(last).InnerText)
                                    orenge(hyoko)
                                Else
                                    hyoukouji.Rows.Add("", "住所コード", beforcode & " ： " & aftercode)
                                    orenge(hyoko)
                                    ' Both lookup fields are cleared so the next lookup does not
                                    ' start from this code.
                                    beforcode = ""
                                    aftercode = ""      '中身の初期化
                                End If

                            End If
                        Next
                    Else
                        hyoukouji.Rows.Add("", "住所コード", "-")      'rows追加算出
                        orenge(hyoko)
                    End If


                    '住所（有無・色変え・複数）
                    If indeken(0).SelectNodes("住所情報").Item(i).SelectNodes("住所").Count <> 0 Then
                        ' Every 住所 child of this 住所情報 is shown in full, one row each.
                        For last = 0 To indeken(0).SelectNodes("住所情報").Item(i).SelectNodes("住所").Count - 1
                            hyoukouji.Rows.Add("", "住所", indeken(0).SelectNodes("住所情報").Item(i).SelectNodes("住所").Item(last).InnerText)
                            orenge(hyoko)
                        Next
                    Else
                        hyoukouji.Rows.Add("", "住所", "-")      'rows追加算出
                        orenge(hyoko)
                    End If

                Next

            End If

            ' The works-period and content items come from the first 工事件名等 only, with "-" when a
            ' child is absent.
            If indeken(0).SelectNodes("工期開始日").Count <> 0 Then
                hyoukouji.Rows.Add("工", "期開始日", indeken(0)("工期開始日").InnerText)
            Else
                hyoukouji.Rows.Add("工", "期開始日", "-")
            End If
            If indeken(0).SelectNodes("工期終了日").Count <> 0 Then
                hyoukouji.Rows.Add("工", "期終了日", indeken(0)("工期終了日").InnerText)
            Else
                hyoukouji.Rows.Add("工", "期終了日", "-")
            End If
            If indeken(0).SelectNodes("工事内容").Count <> 0 Then
                hyoukouji.Rows.Add("工", "事内容", indeken(0)("工事内容").InnerText)
            Else
                hyoukouji.Rows.Add("工", "事内容", "-")
            End If
        End If

        '場所情報
        '枠の作成(kahikaeをblackに戻す)
        hyoukouji.Rows.Add("場", "所情報", "")
        ' Unlike the 工事件名等 section, 場所情報 opens with a header row that is added whatever the file
        ' contains.
        yellow(hyoko)

        ' With no 場所情報 element, fixed "-" rows are added for 測地系, the four boundary edges, the
        ' four route items, and the 測点情報 and 距離標情報 groups.
        If indeba.Count = 0 Then

            '場所情報（項目固定数）
            hyoukouji.Rows.Add("測", "地系", "-")
            hyoukouji.Rows.Add("境", "界座標情報", "")

            '境界座標情報（項目固定＆色変え数）
            lightyellow(hyoko)
            hyoukouji.Rows.Add("", "西側境界座標経度", "-")
            orenge(hyoko)
            hyoukouji.Rows.Add("", "東側境界座標経度", "-")
            orenge(hyoko)
            hyoukouji.Rows.Add("", "北側境界座標緯度", "-")
            orenge(hyoko)
            hyoukouji.Rows.Add("", "南側境界座標緯度", "-")
            orenge(hyoko)

            '水系-路線情報（項目数）
            hyoukouji.Rows.Add("対", "象水系路線名", "-")
            hyoukouji.Rows.Add("現", "道-旧道区分", "-")
            hyoukouji.Rows.Add("対", "象河川コード", "-")
            hyoukouji.Rows.Add("左", "右岸上下線コード", "-")

            '測点情報（項目固定＆色変え数）
            hyoukouji.Rows.Add("測", "点情報", "")
            lightyellow(hyoko)
            hyoukouji.Rows.Add("", "起点側測点-ｎ", "-")
            orenge(hyoko)
            hyoukouji.Rows.Add("", "起点側測点-ｍ", "-")
            orenge(hyoko)
            hyoukouji.Rows.Add("", "終点側測点-ｎ", "-")
            orenge(hyoko)
            hyoukouji.Rows.Add("", "終点側測点-ｍ", "-")
            orenge(hyoko)

            '距離標情報（項目固定＆色変え数）
            hyoukouji.Rows.Add("距", "離標情報", "")
            lightyellow(hyoko)
            hyoukouji.Rows.Add("", "起点側距離標-ｎ", "-")
            orenge(hyoko)
            hyoukouji.Rows.Add("", "起点側距離標-ｍ", "-")
            orenge(hyoko)
            hyoukouji.Rows.Add("", "終点側距離標-ｎ", "-")
            orenge(hyoko)
            hyoukouji.Rows.Add("", "終点側距離標-ｍ", "-")
            orenge(hyoko)
        Else

            '測地系(文字置き換え)
            If indeba(0).SelectNodes("測地系").Count <> 0 Then
                ' chesokuti is set before chsokuti runs, and the row then shows chesokuti followed
                ' by hensokuti.
                chesokuti = indeba(0)("測地系").InnerText
                chsokuti()
                hyoukouji.Rows.Add("測", "地系", chesokuti & hensokuti)
            Else
                hyoukouji.Rows.Add("測", "地系", "-")
            End If


            '1、境界座標ががない場合
            If indeba(0).SelectNodes("境界座標情報").Count = 0 Then

                '境界座標情報（場所情報を開く・項目固定・色変え・数）
                hyoukouji.Rows.Add("境", "界座標情報", "")
                lightyellow(hyoko)
                hyoukouji.Rows.Add("", "西側境界座標経度", "-")
                orenge(hyoko)
                hyoukouji.Rows.Add("", "東側境界座標経度", "-")
                orenge(hyoko)
                hyoukouji.Rows.Add("", "北側境界座標緯度", "-")
                orenge(hyoko)
                hyoukouji.Rows.Add("", "南側境界座標緯度", "-")
                orenge(hyoko)

            Else

                '境界座標情報の初期化
                minamib = ""
                ' Each edge string starts empty, so an edge missing from the file stays empty; the
                ' Button3 check below tests for exactly that.
                kitab = ""
                tout = ""
                seiku = ""

                '境界座標情報（場所情報を開く・項目固定・色変え・数）
                hyoukouji.Rows.Add("境", "界座標情報", "")
                lightyellow(hyoko)

                '一番上の西側境界座標経度の測定
                If indeba(0).SelectNodes("境界座標情報").Item(0).SelectNodes("西側境界座標経度").Count <> 0 Then
                    ' Only the first 境界座標情報 is read, and any further blocks are left out. Each
                    ' edge value is both shown in the grid and kept in seiku, tout, kitab or
                    ' minamib for the centre calculation.
                    hyoukouji.Rows.Add("", "西側境界座標経度", indeba(0).SelectNodes("境界座標情報").Item(0).SelectSingleNode("西側境界座標経度").InnerText)
                    orenge(hyoko)
                    seiku = indeba(0).SelectNodes("境界座標情報").Item(0).SelectSingleNode("西側境界座標経度").InnerText
                Else
                    hyoukouji.Rows.Add("", "西側境界座標経度", "-")
                    orenge(hyoko)
                End If

                '一番上の東側境界座標経度の測定
                If indeba(0).SelectNodes("境界座標情報").Item(0).SelectNodes("東側境界座標経度").Count <> 0 Then
                    hyoukouji.Rows.Add("", "東側境界座標経度", indeba(0).SelectNodes("境界座標情報").Item(0).SelectSingleNode("東側境界座標経度").InnerText)
                    orenge(hyoko)
                    tout = indeba(0).SelectNodes("境界座標情報").Item(0).SelectSingleNode("東側境界座標経度").InnerText
                Else
                    hyoukouji.Rows.Add("", "東側境界座標経度", "-")
                    orenge(hyoko)
                End If

                '一番上の北側境界座標緯度の測定
                If indeba(0).SelectNodes("境界座標情報").Item(0).SelectNodes("北側境界座標緯度").Count <> 0 Then
                    hyoukouji.Rows.Add("", "北側境界座標緯度", indeba(0).SelectNodes("境界座標情報").Item(0).SelectSingleNode("北側境界座標緯度").InnerText)
                    orenge(hyoko)
                    kitab = indeba(0).SelectNodes("境界座標情報").Item(0).SelectSingleNode("北側境界座標緯度").InnerText
                Else
                    hyoukouji.Rows.Add("", "北側境界座標緯度", "-")
                    orenge(hyoko)
                End If

                '一番上の南側境界座標緯度の測定
                If indeba(0).SelectNodes("境界座標情報").Item(0).SelectNodes("南側境界座標緯度").Count <> 0 Then
                    hyoukouji.Rows.Add("", "南側境界座標緯度", indeba(0).SelectNodes("境界座標情報").Item(0).SelectSingleNode("南側境界座標緯度").InnerText)
                    orenge(hyoko)
                    minamib = indeba(0).SelectNodes("境界座標情報").Item(0).SelectSingleNode("南側境界座標緯度").InnerText
                Else
                    hyoukouji.Rows.Add("", "南側境界座標緯度", "-")
                    orenge(hyoko)
                End If


                '経度を度へ変換
                '東側境界座標経度
                du = Microsoft.VisualBasic.Right(tout, 2)
                ' Degrees are the first three characters, minutes the two before the last two, and
                ' seconds the last two. For example, tout "1394530" gives du1 "139", hun "45" and
                ' du "30", so h1 is 0.75, d1 is 0.008333 and higashido is 139.758333.
                hun = Microsoft.VisualBasic.Right(Microsoft.VisualBasic.Left(tout, Microsoft.VisualBasic.Len(tout) - 2), 2)
                du1 = Microsoft.VisualBasic.Left(tout, 3)
                h1 = hun / 60
                d1 = du / 60 / 60
                ' If an edge string is empty, Left is given a length of -2 and raises an error,
                ' which On Error Resume Next passes over. The Button3 test below is the check that
                ' all four strings are non-empty.
                higashido = Double.Parse(du1) + Double.Parse(h1) + Double.Parse(d1)

                '西側境界座標経度
                du = Microsoft.VisualBasic.Right(seiku, 2)
                ' The west edge goes through the same slicing; for example "1394430" gives 139 +
                ' 44/60 + 30/3600 = 139.741667.
                hun = Microsoft.VisualBasic.Right(Microsoft.VisualBasic.Left(seiku, Microsoft.VisualBasic.Len(seiku) - 2), 2)
                du1 = Microsoft.VisualBasic.Left(seiku, 3)
                h2 = hun / 60
                d2 = du / 60 / 60
                nishido = Double.Parse(du1) + Double.Parse(h2) + Double.Parse(d2)

                '南側境界座標緯度
                du = Microsoft.VisualBasic.Right(minamib, 2)
                ' Latitudes use the same three-character degree field, so "0354530" gives du1
                ' "035", hun "45" and du "30", making minamido 35.758333.
                hun = Microsoft.VisualBasic.Right(Microsoft.VisualBasic.Left(minamib, Microsoft.VisualBasic.Len(minamib) - 2), 2)
                du1 = Microsoft.VisualBasic.Left(minamib, 3)
                h4 = hun / 60
                d4 = du / 60 / 60
                minamido = Double.Parse(du1) + Double.Parse(h4) + Double.Parse(d4)

                '北側境界座標緯度
                du = Microsoft.VisualBasic.Right(kitab, 2)
                hun = Microsoft.VisualBasic.Right(Microsoft.VisualBasic.Left(kitab, Microsoft.VisualBasic.Len(kitab) - 2), 2)
                du1 = Microsoft.VisualBasic.Left(kitab, 3)
                h3 = hun / 60
                d3 = du / 60 / 60
                ' The edges are converted in the order east, west, south, north, using h1/d1,
                ' h2/d2, h4/d4 and h3/d3 respectively.
                kitado = Double.Parse(du1) + Double.Parse(h3) + Double.Parse(d3)

                '経度の中心　(上記60まで計算)
                chudo = (higashido + nishido) / 2

                '緯度の中心
                chuho = (minamido + kitado) / 2

                '以下度分秒へ戻す
                ' The centre is the plain mean of the two edges in decimal degrees. Example: east
                ' 139.758333 and west 139.741667 give 139.75, so keido is "1394500".
                keido = DegreesToDms(chudo)

                '北緯
                ido = DegreesToDms(chuho)
                ' Degrees are not padded, so a latitude centre of 35.758333 yields ido "354530",
                ' six characters against the seven-character layout read above. Button3 is made
                ' visible only on this path, and only when all four edges exist.
                Button3.Visible = (tout <> "" And seiku <> "" And minamib <> "" And kitab <> "")

            End If

            '水系-路線情報の取得
            If indeba(0).SelectNodes("水系-路線情報").Count = 0 Then

                '水系-路線情報（項目数）
                hyoukouji.Rows.Add("水", "系-路線情報", "")
                ' Route groups begin with a header row coloured by SeaShell instead of
                ' lightyellow. When no 水系-路線情報 exists, one placeholder route group is added,
                ' followed by empty 測点情報 and 距離標情報 groups.
                SeaShell(hyoko)
                hyoukouji.Rows.Add("対", "象水系路線名", "-")
                hyoukouji.Rows.Add("現", "道-旧道区分", "-")
                hyoukouji.Rows.Add("対", "象河川コード", "-")
                hyoukouji.Rows.Add("左", "右岸上下線コード", "-")

                '測点情報（項目固定＆色変え数）
                hyoukouji.Rows.Add("測", "点情報", "")
                lightyellow(hyoko)
                hyoukouji.Rows.Add("", "起点側測点-ｎ", "-")
                orenge(hyoko)
                hyoukouji.Rows.Add("", "起点側測点-ｍ", "-")
                orenge(hyoko)
                hyoukouji.Rows.Add("", "終点側測点-ｎ", "-")
                orenge(hyoko)
                hyoukouji.Rows.Add("", "終点側測点-ｍ", "-")
                orenge(hyoko)

                '距離標情報（項目無し）

                hyoukouji.Rows.Add("距", "離標情報", "")
                lightyellow(hyoko)
                hyoukouji.Rows.Add("", "起点側距離標-ｎ", "-")
                orenge(hyoko)
                hyoukouji.Rows.Add("", "起点側距離標-ｍ", "-")
                orenge(hyoko)
                hyoukouji.Rows.Add("", "終点側距離標-ｎ", "-")
                orenge(hyoko)
                hyoukouji.Rows.Add("", "終点側距離標-ｍ", "-")
                orenge(hyoko)
            Else
                ' Every 水系-路線情報 in the first 場所情報 gets a full group: a header, four route rows,
                ' then its own 測点情報 and 距離標情報 groups.
                For lp = 0 To indeba(0).SelectNodes("水系-路線情報").Count - 1


                    '水系-路線情報（項目数）
                    hyoukouji.Rows.Add("水", "系-路線情報", "")
                    SeaShell(hyoko)

                    ' The route name and the river code are shown raw; only 現道-旧道区分 and 左右岸上下線コード
                    ' go through a code table.
                    If indeba(0).SelectNodes("水系-路線情報").Item(lp).SelectNodes("対象水系路線名").Count <> 0 Then
                        hyoukouji.Rows.Add("対", "象水系路線名", indeba(0).SelectNodes("水系-路線情報").Item(lp).SelectSingleNode("対象水系路線名").InnerText)
                    Else
                        hyoukouji.Rows.Add("対", "象水系路線名", "-")
                    End If

                    If indeba(0).SelectNodes("水系-路線情報").Item(lp).SelectNodes("現道-旧道区分").Count <> 0 Then

                        beforcode = indeba(0).SelectNodes("水系-路線情報").Item(lp).SelectSingleNode("現道-旧道区分").InnerText

                        If beforcode = "" Then
                            hyoukouji.Rows.Add("現", "道-旧道区分", indeba(0).SelectNodes("水系-路線情報").Item(lp).SelectSingleNode("現道-旧道区分").InnerText)
                        Else
                            ' 現道-旧道区分 is translated through INDE_GEN.CSV in the same way as
                            ' address codes, but the resulting row gets no orenge call.
                            codefile = FolderName & "\CODE\INDE_GEN.CSV"
                            codechenge()
                            If aftercode Is Nothing Then
                                hyoukouji.Rows.Add("現", "道-旧道区分", indeba(0).SelectNodes("水系-路線情報").Item(lp).SelectSingleNode("現道-旧道区分").InnerText)
                            Else
                                hyoukouji.Rows.Add("現", "道-旧道区分", beforcode & " ： " & aftercode)
                                beforcode = ""
                                aftercode = ""      '中身の初期化
                            End If
                        End If

                    Else
                        hyoukouji.Rows.Add("現", "道-旧道区分", "-")
                    End If

                    If indeba(0).SelectNodes("水系-路線情報").Item(lp).SelectNodes("対象河川コード").Count <> 0 Then
                        hyoukouji.Rows.Add("対", "象河川コード", indeba(0).SelectNodes("水系-路線情報").Item(lp).SelectSingleNode("対象河川コード").InnerText)
                    Else
                        hyoukouji.Rows.Add("対", "象河川コード", "-")
                    End If

                    If indeba(0).SelectNodes("水系-路線情報").Item(lp).SelectNodes("左右岸上下線コード").Count <> 0 Then
                        beforcode = indeba(0).SelectNodes("水系-路線情報").Item(lp).SelectSingleNode("左右岸上下線コード").InnerText

                        If beforcode = "" Then
                            hyoukouji.Rows.Add("左", "右岸上下線コード", indeba(0).SelectNodes("水系-路線情報").Item(lp).SelectSingleNode("左右岸上下線コード").InnerText)
                        Else
                            ' 左右岸上下線コード is translated through INDE_JYO.CSV, using the same
                            ' beforcode, codechenge and aftercode sequence as the other lookups.
                            codefile = FolderName & "\CODE\INDE_JYO.CSV"
                            codechenge()

                            If aftercode Is Nothing Then
                                hyoukouji.Rows.Add("左", "右岸上下線コード", indeba(0).SelectNodes("水系-路線情報").Item(lp).SelectSingleNode("左右岸上下線コード").InnerText)
                            Else
                                hyoukouji.Rows.Add("左", "右岸上下線コード", beforcode & " ： " & aftercode)
                                beforcode = ""
                                aftercode = ""      '中身の初期化
                            End If

                        End If

                    Else
                        hyoukouji.Rows.Add("左", "右岸上下線コード", "-")
                    End If

                    '測点情報
                    If indeba(0).SelectNodes("水系-路線情報").Item(lp).SelectNodes("測点情報").Count = 0 Then

                        '測点情報（項目固定＆色変え数）
                        hyoukouji.Rows.Add("測", "点情報", "")
                        lightyellow(hyoko)
                        hyoukouji.Rows.Add("", "起点側測点-ｎ", "-")
                        orenge(hyoko)
                        hyoukouji.Rows.Add("", "起点側測点-ｍ", "-")
                        orenge(hyoko)
                        hyoukouji.Rows.Add("", "終点側測点-ｎ", "-")
                        orenge(hyoko)
                        hyoukouji.Rows.Add("", "終点側測点-ｍ", "-")
                        orenge(hyoko)

                    Else
                        For i = 0 To indeba(0).SelectNodes("水系-路線情報").Item(lp).SelectNodes("測点情報").Count - 1

                            '測点情報（項目固定＆色変え数）
                            hyoukouji.Rows.Add("測", "点情報", "")
                            lightyellow(hyoko)

                            '起点側測点-N
                            If indeba(0).SelectNodes("水系-路線情報").Item(lp).SelectNodes("測点情報").Item(i).SelectNodes("起点側測点-n").Count <> 0 Then
                                ' The row labels use full-width ｎ and ｍ, while the element names
                                ' looked up use ASCII n and m, so changing one does not change the
                                ' other.
                                hyoukouji.Rows.Add("", "起点側測点-ｎ", indeba(0).SelectNodes("水系-路線情報").Item(lp).SelectNodes("測点情報").Item(i).SelectSingleNode("起点側測点-n").InnerText)
                                orenge(hyoko)
                            Else
                                hyoukouji.Rows.Add("", "起点側測点-ｎ", "-")      'rows追加算出
                                orenge(hyoko)
                            End If

                            '起点側測点-M

                            If indeba(0).SelectNodes("水系-路線情報").Item(lp).SelectNodes("測点情報").Item(i).SelectNodes("起点側測点-m").Count <> 0 Then
                                hyoukouji.Rows.Add("", "起点側測点-ｍ", indeba(0).SelectNodes("水系-路線情報").Item(lp).SelectNodes("測点情報").Item(i).SelectSingleNode("起点側測点-m").InnerText)
                                orenge(hyoko)
                            Else
                                hyoukouji.Rows.Add("", "起点側測点-ｍ", "-")      'rows追加算出
                                orenge(hyoko)
                            End If

                            '終点側測点-N

                            If indeba(0).SelectNodes("水系-路線情報").Item(lp).SelectNodes("測点情報").Item(i).SelectNodes("終点側測点-n").Count <> 0 Then
                                hyoukouji.Rows.Add("", "終点側測点-ｎ", indeba(0).SelectNodes("水系-路線情報").Item(lp).SelectNodes("測点情報").Item(i).SelectSingleNode("終点側測点-n").InnerText)
                                orenge(hyoko)
                            Else
                                hyoukouji.Rows.Add("", "終点側測点-ｎ", "-")      'rows追加算出
                                orenge(hyoko)
                            End If

                            '終点側測点-M
                            If indeba(0).SelectNodes("水系-路線情報").Item(lp).SelectNodes("測点情報").Item(i).SelectNodes("終点側測点-m").Count <> 0 Then
                                hyoukouji.Rows.Add("", "終点側測点-ｍ", indeba(0).SelectNodes("水系-路線情報").Item(lp).SelectNodes("測点情報").Item(i).SelectSingleNode("終点側測点-m").InnerText)
                                orenge(hyoko)
                            Else
                                hyoukouji.Rows.Add("", "終点側測点-ｍ", "-")      'rows追加算出
                                orenge(hyoko)
                            End If
                        Next

                    End If

                    '距離標情報（項目無し）
                    If indeba(0).SelectNodes("水系-路線情報").Item(lp).SelectNodes("距離標情報").Count = 0 Then

                        '距離標情報（項目固定＆色変え数）
                        hyoukouji.Rows.Add("距", "離標情報", "")
                        lightyellow(hyoko)
                        hyoukouji.Rows.Add("", "起点側距離標-ｎ", "-")
                        orenge(hyoko)
                        hyoukouji.Rows.Add("", "起点側距離標-ｍ", "-")
                        orenge(hyoko)
                        hyoukouji.Rows.Add("", "終点側距離標-ｎ", "-")
                        orenge(hyoko)
                        hyoukouji.Rows.Add("", "終点側距離標-ｍ", "-")
                        orenge(hyoko)

                    Else

                        ' Each 距離標情報 in the route yields a header and four rows, following the
                        ' same present-or-"-" pattern as 測点情報.
                        For i = 0 To indeba(0).SelectNodes("水系-路線情報").Item(lp).SelectNodes("距離標情報").Count - 1

                            '距離標情報（項目固定＆色変え数）
                            hyoukouji.Rows.Add("距", "離標情報", "")
                            lightyellow(hyoko)

                            '起点側距離標-N
                            If indeba(0).SelectNodes("水系-路線情報").Item(lp).SelectNodes("距離標情報").Item(i).SelectNodes("起点側距離標-n").Count <> 0 Then
                                hyoukouji.Rows.Add("", "起点側距離標-ｎ", indeba(0).SelectNodes("水系-路線情報").Item(lp).SelectNodes("距離標情報").Item(i).SelectSingleNode("起点側距離標-n").InnerText)
                                orenge(hyoko)
                            Else
                                hyoukouji.Rows.Add("", "起点側距離標-ｎ", "-")      'rows追加算出
                                orenge(hyoko)
                            End If

                            '起点側距離標-M
                            If indeba(0).SelectNodes("水系-路線情報").Item(lp).SelectNodes("距離標情報").Item(i).SelectNodes("起点側距離標-m").Count <> 0 Then
                                hyoukouji.Rows.Add("", "起点側距離標-ｍ", indeba(0).SelectNodes("水系-路線情報").Item(lp).SelectNodes("距離標情報").Item(i).SelectSingleNode("起点側距離標-m").InnerText)
                                orenge(hyoko)
                            Else
                                hyoukouji.Rows.Add("", "起点側距離標-ｍ", "-")      'rows追加算出
                                orenge(hyoko)
                            End If

                            '終点側距離標-N
                            If indeba(0).SelectNodes("水系-路線情報").Item(lp).SelectNodes("距離標情報").Item(i).SelectNodes("終点側距離標-n").Count <> 0 Then
                                hyoukouji.Rows.Add("", "終点側距離標-ｎ", indeba(0).SelectNodes("水系-路線情報").Item(lp).SelectNodes("距離標情報").Item(i).SelectSingleNode("終点側距離標-n").InnerText)
                                orenge(hyoko)
                            Else
                                hyoukouji.Rows.Add("", "終点側距離標-ｎ", "-")      'rows追加算出
                                orenge(hyoko)
                            End If

                            '終点側距離標-M
                            If indeba(0).SelectNodes("水系-路線情報").Item(lp).SelectNodes("距離標情報").Item(i).SelectNodes("終点側距離標-m").Count <> 0 Then
                                hyoukouji.Rows.Add("", "終点側距離標-ｍ", indeba(0).SelectNodes("水系-路線情報").Item(lp).SelectNodes("距離標情報").Item(i).SelectSingleNode("終点側距離標-m").InnerText)
                                orenge(hyoko)
                            Else
                                hyoukouji.Rows.Add("", "終点側距離標-ｍ", "-")      'rows追加算出
                                orenge(hyoko)
                            End If

                        Next

                    End If
                Next

            End If

        End If

        '施設情報の枠組み作成(kahikaesをblackに戻す)
        hyoukouji.Rows.Add("施", "設情報", "")
        ' The facility section always gets a header row and one 施設名称 row, taken from the first
        ' 施設情報.
        yellow(hyoko)

        '施設情報の記載
        If indefa.Count = 0 Then
            hyoukouji.Rows.Add("施", "設名称", "-")      'rows追加算出
        Else
            If indefa(0).SelectNodes("施設名称").Count <> 0 Then
                hyoukouji.Rows.Add("施", "設名称", indefa(0)("施設名称").InnerText)
            Else
                hyoukouji.Rows.Add("施", "設名称", "-")      'rows追加算出
            End If
        End If

        '発注者情報（枠固定・項目固定）
        hyoukouji.Rows.Add("発", "注者情報", "")
        ' The orderer section always has a header and four rows, whether or not 発注者情報 exists.
        yellow(hyoko)
        If indehac.Count = 0 Then                                       '要素無し

            hyoukouji.Rows.Add("発", "注者-大分類", "-")      'rows追加算出
            hyoukouji.Rows.Add("発", "注者-中分類", "-")      'rows追加算出
            hyoukouji.Rows.Add("発", "注者-小分類", "-")      'rows追加算出
            hyoukouji.Rows.Add("発", "注者コード", "-")      'rows追加算出
        Else

            '要素有り・項目有り
            If indehac(0).SelectNodes("発注者-大分類").Count <> 0 Then
                hyoukouji.Rows.Add("発", "注者-大分類", indehac(0)("発注者-大分類").InnerText)
            Else
                hyoukouji.Rows.Add("発", "注者-大分類", "-")
            End If
            If indehac(0).SelectNodes("発注者-中分類").Count <> 0 Then
                hyoukouji.Rows.Add("発", "注者-中分類", indehac(0)("発注者-中分類").InnerText)
            Else
                hyoukouji.Rows.Add("発", "注者-中分類", "-")
            End If
            If indehac(0).SelectNodes("発注者-小分類").Count <> 0 Then
                hyoukouji.Rows.Add("発", "注者-小分類", indehac(0)("発注者-小分類").InnerText)
            Else
                hyoukouji.Rows.Add("発", "注者-小分類", "-")
            End If
            If indehac(0).SelectNodes("発注者コード").Count <> 0 Then

                beforcode = indehac(0)("発注者コード").InnerText

                If beforcode = "" Then
                    hyoukouji.Rows.Add("発", "注者コード", indehac(0)("発注者コード").InnerText)
                Else

                    'identifiercodeへ記入（blackで表示）
                    codefile = FolderName & "\CODE\INDE_HAC.CSV"
                    codechenge()

                    If aftercode Is Nothing Then
                        hyoukouji.Rows.Add("発", "注者コード", indehac(0)("発注者コード").InnerText)
                    Else
                        hyoukouji.Rows.Add("発", "注者コード", beforcode & " ： " & aftercode)
                        beforcode = ""
                        aftercode = ""      '中身の初期化
                    End If
                End If

            Else
                hyoukouji.Rows.Add("発", "注者コード", "-")
            End If

        End If

        ' h22 files show 受注者情報 and all others show 請負者情報. The flag alone decides which block
        ' appears, so an h20 file that holds 受注者情報 still shows the 請負者 rows, with "-" values.
        If h22 Then

            '受注者情報（枠固定・項目固定）追加10/24（受注→請負への変更があり、高さは70pt）
            hyoukouji.Rows.Add("受", "注者情報", "")
            yellow(hyoko)

            If indeuk1.Count = 0 Then                                       '要素無し
                hyoukouji.Rows.Add("受", "注者名", "-")
                hyoukouji.Rows.Add("受", "注者コード", "-")
            Else
                If indeuk1(0).SelectNodes("受注者名").Count <> 0 Then
                    hyoukouji.Rows.Add("受", "注者名", indeuk1(0)("受注者名").InnerText)
                Else
                    hyoukouji.Rows.Add("受", "注者名", "-")
                End If

                If indeuk1(0).SelectNodes("受注者コード").Count <> 0 Then
                    hyoukouji.Rows.Add("受", "注者コード", indeuk1(0)("受注者コード").InnerText)
                Else
                    hyoukouji.Rows.Add("受", "注者コード", "-")
                End If
            End If
        Else

            '請負者情報（枠固定・項目固定）H20までの場合
            hyoukouji.Rows.Add("請", "負者情報", "")
            yellow(hyoko)

            If indeuke.Count = 0 Then                                       '要素無し
                hyoukouji.Rows.Add("請", "負者名", "-")
                hyoukouji.Rows.Add("請", "負者コード", "-")
            Else
                If indeuke(0).SelectNodes("請負者名").Count <> 0 Then
                    hyoukouji.Rows.Add("請", "負者名", indeuke(0)("請負者名").InnerText)
                Else
                    hyoukouji.Rows.Add("請", "負者名", "-")
                End If

                If indeuke(0).SelectNodes("請負者コード").Count <> 0 Then
                    hyoukouji.Rows.Add("請", "負者コード", indeuke(0)("請負者コード").InnerText)
                Else
                    hyoukouji.Rows.Add("請", "負者コード", "-")
                End If
            End If

        End If

        '予備（枠内＝黒）
        If indeyob.Count = 0 Then                                       '要素無し
            ' 予備 is matched anywhere in the document, and each match gets its own row with its
            ' full InnerText, so three 予備 elements give three rows.
            hyoukouji.Rows.Add("予", "備", "-")      'rows追加算出
        Else
            For i = 0 To indeyob.Count - 1
                hyoukouji.Rows.Add("予", "備", indeyob(i).InnerText)      'rows追加算出
            Next
        End If

        'ソフトメーカー用タグ（枠内＝黒）
        '9/29追記
        If indesof.Count = 0 Then                                       '要素無し
            ' The row label reads ソフトメーカー用TAG, while the element matched above is named
            ' ソフトメーカ用TAG.
            hyoukouji.Rows.Add("ソ", "フトメーカー用TAG", "-")      'rows追加算出
        Else
            For i = 0 To indesof.Count - 1
                hyoukouji.Rows.Add("ソ", "フトメーカー用TAG", indesof(i).InnerText)      'rows追加算出
            Next
        End If

        ' The lookup fields are cleared so that a lookup elsewhere does not start from this
        ' method's last table or code.
        codefile = ""
        beforcode = ""
        aftercode = ""   '中身の初期化identifiercodefile初期化

        ' The grid keeps its current width and gets 23 pixels of height per row, so 60 rows give a
        ' height of 1380. row_c keeps the row count for use outside this method.
        hrw = hyoukouji.RowCount
        kabu = hyoukouji.Width

        hyoukouji.Size = New Drawing.Size(kabu, hrw * 23)
        row_c = hyoukouji.RowCount

        '表紙用DBを追加
        TableLayoutPanel2.Controls.Add(hyoukouji)

        '表紙DB(20190912)
        Me.Cursor = Cursors.WaitCursor
        ' The wait cursor is shown and pending window messages are processed, so the label and
        ' grid can be drawn before the folder loaders below run.
        System.Windows.Forms.Application.DoEvents()


        '発注図初期設定/SPEC（ファイルの存在を確認）
        root = System.IO.Path.GetDirectoryName(openfile)   'XML文書（INDEX.XML）の存在するディレクトリ

        '追加（20210123特記仕様書の発注者・受注者の区分）
        If indekey(0).SelectNodes("特記仕様書オリジナルファイルフォルダ名").Count = 0 Then

        Else
            ' root is the directory of openfile. Each folder entry must equal its expected name
            ' exactly, here "DRAWINGS/SPEC" with a forward slash, which is then built into root &
            ' "\DRAWINGS\SPEC". The loaders run in a fixed order: specifications, drawings,
            ' meetings, plans, completed drawings, photos, others, register, boring.
            If indekey(0)("特記仕様書オリジナルファイルフォルダ名").InnerText = "DRAWINGS/SPEC" Then

                dfai = root & "\DRAWINGS\SPEC"

                If IO.Directory.Exists(dfai) Then
                    tabdras()
                    tokkiload()
                    ' tabdras and tokkiload run only when the SPEC folder exists, and tlp3 then
                    ' keeps that folder path.
                    tlp3 = dfai    'tabp2の場合はtlp2に格納
                End If

            End If
        End If

        '発注図存在確認（特記仕様書存在後にも起動）
        If indekey(0).SelectNodes("発注図フォルダ名").Count = 0 Then

        Else
            ' Drawings load only when the entry is exactly "DRAWINGS" and DRAWINGS.XML exists in
            ' that folder.
            If indekey(0)("発注図フォルダ名").InnerText = "DRAWINGS" Then
                drafile = root & "\DRAWINGS\DRAWINGS.XML"
                If IO.File.Exists(drafile) Then

                    ' tabdras runs before draload, except when the specification entry is
                    ' "DRAWINGS/SPEC" and the SPEC folder exists: tabdras already ran above for
                    ' that folder and is not called again.
                    If indekey(0).SelectNodes("特記仕様書オリジナルファイルフォルダ名").Count = 0 Then
                        tabdras()
                        draload()
                    Else
                        If indekey(0)("特記仕様書オリジナルファイルフォルダ名").InnerText = "DRAWINGS/SPEC" Then
                            dtkaki = root & "\DRAWINGS\SPEC"
                            If IO.Directory.Exists(dtkaki) Then
                                draload()
                            Else
                                tabdras()
                                draload()
                            End If
                        Else
                            tabdras()
                            draload()
                        End If

                    End If

                End If
            Else

            End If
        End If

        '打合せ簿存在確認((indekey.SelectNodesを使用) ※WCARDSも同様、但し格納場所を決めていない)
        If indekey(0).SelectNodes("打合せ簿フォルダ名").Count = 0 Then

        Else
            ' Meeting records load only when the entry is "MEET" and MEET.XML is present.
            If indekey(0)("打合せ簿フォルダ名").InnerText = "MEET" Then
                meetfile = root & "\MEET\MEET.XML"
                If IO.File.Exists(meetfile) Then
                    meetload()
                End If
            Else
            End If
        End If

        '施工計画書存在確認
        If indekey(0).SelectNodes("施工計画書フォルダ名").Count = 0 Then

        Else
            ' The plan loads only when the entry is "PLAN" and PLAN.XML is present.
            If indekey(0)("施工計画書フォルダ名").InnerText = "PLAN" Then
                planfile = root & "\PLAN\PLAN.XML"
                If IO.File.Exists(planfile) Then
                    planload()
                End If
            Else
            End If
        End If

        '完成図存在確認
        If h22 Then
            ' The completed-drawing entry is named 工事完成図フォルダ名 in h22 files and 完成図フォルダ名 otherwise;
            ' both lead to DRAWINGF\DRAWINGF.XML and drafload.
            If indekey(0).SelectNodes("工事完成図フォルダ名").Count = 0 Then               '追加(9/12)

            Else
                If indekey(0)("工事完成図フォルダ名").InnerText = "DRAWINGF" Then
                    draffile = root & "\DRAWINGF\DRAWINGF.XML"
                    If IO.File.Exists(draffile) Then
                        drafload()
                    End If
                Else
                End If
            End If

        Else
            If indekey(0).SelectNodes("完成図フォルダ名").Count = 0 Then               '追加(9/12)

            Else
                If indekey(0)("完成図フォルダ名").InnerText = "DRAWINGF" Then
                    draffile = root & "\DRAWINGF\DRAWINGF.XML"
                    If IO.File.Exists(draffile) Then
                        drafload()
                    End If
                Else
                End If
            End If

        End If

        '写真存在確認
        If indekey(0).SelectNodes("写真フォルダ名").Count = 0 Then               '追加(9/12)

        Else
            ' Photos load only when the entry is "PHOTO" and PHOTO.XML exists.
            If indekey(0)("写真フォルダ名").InnerText = "PHOTO" Then
                photfile = root & "\PHOTO\PHOTO.XML"
                If IO.File.Exists(photfile) Then
                    photload()
                End If
            Else
            End If
        End If

        'その他存在確認
        If indekey(0).SelectNodes("その他フォルダ名").Count = 0 Then               '追加(9/12)

        Else
            ' The entry must read "OTHRS", and the file looked for is OTHRS\OTHRS.XML.
            If indekey(0)("その他フォルダ名").InnerText = "OTHRS" Then
                othfile = root & "\OTHRS\OTHRS.XML"
                If IO.File.Exists(othfile) Then
                    othload()
                End If
            Else
            End If
        End If

        'H22仕様
        If h22 Then
            '台帳存在確認
            If indekey(0).SelectNodes("台帳フォルダ名").Count = 0 Then               '追加(9/12)

            Else
                ' Registers are looked for only in h22 files, under REGISTER\REGISTER.XML.
                If indekey(0)("台帳フォルダ名").InnerText = "REGISTER" Then
                    ragifile = root & "\REGISTER\REGISTER.XML"
                    If IO.File.Exists(ragifile) Then
                        ragiload()
                    End If
                End If
            End If
        End If


        '地質存在確認（H20、H22で格納場所が違う）
        If h20 Or h22 Then
            ' Boring data is looked for only in h20 or h22 files. borload runs when BORING.XML
            ' exists, or failing that when any of COREPIC.XML, OTHRFLS.XML or GRNDTST.XML exists
            ' under BORING.
            If indekey(0).SelectNodes("地質データフォルダ名").Count = 0 Then               '追加(9/12)

            Else
                '処理後の対応
                If indekey(0)("地質データフォルダ名").InnerText = "BORING" Then
                    borfile = root & "\BORING\BORING.XML"
                    If IO.File.Exists(borfile) Then
                        borload()
                    Else
                        the_file = root & "\BORING\PIC\COREPIC.XML"
                        the_file2 = root & "\BORING\OTHRS\OTHRFLS.XML"
                        the_file4 = root & "\BORING\TEST\GRNDTST.XML"
                        If IO.File.Exists(the_file) Or IO.File.Exists(the_file2) Or IO.File.Exists(the_file4) Then '(10月追記)
                            borload()
                        End If
                    End If
                Else
                End If
            End If
        End If

        '表紙DB(20190912)
        Me.Cursor = Cursors.Default
        ' The default cursor comes back and the panel takes focus only after every loader above
        ' has run.
        TableLayoutPanel2.Select()

        ' tlp2 and actcon both end up holding openfile, and Button2 is shown only once the whole
        ' load has completed.
        tlp2 = openfile         'loadした場合はtlp0とtlp2を入れ替える。
        actcon = tlp2           'loadした場合はactcon とtlp2を入れ替える

        Button2.Visible = True

    End Sub

End Class
