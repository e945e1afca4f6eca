' Builds the overview page of an opened project from the management XML at openfile. It fills
' TextBox1 and TextBox2, adds a caption label and a three-column DataGridView to
' TableLayoutPanel2, and writes one grid row per expected field, with "-" where the data is
' missing. Coded values go through codechenge by way of the shared fields beforcode, codefile and
' aftercode. The boundary coordinates are averaged into the fields keido and ido. After the grid
' is placed, the folder names recorded in 基礎情報 decide which of the REPORT, DRAWING, PHOTO, SURVEY
' and BORING loaders run.
Imports System
Imports System.Data
Imports System.Data.OleDb
Imports System.IO
Imports System.Windows.Forms
Imports System.Xml
Imports System.Xml.XPath
Imports SO = System.Object

Partial Public Class Form1
    Inherits Form

    ''' <summary>
    ''' Reads the document once and builds the rows in a fixed order: 業務件名等, 場所情報, 施設情報, 発注者情報,
    ''' 受注者情報, 業務情報, 予備 and ソフトメーカ用TAG. The grid is placed in the panel before any of the folder
    ''' loaders is called.
    ''' </summary>
    Private Sub inddload()

        ' With On Error Resume Next, a runtime error below does not end the procedure; execution
        ' goes on with the following statement, so a partly readable file still gives a partly
        ' filled page. Examples are reading a member of xmlKihon(0) when the document has no 基礎情報
        ' element, so the list item is Nothing, or CInt on a non-numeric coordinate part.
        On Error Resume Next
        ' tabindd runs before anything is read, so it is done even when the file can't be loaded.
        Call tabindd()

        ' The counters are shared by several sections one after another. Inside a loop, a nested
        ' loop must take a counter its enclosing loop is not using, as l is used inside the k
        ' address loop and k inside the i route loop.
        Dim i As Integer
        Dim k As Integer
        Dim l As Integer

        '表紙部分　start-------------------

        Dim xmlDocument_inde As New XmlDocument()   '業務管理ファイルの読み込み
        ' Each GetElementsByTagName call below searches the whole document at any depth, so these
        ' lists hold the matching elements wherever they sit. Most sections read only item (0),
        ' while 予備 and ソフトメーカ用TAG show every match.
        LoadTelling(xmlDocument_inde, openfile, "業務管理ファイルを読み込めません。", "業務情報")
        Dim xmlKihon As XmlNodeList = xmlDocument_inde.GetElementsByTagName("基礎情報")
        Dim xmlniki As XmlNodeList = xmlDocument_inde.GetElementsByTagName("業務件名等")
        Dim xmlbasyo As XmlNodeList = xmlDocument_inde.GetElementsByTagName("場所情報")
        Dim xmlsisetu As XmlNodeList = xmlDocument_inde.GetElementsByTagName("施設情報")
        Dim xmllhattyu As XmlNodeList = xmlDocument_inde.GetElementsByTagName("発注者情報")
        Dim xmlnjutyu As XmlNodeList = xmlDocument_inde.GetElementsByTagName("受注者情報")
        Dim xmlnaiyo As XmlNodeList = xmlDocument_inde.GetElementsByTagName("業務情報")
        Dim xmlyobi As XmlNodeList = xmlDocument_inde.GetElementsByTagName("予備")
        Dim xmlSoft As XmlNodeList = xmlDocument_inde.GetElementsByTagName("ソフトメーカ用TAG")

        Dim medi As String
        Dim medias As String

        '業務名称
        If xmlniki(0).SelectNodes("業務名称").Count <> 0 Then
            ' SelectNodes with a bare name and the default indexer both look at direct children
            ' only, so a nonzero count guarantees the indexer finds the element; a 業務名称 nested
            ' deeper is not shown.
            Me.TextBox1.Text = xmlniki(0)("業務名称").InnerText
        End If

        ' A missing 基礎情報 child becomes an empty string, so the check below treats absence and an
        ' empty value alike.
        If xmlKihon(0).SelectNodes("メディア番号").Count <> 0 Then
            medi = xmlKihon(0)("メディア番号").InnerText
        Else
            medi = ""
        End If


        If xmlKihon(0).SelectNodes("メディア総枚数").Count <> 0 Then
            medias = xmlKihon(0)("メディア総枚数").InnerText
        Else
            medias = ""
        End If

        ' Both parts are needed: media number 2 and total 3 give "2/3". If either is missing or
        ' empty, TextBox2 keeps its earlier text.
        If medi = "" Or medias = "" Then
        Else
            Me.TextBox2.Text = medi & "/" & medias
        End If

        '業務管理　サイズ変更---------------------
        conname = New Label()
        ' A new label is made on every call and added to TableLayoutPanel2, and the field conname
        ' then refers to the newest one.
        conname.Size = New Size(480, 100)
        conname.Text = "業務名称："
        conname.Font = New Font(15, 15)
        conname.Dock = DockStyle.Fill
        conname.TextAlign = ContentAlignment.MiddleCenter

        ' The caption shows only the prefix when 業務名称 is absent, using the same direct-child check
        ' as TextBox1.
        If xmlniki(0).SelectNodes("業務名称").Count <> 0 Then
            conname.Text = "業務名称：" & xmlniki(0)("業務名称").InnerText
        Else
            conname.Text = "業務名称："
        End If

        ' The caption is added before the grid, which goes in only near the end of the procedure,
        ' so in the panel's add order the caption comes first.
        TableLayoutPanel2.Controls.Add(conname)

        '-------------------------------------------
        'kanrikara

        hyoukouji = New DataGridView()
        ' The grid has three columns. Column 0 is narrow and holds the first character of each
        ' label, column 1 holds the rest of the label, and column 2 holds the value, filling the
        ' remaining width and wrapping.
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
            .CurrentCell = Nothing  '選択されたセルを解除
            .Margin = New Padding(30, 20, 50, 10)

            ' Columns 0 and 1 use the same colour for normal and selected cells, so selecting a
            ' label does not change how it looks.
            .Columns(0).DefaultCellStyle.BackColor = Color.LightCyan
            .Columns(0).DefaultCellStyle.SelectionBackColor = Color.LightCyan
            .Columns(0).DefaultCellStyle.SelectionForeColor = Color.Black
            .Columns(0).Width = 13
            .Columns(0).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft
            .Columns(1).DefaultCellStyle.BackColor = Color.LightCyan
            .Columns(1).DefaultCellStyle.SelectionBackColor = Color.LightCyan
            .Columns(1).DefaultCellStyle.SelectionForeColor = Color.Black
            .Columns(1).Width = 200
            .Columns(2).AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
            .Columns(2).DefaultCellStyle.WrapMode = DataGridViewTriState.True
            ' Selected value cells are drawn white with black text, so selection does not
            ' highlight them, while the copy mode still lets selected cells go to the clipboard
            ' without header text.
            .Columns(2).DefaultCellStyle.SelectionBackColor = Color.White
            .Columns(2).DefaultCellStyle.SelectionForeColor = Color.Black
            ' Displayed rows resize to their content, which lets long wrapped values in column 2
            ' take several lines.
            .AutoSizeRowsMode = DataGridViewAutoSizeRowsMode.DisplayedCells

            '選択されたセルをクリップボードにコピー
            .ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText

        End With

        '-------業務件名等-------
        With hyoukouji
            ' Each label is split over two cells, so "業" and "務件名等" read as one word across the
            ' narrow and wide columns. Rows(0) names this header only because the grid was just
            ' created empty.
            .Rows.Add("業", "務件名等", "")
            .Rows(0).DefaultCellStyle.BackColor = Color.Yellow
            .Rows(0).DefaultCellStyle.SelectionBackColor = Color.Yellow
            .Rows(0).DefaultCellStyle.SelectionForeColor = Color.Black

            .Rows(0).Height = 25
        End With

        ' With no 業務件名等 element, the section still gets its rows, each showing "-", so the user
        ' sees which fields were expected.
        If xmlniki.Count = 0 Then
            With hyoukouji
                .Rows.Add("業", "務実績システムバージョン番号", "-")
                .Rows.Add("業", "務実績システム登録番号", "-")
                .Rows.Add("設", "計書コード", "-")
                .Rows.Add("業", "務名称", "-")
                '-------住所情報-------
                .Rows.Add("住", "所情報", "")
                ' Each colour helper is called right after the Rows.Add it follows and is given
                ' the whole grid. Keep an Add and the helper call after it together when
                ' reordering rows.
                lightyellow(hyoukouji)
                .Rows.Add("", "住所コード", "-")
                orenge(hyoukouji)
                .Rows.Add("", "住所", "-")
                orenge(hyoukouji)
                .Rows.Add("履", "行期間-着手", "-")
                .Rows.Add("履", "行期間-完了", "-")
            End With
        Else
            ' Each field is checked with SelectNodes and read with the indexer. A missing field
            ' shows "-", while an element that is present with empty text shows an empty cell.
            If xmlniki(0).SelectNodes("業務実績システムバージョン番号").Count <> 0 Then
                Me.hyoukouji.Rows.Add("業", "務実績システムバージョン番号", xmlniki(0)("業務実績システムバージョン番号").InnerText)
            Else
                Me.hyoukouji.Rows.Add("業", "務実績システムバージョン番号", "-")
            End If

            If xmlniki(0).SelectNodes("業務実績システム登録番号").Count <> 0 Then
                Me.hyoukouji.Rows.Add("業", "務実績システム登録番号", xmlniki(0)("業務実績システム登録番号").InnerText)
            Else
                Me.hyoukouji.Rows.Add("業", "務実績システム登録番号", "-")
            End If
            If xmlniki(0).SelectNodes("設計書コード").Count <> 0 Then
                Me.hyoukouji.Rows.Add("設", "計書コード", xmlniki(0)("設計書コード").InnerText)
            Else
                Me.hyoukouji.Rows.Add("設", "計書コード", "-")
            End If
            If xmlniki(0).SelectNodes("業務名称").Count <> 0 Then
                Me.hyoukouji.Rows.Add("業", "務名称", xmlniki(0)("業務名称").InnerText)
            Else
                Me.hyoukouji.Rows.Add("業", "務名称", "-")
            End If

            '-------住所情報-------
            If xmlniki(0).SelectNodes("住所情報").Count = 0 Then
                With hyoukouji
                    .Rows.Add("住", "所情報", "")
                    lightyellow(hyoukouji)
                    .Rows.Add("", "住所コード", "-")
                    .Rows.Add("", "住所", "-")
                End With
            Else
                ' Every 住所情報 child gets its own header row and sub-rows, so a project with two
                ' addresses shows two groups in document order.
                For k = 0 To xmlniki(0).SelectNodes("住所情報").Count - 1
                    Me.hyoukouji.Rows.Add("住", "所情報", "")
                    lightyellow(hyoukouji)

                    '住所コード
                    If xmlniki(0).SelectNodes("住所情報").Item(k).SelectNodes("住所コード").Count <> 0 Then
                        ' Every 住所コード child of the address gets a row, unlike the route codes
                        ' further down, which read only the first match.
                        For l = 0 To xmlniki(0).SelectNodes("住所情報").Item(k).SelectNodes("住所コード").Count - 1
                            beforcode = xmlniki(0).SelectNodes("住所情報").Item(k).SelectNodes("住所コード").Item(l).InnerText
                            ' An empty code is shown as it is, without a lookup.
                            If beforcode = "" Then
                                Me.hyoukouji.Rows.Add("", "住所コード", xmlniki(0).SelectNodes("住所情報").Item(k).SelectNodes("住所コード").Item(l).InnerText)
                            Else
                                ' codefile and beforcode are set before codechenge runs, and
                                ' aftercode is read after it returns; address codes use
                                ' INDE_ADD.CSV under FolderName.
                                codefile = FolderName & "\CODE\INDE_ADD.CSV"
                                Call codechenge()
                                ' When aftercode is Nothing or empty, the raw code is shown.
                                ' Otherwise code and result are joined, so code 123 with result
                                ' text T shows "123 ： T".
                                If aftercode Is Nothing Or aftercode = "" Then
                                    Me.hyoukouji.Rows.Add("", "住所コード", xmlniki(0).SelectNodes("住所情報").Item(k).SelectNodes("住所コード").Item(l).InnerText)
                                    orenge(hyoukouji)
                                Else
                                    Me.hyoukouji.Rows.Add("", "住所コード", beforcode & " ： " & aftercode)
                                    orenge(hyoukouji)
                                    ' The two fields are cleared here only after a result was
                                    ' found; every later use assigns beforcode again before
                                    ' reading it.
                                    beforcode = ""
                                    aftercode = ""
                                End If
                            End If

                        Next
                    Else
                        ' An address with no 住所コード still gets one "-" row, so each address group
                        ' has at least its header, a code row and an address row.
                        Me.hyoukouji.Rows.Add("", "住所コード", "-")
                        orenge(hyoukouji)
                    End If


                    '住所
                    If xmlniki(0).SelectNodes("住所情報").Item(k).SelectNodes("住所").Count <> 0 Then

                        ' Each 住所 child gets its own row in document order.
                        For l = 0 To xmlniki(0).SelectNodes("住所情報").Item(k).SelectNodes("住所").Count - 1
                            Me.hyoukouji.Rows.Add("", "住所", xmlniki(0).SelectNodes("住所情報").Item(k).SelectNodes("住所").Item(l).InnerText)
                            orenge(hyoukouji)
                        Next
                    Else
                        Me.hyoukouji.Rows.Add("", "住所", "-")
                        orenge(hyoukouji)

                    End If
                Next

            End If

            ' The hyphen is part of the element name, which XML and XPath accept as a name
            ' character, so the name is matched as written.
            If xmlniki(0).SelectNodes("履行期間-着手").Count <> 0 Then
                Me.hyoukouji.Rows.Add("履", "行期間-着手", xmlniki(0)("履行期間-着手").InnerText)
            Else
                Me.hyoukouji.Rows.Add("履", "行期間-着手", "-")
            End If
            If xmlniki(0).SelectNodes("履行期間-完了").Count <> 0 Then
                Me.hyoukouji.Rows.Add("履", "行期間-完了", xmlniki(0)("履行期間-完了").InnerText)
            Else
                Me.hyoukouji.Rows.Add("履", "行期間-完了", "-")
            End If

        End If
        '-------場所情報-------
        Me.hyoukouji.Rows.Add("場", "所情報", "")
        ' Top-level section headers are followed by yellow, sub-group headers by lightyellow and
        ' route headers by SeaShell.
        yellow(hyoukouji)


        ' Without 場所情報, placeholder rows cover 測地系, 境界座標情報, the route fields, 測点情報 and 距離標情報.
        ' Button3.Visible is not set on this path and keeps its previous value.
        If xmlbasyo.Count = 0 Then
            With hyoukouji
                .Rows.Add("測", "地系", "-")
                .Rows.Add("境", "界座標情報", "")
                lightyellow(hyoukouji)
                .Rows.Add("", "西側境界座標経度", "-")
                orenge(hyoukouji)
                .Rows.Add("", "東側境界座標経度", "-")
                orenge(hyoukouji)
                .Rows.Add("", "北側境界座標緯度", "-")
                orenge(hyoukouji)
                .Rows.Add("", "南側境界座標緯度", "-")
                orenge(hyoukouji)
                .Rows.Add("対", "象水系路線コード", "-")
                .Rows.Add("対", "象水系路線名", "-")
                .Rows.Add("現", "道-旧道区分", "-")
                .Rows.Add("対", "象河川コード", "-")
                .Rows.Add("左", "右岸上下線コード", "-")
                .Rows.Add("測", "点情報", "")
                lightyellow(hyoukouji)
                .Rows.Add("", "起点側測点-ｎ", "-")
                orenge(hyoukouji)
                .Rows.Add("", "起点側測点-ｍ", "-")
                orenge(hyoukouji)
                .Rows.Add("", "終点側測点-ｎ", "-")

                orenge(hyoukouji)
                .Rows.Add("", "終点側測点-ｍ", "-")
                orenge(hyoukouji)
                .Rows.Add("距", "離標情報", "")
                lightyellow(hyoukouji)
                .Rows.Add("", "起点側距離標-ｎ", "-")
                orenge(hyoukouji)
                .Rows.Add("", "起点側距離標-ｍ", "-")
                orenge(hyoukouji)
                .Rows.Add("", "終点側距離標-ｎ", "-")

                orenge(hyoukouji)
                .Rows.Add("", "終点側距離標-ｍ", "-")
                orenge(hyoukouji)

            End With
        Else
            '-測地系-
            If xmlbasyo(0).SelectNodes("測地系").Count <> 0 Then
                ' chesokuti is handed to chsokuti through the field. The row shows it followed
                ' directly by hensokuti, which is read after the call returns, with no separator
                ' between them.
                chesokuti = xmlbasyo(0)("測地系").InnerText
                Call chsokuti()

                Me.hyoukouji.Rows.Add("測", "地系", chesokuti & hensokuti)

            Else
                Me.hyoukouji.Rows.Add("測", "地系", "-")
            End If
            '-境界座標情報-
            If xmlbasyo(0).SelectNodes("境界座標情報").Count = 0 Then
                ' With no 境界座標情報, the four coordinate rows show "-" and no centre is computed, so
                ' keido, ido and Button3.Visible keep their earlier values.
                With hyoukouji
                    .Rows.Add("境", "界座標情報", "")
                    lightyellow(hyoukouji)
                    .Rows.Add("", "西側境界座標経度", "-")
                    orenge(hyoukouji)
                    .Rows.Add("", "東側境界座標経度", "-")
                    orenge(hyoukouji)
                    .Rows.Add("", "北側境界座標緯度", "-")
                    orenge(hyoukouji)
                    .Rows.Add("", "南側境界座標緯度", "-")
                    orenge(hyoukouji)

                End With
            Else

                ' The four sides start empty, so zenbu can tell values read from the file apart
                ' from sides that were missing.
                Dim nankyo As String
                Dim hokuido As String
                Dim higashikeido As String
                Dim nishikeido As String

                nankyo = ""
                hokuido = ""
                higashikeido = ""
                nishikeido = ""

                Me.hyoukouji.Rows.Add("境", "界座標情報", "")
                lightyellow(hyoukouji)

                '西側境界座標経度
                If xmlbasyo(0).SelectNodes("境界座標情報").Item(0).SelectNodes("西側境界座標経度").Count <> 0 Then
                    ' Only the first 境界座標情報 element is used, and SelectSingleNode takes the first
                    ' matching child inside it. The same text is read again into nishikeido for
                    ' the centre calculation.
                    Me.hyoukouji.Rows.Add("", "西側境界座標経度", xmlbasyo(0).SelectNodes("境界座標情報").Item(0).SelectSingleNode("西側境界座標経度").InnerText)
                    orenge(hyoukouji)
                    nishikeido = xmlbasyo(0).SelectNodes("境界座標情報").Item(0).SelectSingleNode("西側境界座標経度").InnerText
                Else
                    Me.hyoukouji.Rows.Add("", "西側境界座標経度", "-")
                    orenge(hyoukouji)
                End If

                '東側境界座標経度

                If xmlbasyo(0).SelectNodes("境界座標情報").Item(0).SelectNodes("東側境界座標経度").Count <> 0 Then
                    Me.hyoukouji.Rows.Add("", "東側境界座標経度", xmlbasyo(0).SelectNodes("境界座標情報").Item(0).SelectSingleNode("東側境界座標経度").InnerText)
                    orenge(hyoukouji)
                    higashikeido = xmlbasyo(0).SelectNodes("境界座標情報").Item(0).SelectSingleNode("東側境界座標経度").InnerText
                Else
                    Me.hyoukouji.Rows.Add("", "東側境界座標経度", "-")
                    orenge(hyoukouji)
                End If

                '北側境界座標緯度
                If xmlbasyo(0).SelectNodes("境界座標情報").Item(0).SelectNodes("北側境界座標緯度").Count <> 0 Then
                    Me.hyoukouji.Rows.Add("", "北側境界座標緯度", xmlbasyo(0).SelectNodes("境界座標情報").Item(0).SelectSingleNode("北側境界座標緯度").InnerText)
                    orenge(hyoukouji)
                    hokuido = xmlbasyo(0).SelectNodes("境界座標情報").Item(0).SelectSingleNode("北側境界座標緯度").InnerText
                Else
                    Me.hyoukouji.Rows.Add("", "北側境界座標緯度", "-")
                    orenge(hyoukouji)
                End If


                '南側境界座標緯度

                If xmlbasyo(0).SelectNodes("境界座標情報").Item(0).SelectNodes("南側境界座標緯度").Count <> 0 Then
                    Me.hyoukouji.Rows.Add("", "南側境界座標緯度", xmlbasyo(0).SelectNodes("境界座標情報").Item(0).SelectSingleNode("南側境界座標緯度").InnerText)
                    orenge(hyoukouji)
                    nankyo = xmlbasyo(0).SelectNodes("境界座標情報").Item(0).SelectSingleNode("南側境界座標緯度").InnerText
                Else
                    Me.hyoukouji.Rows.Add("", "南側境界座標緯度", "-")
                    orenge(hyoukouji)
                End If


                'kansann_hyouji
                Dim keido1 As String
                Dim keido2 As String
                Dim keido3 As String
                Dim keido_3 As String


                Dim keido_03 As String

                Dim ido1 As String
                Dim ido2 As String
                Dim ido3 As String
                Dim ido_3 As String

                Dim ido_03 As String

                Dim w1 As Double
                Dim w2 As Double
                Dim w3 As Double
                Dim w4 As Double
                Dim w5 As Double
                Dim w6 As Double


                ' A missing east value becomes "00000000", which parses to 0 degrees. The midpoint
                ' below is then averaged with 0, so one missing side moves the centre toward zero;
                ' zenbu then keeps the map button hidden.
                Dim zenbu As Boolean = (higashikeido <> "" And nishikeido <> "" And nankyo <> "" And hokuido <> "")
                If higashikeido = "" Then
                    higashikeido = "00000000"
                End If
                ' Each value is read as DDDMMSS: the last two characters are seconds, the two
                ' before them are minutes, and the first three are degrees. "1394530" gives keido2
                ' "30", keido1 "45" and keido3 "139", so a latitude needs a leading zero, as in
                ' "0354500", for its first three characters to be the degrees.
                keido2 = Strings.Right(higashikeido, 2)
                keido1 = Strings.Right(Strings.Left(higashikeido, Len(higashikeido) - 2), 2)
                keido3 = Strings.Left(higashikeido, 3)
                ' Dividing Integers with / gives a Double, here 45 / 60 = 0.75. The result is
                ' stored as text and parsed back below; both conversions use the current culture,
                ' so the round trip agrees.
                keido_3 = CInt(keido1) / 60
                keido_03 = CInt(keido2) / 60 / 60
                ' w1 is the east edge in decimal degrees: 139 + 0.75 + 30 / 3600, about 139.7583.
                w1 = Double.Parse(keido3) + Double.Parse(keido_3) + Double.Parse(keido_03)

                If nishikeido = "" Then
                    nishikeido = "00000000"
                End If
                ' The west, south and north edges are parsed the same way into w2, w3 and w4.
                keido2 = Strings.Right(nishikeido, 2)
                keido1 = Strings.Right(Strings.Left(nishikeido, Len(nishikeido) - 2), 2)
                keido3 = Strings.Left(nishikeido, 3)
                keido_3 = CInt(keido1) / 60
                keido_03 = CInt(keido2) / 60 / 60
                w2 = Double.Parse(keido3) + Double.Parse(keido_3) + Double.Parse(keido_03)

                If nankyo = "" Then
                    nankyo = "00000000"
                End If
                ido2 = Strings.Right(nankyo, 2)
                ido1 = Strings.Right(Strings.Left(nankyo, Len(nankyo) - 2), 2)
                ido3 = Strings.Left(nankyo, 3)
                ido_3 = CInt(ido1) / 60
                ido_03 = CInt(ido2) / 60 / 60
                w3 = Double.Parse(ido3) + Double.Parse(ido_3) + Double.Parse(ido_03)

                If hokuido = "" Then
                    hokuido = "00000000"
                End If
                ido2 = Strings.Right(hokuido, 2)
                ido1 = Strings.Right(Strings.Left(hokuido, Len(hokuido) - 2), 2)
                ido3 = Strings.Left(hokuido, 3)
                ido_3 = CInt(ido1) / 60
                ido_03 = CInt(ido2) / 60 / 60
                w4 = Double.Parse(ido3) + Double.Parse(ido_3) + Double.Parse(ido_03)

                '経度度
                w5 = (w1 + w2) / 2
                ' The centre longitude is the plain mean of the two edges: west "1394500" (139.75)
                ' and east "1394600" (about 139.7667) give about 139.7583, stored as "1394530".
                keido = DegreesToDms(w5)

                '緯度度
                w6 = (w3 + w4) / 2
                ' The centre latitude takes south and north the same way: "0354500" and "0354600"
                ' give about 35.7583, stored as "354530".
                ido = DegreesToDms(w6)
                ' The button is shown only when all four boundary values exist, so keido and ido
                ' hold a real centre before it can be used.
                Button3.Visible = zenbu

            End If

            ' Each 水系-路線情報 child becomes its own block, with a SeaShell header, the five route
            ' fields, and its own 測点情報 and 距離標情報 groups.
            If xmlbasyo(0).SelectNodes("水系-路線情報").Count = 0 Then
                With hyoukouji
                    .Rows.Add("水", "系-路線情報", "")
                    SeaShell(hyoukouji)
                    .Rows.Add("対", "象水系路線コード", "-")
                    .Rows.Add("対", "象水系路線名", "-")
                    .Rows.Add("現", "道-旧道区分", "-")
                    .Rows.Add("対", "象河川コード", "-")
                    .Rows.Add("左", "右岸上下線コード", "-")
                    .Rows.Add("測", "点情報", "")
                    lightyellow(hyoukouji)
                    .Rows.Add("", "起点側測点-ｎ", "-")
                    orenge(hyoukouji)
                    .Rows.Add("", "起点側測点-ｍ", "-")
                    orenge(hyoukouji)
                    .Rows.Add("", "終点側測点-ｎ", "-")
                    orenge(hyoukouji)
                    .Rows.Add("", "終点側測点-ｍ", "-")
                    orenge(hyoukouji)
                    .Rows.Add("距", "離標情報", "")
                    lightyellow(hyoukouji)
                    .Rows.Add("", "起点側距離標-ｎ", "-")
                    orenge(hyoukouji)
                    .Rows.Add("", "起点側距離標-ｍ", "-")
                    orenge(hyoukouji)
                    .Rows.Add("", "終点側距離標-ｎ", "-")
                    orenge(hyoukouji)
                    .Rows.Add("", "終点側距離標-ｍ", "-")
                    orenge(hyoukouji)

                End With
            Else
                For i = 0 To xmlbasyo(0).SelectNodes("水系-路線情報").Count - 1
                    Me.hyoukouji.Rows.Add("水", "系-路線情報", "")
                    SeaShell(hyoukouji)

                    '対象水系路線コード

                    If xmlbasyo(0).SelectNodes("水系-路線情報").Item(i).SelectNodes("対象水系路線コード").Count <> 0 Then
                        ' Only the first 対象水系路線コード of a route is read, and its lookup table is
                        ' INDE_SUI.CSV.
                        beforcode = xmlbasyo(0).SelectNodes("水系-路線情報").Item(i).SelectSingleNode("対象水系路線コード").InnerText
                        If beforcode = "" Then
                            Me.hyoukouji.Rows.Add("対", "象水系路線コード", xmlbasyo(0).SelectNodes("水系-路線情報").Item(i).SelectSingleNode("対象水系路線コード").InnerText)
                        Else
                            codefile = FolderName & "\CODE\INDE_SUI.CSV"
                            Call codechenge()
                            If aftercode Is Nothing Or aftercode = "" Then
                                Me.hyoukouji.Rows.Add("対", "象水系路線コード", xmlbasyo(0).SelectNodes("水系-路線情報").Item(i).SelectSingleNode("対象水系路線コード").InnerText)
                            Else
                                Me.hyoukouji.Rows.Add("対", "象水系路線コード", beforcode & " ： " & aftercode)
                                beforcode = ""
                                aftercode = ""
                            End If
                        End If
                    Else
                        Me.hyoukouji.Rows.Add("対", "象水系路線コード", "-")
                    End If

                    ' The route name and, below, the river code are shown as stored, without any
                    ' lookup.
                    If xmlbasyo(0).SelectNodes("水系-路線情報").Item(i).SelectNodes("対象水系路線名").Count <> 0 Then
                        Me.hyoukouji.Rows.Add("対", "象水系路線名", xmlbasyo(0).SelectNodes("水系-路線情報").Item(i).SelectSingleNode("対象水系路線名").InnerText)
                    Else
                        Me.hyoukouji.Rows.Add("対", "象水系路線名", "-")

                    End If

                    '現道-旧道区分
                    If xmlbasyo(0).SelectNodes("水系-路線情報").Item(i).SelectNodes("現道-旧道区分").Count <> 0 Then
                        ' 現道-旧道区分 is looked up in INDE_GEN.CSV, and 左右岸上下線コード below in
                        ' INDE_JYO.CSV, by the same steps as the route code.
                        beforcode = xmlbasyo(0).SelectNodes("水系-路線情報").Item(i).SelectSingleNode("現道-旧道区分").InnerText
                        If beforcode = "" Then
                            Me.hyoukouji.Rows.Add("現", "道-旧道区分", xmlbasyo(0).SelectNodes("水系-路線情報").Item(i).SelectSingleNode("現道-旧道区分").InnerText)
                        Else
                            codefile = FolderName & "\CODE\INDE_GEN.CSV"
                            Call codechenge()
                            If aftercode Is Nothing Or aftercode = "" Then
                                Me.hyoukouji.Rows.Add("現", "道-旧道区分", xmlbasyo(0).SelectNodes("水系-路線情報").Item(i).SelectSingleNode("現道-旧道区分").InnerText)
                            Else
                                Me.hyoukouji.Rows.Add("現", "道-旧道区分", beforcode & " ： " & aftercode)
                                beforcode = ""
                                aftercode = ""
                            End If

                        End If
                    Else
                        Me.hyoukouji.Rows.Add("現", "道-旧道区分", "-")
                    End If
                    '対象河川コード
                    If xmlbasyo(0).SelectNodes("水系-路線情報").Item(i).SelectNodes("対象河川コード").Count <> 0 Then
                        Me.hyoukouji.Rows.Add("対", "象河川コード", xmlbasyo(0).SelectNodes("水系-路線情報").Item(i).SelectSingleNode("対象河川コード").InnerText)
                    Else
                        Me.hyoukouji.Rows.Add("対", "象河川コード", "-")
                    End If
                    '左右岸上下線コード
                    If xmlbasyo(0).SelectNodes("水系-路線情報").Item(i).SelectNodes("左右岸上下線コード").Count <> 0 Then
                        beforcode = xmlbasyo(0).SelectNodes("水系-路線情報").Item(i).SelectSingleNode("左右岸上下線コード").InnerText
                        If beforcode = "" Then
                            Me.hyoukouji.Rows.Add("左", "右岸上下線コード", xmlbasyo(0).SelectNodes("水系-路線情報").Item(i).SelectSingleNode("左右岸上下線コード").InnerText)
                        Else
                            codefile = FolderName & "\CODE\INDE_JYO.CSV"
                            Call codechenge()
                            If aftercode Is Nothing Or aftercode = "" Then
                                Me.hyoukouji.Rows.Add("左", "右岸上下線コード", xmlbasyo(0).SelectNodes("水系-路線情報").Item(i).SelectSingleNode("左右岸上下線コード").InnerText)
                            Else
                                Me.hyoukouji.Rows.Add("左", "右岸上下線コード", beforcode & " ： " & aftercode)
                                beforcode = ""
                                aftercode = ""
                            End If
                        End If
                    Else
                        Me.hyoukouji.Rows.Add("左", "右岸上下線コード", "-")
                    End If

                    '-測点情報-
                    If xmlbasyo(0).SelectNodes("水系-路線情報").Item(i).SelectNodes("測点情報").Count = 0 Then
                        With hyoukouji
                            .Rows.Add("測", "点情報", "")
                            lightyellow(hyoukouji)
                            .Rows.Add("", "起点側測点-ｎ", "-")
                            orenge(hyoukouji)
                            .Rows.Add("", "起点側測点-ｍ", "-")
                            orenge(hyoukouji)
                            .Rows.Add("", "終点側測点-ｎ", "-")
                            orenge(hyoukouji)
                            .Rows.Add("", "終点側測点-ｍ", "-")
                            orenge(hyoukouji)
                        End With
                    Else
                        ' Each 測点情報 child gets a header and exactly four rows, with "-" for any
                        ' missing part.
                        For k = 0 To xmlbasyo(0).SelectNodes("水系-路線情報").Item(i).SelectNodes("測点情報").Count - 1
                            Me.hyoukouji.Rows.Add("測", "点情報", "")
                            lightyellow(hyoukouji)

                            '起点側測点-n
                            If xmlbasyo(0).SelectNodes("水系-路線情報").Item(i).SelectNodes("測点情報").Item(k).SelectNodes("起点側測点-n").Count <> 0 Then
                                ' The XPath names use ASCII n and m, while the row labels use
                                ' full-width ｎ and ｍ; changing one does not change the other.
                                Me.hyoukouji.Rows.Add("", "起点側測点-ｎ", xmlbasyo(0).SelectNodes("水系-路線情報").Item(i).SelectNodes("測点情報").Item(k).SelectSingleNode("起点側測点-n").InnerText)
                                orenge(hyoukouji)
                            Else
                                Me.hyoukouji.Rows.Add("", "起点側測点-ｎ", "-")
                                orenge(hyoukouji)
                            End If

                            '起点側測点-m
                            If xmlbasyo(0).SelectNodes("水系-路線情報").Item(i).SelectNodes("測点情報").Item(k).SelectNodes("起点側測点-m").Count <> 0 Then
                                Me.hyoukouji.Rows.Add("", "起点側測点-ｍ", xmlbasyo(0).SelectNodes("水系-路線情報").Item(i).SelectNodes("測点情報").Item(k).SelectSingleNode("起点側測点-m").InnerText)
                                orenge(hyoukouji)
                            Else
                                Me.hyoukouji.Rows.Add("", "起点側測点-ｍ", "-")
                                orenge(hyoukouji)
                            End If

                            '終点側測点-n

                            If xmlbasyo(0).SelectNodes("水系-路線情報").Item(i).SelectNodes("測点情報").Item(k).SelectNodes("終点側測点-n").Count <> 0 Then
                                Me.hyoukouji.Rows.Add("", "終点側測点-ｎ", xmlbasyo(0).SelectNodes("水系-路線情報").Item(i).SelectNodes("測点情報").Item(k).SelectSingleNode("終点側測点-n").InnerText)

                                orenge(hyoukouji)
                            Else
                                Me.hyoukouji.Rows.Add("", "終点側測点-ｎ", "-")

                                orenge(hyoukouji)
                            End If

                            '終点側測点-m
                            If xmlbasyo(0).SelectNodes("水系-路線情報").Item(i).SelectNodes("測点情報").Item(k).SelectNodes("終点側測点-m").Count <> 0 Then
                                Me.hyoukouji.Rows.Add("", "終点側測点-ｍ", xmlbasyo(0).SelectNodes("水系-路線情報").Item(i).SelectNodes("測点情報").Item(k).SelectSingleNode("終点側測点-m").InnerText)
                                orenge(hyoukouji)
                            Else
                                Me.hyoukouji.Rows.Add("", "終点側測点-ｍ", "-")
                                orenge(hyoukouji)

                            End If

                        Next

                    End If
                    '-距離標情報-
                    If xmlbasyo(0).SelectNodes("水系-路線情報").Item(i).SelectNodes("距離標情報").Count = 0 Then
                        With hyoukouji
                            .Rows.Add("距", "離標情報", "")
                            lightyellow(hyoukouji)
                            .Rows.Add("", "起点側距離標-ｎ", "-")
                            orenge(hyoukouji)
                            .Rows.Add("", "起点側距離標-ｍ", "-")
                            orenge(hyoukouji)
                            .Rows.Add("", "終点側距離標-ｎ", "-")
                            orenge(hyoukouji)
                            .Rows.Add("", "終点側距離標-ｍ", "-")
                            orenge(hyoukouji)

                        End With
                    Else
                        ' Distance markers follow the same pattern as the stations: one header and
                        ' four rows per 距離標情報 child.
                        For k = 0 To xmlbasyo(0).SelectNodes("水系-路線情報").Item(i).SelectNodes("距離標情報").Count - 1
                            Me.hyoukouji.Rows.Add("距", "離標情報", "")
                            lightyellow(hyoukouji)

                            '起点側距離票-n
                            If xmlbasyo(0).SelectNodes("水系-路線情報").Item(i).SelectNodes("距離標情報").Item(k).SelectNodes("起点側距離標-n").Count <> 0 Then
                                Me.hyoukouji.Rows.Add("", "起点側距離標-ｎ", xmlbasyo(0).SelectNodes("水系-路線情報").Item(i).SelectNodes("距離標情報").Item(k).SelectSingleNode("起点側距離標-n").InnerText)

                                orenge(hyoukouji)
                            Else
                                Me.hyoukouji.Rows.Add("", "起点側距離標-ｎ", "-")
                                orenge(hyoukouji)
                            End If

                            '起点側距離票-m
                            If xmlbasyo(0).SelectNodes("水系-路線情報").Item(i).SelectNodes("距離標情報").Item(k).SelectNodes("起点側距離標-m").Count <> 0 Then
                                Me.hyoukouji.Rows.Add("", "起点側距離標-ｍ", xmlbasyo(0).SelectNodes("水系-路線情報").Item(i).SelectNodes("距離標情報").Item(k).SelectSingleNode("起点側距離標-m").InnerText)

                                orenge(hyoukouji)
                            Else
                                Me.hyoukouji.Rows.Add("", "起点側距離標-ｍ", "-")
                                orenge(hyoukouji)
                            End If

                            '終点側距離標-n
                            If xmlbasyo(0).SelectNodes("水系-路線情報").Item(i).SelectNodes("距離標情報").Item(k).SelectNodes("終点側距離標-n").Count <> 0 Then
                                Me.hyoukouji.Rows.Add("", "終点側距離標-ｎ", xmlbasyo(0).SelectNodes("水系-路線情報").Item(i).SelectNodes("距離標情報").Item(k).SelectSingleNode("終点側距離標-n").InnerText)
                                orenge(hyoukouji)
                            Else
                                Me.hyoukouji.Rows.Add("", "終点側距離標-ｎ", "-")
                                orenge(hyoukouji)
                            End If

                            ' 終点側距離票-m 
                            If xmlbasyo(0).SelectNodes("水系-路線情報").Item(i).SelectNodes("距離標情報").Item(k).SelectNodes("終点側距離標-m").Count <> 0 Then
                                Me.hyoukouji.Rows.Add("", "終点側距離標-ｍ", xmlbasyo(0).SelectNodes("水系-路線情報").Item(i).SelectNodes("距離標情報").Item(k).SelectSingleNode("終点側距離標-m").InnerText)
                                orenge(hyoukouji)
                            Else
                                Me.hyoukouji.Rows.Add("", "終点側距離標-ｍ", "-")
                                orenge(hyoukouji)

                            End If

                        Next

                    End If

                Next

            End If

        End If

        '-------施設情報-------
        Me.hyoukouji.Rows.Add("施", "設情報", "")
        yellow(hyoukouji)
        ' Only the first 施設情報 element is read, and only its first 施設名称 child.
        If xmlsisetu.Count = 0 Then
            Me.hyoukouji.Rows.Add("施", "設名称", "-")
        Else
            If xmlsisetu(0).SelectNodes("施設名称").Count <> 0 Then
                Me.hyoukouji.Rows.Add("施", "設名称", xmlsisetu(0)("施設名称").InnerText)
            Else
                Me.hyoukouji.Rows.Add("施", "設名称", "-")
            End If
        End If
        '-------発注者情報-------
        Me.hyoukouji.Rows.Add("発", "注者情報", "")
        yellow(hyoukouji)

        ' Without 発注者情報 both orderer rows show "-"; 受注者情報 and 業務情報 below follow the same rule with
        ' their own fields.
        If xmllhattyu.Count = 0 Then
            With hyoukouji
                .Rows.Add("発", "注者機関コード", "-")
                .Rows.Add("発", "注者機関事務所名", "-")

            End With
        Else
            '-機関コード-
            If xmllhattyu(0).SelectNodes("発注者機関コード").Count <> 0 Then
                ' The orderer code is looked up in INDE_HAD.CSV, and a Nothing result shows the
                ' raw code.
                beforcode = xmllhattyu(0)("発注者機関コード").InnerText
                If beforcode = "" Then
                    Me.hyoukouji.Rows.Add("発", "注者機関コード", xmllhattyu(0)("発注者機関コード").InnerText)
                Else

                    codefile = FolderName & "\CODE\INDE_HAD.CSV"
                    Call codechenge()
                    If aftercode Is Nothing Then
                        Me.hyoukouji.Rows.Add("発", "注者機関コード", xmllhattyu(0)("発注者機関コード").InnerText)
                    Else
                        Me.hyoukouji.Rows.Add("発", "注者機関コード", beforcode & " ： " & aftercode)
                    End If
                    ' Here both fields are cleared whether or not the lookup gave a result.
                    beforcode = ""
                    aftercode = ""
                End If
            Else
                Me.hyoukouji.Rows.Add("発", "注者機関コード", "-")
            End If
            '-機関事務所名-
            If xmllhattyu(0).SelectNodes("発注者機関事務所名").Count <> 0 Then
                Me.hyoukouji.Rows.Add("発", "注者機関事務所名", xmllhattyu(0)("発注者機関事務所名").InnerText)
            Else
                Me.hyoukouji.Rows.Add("発", "注者機関事務所名", "-")
            End If
        End If
        '-------受注者情報-------
        Me.hyoukouji.Rows.Add("受", "注者情報", "")
        yellow(hyoukouji)
        If xmlnjutyu.Count = 0 Then
            With hyoukouji
                .Rows.Add("受", "注者名", "-")
                .Rows.Add("受", "注者コード", "-")
            End With

        Else
            '-受注者名-
            If xmlnjutyu(0).SelectNodes("受注者名").Count <> 0 Then
                Me.hyoukouji.Rows.Add("受", "注者名", xmlnjutyu(0)("受注者名").InnerText)
            Else
                Me.hyoukouji.Rows.Add("受", "注者名", "-")
            End If
            '-受注者コード-
            If xmlnjutyu(0).SelectNodes("受注者コード").Count <> 0 Then
                Me.hyoukouji.Rows.Add("受", "注者コード", xmlnjutyu(0)("受注者コード").InnerText)
            Else
                Me.hyoukouji.Rows.Add("受", "注者コード", "-")
            End If
        End If
        '-------業務情報-------
        Me.hyoukouji.Rows.Add("業", "務情報", "")
        yellow(hyoukouji)

        If xmlnaiyo.Count = 0 Then
            With hyoukouji
                .Rows.Add("主", "な業務の内容", "-")
                .Rows.Add("業", "務分野コード", "-")
                .Rows.Add("業", "務キーワード", "-")
                .Rows.Add("業", "務概要", "-")
            End With
        Else
            '-内容-
            If xmlnaiyo(0).SelectNodes("主な業務の内容").Count <> 0 Then
                beforcode = xmlnaiyo(0)("主な業務の内容").InnerText
                If beforcode = "" Then
                    Me.hyoukouji.Rows.Add("主", "な業務の内容", xmlnaiyo(0)("主な業務の内容").InnerText)
                Else

                    ' For 主な業務の内容, a Nothing or empty result from INDE_NAI.CSV shows the raw text;
                    ' otherwise code and result are joined with " ： ".
                    codefile = FolderName & "\CODE\INDE_NAI.CSV"
                    Call codechenge()
                    If aftercode Is Nothing Then
                        Me.hyoukouji.Rows.Add("主", "な業務の内容", xmlnaiyo(0)("主な業務の内容").InnerText)
                    Else
                        If aftercode = "" Then
                            Me.hyoukouji.Rows.Add("主", "な業務の内容", xmlnaiyo(0)("主な業務の内容").InnerText)
                        Else
                            Me.hyoukouji.Rows.Add("主", "な業務の内容", beforcode & " ： " & aftercode)
                        End If
                    End If

                End If
                beforcode = ""
                aftercode = ""
            Else
                Me.hyoukouji.Rows.Add("主", "な業務の内容", "-")
            End If
            '-コード-

            If xmlnaiyo(0).SelectNodes("業務分野コード").Count <> 0 Then
                ' Every 業務分野コード child is looked up in INDE_BUN.CSV and gets its own row, and the
                ' fields are cleared after each one.
                For k = 0 To xmlnaiyo(0).SelectNodes("業務分野コード").Count - 1
                    beforcode = xmlnaiyo(0).SelectNodes("業務分野コード").Item(k).InnerText
                    If beforcode = "" Then
                        Me.hyoukouji.Rows.Add("業", "務分野コード", xmlnaiyo(0).SelectNodes("業務分野コード").Item(k).InnerText)
                    Else

                        codefile = FolderName & "\CODE\INDE_BUN.CSV"
                        Call codechenge()

                        If aftercode Is Nothing Or aftercode = "" Then
                            Me.hyoukouji.Rows.Add("業", "務分野コード", xmlnaiyo(0).SelectNodes("業務分野コード").Item(k).InnerText)
                        Else
                            Me.hyoukouji.Rows.Add("業", "務分野コード", beforcode & " ： " & aftercode)
                        End If
                    End If
                    beforcode = ""
                    aftercode = ""
                Next
            Else
                Me.hyoukouji.Rows.Add("業", "務分野コード", "-")
            End If
            '-キーワード-
            If xmlnaiyo(0).SelectNodes("業務キーワード").Count <> 0 Then
                ' Every 業務キーワード child gets its own row in document order.
                For k = 0 To xmlnaiyo(0).SelectNodes("業務キーワード").Count - 1
                    Me.hyoukouji.Rows.Add("業", "務キーワード", xmlnaiyo(0).SelectNodes("業務キーワード").Item(k).InnerText)
                Next
            Else
                Me.hyoukouji.Rows.Add("業", "務キーワード", "-")

            End If
            '-概要-
            If xmlnaiyo(0).SelectNodes("業務概要").Count <> 0 Then
                Me.hyoukouji.Rows.Add("業", "務概要", xmlnaiyo(0)("業務概要").InnerText)
            Else
                Me.hyoukouji.Rows.Add("業", "務概要", "-")
            End If
        End If

        '-------予備-------
        If xmlyobi.Count = 0 Then
            Me.hyoukouji.Rows.Add("予", "備", "-")
        Else
            ' 予備 comes from the whole-document search, so every 予備 element anywhere in the file
            ' gets a row, not only those under one parent.
            For k = 0 To xmlyobi.Count - 1
                Me.hyoukouji.Rows.Add("予", "備", xmlyobi(k).InnerText)
            Next
        End If

        '-------ソフトメーカ用TAG-------
        If xmlSoft.Count = 0 Then
            Me.hyoukouji.Rows.Add("ソ", "フトメーカー用TAG", "-")
        Else
            ' ソフトメーカ用TAG is gathered the same way, one row for each element found anywhere in the
            ' document.
            For k = 0 To xmlSoft.Count - 1
                Me.hyoukouji.Rows.Add("ソ", "フトメーカー用TAG", xmlSoft(k).InnerText)
            Next

        End If

        Dim tlp2_3 As Integer
        Dim tlp3_w As Integer


        ' The grid is sized to 23 pixels per row at its current width, so 40 rows give a height of
        ' 920. A row added after this point would not enlarge it.
        tlp2_3 = hyoukouji.RowCount
        tlp3_w = hyoukouji.Width
        hyoukouji.Size = New Size(tlp3_w, tlp2_3 * 23)


        ' row_c keeps the final row count once every section is in.
        row_c = hyoukouji.RowCount


        TableLayoutPanel2.Controls.Add(hyoukouji)

        ' The wait cursor is set and DoEvents lets the form repaint with the finished grid before
        ' the folder loaders start.
        Me.Cursor = Cursors.WaitCursor
        Application.DoEvents()


        ' root is the folder holding the opened file, and each section's XML is looked for in a
        ' fixed subfolder of it.
        root = System.IO.Path.GetDirectoryName(openfile)

        ' A section loads only when 基礎情報 names its folder as REPORT and REPORT\REPORT.XML exists.
        ' An absent element, another name or a missing file skips it without a message.
        If xmlKihon(0).SelectNodes("報告書フォルダ名").Count = 0 Then
        Else
            If xmlKihon(0)("報告書フォルダ名").InnerText = "REPORT" Then

                repofile = root & "\REPORT\REPORT.XML"
                If System.IO.File.Exists(repofile) Then
                    Call repoload()
                Else
                End If
            Else
            End If

        End If

        If xmlKihon(0).SelectNodes("図面フォルダ名").Count = 0 Then
        Else

            If xmlKihon(0)("図面フォルダ名").InnerText = "DRAWING" Then


                drafile = root & "\DRAWING\DRAWING.XML"

                If System.IO.File.Exists(drafile) Then
                    ' tabdra runs before draload, and only when the drawing index exists.
                    Call tabdra()
                    Call draload()
                Else
                End If
            Else
            End If

        End If

        If xmlKihon(0).SelectNodes("写真フォルダ名").Count = 0 Then
        Else

            If xmlKihon(0)("写真フォルダ名").InnerText = "PHOTO" Then

                ' Photos follow the same rule with PHOTO\PHOTO.XML.
                photfile = root & "\PHOTO\PHOTO.XML"


                If System.IO.File.Exists(photfile) Then
                    Call photdload()
                Else
                End If
            Else
            End If

        End If
        If xmlKihon(0).SelectNodes("測量データフォルダ名").Count = 0 Then
        Else

            If xmlKihon(0)("測量データフォルダ名").InnerText = "SURVEY" Then

                ' Survey data follow the same rule with SURVEY\SURVEY.XML.
                survfile = root & "\SURVEY\SURVEY.XML"

                If System.IO.File.Exists(survfile) Then
                    Call survload()
                Else
                End If
            Else
            End If

        End If


        If xmlKihon(0).SelectNodes("地質データフォルダ名").Count = 0 Then
        Else
            If xmlKihon(0)("地質データフォルダ名").InnerText = "BORING" Then


                ' Boring data need 基礎情報 to name BORING, and BORING.XML is checked first.
                borfile = root & "\BORING\BORING.XML"


                If System.IO.File.Exists(borfile) Then
                    Call borload()
                Else
                    ' Without BORING.XML, the boring section is still loaded if any one of the
                    ' core photo, other files or ground test index files exists.
                    Dim corefl As String
                    Dim othrfl As String
                    Dim grndfls As String

                    corefl = root & "\BORING\PIC\COREPIC.XML"
                    othrfl = root & "\BORING\OTHRS\OTHRFLS.XML"
                    grndfls = root & "\BORING\TEST\GRNDTST.XML"

                    If System.IO.File.Exists(corefl) = True Or System.IO.File.Exists(othrfl) = True Or System.IO.File.Exists(grndfls) = True Then
                        Call borload()
                    End If

                End If
            Else
            End If
        End If

        ' The cursor is restored only here. TableLayoutPanel2 then gets the focus and Button2
        ' becomes visible, once all loaders have run.
        Me.Cursor = Cursors.Default
        TableLayoutPanel2.Select()
        Button2.Visible = True

        ' As the last step, openfile is recorded in tlp2 and then copied to actcon.
        tlp2 = openfile
        actcon = tlp2


    End Sub

    ''' <summary>
    ''' Turns decimal degrees into the ddd mm ss text of the map address. The midpoint of two
    ''' whole-second edges is a multiple of half a second, so the value is counted in half-seconds
    ''' first, and floating error does not put minutes or seconds one below the exact value. A
    ''' half-second is dropped, and the degrees are not padded: 139.758333 gives "1394530" and
    ''' 35.75 gives "354500".
    ''' </summary>
    Private Function DegreesToDms(ByVal degrees As Double) As String
        ' Degrees times 3600 times 2 gives half-seconds, so 35.758333 becomes 257460 after
        ' rounding. The rounding removes floating error, since the exact inputs are whole
        ' half-seconds.
        Dim halfSeconds As Long = CLng(Math.Round(degrees * 3600 * 2))
        ' Dividing by 7200 gives whole degrees (35). Dividing by 120 and taking mod 60 gives
        ' minutes (2145 mod 60 = 45), and dividing by 2 and taking mod 60 gives seconds (128730
        ' mod 60 = 30), so the result is "354530". Format pads minutes and seconds to two digits.
        Return (halfSeconds \ 7200) & Format((halfSeconds \ 120) Mod 60, "00") & Format((halfSeconds \ 2) Mod 60, "00")
    End Function

    ''' <summary>
    ''' Loads path into doc, and tells the user with message when the file can't be read. doc then
    ''' keeps whatever was read before the failure, and the caller builds its page from that.
    ''' </summary>
    Private Sub LoadTelling(ByVal doc As XmlDocument, ByVal path As String, ByVal message As String, ByVal title As String)
        ' The bare Catch takes any exception, a missing file as well as malformed XML, and the sub
        ' then returns normally. The caller gets no sign of failure beyond the message box.
        Try
            doc.Load(path)
        Catch
            MsgBox(message, vbExclamation, title)
        End Try
    End Sub
End Class
