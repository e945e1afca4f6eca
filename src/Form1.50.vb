Imports System.IO
Imports System.Xml
Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Builds the project summary from the index XML at openfile. It fills TextBox1 and TextBox2,
    ''' adds a caption label and a three-column DataGridView to TableLayoutPanel2, then calls the
    ''' loader for each sub-folder that 基礎情報 names and that exists beside openfile. Class fields
    ''' written here (H22, keido, ido, row_c, root, tlp2, tlp3, actcon, the per-folder file paths)
    ''' are read elsewhere in the form. codefile and beforcode are the inputs of codechenge, and
    ''' aftercode is read back as its result.
    ''' </summary>
    Private Sub indecload()
        ' With On Error Resume Next a runtime error skips only the failing statement and the
        ' method goes on. A missing element or a malformed value therefore leaves a row, field or
        ' loader out rather than ending the whole load.
        On Error Resume Next
        ' xmldoc is local, so the parsed index lives only for this call; everything the form keeps
        ' afterwards is copied into controls or fields.
        Dim xmldoc As New Xml.XmlDocument
        Dim xmlTit As Xml.XmlNodeList               '63018変更対応
        Dim xmlBas As Xml.XmlNodeList               '63018変更対応
        Dim xmlfac As Xml.XmlNodeList               '63018変更対応
        Dim xmlpla As Xml.XmlNodeList               '63018変更対応
        Dim xmlowr As Xml.XmlNodeList               '63018変更対応
        Dim xmlbrr As Xml.XmlNodeList               '63018変更対応
        Dim xmlark As Xml.XmlNodeList               '63018変更対応
        Dim xmltag As Xml.XmlNodeList               '63018変更対応
        Dim xmlcon As Xml.XmlNodeList               '63018変更対応
        ' kskij and psdij stay strings and are only joined for display, so a non-numeric media
        ' number is shown as written.
        Dim kskij, psdij As String                  '同期化対応
        Dim hvkusu As Integer                       '同期化対応
        ' rcount1 and ccont are used only near the end to size the grid from its final row count
        ' and current width.
        Dim rcount1, ccont As Integer
        Dim rwg As DataGridView

        ' n and i are reused across sections; i drives the outer 水系-路線情報 loop while n is reused
        ' for the inner 測点情報 and 距離標情報 loops, so the two must stay distinct variables.
        Dim n As Integer                             '63018変更対応（for文）
        Dim i As Integer                             '63018変更対応（for文）

        ' LoadTelling receives the XmlDocument, the path, a message and a tag name; every lookup
        ' below reads xmldoc, so this call must come before the first GetElementsByTagName.
        LoadTelling(xmldoc, openfile, "工事管理ファイルを読み込めません。", "工事情報")

        ' Each list holds every element of that name anywhere in the document. Most sections below
        ' read only the first match at index 0, while 予備 and ソフトメーカー用TAG turn every match into a
        ' row.
        xmlBas = xmldoc.GetElementsByTagName("基礎情報") '63018変更対応（全部）
        xmlTit = xmldoc.GetElementsByTagName("工事件名等") '63018変更対応（全部）
        xmlpla = xmldoc.GetElementsByTagName("場所情報") '63018変更対応（全部）
        xmlfac = xmldoc.GetElementsByTagName("施設情報") '63018変更対応（全部）
        xmlowr = xmldoc.GetElementsByTagName("発注者情報") '63018変更対応（全部）
        xmlbrr = xmldoc.GetElementsByTagName("請負者情報") '63018変更対応（全部）
        xmlark = xmldoc.GetElementsByTagName("予備") '63018変更対応（全部）
        xmltag = xmldoc.GetElementsByTagName("ソフトメーカー用TAG") '63018変更対応（全部）
        xmlcon = xmldoc.GetElementsByTagName("受注者情報") '63018変更対応（全部）

        ' H22 becomes True only when the root attribute DTD_version is exactly "05"; otherwise it
        ' keeps the value it already had. It decides which title rows appear, which contractor
        ' section is shown, which address code file is used and which sub-folders are loaded.
        If xmldoc.DocumentElement.Attributes("DTD_version").Value = "05" Then
            H22 = True
        End If

        ' TextBox1 is filled only when the first 工事件名等 has a 工事名称 child; otherwise it keeps its
        ' earlier text.
        If xmlTit(0).SelectNodes("工事名称").Count <> 0 Then
            TextBox1.Text = xmlTit(0)("工事名称").InnerText
        End If
        ' A missing メディア番号 or メディア総枚数 becomes an empty string, which the check below treats the
        ' same as an empty element.
        If xmlBas(0).SelectNodes("メディア番号").Count <> 0 Then
            kskij = xmlBas(0)("メディア番号").InnerText
        Else
            kskij = ""
        End If
        If xmlBas(0).SelectNodes("メディア総枚数").Count <> 0 Then
            psdij = xmlBas(0)("メディア総枚数").InnerText
        Else
            psdij = ""
        End If

        ' TextBox2 shows number and total joined by a slash, e.g. メディア番号 "1" and メディア総枚数 "3" give
        ' "1/3"; if either is empty the box is left untouched.
        If kskij = "" Or psdij = "" Then
        Else
            TextBox2.Text = kskij & "/" & psdij
        End If

        ' A new caption label is created on each load and sized, then docked to fill its cell of
        ' TableLayoutPanel2.
        conname = New Label                         '63018変更対応
        With conname                               '63018変更対応
            .Size = New Drawing.Size(480, 100)      '63018変更対応
            .Text = "工事名称："                '63018変更対応
            .Font = New Drawing.Font(15, 15)                   '63018変更対応
            .Dock = DockStyle.Fill                  '63018変更対応
            .TextAlign = ContentAlignment.MiddleCenter  '63018変更対応
        End With                                    '63018変更対応

        ' The caption repeats 工事名称 after the fixed prefix; with no 工事名称 only the prefix is shown.
        If xmlTit(0).SelectNodes("工事名称").Count <> 0 Then         '63018変更対応
            conname.Text = "工事名称：" & xmlTit(0)("工事名称").InnerText    '63018変更対応
        Else                                             '63018変更対応
            conname.Text = "工事名称："                       '63018変更対応
        End If                                              '63018変更対応
        ' The label is added before the grid, so it precedes it in the panel's control order.
        TableLayoutPanel2.Controls.Add(conname) '63018変更対応
        ' The grid has three columns. Column 0 holds the first character of a top-level label,
        ' column 1 holds the rest of the label and column 2 holds the value. Sub-items leave
        ' column 0 empty, e.g. ("", "住所", value) under the heading ("住", "所情報", "").
        hyoukouji = New DataGridView

        'カレントセルを見えなくする
        With hyoukouji
            .ColumnCount = 3   '列の数
            ' Anchoring to the top together with Dock Top keeps the grid pinned above any controls
            ' the loaders add later.
            .Anchor = System.Windows.Forms.AnchorStyles.Top
            .ColumnHeadersVisible = False
            .RowHeadersVisible = False
            .BackgroundColor = Color.LightYellow
            .BorderStyle = BorderStyle.None
            ' Rows cannot be added, deleted or resized by the user, so row order and count always
            ' match what this method built.
            .AllowUserToAddRows = False         '行の画面追加制限
            .AllowUserToDeleteRows = False      '行の画面削除制限
            .AllowUserToResizeColumns = False   '列のサイズ変更
            .AllowUserToResizeRows = False      '行のサイズ変更
            .Dock = DockStyle.Top
            .GridColor = Color.Black
            .CurrentCell = Nothing              '選択されたセルを空にする
            .Margin = New Padding(30, 20, 50, 10)
            ' Columns 0 and 1 share the label colour and keep it when selected, so selecting a
            ' label cell does not change how it looks.
            .Columns(0).DefaultCellStyle.BackColor = System.Drawing.Color.LightCyan
            .Columns(0).DefaultCellStyle.SelectionBackColor = System.Drawing.Color.LightCyan
            .Columns(0).DefaultCellStyle.SelectionForeColor = System.Drawing.Color.Black
            ' Width 13 fits a single character, which is why every top-level label is split with
            ' its first character in this column.
            .Columns(0).Width = 13
            .Columns(0).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft
            .Columns(1).DefaultCellStyle.BackColor = System.Drawing.Color.LightCyan
            .Columns(1).DefaultCellStyle.SelectionBackColor = System.Drawing.Color.LightCyan
            .Columns(1).DefaultCellStyle.SelectionForeColor = System.Drawing.Color.Black
            .Columns(1).Width = 200
            ' Only the value column fills the remaining width and wraps text, so a long value
            ' makes its row taller through AutoSizeRowsMode.
            .Columns(2).AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
            .Columns(2).DefaultCellStyle.WrapMode = DataGridViewTriState.True
            .Columns(2).DefaultCellStyle.SelectionBackColor = System.Drawing.Color.White
            .Columns(2).DefaultCellStyle.SelectionForeColor = System.Drawing.Color.Black
            .AutoSizeRowsMode = DataGridViewAutoSizeRowsMode.DisplayedCells
            ' Copying to the clipboard leaves out header text, in line with the hidden column
            ' headers.
            .ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
        End With

        ' rwg is the same grid object as hyoukouji; the colour helpers below receive rwg right
        ' after the row they go with is added.
        rwg = hyoukouji
        With hyoukouji
            ' The 工事件名等 heading must be the first row added, because it is styled by index 0 just
            ' below.
            .Rows.Add("工", "事件名等", "")
            .Rows(0).DefaultCellStyle.BackColor = System.Drawing.Color.Yellow
            .Rows(0).DefaultCellStyle.SelectionBackColor = System.Drawing.Color.Yellow
            .Rows(0).DefaultCellStyle.SelectionForeColor = System.Drawing.Color.Black
            .Rows(0).Height = 25
        End With

        ' With no 工事件名等 element the same row layout is built with "-" placeholders, so the grid
        ' has the same shape as for a filled document.
        If xmlTit.Count = 0 Then     '63018変更対応
            With hyoukouji  '63018変更対応
                .Rows.Add("発", "注年度", "-")   '63018変更対応
                .Rows.Add("工", "事番号", "-")   '63018変更対応
                .Rows.Add("工", "事名称", "-")   '63018変更対応
                ' Only one of the two system-number rows ever appears: バージョン番号 when H22 is False
                ' and 登録番号 when H22 is True.
                If H22 = True Then  '63018変更対応
                Else    '63018変更対応
                    .Rows.Add("工", "事実績システムバージョン番号", "-")   '63018変更対応
                End If  '63018変更対応
                If H22 = True Then  '63018変更対応
                    .Rows.Add("工", "事実績システム登録番号", "-")  '63018変更対応
                End If  '63018変更対応
                .Rows.Add("工", "事分野", "-")   '63018変更対応
                .Rows.Add("工", "事業種", "-")   '63018変更対応
                ' Group headings such as 工種-工法型式 carry an empty value; their child rows follow
                ' with an empty column 0.
                .Rows.Add("工", "種-工法型式", "")   '63018変更対応
                .Rows.Add("", "工種", "-")   '63018変更対応
                orenge(rwg) '63018変更対応
                .Rows.Add("", "工法型式", "-")   '63018変更対応
                orenge(rwg) '63018変更対応
                .Rows.Add("住", "所情報", "")    '63018変更対応
                .Rows.Add("", "住所コード", "-")  '63018変更対応
                orenge(rwg) '63018変更対応
                .Rows.Add("", "住所", "-")   '63018変更対応
                orenge(rwg) '63018変更対応
                .Rows.Add("工", "期開始日", "-")  '63018変更対応
                .Rows.Add("工", "期終了日", "-")  '63018変更対応
                .Rows.Add("工", "事内容", "-")   '63018変更対応
            End With    '63018変更対応
        Else    '63018変更対応
            ' In this branch each field is looked up on the first 工事件名等 element only; a missing
            ' child shows "-" in the value column.
            If xmlTit(0).SelectNodes("発注年度").Count <> 0 Then  '63018変更対応
                hyoukouji.Rows.Add("発", "注年度", xmlTit(0)("発注年度").InnerText)  '63018変更対応
            Else    '63018変更対応
                hyoukouji.Rows.Add("発", "注年度", "-")  '63018変更対応
            End If  '63018変更対応
            If xmlTit(0).SelectNodes("工事番号").Count <> 0 Then  '63018変更対応
                hyoukouji.Rows.Add("工", "事番号", xmlTit(0)("工事番号").InnerText)  '63018変更対応
            Else    '63018変更対応
                hyoukouji.Rows.Add("工", "事番号", "-")  '63018変更対応
            End If  '63018変更対応
            If xmlTit(0).SelectNodes("工事名称").Count <> 0 Then  '63018変更対応
                hyoukouji.Rows.Add("工", "事名称", xmlTit(0)("工事名称").InnerText)  '63018変更対応
            Else    '63018変更対応
                hyoukouji.Rows.Add("工", "事名称", "-")  '63018変更対応
            End If  '63018変更対応
            ' The same H22 choice as in the placeholder branch decides which of the two
            ' system-number rows is read.
            If H22 = True Then  '63018変更対応
            Else    '63018変更対応
                If xmlTit(0).SelectNodes("工事実績システムバージョン番号").Count <> 0 Then    '63018変更対応
                    hyoukouji.Rows.Add("工", "事実績システムバージョン番号", xmlTit(0)("工事実績システムバージョン番号").InnerText)    '63018変更対応
                Else    '63018変更対応
                    hyoukouji.Rows.Add("工", "事実績システムバージョン番号", "-")  '63018変更対応
                End If  '63018変更対応
            End If  '63018変更対応
            If H22 = True Then  '63018変更対応
                If xmlTit(0).SelectNodes("工事実績システム登録番号").Count <> 0 Then '63018変更対応
                    hyoukouji.Rows.Add("工", "事実績システム登録番号", xmlTit(0)("工事実績システム登録番号").InnerText)  '63018変更対応
                Else    '63018変更対応
                    hyoukouji.Rows.Add("工", "事実績システム登録番号", "-") '63018変更対応
                End If  '63018変更対応
            End If  '63018変更対応
            If xmlTit(0).SelectNodes("工事分野").Count <> 0 Then  '63018変更対応
                hyoukouji.Rows.Add("工", "事分野", xmlTit(0)("工事分野").InnerText)  '63018変更対応
            Else    '63018変更対応
                hyoukouji.Rows.Add("工", "事分野", "-")  '63018変更対応
            End If  '63018変更対応
            If xmlTit(0).SelectNodes("工事業種").Count <> 0 Then  '63018変更対応
                hyoukouji.Rows.Add("工", "事業種", xmlTit(0)("工事業種").InnerText)  '63018変更対応
            Else    '63018変更対応
                hyoukouji.Rows.Add("工", "事業種", "-")  '63018変更対応
            End If  '63018変更対応

            ' With no 工種-工法型式 block a single heading and two "-" rows are added, so the section
            ' never disappears.
            If xmlTit(0).SelectNodes("工種-工法型式").Count = 0 Then   '63018変更対応
                With hyoukouji  '63018変更対応
                    .Rows.Add("工", "種-工法型式", "")   '63018変更対応
                    lightyellow(rwg)    '63018変更対応
                    .Rows.Add("", "工種", "-")   '63018変更対応
                    .Rows.Add("", "工法型式", "-")   '63018変更対応
                End With    '63018変更対応
            Else    '63018変更対応
                ' Each 工種-工法型式 block gets its own heading and two child rows, so two blocks give
                ' six rows in document order.
                For n = 0 To xmlTit(0).SelectNodes("工種-工法型式").Count - 1  '63018変更対応
                    hyoukouji.Rows.Add("工", "種-工法型式", "")  '63018変更対応
                    lightyellow(rwg)    '63018変更対応
                    ' Inside a block only the first 工種 and the first 工法型式 are shown, through
                    ' SelectSingleNode; extra children of the same name are ignored.
                    If xmlTit(0).SelectNodes("工種-工法型式").Item(n).SelectNodes("工種").Count <> 0 Then  '63018変更対応
                        hyoukouji.Rows.Add("", "工種", xmlTit(0).SelectNodes("工種-工法型式").Item(n).SelectSingleNode("工種").InnerText)   '63018変更対応
                    Else    '63018変更対応
                        hyoukouji.Rows.Add("", "工種", "-")  '63018変更対応
                    End If  '63018変更対応
                    orenge(rwg) '63018変更対応
                    If xmlTit(0).SelectNodes("工種-工法型式").Item(n).SelectNodes("工法型式").Count <> 0 Then    '63018変更対応
                        hyoukouji.Rows.Add("", "工法型式", xmlTit(0).SelectNodes("工種-工法型式").Item(n).SelectSingleNode("工法型式").InnerText)   '63018変更対応
                    Else    '63018変更対応
                        hyoukouji.Rows.Add("", "工法型式", "-")  '63018変更対応
                    End If  '63018変更対応
                    orenge(rwg) '63018変更対応
                Next    '63018変更対応
            End If  '63018変更対応
            ' As with 工種-工法型式, a missing 住所情報 still gives a heading with two "-" rows.
            If xmlTit(0).SelectNodes("住所情報").Count = 0 Then  '63018変更対応
                With hyoukouji  '63018変更対応
                    .Rows.Add("住", "所情報", "")    '63018変更対応
                    lightyellow(rwg)    '63018変更対応
                    .Rows.Add("", "住所コード", "-")  '63018変更対応
                    .Rows.Add("", "住所", "-")   '63018変更対応
                End With    '63018変更対応
            Else    '63018変更対応
                ' Each 住所情報 block adds a heading, then one row per 住所コード and one row per 住所 inside
                ' it, so repeated codes or addresses each get their own row.
                For n = 0 To xmlTit(0).SelectNodes("住所情報").Count - 1 '63018変更対応
                    hyoukouji.Rows.Add("住", "所情報", "")   '63018変更対応
                    lightyellow(rwg)    '63018変更対応
                    If xmlTit(0).SelectNodes("住所情報").Item(n).SelectNodes("住所コード").Count <> 0 Then   '63018変更対応
                        ' hvkusu walks every 住所コード of the current block, and each non-empty code
                        ' is looked up separately.
                        For hvkusu = 0 To xmlTit(0).SelectNodes("住所情報").Item(n).SelectNodes("住所コード").Count - 1   '同期化対応
                            beforcode = xmlTit(0).SelectNodes("住所情報").Item(n).SelectNodes("住所コード").Item(hvkusu).InnerText   '63018変更対応
                            ' An empty code is shown without a lookup. A non-empty code is handed
                            ' to codechenge through beforcode, together with codefile under
                            ' FolderName\CODE.
                            If beforcode = "" Then  '同期化対応
                                hyoukouji.Rows.Add("", "住所コード", xmlTit(0).SelectNodes("住所情報").Item(n).SelectNodes("住所コード").Item(hvkusu).InnerText)  '63018変更対応
                            Else    '同期化対応
                                If H22 = True Then  '63018変更対応
                                    ' The address code table depends on the variant: INDE_AD2.CSV
                                    ' when H22 is True and INDE_ADD.CSV otherwise.
                                    codefile = FolderName & "\CODE\INDE_AD2.CSV"    '63018変更対応
                                Else    '63018変更対応
                                    codefile = FolderName & "\CODE\INDE_ADD.CSV"    '63018変更対応
                                End If  '63018変更対応
                                codechenge()    'コード変換呼び出し
                                ' aftercode is read straight after codechenge. Nothing means no
                                ' match and the raw code is shown. Otherwise the row reads code
                                ' and name joined by " ： ", e.g. beforcode "X" and aftercode "Y"
                                ' give "X ： Y", and both are then cleared so the next lookup
                                ' starts empty.
                                If aftercode Is Nothing Then
                                    hyoukouji.Rows.Add("", "住所コード", xmlTit(0).SelectNodes("住所情報").Item(n).SelectNodes("住所コード").Item(hvkusu).InnerText)  '63018変更対応
                                    orenge(rwg) '63018変更対応
                                Else
                                    hyoukouji.Rows.Add("", "住所コード", beforcode & " ： " & aftercode)   '63018変更対応
                                    orenge(rwg) '63018変更対応
                                    beforcode = ""
                                    aftercode = ""
                                End If
                            End If
                        Next                              '同期化対応
                    Else    '63018変更対応
                        hyoukouji.Rows.Add("", "住所コード", "-") '63018変更対応
                        orenge(rwg) '63018変更対応
                    End If  '63018変更対応
                    ' Every 住所 child of the block becomes its own row, shown as written with no
                    ' code lookup.
                    If xmlTit(0).SelectNodes("住所情報").Item(n).SelectNodes("住所").Count <> 0 Then '63018変更対応
                        For hvkusu = 0 To xmlTit(0).SelectNodes("住所情報").Item(n).SelectNodes("住所").Count - 1 '同期化対応
                            hyoukouji.Rows.Add("", "住所", xmlTit(0).SelectNodes("住所情報").Item(n).SelectNodes("住所").Item(hvkusu).InnerText)  '63018変更対応
                            orenge(rwg) '63018変更対応
                        Next
                    Else    '63018変更対応
                        hyoukouji.Rows.Add("", "住所", "-")  '63018変更対応
                        orenge(rwg) '63018変更対応
                    End If  '63018変更対応
                Next    '63018変更対応
            End If  '63018変更対応
            ' The period and content rows are read from the first 工事件名等 like the earlier single
            ' fields, each falling back to "-".
            If xmlTit(0).SelectNodes("工期開始日").Count <> 0 Then '63018変更対応
                hyoukouji.Rows.Add("工", "期開始日", xmlTit(0)("工期開始日").InnerText)    '63018変更対応
            Else    '63018変更対応
                hyoukouji.Rows.Add("工", "期開始日", "-") '63018変更対応
            End If  '63018変更対応
            If xmlTit(0).SelectNodes("工期終了日").Count <> 0 Then '63018変更対応
                hyoukouji.Rows.Add("工", "期終了日", xmlTit(0)("工期終了日").InnerText)    '63018変更対応
            Else    '63018変更対応
                hyoukouji.Rows.Add("工", "期終了日", "-") '63018変更対応
            End If  '63018変更対応
            If xmlTit(0).SelectNodes("工事内容").Count <> 0 Then  '63018変更対応
                hyoukouji.Rows.Add("工", "事内容", xmlTit(0)("工事内容").InnerText)  '63018変更対応
            Else    '63018変更対応
                hyoukouji.Rows.Add("工", "事内容", "-")  '63018変更対応
            End If  '63018変更対応
        End If  '63018変更対応
        ' The 場所情報 heading is always added, followed by either placeholder rows or the parsed
        ' content.
        hyoukouji.Rows.Add("場", "所情報", "")
        yellow(rwg)
        ' With no 場所情報 element, placeholders for 境界座標情報, the route fields, 測点情報 and 距離標情報 are all
        ' added here, so the layout matches the filled case.
        If xmlpla.Count = 0 Then       '63018変更対応
            hyoukouji.Rows.Add("測", "地系", "-")   '63018変更対応
            hyoukouji.Rows.Add("境", "界座標情報", "")    '63018変更対応
            lightyellow(rwg)    '63018変更対応
            hyoukouji.Rows.Add("", "西側境界座標経度", "-")  '63018変更対応
            orenge(rwg) '63018変更対応
            hyoukouji.Rows.Add("", "東側境界座標経度", "-")  '63018変更対応
            orenge(rwg) '63018変更対応
            hyoukouji.Rows.Add("", "北側境界座標緯度", "-")  '63018変更対応
            orenge(rwg) '63018変更対応
            hyoukouji.Rows.Add("", "南側境界座標緯度", "-")  '63018変更対応
            orenge(rwg) '63018変更対応
            hyoukouji.Rows.Add("対", "象水系路線名", "-")    '63018変更対応
            hyoukouji.Rows.Add("現", "道-旧道区分", "-")    '63018変更対応
            hyoukouji.Rows.Add("対", "象河川コード", "-")    '63018変更対応
            hyoukouji.Rows.Add("左", "右岸上下線コード", "-")  '63018変更対応
            hyoukouji.Rows.Add("測", "点情報", "") '63018変更対応
            lightyellow(rwg)    '63018変更対応
            hyoukouji.Rows.Add("", "起点側測点-ｎ", "-")   '63018変更対応
            orenge(rwg) '63018変更対応
            hyoukouji.Rows.Add("", "起点側測点-ｍ", "-")   '63018変更対応
            orenge(rwg) '63018変更対応
            hyoukouji.Rows.Add("", "終点側測点-ｎ", "-")   '63018変更対応
            orenge(rwg) '63018変更対応
            hyoukouji.Rows.Add("", "終点側測点-ｍ", "-")   '63018変更対応
            orenge(rwg) '63018変更対応
            hyoukouji.Rows.Add("距", "離標情報", "")    '63018変更対応
            lightyellow(rwg)    '63018変更対応
            hyoukouji.Rows.Add("", "起点側距離標-ｎ", "-")  '63018変更対応
            orenge(rwg) '63018変更対応
            hyoukouji.Rows.Add("", "起点側距離標-ｍ", "-")  '63018変更対応
            orenge(rwg) '63018変更対応
            hyoukouji.Rows.Add("", "終点側距離標-ｎ", "-")  '63018変更対応
            orenge(rwg) '63018変更対応
            hyoukouji.Rows.Add("", "終点側距離標-ｍ", "-")  '63018変更対応
            orenge(rwg) '63018変更対応
        Else    '63018変更対応
            ' 測地系 is shown only when present; otherwise "-".
            If xmlpla(0).SelectNodes("測地系").Count <> 0 Then   '63018変更対応
                ' chesokuti is set before chsokuti runs and hensokuti is read after it, and the
                ' row shows the two joined, so chsokuti must run between these lines.
                chesokuti = xmlpla(0)("測地系").InnerText   '63018変更対応
                chsokuti()  '測地系呼び出し
                hyoukouji.Rows.Add("測", "地系", chesokuti & hensokuti) '63018変更対応
            Else    '63018変更対応
                hyoukouji.Rows.Add("測", "地系", "-")   '63018変更対応
            End If  '63018変更対応
            ' Only the first 境界座標情報 element is read; later ones add no rows.
            If xmlpla(0).SelectNodes("境界座標情報").Count = 0 Then   '63018変更対応
                hyoukouji.Rows.Add("境", "界座標情報", "")    '63018変更対応
                lightyellow(rwg)    '63018変更対応
                hyoukouji.Rows.Add("", "西側境界座標経度", "-")  '63018変更対応
                orenge(rwg) '63018変更対応
                hyoukouji.Rows.Add("", "東側境界座標経度", "-")  '63018変更対応
                orenge(rwg) '63018変更対応
                hyoukouji.Rows.Add("", "北側境界座標緯度", "-")  '63018変更対応
                orenge(rwg) '63018変更対応
                hyoukouji.Rows.Add("", "南側境界座標緯度", "-")  '63018変更対応
                orenge(rwg) '63018変更対応
            Else    '63018変更対応
                '座標
                Dim keiTs As String                 '東側境界座標経度
                ' These strings and doubles hold the pieces of one edge at a time, then the four
                ' edge values in decimal degrees and the two centre values.
                Dim seiTs As String                 '西側境界座標経度
                Dim NHoubi As String                '北側境界座標緯度
                Dim SHoubi As String                '南側境界座標緯度
                Dim NHkeidmbyou As String           '秒
                Dim syfunDv As String               '分
                Dim hennkanS As String              '度
                Dim keiTf As String                 '分を60で割った物
                Dim keibT As String                 '秒を60で二度割った物
                Dim higkeimd As Double              '東側経度度分秒合算
                Dim seikeimd As Double              '西側経度度分秒合算
                Dim seihokmd As Double              '南側緯度度分秒合算
                Dim highokmd As Double              '北側緯度度分秒合算
                Dim keisumd As Double               '経度中心値
                Dim idosmd As Double                '緯度中心値

                ' The four edge strings start empty, so an absent edge stays "" and the Button3
                ' test below can see it.
                SHoubi = ""
                NHoubi = ""
                keiTs = ""
                seiTs = ""
                hyoukouji.Rows.Add("境", "界座標情報", "")  '63018変更対応
                lightyellow(rwg)                '63018変更対応
                ' Each present edge is both shown in its row and kept in its string for the centre
                ' calculation; an absent edge only gets a "-" row.
                If xmlpla(0).SelectNodes("境界座標情報").Item(0).SelectNodes("西側境界座標経度").Count <> 0 Then   '63018変更対応
                    hyoukouji.Rows.Add("", "西側境界座標経度", xmlpla(0).SelectNodes("境界座標情報").Item(0).SelectSingleNode("西側境界座標経度").InnerText)  '63018変更対応
                    orenge(rwg)
                    seiTs = xmlpla(0).SelectNodes("境界座標情報").Item(0).SelectSingleNode("西側境界座標経度").InnerText  '63018変更対応
                Else    '63018変更対応
                    hyoukouji.Rows.Add("", "西側境界座標経度", "-")  '63018変更対応
                    orenge(rwg) '63018変更対応
                End If  '63018変更対応
                If xmlpla(0).SelectNodes("境界座標情報").Item(0).SelectNodes("東側境界座標経度").Count <> 0 Then   '63018変更対応
                    hyoukouji.Rows.Add("", "東側境界座標経度", xmlpla(0).SelectNodes("境界座標情報").Item(0).SelectSingleNode("東側境界座標経度").InnerText)  '63018変更対応
                    orenge(rwg)
                    keiTs = xmlpla(0).SelectNodes("境界座標情報").Item(0).SelectSingleNode("東側境界座標経度").InnerText  '63018変更対応
                Else    '63018変更対応
                    hyoukouji.Rows.Add("", "東側境界座標経度", "-")  '63018変更対応
                    orenge(rwg) '63018変更対応
                End If  '63018変更対応
                If xmlpla(0).SelectNodes("境界座標情報").Item(0).SelectNodes("北側境界座標緯度").Count <> 0 Then   '63018変更対応
                    hyoukouji.Rows.Add("", "北側境界座標緯度", xmlpla(0).SelectNodes("境界座標情報").Item(0).SelectSingleNode("北側境界座標緯度").InnerText)  '63018変更対応
                    orenge(rwg)
                    NHoubi = xmlpla(0).SelectNodes("境界座標情報").Item(0).SelectSingleNode("北側境界座標緯度").InnerText '63018変更対応
                Else    '63018変更対応
                    hyoukouji.Rows.Add("", "北側境界座標緯度", "-")  '63018変更対応
                    orenge(rwg) '63018変更対応
                End If  '63018変更対応
                If xmlpla(0).SelectNodes("境界座標情報").Item(0).SelectNodes("南側境界座標緯度").Count <> 0 Then   '63018変更対応
                    hyoukouji.Rows.Add("", "南側境界座標緯度", xmlpla(0).SelectNodes("境界座標情報").Item(0).SelectSingleNode("南側境界座標緯度").InnerText)  '63018変更対応
                    orenge(rwg)
                    SHoubi = xmlpla(0).SelectNodes("境界座標情報").Item(0).SelectSingleNode("南側境界座標緯度").InnerText '63018変更対応
                Else    '63018変更対応
                    hyoukouji.Rows.Add("", "南側境界座標緯度", "-")  '63018変更対応
                    orenge(rwg) '63018変更対応
                End If  '63018変更対応

                ' Each edge is cut by position: the last two characters are seconds, the two
                ' before them minutes and the first three degrees. For keiTs "1394530" this gives
                ' seconds "30", minutes "45" and degrees "139".
                NHkeidmbyou = Microsoft.VisualBasic.Strings.Right(keiTs, 2)         '経度
                syfunDv = Microsoft.VisualBasic.Strings.Right(Microsoft.VisualBasic.Strings.Left(keiTs, Len(keiTs) - 2), 2)
                hennkanS = Microsoft.VisualBasic.Strings.Left(keiTs, 3)

                ' Minutes and seconds become fractions of a degree, kept as strings and parsed
                ' back. "45"/60 = 0.75 and "30"/3600 ≈ 0.008333, so "1394530" gives 139 + 0.75 +
                ' 0.008333 ≈ 139.758333 degrees.
                keiTf = syfunDv / 60
                keibT = NHkeidmbyou / 60 / 60
                higkeimd = Double.Parse(hennkanS) + Double.Parse(keiTf) + Double.Parse(keibT)

                ' The same steps turn the west edge into seikeimd.
                NHkeidmbyou = Microsoft.VisualBasic.Strings.Right(seiTs, 2)         '経度
                syfunDv = Microsoft.VisualBasic.Strings.Right(Microsoft.VisualBasic.Strings.Left(seiTs, Len(seiTs) - 2), 2)
                hennkanS = Microsoft.VisualBasic.Strings.Left(seiTs, 3)

                keiTf = syfunDv / 60
                keibT = NHkeidmbyou / 60 / 60
                seikeimd = Double.Parse(hennkanS) + Double.Parse(keiTf) + Double.Parse(keibT)

                ' South and north latitudes use the same layout, so a latitude needs three degree
                ' digits. E.g. "0354015" gives 35 + 0.666667 + 0.004167 ≈ 35.670833.
                NHkeidmbyou = Microsoft.VisualBasic.Strings.Right(SHoubi, 2)            '緯度
                syfunDv = Microsoft.VisualBasic.Strings.Right(Microsoft.VisualBasic.Strings.Left(SHoubi, Len(SHoubi) - 2), 2)
                hennkanS = Microsoft.VisualBasic.Strings.Left(SHoubi, 3)

                keiTf = syfunDv / 60
                keibT = NHkeidmbyou / 60 / 60
                seihokmd = Double.Parse(hennkanS) + Double.Parse(keiTf) + Double.Parse(keibT)

                NHkeidmbyou = Microsoft.VisualBasic.Strings.Right(NHoubi, 2)            '緯度
                syfunDv = Microsoft.VisualBasic.Strings.Right(Microsoft.VisualBasic.Strings.Left(NHoubi, Len(NHoubi) - 2), 2)
                hennkanS = Microsoft.VisualBasic.Strings.Left(NHoubi, 3)

                keiTf = syfunDv / 60
                keibT = NHkeidmbyou / 60 / 60
                highokmd = Double.Parse(hennkanS) + Double.Parse(keiTf) + Double.Parse(keibT)

                '座標をだす
                keisumd = (higkeimd + seikeimd) / 2
                ' The latitude centre is the mean of the south and north edges, just as keisumd is
                ' the mean of east and west. E.g. east 139.758333 and west 139.741667 give 139.75.
                idosmd = (seihokmd + highokmd) / 2
                ' keido and ido are fields written only in this branch, each from DegreesToDms
                ' applied to one centre value.
                keido = DegreesToDms(keisumd)
                ido = DegreesToDms(idosmd)

                ' Button3 is shown only when a 境界座標情報 block has all four edges, since keido and
                ' ido are set only in this branch.
                Button3.Visible = (keiTs <> "" And seiTs <> "" And SHoubi <> "" And NHoubi <> "")
            End If                           '63018変更対応
            ' With no 水系-路線情報 element a single placeholder group is added, including empty 測点情報
            ' and 距離標情報 groups.
            If xmlpla(0).SelectNodes("水系-路線情報").Count = 0 Then  '63018変更対応
                hyoukouji.Rows.Add("水", "系-路線情報", "")   '63018変更対応
                SeaShell(rwg)   '63018変更対応
                hyoukouji.Rows.Add("対", "象水系路線名", "-")    '63018変更対応
                hyoukouji.Rows.Add("現", "道-旧道区分", "-")    '63018変更対応
                hyoukouji.Rows.Add("対", "象河川コード", "-")    '63018変更対応
                hyoukouji.Rows.Add("左", "右岸上下線コード", "-")  '63018変更対応
                hyoukouji.Rows.Add("測", "点情報", "") '63018変更対応
                lightyellow(rwg)    '63018変更対応
                hyoukouji.Rows.Add("", "起点側測点-ｎ", "-")   '63018変更対応
                orenge(rwg) '63018変更対応
                hyoukouji.Rows.Add("", "起点側測点-ｍ", "-")   '63018変更対応
                orenge(rwg) '63018変更対応
                hyoukouji.Rows.Add("", "終点側測点-ｎ", "-")   '63018変更対応
                orenge(rwg) '63018変更対応
                hyoukouji.Rows.Add("", "終点側測点-ｍ", "-")
                orenge(rwg)
                hyoukouji.Rows.Add("距", "離標情報", "")
                lightyellow(rwg)
                hyoukouji.Rows.Add("", "起点側距離標-ｎ", "-")
                orenge(rwg)
                hyoukouji.Rows.Add("", "起点側距離標-ｍ", "-")
                orenge(rwg)
                hyoukouji.Rows.Add("", "終点側距離標-ｎ", "-")
                orenge(rwg)
                hyoukouji.Rows.Add("", "終点側距離標-ｍ", "-")
                orenge(rwg)
            Else
                ' Each 水系-路線情報 element adds its own heading, four fields and then one 測点情報 and one
                ' 距離標情報 group per inner block; i counts outer elements and n counts inner blocks.
                For i = 0 To xmlpla(0).SelectNodes("水系-路線情報").Count - 1 '63018変更対応
                    hyoukouji.Rows.Add("水", "系-路線情報", "")  '63018変更対応
                    SeaShell(rwg)   '63018変更対応
                    If xmlpla(0).SelectNodes("水系-路線情報").Item(i).SelectNodes("対象水系路線名").Count <> 0 Then  '63018変更対応
                        hyoukouji.Rows.Add("対", "象水系路線名", xmlpla(0).SelectNodes("水系-路線情報").Item(i).SelectSingleNode("対象水系路線名").InnerText)  '63018変更対応
                    Else    '63018変更対応
                        hyoukouji.Rows.Add("対", "象水系路線名", "-")
                    End If  '63018変更対応
                    If xmlpla(0).SelectNodes("水系-路線情報").Item(i).SelectNodes("現道-旧道区分").Count <> 0 Then   '63018変更対応
                        ' 現道-旧道区分 follows the same lookup pattern as 住所コード, with INDE_GEN.CSV as
                        ' codefile; an empty value skips the lookup.
                        beforcode = xmlpla(0).SelectNodes("水系-路線情報").Item(i).SelectSingleNode("現道-旧道区分").InnerText    '63018変更対応
                        If beforcode = "" Then  '63018変更対応
                            hyoukouji.Rows.Add("現", "道-旧道区分", xmlpla(0).SelectNodes("水系-路線情報").Item(i).SelectSingleNode("現道-旧道区分").InnerText)    '63018変更対応
                        Else    '63018変更対応
                            codefile = FolderName & "\CODE\INDE_GEN.CSV"    '63018変更対応
                            codechenge()    'コード変換呼び出し
                            If aftercode Is Nothing Then
                                hyoukouji.Rows.Add("現", "道-旧道区分", xmlpla(0).SelectNodes("水系-路線情報").Item(i).SelectSingleNode("現道-旧道区分").InnerText)    '63018変更対応
                            Else
                                hyoukouji.Rows.Add("現", "道-旧道区分", beforcode & " ： " & aftercode) '63018変更対応
                                beforcode = ""
                                aftercode = ""
                            End If
                        End If  '同期化対応
                    Else    '63018変更対応
                        hyoukouji.Rows.Add("現", "道-旧道区分", "-")    '63018変更対応
                    End If  '63018変更対応
                    ' 対象河川コード is shown as written, with no code lookup.
                    If xmlpla(0).SelectNodes("水系-路線情報").Item(i).SelectNodes("対象河川コード").Count <> 0 Then   '63018変更対応
                        hyoukouji.Rows.Add("対", "象河川コード", xmlpla(0).SelectNodes("水系-路線情報").Item(i).SelectSingleNode("対象河川コード").InnerText)    '63018変更対応
                    Else    '63018変更対応
                        hyoukouji.Rows.Add("対", "象河川コード", "-")    '63018変更対応
                    End If  '63018変更対応
                    If xmlpla(0).SelectNodes("水系-路線情報").Item(i).SelectNodes("左右岸上下線コード").Count <> 0 Then '63018変更対応
                        ' 左右岸上下線コード is looked up the same way in INDE_JYO.CSV.
                        beforcode = xmlpla(0).SelectNodes("水系-路線情報").Item(i).SelectSingleNode("左右岸上下線コード").InnerText  '63018変更対応
                        If beforcode = "" Then
                            hyoukouji.Rows.Add("左", "右岸上下線コード", xmlpla(0).SelectNodes("水系-路線情報").Item(i).SelectSingleNode("左右岸上下線コード").InnerText)  '63018変更対応
                        Else                        '63018変更対応
                            codefile = FolderName & "\CODE\INDE_JYO.CSV"   '63018変更対応
                            codechenge()    'コード変換呼び出し

                            If aftercode Is Nothing Then
                                hyoukouji.Rows.Add("左", "右岸上下線コード", xmlpla(0).SelectNodes("水系-路線情報").Item(i).SelectSingleNode("左右岸上下線コード").InnerText)  '63018変更対応
                            Else
                                hyoukouji.Rows.Add("左", "右岸上下線コード", beforcode & " ： " & aftercode)   '63018変更対応
                                beforcode = ""
                                aftercode = ""
                            End If
                        End If
                    Else    '63018変更対応
                        hyoukouji.Rows.Add("左", "右岸上下線コード", "-")  '63018変更対応
                    End If  '63018変更対応
                    ' A route with no 測点情報 still gets one heading and four "-" rows, so every
                    ' route has the same row pattern.
                    If xmlpla(0).SelectNodes("水系-路線情報").Item(i).SelectNodes("測点情報").Count = 0 Then  '63018変更対応
                        hyoukouji.Rows.Add("測", "点情報", "") '63018変更対応
                        lightyellow(rwg)    '63018変更対応
                        hyoukouji.Rows.Add("", "起点側測点-ｎ", "-")   '63018変更対応
                        orenge(rwg) '63018変更対応
                        hyoukouji.Rows.Add("", "起点側測点-ｍ", "-")   '63018変更対応
                        orenge(rwg) '63018変更対応
                        hyoukouji.Rows.Add("", "終点側測点-ｎ", "-")   '63018変更対応
                        orenge(rwg) '63018変更対応
                        hyoukouji.Rows.Add("", "終点側測点-ｍ", "-")   '63018変更対応
                        orenge(rwg) '63018変更対応
                    Else    '63018変更対応
                        For n = 0 To xmlpla(0).SelectNodes("水系-路線情報").Item(i).SelectNodes("測点情報").Count - 1    '63018変更対応
                            hyoukouji.Rows.Add("測", "点情報", "") '63018変更対応
                            lightyellow(rwg)    '63018変更対応
                            ' The XML element names use ASCII "-n" and "-m" while the row labels
                            ' use full-width "ｎ" and "ｍ"; lookups must keep the ASCII spelling to
                            ' match the document.
                            If xmlpla(0).SelectNodes("水系-路線情報").Item(i).SelectNodes("測点情報").Item(n).SelectNodes("起点側測点-n").Count <> 0 Then '63018変更対応
                                hyoukouji.Rows.Add("", "起点側測点-ｎ", xmlpla(0).SelectNodes("水系-路線情報").Item(i).SelectNodes("測点情報").Item(n).SelectSingleNode("起点側測点-n").InnerText)   '63018変更対応
                                orenge(rwg) '63018変更対応
                            Else    '63018変更対応
                                hyoukouji.Rows.Add("", "起点側測点-ｎ", "-")
                                orenge(rwg)
                            End If  '63018変更対応
                            If xmlpla(0).SelectNodes("水系-路線情報").Item(i).SelectNodes("測点情報").Item(n).SelectNodes("起点側測点-m").Count <> 0 Then '63018変更対応
                                hyoukouji.Rows.Add("", "起点側測点-ｍ", xmlpla(0).SelectNodes("水系-路線情報").Item(i).SelectNodes("測点情報").Item(n).SelectSingleNode("起点側測点-m").InnerText)   '63018変更対応
                                orenge(rwg) '63018変更対応
                            Else    '63018変更対応
                                hyoukouji.Rows.Add("", "起点側測点-ｍ", "-")   '63018変更対応
                                orenge(rwg) '63018変更対応
                            End If  '63018変更対応
                            If xmlpla(0).SelectNodes("水系-路線情報").Item(i).SelectNodes("測点情報").Item(n).SelectNodes("終点側測点-n").Count <> 0 Then '63018変更対応
                                hyoukouji.Rows.Add("", "終点側測点-ｎ", xmlpla(0).SelectNodes("水系-路線情報").Item(i).SelectNodes("測点情報").Item(n).SelectSingleNode("終点側測点-n").InnerText)   '63018変更対応
                                orenge(rwg) '63018変更対応
                            Else    '63018変更対応
                                hyoukouji.Rows.Add("", "終点側測点-ｎ", "-")   '63018変更対応
                                orenge(rwg) '63018変更対応
                            End If  '63018変更対応
                            If xmlpla(0).SelectNodes("水系-路線情報").Item(i).SelectNodes("測点情報").Item(n).SelectNodes("終点側測点-m").Count <> 0 Then '63018変更対応
                                hyoukouji.Rows.Add("", "終点側測点-ｍ", xmlpla(0).SelectNodes("水系-路線情報").Item(i).SelectNodes("測点情報").Item(n).SelectSingleNode("終点側測点-m").InnerText)   '63018変更対応
                                orenge(rwg) '63018変更対応
                            Else    '63018変更対応
                                hyoukouji.Rows.Add("", "終点側測点-ｍ", "-")   '63018変更対応
                                orenge(rwg) '63018変更対応
                            End If  '63018変更対応
                        Next    '63018変更対応
                    End If  '63018変更対応
                    ' 距離標情報 follows the same rules as 測点情報: one group per inner block, or a single
                    ' "-" group when there are none.
                    If xmlpla(0).SelectNodes("水系-路線情報").Item(i).SelectNodes("距離標情報").Count = 0 Then '63018変更対応
                        hyoukouji.Rows.Add("距", "離標情報", "")    '63018変更対応
                        lightyellow(rwg)    '63018変更対応
                        hyoukouji.Rows.Add("", "起点側距離標-ｎ", "-")  '63018変更対応
                        orenge(rwg) '63018変更対応
                        hyoukouji.Rows.Add("", "起点側距離標-ｍ", "-")  '63018変更対応
                        orenge(rwg) '63018変更対応
                        hyoukouji.Rows.Add("", "終点側距離標-ｎ", "-")  '63018変更対応
                        orenge(rwg) '63018変更対応
                        hyoukouji.Rows.Add("", "終点側距離標-ｍ", "-")  '63018変更対応
                        orenge(rwg) '63018変更対応
                    Else    '63018変更対応
                        For n = 0 To xmlpla(0).SelectNodes("水系-路線情報").Item(i).SelectNodes("距離標情報").Count - 1   '63018変更対応
                            hyoukouji.Rows.Add("距", "離標情報", "")    '63018変更対応
                            lightyellow(rwg)    '63018変更対応
                            If xmlpla(0).SelectNodes("水系-路線情報").Item(i).SelectNodes("距離標情報").Item(n).SelectNodes("起点側距離標-n").Count <> 0 Then   '63018変更対応
                                hyoukouji.Rows.Add("", "起点側距離標-ｎ", xmlpla(0).SelectNodes("水系-路線情報").Item(i).SelectNodes("距離標情報").Item(n).SelectSingleNode("起点側距離標-n").InnerText) '63018変更対応
                                orenge(rwg) '63018変更対応
                            Else    '63018変更対応
                                hyoukouji.Rows.Add("", "起点側距離標-ｎ", "-")  '63018変更対応
                                orenge(rwg) '63018変更対応
                            End If  '63018変更対応
                            If xmlpla(0).SelectNodes("水系-路線情報").Item(i).SelectNodes("距離標情報").Item(n).SelectNodes("起点側距離標-m").Count <> 0 Then   '63018変更対応
                                hyoukouji.Rows.Add("", "起点側距離標-ｍ", xmlpla(0).SelectNodes("水系-路線情報").Item(i).SelectNodes("距離標情報").Item(n).SelectSingleNode("起点側距離標-m").InnerText) '63018変更対応
                                orenge(rwg) '63018変更対応
                            Else    '63018変更対応
                                hyoukouji.Rows.Add("", "起点側距離標-ｍ", "-")  '63018変更対応
                                orenge(rwg) '63018変更対応
                            End If  '63018変更対応
                            If xmlpla(0).SelectNodes("水系-路線情報").Item(i).SelectNodes("距離標情報").Item(n).SelectNodes("終点側距離標-n").Count <> 0 Then   '63018変更対応
                                hyoukouji.Rows.Add("", "終点側距離標-ｎ", xmlpla(0).SelectNodes("水系-路線情報").Item(i).SelectNodes("距離標情報").Item(n).SelectSingleNode("終点側距離標-n").InnerText) '63018変更対応
                                orenge(rwg) '63018変更対応
                            Else    '63018変更対応
                                hyoukouji.Rows.Add("", "終点側距離標-ｎ", "-")  '63018変更対応
                                orenge(rwg) '63018変更対応
                            End If  '63018変更対応
                            If xmlpla(0).SelectNodes("水系-路線情報").Item(i).SelectNodes("距離標情報").Item(n).SelectNodes("終点側距離標-m").Count <> 0 Then   '63018変更対応
                                hyoukouji.Rows.Add("", "終点側距離標-ｍ", xmlpla(0).SelectNodes("水系-路線情報").Item(i).SelectNodes("距離標情報").Item(n).SelectSingleNode("終点側距離標-m").InnerText) '63018変更対応
                                orenge(rwg) '63018変更対応
                            Else    '63018変更対応
                                hyoukouji.Rows.Add("", "終点側距離標-ｍ", "-")  '63018変更対応
                                orenge(rwg) '63018変更対応
                            End If  '63018変更対応
                        Next    '63018変更対応
                    End If  '63018変更対応
                Next    '63018変更対応
            End If  '63018変更対応
        End If  '63018変更対応
        ' 施設情報 shows only 施設名称, taken from the first 施設情報 element.
        hyoukouji.Rows.Add("施", "設情報", "")   '63018変更対応
        yellow(rwg) '63018変更対応
        If xmlfac.Count = 0 Then    '63018変更対応
            hyoukouji.Rows.Add("施", "設名称", "-")  '63018変更対応
        Else    '63018変更対応
            If xmlfac(0).SelectNodes("施設名称").Count <> 0 Then  '63018変更対応
                hyoukouji.Rows.Add("施", "設名称", xmlfac(0)("施設名称").InnerText)  '63018変更対応
            Else    '63018変更対応
                hyoukouji.Rows.Add("施", "設名称", "-")  '63018変更対応
            End If  '63018変更対応
        End If  '63018変更対応
        hyoukouji.Rows.Add("発", "注者情報", "")  '63018変更対応
        yellow(rwg) '63018変更対応
        ' Without 発注者情報 all four owner rows are "-". Otherwise each is read from the first
        ' element, and only 発注者コード goes through codechenge, using INDE_HAC.CSV.
        If xmlowr.Count = 0 Then    '63018変更対応
            hyoukouji.Rows.Add("発", "注者-大分類", "-")   '63018変更対応
            hyoukouji.Rows.Add("発", "注者-中分類", "-")   '63018変更対応
            hyoukouji.Rows.Add("発", "注者-小分類", "-")   '63018変更対応
            hyoukouji.Rows.Add("発", "注者コード", "-")    '63018変更対応
        Else    '63018変更対応
            If xmlowr(0).SelectNodes("発注者-大分類").Count <> 0 Then   '63018変更対応
                hyoukouji.Rows.Add("発", "注者-大分類", xmlowr(0)("発注者-大分類").InnerText)
            Else    '63018変更対応
                hyoukouji.Rows.Add("発", "注者-大分類", "-")   '63018変更対応
            End If  '63018変更対応
            If xmlowr(0).SelectNodes("発注者-中分類").Count <> 0 Then   '63018変更対応
                hyoukouji.Rows.Add("発", "注者-中分類", xmlowr(0)("発注者-中分類").InnerText) '63018変更対応
            Else    '63018変更対応
                hyoukouji.Rows.Add("発", "注者-中分類", "-")   '63018変更対応
            End If  '63018変更対応
            If xmlowr(0).SelectNodes("発注者-小分類").Count <> 0 Then   '63018変更対応
                hyoukouji.Rows.Add("発", "注者-小分類", xmlowr(0)("発注者-小分類").InnerText) '63018変更対応
            Else    '63018変更対応
                hyoukouji.Rows.Add("発", "注者-小分類", "-")     '同期化対応     '63018変更対応
            End If  '63018変更対応
            If xmlowr(0).SelectNodes("発注者コード").Count <> 0 Then    '同期化対応
                beforcode = xmlowr(0)("発注者コード").InnerText  '同期化対応
                ' An empty 発注者コード is shown as written; a non-empty one shows "code ： name" when a
                ' match is found and the raw code when aftercode is Nothing.
                If beforcode = "" Then  '同期化対応
                    hyoukouji.Rows.Add("発", "注者コード", xmlowr(0)("発注者コード").InnerText) '63018変更対応
                Else    '同期化対応
                    codefile = FolderName & "\CODE\INDE_HAC.CSV"    '同期化対応
                    codechenge()    'コード変換呼び出し
                    If aftercode Is Nothing Then
                        hyoukouji.Rows.Add("発", "注者コード", xmlowr(0)("発注者コード").InnerText) '63018変更対応
                    Else
                        hyoukouji.Rows.Add("発", "注者コード", beforcode & " ： " & aftercode)  '63018変更対応
                        beforcode = ""
                        aftercode = ""
                    End If
                End If  '同期化対応
            Else    '63018変更対応
                hyoukouji.Rows.Add("発", "注者コード", "-")    '63018変更対応
            End If  '63018変更対応
        End If  '63018変更対応
        ' Only one contractor section is shown: 受注者情報 from xmlcon when H22 is True and 請負者情報 from
        ' xmlbrr otherwise, each with name and code rows.
        If H22 = True Then  '63018変更対応
            hyoukouji.Rows.Add("受", "注者情報", "")  '63018変更対応
            yellow(rwg) '63018変更対応
            If xmlcon.Count = 0 Then    '63018変更対応
                hyoukouji.Rows.Add("受", "注者名", "-")  '63018変更対応
                hyoukouji.Rows.Add("受", "注者コード", "-")    '63018変更対応
            Else    '63018変更対応
                If xmlcon(0).SelectNodes("受注者名").Count <> 0 Then  '63018変更対応
                    hyoukouji.Rows.Add("受", "注者名", xmlcon(0)("受注者名").InnerText)  '63018変更対応
                Else    '63018変更対応
                    hyoukouji.Rows.Add("受", "注者名", "-")  '63018変更対応
                End If  '63018変更対応
                If xmlcon(0).SelectNodes("受注者コード").Count <> 0 Then    '63018変更対応
                    hyoukouji.Rows.Add("受", "注者コード", xmlcon(0)("受注者コード").InnerText)  '63018変更対応
                Else    '63018変更対応
                    hyoukouji.Rows.Add("受", "注者コード", "-")    '63018変更対応
                End If  '63018変更対応
            End If  '63018変更対応
        Else    '63018変更対応
            hyoukouji.Rows.Add("請", "負者情報", "")  '63018変更対応
            yellow(rwg) '63018変更対応
            If xmlbrr.Count = 0 Then    '63018変更対応
                hyoukouji.Rows.Add("請", "負者名", "-")  '63018変更対応
                hyoukouji.Rows.Add("請", "負者コード", "-")    '63018変更対応
            Else    '63018変更対応
                If xmlbrr(0).SelectNodes("請負者名").Count <> 0 Then  '63018変更対応
                    hyoukouji.Rows.Add("請", "負者名", xmlbrr(0)("請負者名").InnerText)  '63018変更対応
                Else    '63018変更対応
                    hyoukouji.Rows.Add("請", "負者名", "-")  '63018変更対応
                End If  '63018変更対応
                If xmlbrr(0).SelectNodes("請負者コード").Count <> 0 Then    '63018変更対応
                    hyoukouji.Rows.Add("請", "負者コード", xmlbrr(0)("請負者コード").InnerText)  '63018変更対応
                Else    '63018変更対応
                    hyoukouji.Rows.Add("請", "負者コード", "-")    '63018変更対応
                End If  '63018変更対応
            End If  '63018変更対応
        End If  '63018変更対応
        ' Unlike the other sections, 予備 rows come from every 予備 element found anywhere in the
        ' document, one row each with its full InnerText.
        If xmlark.Count = 0 Then    '63018変更対応
            hyoukouji.Rows.Add("予", "備", "-")   '63018変更対応
        Else    '63018変更対応
            For n = 0 To xmlark.Count - 1   '63018変更対応
                hyoukouji.Rows.Add("予", "備", xmlark(n).InnerText)   '63018変更対応
            Next    '63018変更対応
        End If  '63018変更対応
        ' Every ソフトメーカー用TAG element likewise gets its own row, and "-" is shown when there is
        ' none.
        If xmltag.Count = 0 Then    '63018変更対応
            hyoukouji.Rows.Add("ソ", "フトメーカー用TAG", "-")    '63018変更対応
        Else    '63018変更対応
            For n = 0 To xmltag.Count - 1   '63018変更対応
                hyoukouji.Rows.Add("ソ", "フトメーカー用TAG", xmltag(n).InnerText)    '63018変更対応
            Next    '63018変更対応
        End If  '63018変更対応
        ' The shared lookup fields are cleared so nothing from this load carries into a later
        ' codechenge call.
        codefile = ""
        beforcode = ""
        aftercode = ""
        ' Grid height is the row count times 23 pixels with the width unchanged, e.g. 60 rows give
        ' 1380 pixels; row_c keeps the count for other code.
        rcount1 = hyoukouji.RowCount
        ccont = hyoukouji.Width
        hyoukouji.Size = New Drawing.Size(ccont, rcount1 * 23)
        row_c = hyoukouji.RowCount
        ' The grid is added to the panel only after all rows exist, so it is sized and filled
        ' before it is shown.
        TableLayoutPanel2.Controls.Add(hyoukouji)
        ' The wait cursor is set and DoEvents lets the form repaint with the grid before the
        ' sub-folder loaders run; the default cursor is restored after them.
        Me.Cursor = Cursors.WaitCursor
        Application.DoEvents()

        ' root is the folder that holds openfile; every sub-folder path below is built from it.
        root = System.IO.Path.GetDirectoryName(openfile)
        Dim spcfol As String                        'ADD63018
        Dim drasp As String                         'ADD63018
        ' The SPEC folder is used only when 特記仕様書オリジナルファイルフォルダ名 is exactly "DRAWINGS/SPEC" and
        ' root\DRAWINGS\SPEC exists. In that case tabdras runs before tokkiload, and tlp3 records
        ' the folder.
        If xmlBas(0).SelectNodes("特記仕様書オリジナルファイルフォルダ名").Count = 0 Then  '63018変更対応
        Else    '63018変更対応
            If xmlBas(0)("特記仕様書オリジナルファイルフォルダ名").InnerText = "DRAWINGS/SPEC" Then   '63018変更対応
                spcfol = root & "\DRAWINGS\SPEC"    'ADD63018
                If IO.Directory.Exists(spcfol) Then 'ADD63018
                    tabdras()
                    tokkiload()  '追加特記
                    tlp3 = spcfol
                End If
            End If  '63018変更対応
        End If  '63018変更対応

        ' Drawings load only when 発注図フォルダ名 is exactly "DRAWINGS" and root\DRAWINGS\DRAWINGS.XML
        ' exists.
        If xmlBas(0).SelectNodes("発注図フォルダ名").Count = 0 Then   '63018変更対応
        Else    '63018変更対応
            If xmlBas(0)("発注図フォルダ名").InnerText = "DRAWINGS" Then    '63018変更対応
                drafile = root & "\DRAWINGS\DRAWINGS.XML"   '63018変更対応
                If File.Exists(drafile) Then    '63018変更対応
                    ' When the SPEC folder is named and exists, tabdras already ran in the block
                    ' above, so only draload is called here. Otherwise tabdras must run first.
                    If xmlBas(0).SelectNodes("特記仕様書オリジナルファイルフォルダ名").Count = 0 Then  '63018変更対応
                        tabdras()
                        draload()
                    Else
                        If xmlBas(0)("特記仕様書オリジナルファイルフォルダ名").InnerText = "DRAWINGS/SPEC" Then   '63018変更対応
                            drasp = root & "\DRAWINGS\SPEC" 'ADD63018
                            If IO.Directory.Exists(drasp) Then  'ADD63018
                                draload()   '追加63018
                            Else
                                tabdras()
                                draload()
                            End If
                        Else    'ADD63018
                            tabdras()   'ADD63018
                            draload()   '追加63018
                        End If
                    End If  '63018変更対応
                End If  '63018変更対応
            Else    'ADD63018
            End If  '63018変更対応
        End If  '63018変更対応

        ' Each remaining sub-folder follows the same rule: its 基礎情報 entry must exist and equal the
        ' fixed folder name, and its index XML must exist under root, before its loader is called;
        ' any other value loads nothing.
        If xmlBas(0).SelectNodes("打合せ簿フォルダ名").Count = 0 Then  '63018変更対応
        Else    '63018変更対応
            If xmlBas(0)("打合せ簿フォルダ名").InnerText = "MEET" Then   '63018変更対応
                meetfile = root & "\MEET\MEET.XML"  '63018変更対応
                If File.Exists(meetfile) Then   '63018変更対応
                    meetload()
                End If
            Else    'ADD63018
            End If  '63018変更対応
        End If  '63018変更対応

        If xmlBas(0).SelectNodes("施工計画書フォルダ名").Count = 0 Then '63018変更対応
        Else    '63018変更対応
            If xmlBas(0)("施工計画書フォルダ名").InnerText = "PLAN" Then  '63018変更対応
                planfile = root & "\PLAN\PLAN.XML"  '63018変更対応
                If File.Exists(planfile) Then   '63018変更対応
                    planload()
                End If
            Else    'ADD63018

            End If  '63018変更対応
        End If  '63018変更対応
        ' The completed-drawings key depends on the variant, 工事完成図フォルダ名 when H22 is True and
        ' 完成図フォルダ名 otherwise; both lead to root\DRAWINGF\DRAWINGF.XML.
        If H22 = True Then  '63018変更対応
            If xmlBas(0).SelectNodes("工事完成図フォルダ名").Count = 0 Then '63018変更対応
            Else    '63018変更対応
                If xmlBas(0)("工事完成図フォルダ名").InnerText = "DRAWINGF" Then  '63018変更対応
                    draffile = root & "\DRAWINGF\DRAWINGF.XML"  '63018変更対応
                    If File.Exists(draffile) Then   '63018変更対応
                        drafload()
                    End If
                End If
            End If  '63018変更対応
        Else    '63018変更対応
            If xmlBas(0).SelectNodes("完成図フォルダ名").Count = 0 Then   '63018変更対応
            Else    '63018変更対応
                If xmlBas(0)("完成図フォルダ名").InnerText = "DRAWINGF" Then    '63018変更対応
                    draffile = root & "\DRAWINGF\DRAWINGF.XML"  '63018変更対応
                    If File.Exists(draffile) Then   '63018変更対応
                        drafload()
                    End If
                End If
            End If  '63018変更対応
        End If  '63018変更対応

        ' PHOTO, OTHRS and FACILITY below apply to both variants, each with its own fixed folder
        ' and index file name.
        If xmlBas(0).SelectNodes("写真フォルダ名").Count = 0 Then    '63018変更対応
        Else    '63018変更対応
            If xmlBas(0)("写真フォルダ名").InnerText = "PHOTO" Then    '63018変更対応
                photfile = root & "\PHOTO\PHOTO.XML"    '63018変更対応
                If File.Exists(photfile) Then   '63018変更対応
                    photload()
                End If
            Else    'ADD63018

            End If  '63018変更対応
        End If  '63018変更対応

        If xmlBas(0).SelectNodes("その他フォルダ名").Count = 0 Then   '63018変更対応
        Else    '63018変更対応
            If xmlBas(0)("その他フォルダ名").InnerText = "OTHRS" Then   '63018変更対応
                othfile = root & "\OTHRS\OTHRS.XML" '63018変更対応
                If File.Exists(othfile) Then    '63018変更対応
                    othload()
                End If
            Else    'ADD63018

            End If  '63018変更対応
        End If  '63018変更対応

        If xmlBas(0).SelectNodes("設備図書フォルダ名").Count = 0 Then  '63018変更対応
        Else    '63018変更対応
            If xmlBas(0)("設備図書フォルダ名").InnerText = "FACILITY" Then '63018変更対応
                facifile = root & "\FACILITY\FACILITY.XML"  '63018変更対応
                If File.Exists(facifile) Then   '63018変更対応
                    faciload()
                End If
            Else    'ADD63018

            End If  '63018変更対応
        End If  '63018変更対応
        ' REGISTER and BORING are considered only for the H22 variant.
        If H22 = True Then  '63018変更対応
            If xmlBas(0).SelectNodes("台帳フォルダ名").Count = 0 Then    '63018変更対応
            Else    '63018変更対応
                If xmlBas(0)("台帳フォルダ名").InnerText = "REGISTER" Then '63018変更対応
                    ragifile = root & "\REGISTER\REGISTER.XML"  '63018変更対応
                    If File.Exists(ragifile) Then   '63018変更対応
                        ragiload()
                    End If
                End If
            End If  '63018変更対応
        End If  '63018変更対応

        If H22 = True Then  '63018変更対応
            If xmlBas(0).SelectNodes("地質データフォルダ名").Count = 0 Then '63018変更対応
            Else    '63018変更対応
                If xmlBas(0)("地質データフォルダ名").InnerText = "BORING" Then  '63018変更対応
                    borfile = root & "\BORING\BORING.XML"   '63018変更対応
                    ' borload runs when BORING.XML exists. Failing that, it runs when any one of
                    ' COREPIC.XML, OTHRFLS.XML or GRNDTST.XML exists in its BORING sub-folder.
                    If File.Exists(borfile) Then    '63018変更対応
                        borload()
                    Else    '63018変更対応
                        Dim corefile As String  '63018変更対応
                        Dim othrfile As String  '63018変更対応
                        Dim grndfile As String  '63018変更対応
                        corefile = root & "\BORING\PIC\COREPIC.XML" '63018変更対応
                        othrfile = root & "\BORING\OTHRS\OTHRFLS.XML"   '63018変更対応
                        grndfile = root & "\BORING\TEST\GRNDTST.XML"    '63018変更対応
                        If File.Exists(corefile) Or File.Exists(othrfile) Or File.Exists(grndfile) Then '63018変更対応
                            borload()
                        End If
                    End If
                Else    'ADD63018

                End If  '63018変更対応
            End If  '63018変更対応
        End If  '63018変更対応

        Me.Cursor = Cursors.Default
        ' Focus moves to the panel once loading has finished.
        TableLayoutPanel2.Select()
        ''ツリー用
        tlp2 = openfile
        ' tlp2 and actcon are set to openfile only after all loaders have run, and Button2 becomes
        ' visible only when a load reaches this point.
        actcon = tlp2
        Button2.Visible = True
        Exit Sub    '63018変更対応
    End Sub
End Class
