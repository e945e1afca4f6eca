' Builds the screen for a survey index file (survfile). It loads the XML, then adds a title label,
' a strip of toggle buttons, eight hidden panels and a scrolling panel to TableLayoutPanel5. It
' then fills a three-column DataGridView with the 基礎情報, 場所情報 and その他 content. A category gets a
' button, and a call to its own routine (kiten, suijyun, chikei, rosen, kasen, youchi, ouyou, doc
' or doc2), only when the index names its folder and the matching file or folder exists under
' root. h20_sur, set from the DTD_version attribute, changes which element names and categories
' are read. The grid's row count and the loaded path are left in row_c1, tlp5 and actcon.
Imports System.Xml
Imports System.IO

Partial Public Class Form1
    Inherits Form


#Region "測量成果を表示（survey.xml）"

    ''' <summary>
    ''' Depends on survfile, root and openfile being set before the call. tabsur runs and the title
    ''' label is added before the XML is loaded, so XmlDocument.Load throwing on an unreadable file
    ''' leaves those controls in place and no grid.
    ''' </summary>
    Private Sub survload()
        Call tabsur()
        sokuryo = New Label
        With sokuryo
            .Size = New Size(480, 50)
            .Text = "測量成果"
            .Font = New Font(15, 15)
            .Dock = DockStyle.Fill
            .TextAlign = ContentAlignment.MiddleCenter
        End With
        ' Controls are added to TableLayoutPanel5 in a fixed sequence: title, button strip, the
        ' eight category panels, then kihon_p. The table places controls in cells in the order
        ' they are added.
        Me.TableLayoutPanel5.Controls.Add(sokuryo)

        Dim xml As New XmlDocument
        xml.Load(survfile)

        '部分ノード取り出し
        Dim kihon As XmlNodeList = xml.GetElementsByTagName("基礎情報")
        ' GetElementsByTagName searches the whole document, so an element of the given name at any
        ' depth is counted. Below, only Item(0) of kihon and sonota is read, while every basho
        ' entry gets its own block.
        Dim basho As XmlNodeList = xml.GetElementsByTagName("場所情報")
        Dim sokryo As XmlNodeList = xml.GetElementsByTagName("測量情報")
        Dim sonota As XmlNodeList = xml.GetElementsByTagName("その他")
        Dim i As Integer

        '「電子納品要領（案）pdf１０９ページ」取り扱いのDTDバージョンかどうか
        If xml.DocumentElement.Attributes("DTD_version").Value = "03" Then h20_sur = True

        '測量情報を分け,ボタンを配置し、何からダウンロードするか選ばせる
        sentak_s = New FlowLayoutPanel
        ' All category buttons are placed in this one container, and RadioButtons that share a
        ' container uncheck each other, so only one option is selected at a time. AutoSize lets
        ' the strip grow with the number of buttons.
        With sentak_s
            .Dock = DockStyle.Fill
            .BackColor = Color.LightYellow
            .BorderStyle = BorderStyle.FixedSingle
            .Margin = New Padding(5, 5, 5, 5)
            .Padding = New Padding(2, 3, 2, 3)
            .AutoSize = True
        End With
        Me.TableLayoutPanel5.Controls.Add(sentak_s)

        ' The eight category panels are built identically: hidden, scrollable and with no columns.
        ' They are created and added before the category checks below, so each already exists when
        ' its matching routine such as kiten is called. A panel whose category is not found stays
        ' hidden and receives nothing from this method.
        kiten_p = New TableLayoutPanel
        With kiten_p
            .Dock = DockStyle.Fill
            .ColumnCount = 0
            .CellBorderStyle = TableLayoutPanelCellBorderStyle.None
            .AutoScroll = True
            .Padding = New Padding(10, 10, 10, 5)
            .Visible = False
        End With
        Me.TableLayoutPanel5.Controls.Add(kiten_p)

        suijyun_p = New TableLayoutPanel
        With suijyun_p
            .Dock = DockStyle.Fill
            .ColumnCount = 0
            .CellBorderStyle = TableLayoutPanelCellBorderStyle.None
            .AutoScroll = True
            .Padding = New Padding(10, 10, 10, 5)
            .Visible = False
        End With
        Me.TableLayoutPanel5.Controls.Add(suijyun_p)

        chikei_p = New TableLayoutPanel
        With chikei_p
            .Dock = DockStyle.Fill
            .ColumnCount = 0
            .CellBorderStyle = TableLayoutPanelCellBorderStyle.None
            .AutoScroll = True
            .Padding = New Padding(10, 10, 10, 5)
            .Visible = False
        End With
        Me.TableLayoutPanel5.Controls.Add(chikei_p)

        rosen_p = New TableLayoutPanel
        With rosen_p
            .Dock = DockStyle.Fill
            .ColumnCount = 0
            .CellBorderStyle = TableLayoutPanelCellBorderStyle.None
            .AutoScroll = True
            .Padding = New Padding(10, 10, 10, 5)
            .Visible = False
        End With
        Me.TableLayoutPanel5.Controls.Add(rosen_p)

        kasen_p = New TableLayoutPanel
        With kasen_p
            .Dock = DockStyle.Fill
            .ColumnCount = 0
            .CellBorderStyle = TableLayoutPanelCellBorderStyle.None
            .AutoScroll = True
            .Padding = New Padding(10, 10, 10, 5)
            .Visible = False
        End With
        Me.TableLayoutPanel5.Controls.Add(kasen_p)

        youchi_p = New TableLayoutPanel
        With youchi_p
            .Dock = DockStyle.Fill
            .ColumnCount = 0
            .CellBorderStyle = TableLayoutPanelCellBorderStyle.None
            .AutoScroll = True
            .Padding = New Padding(10, 10, 10, 5)
            .Visible = False
        End With
        Me.TableLayoutPanel5.Controls.Add(youchi_p)

        oyo_p = New TableLayoutPanel
        With oyo_p
            .Dock = DockStyle.Fill
            .ColumnCount = 0
            .CellBorderStyle = TableLayoutPanelCellBorderStyle.None
            .AutoScroll = True
            .Padding = New Padding(10, 10, 10, 5)
            .Visible = False
        End With
        Me.TableLayoutPanel5.Controls.Add(oyo_p)

        doc_p = New TableLayoutPanel
        With doc_p
            .Dock = DockStyle.Fill
            .ColumnCount = 0
            .CellBorderStyle = TableLayoutPanelCellBorderStyle.None
            .AutoScroll = True
            .Padding = New Padding(10, 10, 10, 5)
            .Visible = False
        End With
        Me.TableLayoutPanel5.Controls.Add(doc_p)

        Dim skubun As RadioButton
        ' The first button starts checked. This matches kihon_p, which is the one panel added
        ' visible, so the general information is what shows first. Appearance.Button draws each
        ' option as a toggle button instead of a round mark.
        skubun1 = New RadioButton
        With skubun1
            .Text = "測量情報"
            .Checked = True
            .Appearance = Appearance.Button
            .BackColor = Color.LightYellow
            .Size = New Size(70, 25)
            .Margin = New Padding(7, 5, 7, 5)
            .TextAlign = ContentAlignment.MiddleCenter
        End With
        sentak_s.Controls.Add(skubun1)
        ' Without any 基礎情報 element, no category button is created and the strip holds only the
        ' first button.
        If kihon.Count <> 0 Then
            '基準点測量成果格納用フォルダ名でエレメントを取り出す
            If kihon.Item(0).SelectNodes("基準点測量成果格納用フォルダ名").Count <> 0 Then
                ' The element text must equal the folder name exactly. Any other text, including
                ' different case or surrounding spaces, skips the category even if the folder
                ' exists.
                If kihon.Item(0).Item("基準点測量成果格納用フォルダ名").InnerText = "KITEN" Then
                    Dim kitfile As String
                    ' Dir returns the file name when openfile exists. An index opened under the
                    ' name SURVEY.XML means the category folders are looked for directly under
                    ' root; any other name, or an empty result, puts them under root\SURVEY.
                    ' Example: with SURVEY.XML the path is root\KITEN\SURV_KTN.XML, otherwise
                    ' root\SURVEY\KITEN\SURV_KTN.XML.
                    If Dir(openfile, FileAttribute.Normal) = "SURVEY.XML" Then
                        kitfile = root & "\KITEN\SURV_KTN.XML"
                    Else
                        kitfile = root & "\SURVEY\KITEN\SURV_KTN.XML"
                    End If
                    ' The button and the routine call both depend on the file existing. A folder
                    ' named in the index but missing on disk therefore produces no button and no
                    ' call.
                    If File.Exists(kitfile) = True Then
                        skubun2 = New RadioButton
                        ' skubun is a local alias so every category uses the same With block. The
                        ' field (skubun2 here) keeps the reference once this method ends.
                        skubun = skubun2
                        With skubun
                            .Text = "基準点"
                            .Appearance = Appearance.Button
                            .BackColor = Color.AliceBlue
                            .Size = New Size(50, 25)
                            .Margin = New Padding(7, 5, 7, 5)
                            .TextAlign = ContentAlignment.MiddleCenter
                        End With
                        sentak_s.Controls.Add(skubun)
                        ' Called only after the button is in sentak_s and after kiten_p was added
                        ' above.
                        Call kiten()
                    End If
                End If
            End If

            ' Follows the 基準点 pattern, with the SUIJUN folder, SURV_SJN.XML, skubun3 and suijyun.
            If kihon.Item(0).SelectNodes("水準測量成果格納用フォルダ名").Count <> 0 Then
                If kihon.Item(0).Item("水準測量成果格納用フォルダ名").InnerText = "SUIJUN" Then
                    Dim suijfile As String
                    If Dir(openfile, FileAttribute.Normal) = "SURVEY.XML" Then
                        suijfile = root & "\SUIJUN\SURV_SJN.XML"
                    Else
                        suijfile = root & "\SURVEY\SUIJUN\SURV_SJN.XML"
                    End If
                    If File.Exists(suijfile) = True Then
                        skubun3 = New RadioButton
                        skubun = skubun3
                        With skubun
                            .Text = "水準"
                            .Appearance = Appearance.Button
                            .BackColor = Color.AliceBlue
                            .Size = New Size(50, 25)
                            .Margin = New Padding(7, 5, 7, 5)
                            .TextAlign = ContentAlignment.MiddleCenter
                        End With
                        sentak_s.Controls.Add(skubun)
                        Call suijyun()
                    End If
                End If
            End If

            ' h20_sur selects which element names the 地形 folder: 地形測量及び写真測量成果格納用フォルダ名 when set,
            ' 地形測量成果格納用フォルダ名 otherwise. Both branches then test the same CHIKEI path and fill
            ' skubun4.
            If h20_sur = True Then
                If kihon.Item(0).SelectNodes("地形測量及び写真測量成果格納用フォルダ名").Count <> 0 Then
                    If kihon.Item(0).Item("地形測量及び写真測量成果格納用フォルダ名").InnerText = "CHIKEI" Then
                        Dim chifile As String
                        If Dir(openfile, FileAttribute.Normal) = "SURVEY.XML" Then
                            chifile = root & "\CHIKEI\SURV_CHI.XML"
                        Else
                            chifile = root & "\SURVEY\CHIKEI\SURV_CHI.XML"
                        End If
                        If File.Exists(chifile) = True Then
                            skubun4 = New RadioButton
                            skubun = skubun4
                            With skubun
                                .Text = "地形"
                                .Appearance = Appearance.Button
                                .BackColor = Color.AliceBlue
                                .Size = New Size(50, 25)
                                .Margin = New Padding(7, 5, 7, 5)
                                .TextAlign = ContentAlignment.MiddleCenter
                            End With
                            sentak_s.Controls.Add(skubun)
                            Call chikei()
                        End If
                    End If
                End If
            Else
                If kihon.Item(0).SelectNodes("地形測量成果格納用フォルダ名").Count <> 0 Then
                    If kihon.Item(0).Item("地形測量成果格納用フォルダ名").InnerText = "CHIKEI" Then
                        Dim chifile As String
                        If Dir(openfile, FileAttribute.Normal) = "SURVEY.XML" Then
                            chifile = root & "\CHIKEI\SURV_CHI.XML"
                        Else
                            chifile = root & "\SURVEY\CHIKEI\SURV_CHI.XML"
                        End If
                        If File.Exists(chifile) = True Then
                            skubun4 = New RadioButton
                            skubun = skubun4
                            With skubun
                                .Text = "地形"
                                .Appearance = Appearance.Button
                                .BackColor = Color.AliceBlue
                                .Size = New Size(50, 25)
                                .Margin = New Padding(7, 5, 7, 5)
                                .TextAlign = ContentAlignment.MiddleCenter
                            End With
                            sentak_s.Controls.Add(skubun)
                            Call chikei()
                        End If
                    End If
                End If
            End If

            ' 路線, 河川 and 用地 follow the 基準点 pattern with the ROSEN, KASEN and YOUCHI folders and
            ' their own SURV_ files; none of the three depends on h20_sur.
            If kihon.Item(0).SelectNodes("路線測量成果格納用フォルダ名").Count <> 0 Then
                If kihon.Item(0).Item("路線測量成果格納用フォルダ名").InnerText = "ROSEN" Then
                    Dim rosenfile As String
                    If Dir(openfile, FileAttribute.Normal) = "SURVEY.XML" Then
                        rosenfile = root & "\ROSEN\SURV_RSN.XML"
                    Else
                        rosenfile = root & "\SURVEY\ROSEN\SURV_RSN.XML"
                    End If
                    If File.Exists(rosenfile) = True Then
                        skubun5 = New RadioButton
                        skubun = skubun5
                        With skubun
                            .Text = "路線"
                            .Appearance = Appearance.Button
                            .BackColor = Color.AliceBlue
                            .Size = New Size(50, 25)
                            .Margin = New Padding(7, 5, 7, 5)
                            .TextAlign = ContentAlignment.MiddleCenter
                        End With
                        sentak_s.Controls.Add(skubun)
                        Call rosen()
                    End If
                End If
            End If

            If kihon.Item(0).SelectNodes("河川測量成果格納用フォルダ名").Count <> 0 Then
                If kihon.Item(0).Item("河川測量成果格納用フォルダ名").InnerText = "KASEN" Then
                    Dim kasenfile As String
                    If Dir(openfile, FileAttribute.Normal) = "SURVEY.XML" Then
                        kasenfile = root & "\KASEN\SURV_KSN.XML"
                    Else
                        kasenfile = root & "\SURVEY\KASEN\SURV_KSN.XML"
                    End If
                    If File.Exists(kasenfile) = True Then
                        skubun6 = New RadioButton
                        skubun = skubun6
                        With skubun
                            .Text = "河川"
                            .Appearance = Appearance.Button
                            .BackColor = Color.AliceBlue
                            .Size = New Size(50, 25)
                            .Margin = New Padding(7, 5, 7, 5)
                            .TextAlign = ContentAlignment.MiddleCenter
                        End With
                        sentak_s.Controls.Add(skubun)
                        Call kasen()
                    End If
                End If
            End If

            If kihon.Item(0).SelectNodes("用地測量成果格納用フォルダ名").Count <> 0 Then
                If kihon.Item(0).Item("用地測量成果格納用フォルダ名").InnerText = "YOUCHI" Then
                    Dim youchifile As String
                    If Dir(openfile, FileAttribute.Normal) = "SURVEY.XML" Then
                        youchifile = root & "\YOUCHI\SURV_YCH.XML"
                    Else
                        youchifile = root & "\SURVEY\YOUCHI\SURV_YCH.XML"
                    End If
                    If File.Exists(youchifile) = True Then
                        skubun7 = New RadioButton
                        skubun = skubun7
                        With skubun
                            .Text = "用地"
                            .Appearance = Appearance.Button
                            .BackColor = Color.AliceBlue
                            .Size = New Size(50, 25)
                            .Margin = New Padding(7, 5, 7, 5)
                            .TextAlign = ContentAlignment.MiddleCenter
                        End With
                        sentak_s.Controls.Add(skubun)
                        Call youchi()
                    End If
                End If
            End If

            ' The 応用 category is checked only when h20_sur is set. Its button, skubun9, is added
            ' before the ドキュ button (skubun8), so it appears first in the strip despite its higher
            ' field number.
            If h20_sur = True Then
                If kihon.Item(0).SelectNodes("その他の応用測量成果格納用フォルダ名").Count <> 0 Then
                    If kihon.Item(0).Item("その他の応用測量成果格納用フォルダ名").InnerText = "OTHRSOYO" Then
                        Dim ouyoufile As String
                        If Dir(openfile, FileAttribute.Normal) = "SURVEY.XML" Then
                            ouyoufile = root & "\OTHRSOYO\SURV_OYO.XML"
                        Else
                            ouyoufile = root & "\SURVEY\OTHRSOYO\SURV_OYO.XML"
                        End If
                        If File.Exists(ouyoufile) = True Then
                            skubun9 = New RadioButton
                            skubun = skubun9
                            With skubun
                                .Text = "応用"
                                .Appearance = Appearance.Button
                                .BackColor = Color.AliceBlue
                                .Size = New Size(50, 25)
                                .Margin = New Padding(7, 5, 7, 5)
                                .TextAlign = ContentAlignment.MiddleCenter
                            End With
                            sentak_s.Controls.Add(skubun)
                            Call ouyou()
                        End If
                    End If
                End If
            End If

            ' For ドキュ, h20_sur decides both the test and the routine. When set, SURV_DOC.XML must
            ' exist and doc2 is called; otherwise only the DOC folder must exist and doc is
            ' called.
            If kihon.Item(0).SelectNodes("ドキュメント格納用フォルダ名").Count <> 0 Then
                If kihon.Item(0).Item("ドキュメント格納用フォルダ名").InnerText = "DOC" Then
                    If h20_sur = True Then
                        Dim docfile As String
                        If Dir(openfile, FileAttribute.Normal) = "SURVEY.XML" Then
                            docfile = root & "\DOC\SURV_DOC.XML"
                        Else
                            docfile = root & "\SURVEY\DOC\SURV_DOC.XML"
                        End If
                        If File.Exists(docfile) = True Then
                            skubun8 = New RadioButton
                            skubun = skubun8
                            With skubun
                                .Text = "ドキュ"
                                .Appearance = Appearance.Button
                                .BackColor = Color.AliceBlue
                                .Size = New Size(50, 25)
                                .Margin = New Padding(7, 5, 7, 5)
                                .TextAlign = ContentAlignment.MiddleCenter
                            End With
                            sentak_s.Controls.Add(skubun)
                            Call doc2()
                        End If
                    Else
                        ' A directory is tested here, not a file, so a DOC folder with no files in
                        ' it still produces the button.
                        Dim docfile As String
                        If Dir(openfile, FileAttribute.Normal) = "SURVEY.XML" Then
                            docfile = root & "\DOC"
                        Else
                            docfile = root & "\SURVEY\DOC"
                        End If
                        If Directory.Exists(docfile) = True Then
                            skubun8 = New RadioButton
                            skubun = skubun8
                            With skubun
                                .Text = "ドキュ"
                                .Appearance = Appearance.Button
                                .BackColor = Color.AliceBlue
                                .Size = New Size(50, 25)
                                .Margin = New Padding(7, 5, 7, 5)
                                .TextAlign = ContentAlignment.MiddleCenter
                            End With
                            sentak_s.Controls.Add(skubun)
                            Call doc()
                        End If
                    End If
                End If
            End If
        End If

        '基礎情報/場所情報を表示
        kihon_p = New Panel()
        ' kihon_p is the only panel here not made hidden, and it holds the grid built below. Its
        ' AutoScroll handles a grid taller than the visible area.
        With kihon_p
            .Dock = DockStyle.Fill
            .AutoScroll = True
            .Padding = New Padding(10, 10, 10, 5)
        End With
        Me.TableLayoutPanel5.Controls.Add(kihon_p)

        Dim survdg As DataGridView
        ' Each label is split across two columns: its first character goes in narrow column 0 and
        ' the rest in column 1, while column 2 holds the value, fills the remaining width and
        ' wraps. Example: the 助言番号 row is added as (助, 言番号, value). Sub-rows under a group heading
        ' leave column 0 empty instead.
        survey = New DataGridView()
        With survey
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
            .Columns(0).DefaultCellStyle.BackColor = Color.LightCyan
            .Columns(0).DefaultCellStyle.SelectionBackColor = Color.LightCyan
            .Columns(0).DefaultCellStyle.SelectionForeColor = Color.Black
            ' At 13 pixels, column 0 fits only the single leading character, so the text in
            ' columns 0 and 1 reads as one label.
            .Columns(0).Width = 13
            .Columns(0).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft
            .Columns(1).DefaultCellStyle.BackColor = Color.LightCyan
            .Columns(1).DefaultCellStyle.SelectionBackColor = Color.LightCyan
            .Columns(1).DefaultCellStyle.SelectionForeColor = Color.Black
            .Columns(1).Width = 160
            .Columns(2).AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
            .Columns(2).DefaultCellStyle.WrapMode = DataGridViewTriState.True
            .Columns(2).DefaultCellStyle.SelectionBackColor = Color.White
            .Columns(2).DefaultCellStyle.SelectionForeColor = Color.Black
            .AutoSizeRowsMode = DataGridViewAutoSizeRowsMode.DisplayedCells
            ' Clipboard copies leave out header text, which matches the hidden column headers.
            .ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
        End With
        ' survdg refers to this same grid and is the argument passed to yellow, lightyellow and
        ' orenge after rows are added.
        survdg = survey
        With survey
            ' Row 0, the 基本情報 heading, is styled directly here. Later section headings go through
            ' yellow instead.
            .Rows.Add("基", "本情報", "")
            .Rows(0).DefaultCellStyle.BackColor = Color.Yellow
            .Rows(0).DefaultCellStyle.SelectionBackColor = Color.Yellow
            .Rows(0).DefaultCellStyle.SelectionForeColor = Color.Black
            .Rows(0).Height = 25
        End With

        ' With no 基礎情報 element, the section still shows two rows holding '-'.
        If kihon.Count = 0 Then
            With survey
                .Rows.Add("助", "言番号", "-")
                .Rows.Add("製", "品仕様書名または作業規程名", "-")
            End With
        Else
            ' A field's text is read only when SelectNodes finds the child; otherwise the row
            ' shows '-'. This keeps Item, which returns Nothing for a missing name, from being
            ' dereferenced.
            If kihon.Item(0).SelectNodes("助言番号").Count <> 0 Then
                survey.Rows.Add("助", "言番号", kihon.Item(0).Item("助言番号").InnerText)
            Else
                survey.Rows.Add("助", "言番号", "-")
            End If
            ' With h20_sur set, the section shows 作業規程名, a numbered row per 製品仕様書 and
            ' 第三者機関成果検定の有無. Otherwise it shows the single combined 製品仕様書名または作業規程名 field.
            If h20_sur = True Then
                If kihon.Item(0).SelectNodes("作業規程名").Count <> 0 Then
                    survey.Rows.Add("作", "業規程名", kihon.Item(0).Item("作業規程名").InnerText)
                Else
                    survey.Rows.Add("作", "業規程名", "-")
                End If
                '製品仕様書は複数あり
                If kihon.Item(0).SelectNodes("製品仕様書").Count <> 0 Then
                    ' In Visual Basic, & binds more loosely than +, so i + 1 is computed before
                    ' concatenation. Two 製品仕様書 elements give the labels 品仕様書名1 and 品仕様書名2. An
                    ' element lacking a 製品仕様書名 child keeps its number but shows '-'.
                    For i = 0 To kihon.Item(0).SelectNodes("製品仕様書").Count - 1
                        If kihon.Item(0).SelectNodes("製品仕様書").Item(i).SelectSingleNode("製品仕様書名") Is Nothing Then
                            survey.Rows.Add("製", "品仕様書名" & i + 1, "-")
                        Else
                            survey.Rows.Add("製", "品仕様書名" & i + 1 _
                                            , kihon.Item(0).SelectNodes("製品仕様書").Item(i). _
                                            SelectSingleNode("製品仕様書名").InnerText)
                        End If
                    Next
                Else
                    survey.Rows.Add("製", "品仕様書名", "-")
                End If
                If kihon.Item(0).SelectNodes("第三者機関成果検定の有無").Count <> 0 Then
                    ' Only the codes 0 and 1 are shown with a text meaning; any other value,
                    ' including empty text, is shown as it stands.
                    Select Case kihon.Item(0).Item("第三者機関成果検定の有無").InnerText
                        Case "0"
                            survey.Rows.Add("第", "三者機関成果検定の有無", "0:なし")
                        Case "1"
                            survey.Rows.Add("第", "三者機関成果検定の有無", "1:あり")
                        Case Else
                            survey.Rows.Add("第", "三者機関成果検定の有無", kihon.Item(0). _
                                            Item("第三者機関成果検定の有無").InnerText)
                    End Select
                Else
                    survey.Rows.Add("第", "三者機関成果検定の有無", "-")
                End If
            Else
                If kihon.Item(0).SelectNodes("製品仕様書名または作業規程名").Count <> 0 Then
                    survey.Rows.Add("製", "品仕様書名または作業規程名", kihon.Item(0). _
                                    Item("製品仕様書名または作業規程名").InnerText)
                Else
                    survey.Rows.Add("製", "品仕様書名または作業規程名", "-")
                End If
            End If
        End If

        ' With no 場所情報 element, one unnumbered block of '-' rows is shown. Otherwise each element
        ' gets its own block, numbered from 1 (所情報 1, 所情報 2, …).
        If basho.Count = 0 Then
            survey.Rows.Add("場", "所情報", "")
            ' Called right after the heading row is added, the same order used for every yellow,
            ' lightyellow and orenge call below.
            Call yellow(survdg)
            With survey
                .Rows.Add("測", "量区域番号", "-")
                .Rows.Add("測", "量区域名", "-")
            End With
        Else
            For i = 0 To basho.Count - 1
                survey.Rows.Add("場", "所情報 " & i + 1, "")
                Call yellow(survdg)
                If basho.Item(i).SelectNodes("測量区域番号").Count <> 0 Then
                    survey.Rows.Add("測", "量区域番号", basho.Item(i).Item("測量区域番号").InnerText)
                Else
                    survey.Rows.Add("測", "量区域番号", "-")
                End If
                If basho.Item(i).SelectNodes("測量区域名").Count <> 0 Then
                    survey.Rows.Add("測", "量区域名", basho.Item(i).Item("測量区域名").InnerText)
                Else
                    survey.Rows.Add("測", "量区域名", "-")
                End If

                ' An entry without a 区域情報 child stops after its area number and name and skips
                ' both coordinate groups. When several 区域情報 children exist, only the first is
                ' read.
                If basho.Item(i).SelectNodes("区域情報").Count = 0 Then
                    Continue For
                End If
                '境界座標
                survey.Rows.Add("境", "界座標", "")
                Call lightyellow(survdg)
                '境界座標経度
                If basho.Item(i).SelectNodes("区域情報").Item(0).SelectNodes("西側境界座標経度"). _
                    Count <> 0 Then
                    ' Coordinate rows leave column 0 empty, and orenge follows in both branches,
                    ' so present and missing values get the same treatment.
                    survey.Rows.Add("", "西側境界座標経度", basho.Item(i).SelectNodes("区域情報"). _
                                    Item(0).SelectSingleNode("西側境界座標経度").InnerText)
                    Call orenge(survdg)
                Else
                    survey.Rows.Add("", "西側境界座標経度", "-")
                    Call orenge(survdg)
                End If
                If basho.Item(i).SelectNodes("区域情報").Item(0).SelectNodes("東側境界座標経度"). _
                    Count <> 0 Then
                    survey.Rows.Add("", "東側境界座標経度", basho.Item(i).SelectNodes("区域情報"). _
                                    Item(0).SelectSingleNode("東側境界座標経度").InnerText)
                    Call orenge(survdg)
                Else
                    survey.Rows.Add("", "東側境界座標経度", "-")
                    Call orenge(survdg)
                End If
                If basho.Item(i).SelectNodes("区域情報").Item(0).SelectNodes("北側境界座標緯度"). _
                    Count <> 0 Then
                    survey.Rows.Add("", "北側境界座標緯度", basho.Item(i).SelectNodes("区域情報"). _
                                    Item(0).SelectSingleNode("北側境界座標緯度").InnerText)
                    Call orenge(survdg)
                Else
                    survey.Rows.Add("", "北側境界座標緯度", "-")
                    Call orenge(survdg)
                End If
                If basho.Item(i).SelectNodes("区域情報").Item(0).SelectNodes("南側境界座標緯度"). _
                    Count <> 0 Then
                    survey.Rows.Add("", "南側境界座標緯度", basho.Item(i).SelectNodes("区域情報"). _
                                    Item(0).SelectSingleNode("南側境界座標緯度").InnerText)
                    Call orenge(survdg)
                Else
                    survey.Rows.Add("", "南側境界座標緯度", "-")
                    Call orenge(survdg)
                End If


                ' This group heading is added whenever a 区域情報 exists, even if all five values
                ' below it are missing and show '-'.
                survey.Rows.Add("平", "面直角座標", "")
                Call lightyellow(survdg)

                If basho.Item(i).SelectNodes("区域情報").Item(0).SelectNodes("平面直角座標系"). _
                    Count <> 0 Then
                    survey.Rows.Add("", "平面直角座標系", basho.Item(i).SelectNodes("区域情報").Item(0). _
                                    SelectSingleNode("平面直角座標系").InnerText)
                    Call orenge(survdg)
                Else
                    survey.Rows.Add("", "平面直角座標系", "-")
                    Call orenge(survdg)
                End If

                '平面直角座標
                '西側境界平面直角座標
                If basho.Item(i).SelectNodes("区域情報").Item(0).SelectNodes("西側境界平面直角座標"). _
                    Count <> 0 Then
                    survey.Rows.Add("", "西側境界平面直角座標", basho.Item(i).SelectNodes("区域情報"). _
                                    Item(0).SelectSingleNode("西側境界平面直角座標").InnerText)
                    Call orenge(survdg)
                Else
                    survey.Rows.Add("", "西側境界平面直角座標", "-")
                    Call orenge(survdg)
                End If
                '東側境界平面直角座標
                If basho.Item(i).SelectNodes("区域情報").Item(0).SelectNodes("東側境界平面直角座標"). _
                    Count <> 0 Then
                    survey.Rows.Add("", "東側境界平面直角座標", basho.Item(i).SelectNodes("区域情報"). _
                                    Item(0).SelectSingleNode("東側境界平面直角座標").InnerText)
                    Call orenge(survdg)
                Else
                    survey.Rows.Add("", "東側境界平面直角座標", "-")
                    Call orenge(survdg)
                End If
                '北側境界平面直角座標
                If basho.Item(i).SelectNodes("区域情報").Item(0).SelectNodes("北側境界平面直角座標"). _
                    Count <> 0 Then
                    survey.Rows.Add("", "北側境界平面直角座標", basho.Item(i).SelectNodes("区域情報"). _
                                    Item(0).SelectSingleNode("北側境界平面直角座標").InnerText)
                    Call orenge(survdg)
                Else
                    survey.Rows.Add("", "北側境界平面直角座標", "-")
                    Call orenge(survdg)
                End If
                '南側境界平面直角座標
                If basho.Item(i).SelectNodes("区域情報").Item(0).SelectNodes("南側境界平面直角座標"). _
                    Count <> 0 Then
                    survey.Rows.Add("", "南側境界平面直角座標", basho.Item(i).SelectNodes("区域情報"). _
                                    Item(0).SelectSingleNode("南側境界平面直角座標").InnerText)
                    Call orenge(survdg)
                Else
                    survey.Rows.Add("", "南側境界平面直角座標", "-")
                    Call orenge(survdg)
                End If
            Next
        End If


        'その他は複数ある
        If sonota.Count = 0 Then
        Else
            ' Only the first その他 element is read, and no その他 at all adds no section. Each 予備 child
            ' becomes its own row labelled 予備 without a number, with one '-' row when there are
            ' none.
            survey.Rows.Add("そ", "の他", "")
            Call yellow(survdg)
            If sonota.Item(0).SelectNodes("受注者説明文").Count <> 0 Then
                survey.Rows.Add("受", "注者説明文", sonota.Item(0).SelectSingleNode("受注者説明文").InnerText)
            Else
                survey.Rows.Add("受", "注者説明文", "-")
            End If
            If sonota.Item(0).SelectNodes("予備").Count <> 0 Then
                For i = 0 To sonota.Item(0).SelectNodes("予備").Count - 1
                    survey.Rows.Add("予", "備", sonota.Item(0).SelectNodes("予備").Item(i).InnerText)
                Next
            Else
                survey.Rows.Add("予", "備", "-")
            End If
        End If

        ' The height is set to 23 pixels per row while the current width is kept. Example: 12 rows
        ' give a height of 276.
        Dim i5, j5 As Integer
        i5 = survey.RowCount
        j5 = survey.Width
        With survey
            .Size = New Size(j5, i5 * 23)
        End With
        ' row_c1 keeps the final row count after this method returns.
        row_c1 = survey.RowCount

        kihon_p.Controls.Add(survey)
        ' Selecting kihon_p after the grid is in place makes it the active control once the screen
        ' is built.
        kihon_p.Select()

        ' Button2 is shown only at the end, after every section has been added.
        Button2.Visible = True

        ' tlp5 and actcon both receive the path of the file just displayed.
        tlp5 = survfile
        actcon = tlp5

    End Sub


#End Region




End Class
