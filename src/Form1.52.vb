' Reads the construction-management XML named by openfile and builds the form's summary from it: a
' title label, plus a three-column DataGridView with one row per field of the 工事件名等, 場所情報, 施設情報,
' 発注者情報 and 請負者情報 sections and of every 予備 and ソフトメーカー用TAG element. Any field missing from the XML
' is shown as "-". Some code values are turned into "code ： name" text through the shared fields
' beforcode, codefile and aftercode and the codechenge routine. From the first 境界座標情報 block it
' also computes a midpoint longitude and latitude into keido and ido, and decides whether Button3
' is shown. Finally the folder names in 基礎情報 choose which sub-index loaders run, each under the
' directory of openfile.
Imports System.IO
Imports System.Xml
Partial Public Class Form1
    Inherits System.Windows.Forms.Form

   ''' <summary>
   ''' Needs openfile to hold the XML path and FolderName to hold the folder that contains the CODE
   ''' lookup CSVs. The method only adds controls to TableLayoutPanel2 and never removes any, so
   ''' each call appends another label and grid after whatever is already there.
   ''' </summary>
   Private Sub indmcload()
        ' Every runtime error is swallowed here and execution goes on with the next statement.
        ' Examples are a document with no 基礎情報, which leaves sjhnk(0) as Nothing, or a coordinate
        ' string that cannot be parsed. In those cases the method still returns normally, but the
        ' grid or the computed values may be only partly filled.
        On Error Resume Next

        Dim hnkmain As New XmlDocument
        ' hnkmain starts empty, and LoadTelling is the only call given it. Everything below reads
        ' hnkmain alone, so this call must come first. The message text and the 工事情報 name are
        ' passed through as they stand.
        LoadTelling(hnkmain, openfile, "工事管理ファイルを読み込めません。", "工事情報")

        ' GetElementsByTagName searches the whole document at any depth. For the single sections,
        ' only index 0 of each list is ever read, so any later duplicates are ignored. The 予備 and
        ' ソフトメーカー用TAG lists, by contrast, are read in full.
        Dim sjhnk As XmlNodeList = hnkmain.GetElementsByTagName("基礎情報")

        '平成20年度要領版
        Dim tdfk As XmlNodeList = hnkmain.GetElementsByTagName("工事件名等")
        Dim ldpth As XmlNodeList = hnkmain.GetElementsByTagName("場所情報")
        Dim sstjh As XmlNodeList = hnkmain.GetElementsByTagName("施設情報")
        Dim hcshjh As XmlNodeList = hnkmain.GetElementsByTagName("発注者情報")
        Dim ukjsjh As XmlNodeList = hnkmain.GetElementsByTagName("請負者情報")
        Dim yptk As XmlNodeList = hnkmain.GetElementsByTagName("予備")
        Dim trth As XmlNodeList = hnkmain.GetElementsByTagName("ソフトメーカー用TAG")

        ' SelectNodes with a bare name matches only direct child elements. The Count test guards
        ' Item, which returns Nothing when that child is absent. The same check-then-read pattern
        ' is used for every field in this method.
        If tdfk(0).SelectNodes("工事名称").Count <> 0 Then
            TextBox1.Text = tdfk(0).Item("工事名称").InnerText
        End If

        '電子媒体番号／枚数の設定
        Dim mdnbfg As String

        ' The media number and the media total are read separately, and each falls back to an
        ' empty string when its element is missing.
        If sjhnk(0).SelectNodes("メディア番号").Count <> 0 Then
            mdnbfg = sjhnk(0).Item("メディア番号").InnerText             '基礎情報の媒体番号を設定
        Else
            mdnbfg = ""
        End If
        Dim mdms As String
        If sjhnk(0).SelectNodes("メディア総枚数").Count <> 0 Then
            mdms = sjhnk(0).Item("メディア総枚数").InnerText         '電子媒体枚数を設定
        Else
            mdms = ""
        End If
        ' TextBox2 is written only when both parts are non-empty, for example 1 and 3 give "1/3".
        ' If either part is missing or empty, TextBox2 keeps its previous text instead of being
        ' cleared.
        If mdnbfg = "" Or mdms = "" Then
        Else
            TextBox2.Text = mdnbfg & "/" & mdms
        End If
        ' conname is a form-level field that is replaced with a new Label on every call. It starts
        ' as the bare 工事名称 prefix and gains the name only when the 工事名称 element exists.
        conname = New Label()
        With conname
            .Size = New Size(480, 100)
            .Text = "工事名称："
            .Font = New Font(15, 15)
            .Dock = DockStyle.Fill
            .TextAlign = ContentAlignment.MiddleCenter
        End With
        If tdfk(0).SelectNodes("工事名称").Count <> 0 Then
            conname.Text = "工事名称：" & tdfk(0).Item("工事名称").InnerText
        Else
            conname.Text = "工事名称："
        End If

        ' The label goes into TableLayoutPanel2 before the grid, which is added near the end. That
        ' order decides which cell each control takes.
        TableLayoutPanel2.Controls.Add(conname)
        ' Each field label is split across the grid's first two columns, so 発注年度 becomes "発" and
        ' "注年度", and the value goes in the third column. Child rows leave the first column empty
        ' so they sit under their group header. The narrow first column and the fill-and-wrap
        ' third column depend on this three-column layout.
        hyoukouji = New DataGridView                '表用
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
            .CurrentCell = Nothing              '行選択

            .Margin = New System.Windows.Forms.Padding(30, 20, 50, 10)

            ' The first two columns keep a light cyan background even when selected, and the
            ' selection colors of the third column are fixed. As a result, selecting a cell does
            ' not visibly change how the table looks.
            .Columns(0).DefaultCellStyle.BackColor = Color.LightCyan
            .Columns(0).DefaultCellStyle.SelectionBackColor = Color.LightCyan
            .Columns(0).DefaultCellStyle.SelectionForeColor = Color.Black
            .Columns(0).Width = 13
            .Columns(0).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft
            .Columns(1).DefaultCellStyle.BackColor = Color.LightCyan
            .Columns(1).DefaultCellStyle.SelectionBackColor = Color.LightCyan
            .Columns(1).DefaultCellStyle.SelectionForeColor = Color.Black
            .Columns(1).Width = 200
            .Columns(2).AutoSizeMode = Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
            .Columns(2).DefaultCellStyle.WrapMode = Windows.Forms.DataGridViewTriState.True
            .Columns(2).DefaultCellStyle.SelectionBackColor = Color.White
            .Columns(2).DefaultCellStyle.SelectionForeColor = Color.Black
            .AutoSizeRowsMode = DataGridViewAutoSizeRowsMode.DisplayedCells
            ' Copying cells to the clipboard leaves out header text, so pasted data contains only
            ' label and value cells.
            .ClipboardCopyMode = Windows.Forms.DataGridViewClipboardCopyMode.EnableWithoutHeaderText      'クリップボード機能
        End With
        ' dtgd is the same grid object as hyoukouji. It is passed to the helpers orenge,
        ' lightyellow, yellow and SeaShell, each of which is called straight after the Rows.Add it
        ' follows.
        Dim dtgd As DataGridView = hyoukouji

        With hyoukouji
            ' Row 0 is the 工事件名等 section header. Its colors and height are set directly here,
            ' while the later section headers are passed to yellow(dtgd) instead.
            .Rows.Add("工", "事件名等", "")
            .Rows(0).DefaultCellStyle.BackColor = Color.Yellow
            .Rows(0).DefaultCellStyle.SelectionBackColor = Color.Yellow
            .Rows(0).DefaultCellStyle.SelectionForeColor = Color.Black
            .Rows(0).Height = 25
        End With

        ' With no 工事件名等 element, the same field rows are written with "-" values. This keeps the
        ' table's shape the same whatever the file contains.
        If tdfk.Count = 0 Then
            With hyoukouji
                .Rows.Add("発", "注年度", "-")
                .Rows.Add("工", "事番号", "-")
                .Rows.Add("工", "事名称", "-")
                .Rows.Add("施", "工金額", "-")
                .Rows.Add("工", "事実績システムバージョン番号", "-")
                .Rows.Add("工", "事分野", "-")
                .Rows.Add("工", "事業種", "-")
                .Rows.Add("工", "種-工法型式", "")
                .Rows.Add("", "工種", "-")
                orenge(dtgd)
                .Rows.Add("", "工法型式", "-")
                orenge(dtgd)
                .Rows.Add("住", "所情報", "")
                .Rows.Add("", "住所コード", "-")
                orenge(dtgd)
                .Rows.Add("", "住所", "-")
                orenge(dtgd)
                .Rows.Add("工", "期開始日", "-")
                .Rows.Add("工", "期終了日", "-")
                .Rows.Add("工", "事内容", "-")
            End With

        Else
            ' Only the first 工事件名等 element is read. An element that exists but is empty shows as a
            ' blank cell, not "-", because only a missing element selects the "-" branch.
            If tdfk(0).SelectNodes("発注年度").Count <> 0 Then
                hyoukouji.Rows.Add("発", "注年度", tdfk(0)("発注年度").InnerText)
            Else
                hyoukouji.Rows.Add("発", "注年度", "-")
            End If

            If tdfk(0).SelectNodes("工事番号").Count <> 0 Then
                hyoukouji.Rows.Add("工", "事番号", tdfk(0)("工事番号").InnerText)
            Else
                hyoukouji.Rows.Add("工", "事番号", "-")
            End If

            If tdfk(0).SelectNodes("工事名称").Count <> 0 Then
                hyoukouji.Rows.Add("工", "事名称", tdfk(0)("工事名称").InnerText)
            Else
                hyoukouji.Rows.Add("工", "事名称", "-")
            End If

            If tdfk(0).SelectNodes("施工金額").Count <> 0 Then
                hyoukouji.Rows.Add("施", "工金額", tdfk(0)("施工金額").InnerText)
            Else
                hyoukouji.Rows.Add("施", "工金額", "-")
            End If

            If tdfk(0).SelectNodes("工事実績システムバージョン番号").Count <> 0 Then
                hyoukouji.Rows.Add("工", "事実績システムバージョン番号", tdfk(0)("工事実績システムバージョン番号").InnerText)
            Else
                hyoukouji.Rows.Add("工", "事実績システムバージョン番号", "-")
            End If

            If tdfk(0).SelectNodes("工事分野").Count <> 0 Then
                hyoukouji.Rows.Add("工", "事分野", tdfk(0)("工事分野").InnerText)
            Else
                hyoukouji.Rows.Add("工", "事分野", "-")
            End If

            If tdfk(0).SelectNodes("工事業種").Count <> 0 Then
                hyoukouji.Rows.Add("工", "事業種", tdfk(0)("工事業種").InnerText)
            Else
                hyoukouji.Rows.Add("工", "事業種", "-")
            End If

            ' 工種-工法型式 may occur several times. Each occurrence gets its own header row plus a 工種
            ' row and a 工法型式 row, so two occurrences give six rows. A missing child inside one
            ' occurrence gives "-" only for that row.
            If tdfk(0).SelectNodes("工種-工法型式").Count = 0 Then
                With hyoukouji
                    .Rows.Add("工", "種-工法型式", "")
                    lightyellow(dtgd)
                    .Rows.Add("", "工種", "-")
                    .Rows.Add("", "工法型式", "-")
                End With
            Else
                ' The loop bound is worked out once from the current 工種-工法型式 count. Each pass then
                ' re-selects the list and indexes it with k.
                For k = 0 To tdfk(0).SelectNodes("工種-工法型式").Count - 1
                    hyoukouji.Rows.Add("工", "種-工法型式", "")
                    lightyellow(dtgd)
                    If tdfk(0).SelectNodes("工種-工法型式").Item(k).SelectNodes("工種").Count <> 0 Then
                        hyoukouji.Rows.Add("", "工種", tdfk(0).SelectNodes("工種-工法型式").Item(k).SelectSingleNode("工種").InnerText)
                    Else
                        hyoukouji.Rows.Add("", "工種", "-")
                    End If
                    orenge(dtgd)
                    If tdfk(0).SelectNodes("工種-工法型式").Item(k).SelectNodes("工法型式").Count <> 0 Then
                        hyoukouji.Rows.Add("", "工法型式", tdfk(0).SelectNodes("工種-工法型式").Item(k).SelectSingleNode("工法型式").InnerText)
                    Else
                        hyoukouji.Rows.Add("", "工法型式", "-")
                    End If
                    orenge(dtgd)
                Next
            End If

            ' 住所情報 repeats in the same way. Inside each occurrence, every 住所コード and every 住所 child
            ' gets its own row, so one 住所情報 holding two 住所 elements yields two 住所 rows.
            If tdfk(0).SelectNodes("住所情報").Count = 0 Then
                With hyoukouji
                    .Rows.Add("住", "所情報", "")
                    lightyellow(dtgd)
                    .Rows.Add("", "住所コード", "-")
                    .Rows.Add("", "住所", "-")
                End With
            Else
                For k = 0 To tdfk(0).SelectNodes("住所情報").Count - 1
                    hyoukouji.Rows.Add("住", "所情報", "")
                    lightyellow(dtgd)
                    If tdfk(0).SelectNodes("住所情報").Item(k).SelectNodes("住所コード").Count <> 0 Then
                        For l = 0 To tdfk(0).SelectNodes("住所情報").Item(k).SelectNodes("住所コード").Count - 1
                            ' The code lookup works entirely through shared fields: beforcode and
                            ' codefile are set before codechenge() is called, and aftercode is
                            ' read afterwards. The assignments must therefore stay ahead of the
                            ' call.
                            beforcode = tdfk(0).SelectNodes("住所情報").Item(k).SelectNodes("住所コード").Item(l).InnerText
                            ' An empty code skips the CSV lookup, and its row shows the empty text
                            ' unchanged.
                            If beforcode = "" Then
                                hyoukouji.Rows.Add("", "住所コード", tdfk(0).SelectNodes("住所情報").Item(k).SelectNodes("住所コード").Item(l).InnerText)
                            Else
                                ' Address codes are looked up in INDE_ADD.CSV under FolderName's
                                ' CODE folder. The other lookups in this method use INDE_GEN,
                                ' INDE_JYO and INDE_HAC.
                                codefile = FolderName & "\CODE\INDE_ADD.CSV"
                                codechenge()
                                ' When aftercode is Nothing after the call, the raw code is shown.
                                ' Otherwise a code X with name Y is shown as "X ： Y".
                                If aftercode Is Nothing Then
                                    hyoukouji.Rows.Add("", "住所コード", tdfk(0).SelectNodes("住所情報").Item(k).SelectNodes("住所コード").Item(l).InnerText)
                                    orenge(dtgd)
                                Else
                                    hyoukouji.Rows.Add("", "住所コード", beforcode & " ： " & aftercode)
                                    orenge(dtgd)
                                    ' After a match, both fields are cleared to an empty string,
                                    ' not to Nothing. The Is Nothing test on the next lookup
                                    ' therefore depends on codechenge itself assigning aftercode
                                    ' when nothing matches.
                                    beforcode = ""
                                    aftercode = ""
                                End If
                            End If
                        Next
                    Else
                        ' With no 住所コード child, a single "-" row stands in, and the 住所 rows follow
                        ' as usual.
                        hyoukouji.Rows.Add("", "住所コード", "-")
                        orenge(dtgd)
                    End If

                    If tdfk(0).SelectNodes("住所情報").Item(k).SelectNodes("住所").Count <> 0 Then
                        For l = 0 To tdfk(0).SelectNodes("住所情報").Item(k).SelectNodes("住所").Count - 1
                            hyoukouji.Rows.Add("", "住所", tdfk(0).SelectNodes("住所情報").Item(k).SelectNodes("住所").Item(l).InnerText)
                            orenge(dtgd)
                        Next
                    Else
                        hyoukouji.Rows.Add("", "住所", "-")
                        orenge(dtgd)
                    End If
                Next
            End If


            ' The start and end dates are shown exactly as stored in the XML, without parsing or
            ' reformatting.
            If tdfk(0).SelectNodes("工期開始日").Count <> 0 Then
                hyoukouji.Rows.Add("工", "期開始日", tdfk(0)("工期開始日").InnerText)
            Else
                hyoukouji.Rows.Add("工", "期開始日", "-")
            End If

            If tdfk(0).SelectNodes("工期終了日").Count <> 0 Then
                hyoukouji.Rows.Add("工", "期終了日", tdfk(0)("工期終了日").InnerText)
            Else
                hyoukouji.Rows.Add("工", "期終了日", "-")
            End If

            If tdfk(0).SelectNodes("工事内容").Count <> 0 Then
                hyoukouji.Rows.Add("工", "事内容", tdfk(0)("工事内容").InnerText)
            Else
                hyoukouji.Rows.Add("工", "事内容", "-")
            End If

        End If

        ' From here on, each section begins with a header row passed to yellow(dtgd), and it is
        ' written whether or not the section exists in the file.
        hyoukouji.Rows.Add("場", "所情報", "")
        yellow(dtgd)
        ' With no 場所情報 at all, placeholder rows for the geodetic system, the boundary, the route
        ' fields, the survey points and the distance markers keep the layout fixed.
        If ldpth.Count = 0 Then
            hyoukouji.Rows.Add("測", "地系", "-")
            hyoukouji.Rows.Add("境", "界座標情報", "")
            lightyellow(dtgd)
            hyoukouji.Rows.Add("", "西側境界座標経度", "-")
            orenge(dtgd)
            hyoukouji.Rows.Add("", "東側境界座標経度", "-")
            orenge(dtgd)
            hyoukouji.Rows.Add("", "北側境界座標緯度", "-")
            orenge(dtgd)
            hyoukouji.Rows.Add("", "南側境界座標緯度", "-")
            orenge(dtgd)


            hyoukouji.Rows.Add("対", "象水系路線名", "-")
            hyoukouji.Rows.Add("現", "道-旧道区分", "-")
            hyoukouji.Rows.Add("対", "象河川コード", "-")
            hyoukouji.Rows.Add("左", "右岸上下線コード", "-")

            hyoukouji.Rows.Add("測", "点情報", "")
            lightyellow(dtgd)
            hyoukouji.Rows.Add("", "起点側測点-ｎ", "-")
            orenge(dtgd)
            hyoukouji.Rows.Add("", "起点側測点-ｍ", "-")
            orenge(dtgd)
            hyoukouji.Rows.Add("", "終点側測点-ｎ", "-")
            orenge(dtgd)
            hyoukouji.Rows.Add("", "終点側測点-ｍ", "-")
            orenge(dtgd)
            hyoukouji.Rows.Add("距", "離標情報", "")
            lightyellow(dtgd)
            hyoukouji.Rows.Add("", "起点側距離標-ｎ", "-")
            orenge(dtgd)
            hyoukouji.Rows.Add("", "起点側距離標-ｍ", "-")
            orenge(dtgd)
            hyoukouji.Rows.Add("", "終点側距離標-ｎ", "-")
            orenge(dtgd)
            hyoukouji.Rows.Add("", "終点側距離標-ｍ", "-")
            orenge(dtgd)
        Else
            ' chesokuti is set before chsokuti() runs, and hensokuti is read after it. The row
            ' joins the raw value directly with hensokuti, with no separator between them.
            If ldpth(0).SelectNodes("測地系").Count <> 0 Then
                chesokuti = ldpth(0).Item("測地系").InnerText
                chsokuti()
                hyoukouji.Rows.Add("測", "地系", chesokuti & hensokuti)
            Else
                hyoukouji.Rows.Add("測", "地系", "-")
            End If
            ' Only the first 境界座標情報 element is used, both for the four rows below and for the
            ' midpoint computation.
            If ldpth(0).SelectNodes("境界座標情報").Count = 0 Then
                hyoukouji.Rows.Add("境", "界座標情報", "")
                lightyellow(dtgd)
                hyoukouji.Rows.Add("", "西側境界座標経度", "-")
                orenge(dtgd)
                hyoukouji.Rows.Add("", "東側境界座標経度", "-")
                orenge(dtgd)
                hyoukouji.Rows.Add("", "北側境界座標緯度", "-")
                orenge(dtgd)
                hyoukouji.Rows.Add("", "南側境界座標緯度", "-")
                orenge(dtgd)
            Else
                ' nb, a, e and Nd hold the south latitude, north latitude, east longitude and west
                ' longitude strings. Each stays an empty string when its element is missing.
                Dim nb As String
                nb = ""
                Dim a As String
                a = ""
                Dim e As String 'E
                e = ""
                Dim Nd As String
                Nd = ""
                hyoukouji.Rows.Add("境", "界座標情報", "")
                lightyellow(dtgd)
                If ldpth(0).SelectNodes("境界座標情報").Item(0).SelectNodes("西側境界座標経度").Count <> 0 Then
                    hyoukouji.Rows.Add("", "西側境界座標経度", ldpth(0).SelectNodes("境界座標情報").Item(0).SelectSingleNode("西側境界座標経度").InnerText)
                    orenge(dtgd)
                    Nd = ldpth(0).SelectNodes("境界座標情報").Item(0).SelectSingleNode("西側境界座標経度").InnerText
                Else
                    hyoukouji.Rows.Add("", "西側境界座標経度", "-")
                    orenge(dtgd)
                End If
                If ldpth(0).SelectNodes("境界座標情報").Item(0).SelectNodes("東側境界座標経度").Count <> 0 Then
                    hyoukouji.Rows.Add("", "東側境界座標経度", ldpth(0).SelectNodes("境界座標情報").Item(0).SelectSingleNode("東側境界座標経度").InnerText)
                    orenge(dtgd)
                    e = ldpth(0).SelectNodes("境界座標情報").Item(0).SelectSingleNode("東側境界座標経度").InnerText
                Else
                    hyoukouji.Rows.Add("", "東側境界座標経度", "-")
                    orenge(dtgd)
                End If
                If ldpth(0).SelectNodes("境界座標情報").Item(0).SelectNodes("北側境界座標緯度").Count <> 0 Then
                    hyoukouji.Rows.Add("", "北側境界座標緯度", ldpth(0).SelectNodes("境界座標情報").Item(0).SelectSingleNode("北側境界座標緯度").InnerText)
                    orenge(dtgd)
                    a = ldpth(0).SelectNodes("境界座標情報").Item(0).SelectSingleNode("北側境界座標緯度").InnerText
                Else
                    hyoukouji.Rows.Add("", "北側境界座標緯度", "-")
                    orenge(dtgd)
                End If
                If ldpth(0).SelectNodes("境界座標情報").Item(0).SelectNodes("南側境界座標緯度").Count <> 0 Then
                    hyoukouji.Rows.Add("", "南側境界座標緯度", ldpth(0).SelectNodes("境界座標情報").Item(0).SelectSingleNode("南側境界座標緯度").InnerText)
                    orenge(dtgd)
                    nb = ldpth(0).SelectNodes("境界座標情報").Item(0).SelectSingleNode("南側境界座標緯度").InnerText
                Else
                    hyoukouji.Rows.Add("", "南側境界座標緯度", "-")
                    orenge(dtgd)
                End If

                '経度
                Dim Ned As String
                Dim byob As String
                Dim bnbo As String

                ' Each coordinate string is split into its last two characters as seconds, the two
                ' before them as minutes, and its first three characters as degrees. For east
                ' "1394000": seconds "00", Left(e, 5) = "13940" gives minutes "40", degrees "139",
                ' so k1 = 139 + 40/60 + 0 ≈ 139.6667.
                Ned = Microsoft.VisualBasic.Right(e, 2)
                byob = Microsoft.VisualBasic.Right(Microsoft.VisualBasic.Left(e, Len(e) - 2), 2)
                bnbo = Microsoft.VisualBasic.Left(e, 3)
                Dim Md As String
                ' The minutes and seconds are turned into strings and then parsed back into
                ' numbers. Because both directions use the current culture, the decimal separator
                ' survives the round trip.
                Md = CStr(CDbl(byob) / 60) '分変換
                Dim Bed As String
                Bed = CStr(CDbl(Ned) / 60 / 60) '秒変換
                Dim k1 As Double
                k1 = Double.Parse(bnbo) + Double.Parse(Md) + Double.Parse(Bed)

                '経度 W
                Ned = Microsoft.VisualBasic.Right(Nd, 2)
                byob = Microsoft.VisualBasic.Right(Microsoft.VisualBasic.Left(Nd, Len(Nd) - 2), 2)
                bnbo = Microsoft.VisualBasic.Left(Nd, 3)

                Md = CStr(CDbl(byob) / 60) '分変換


                Bed = CStr(CDbl(Ned) / 60 / 60) '秒変換
                Dim k2 As Double
                k2 = Double.Parse(bnbo) + Double.Parse(Md) + Double.Parse(Bed)


                '緯度 幅
                Ned = Microsoft.VisualBasic.Right(nb, 2)
                byob = Microsoft.VisualBasic.Right(Microsoft.VisualBasic.Left(nb, Len(nb) - 2), 2)
                bnbo = Microsoft.VisualBasic.Left(nb, 3)
                Md = CStr(CDbl(byob) / 60) '分変換
                Bed = CStr(CDbl(Ned) / 60 / 60) '秒変換
                Dim i1 As Double
                i1 = Double.Parse(bnbo) + Double.Parse(Md) + Double.Parse(Bed)

                '緯度 高
                Ned = Microsoft.VisualBasic.Right(a, 2)
                byob = Microsoft.VisualBasic.Right(Microsoft.VisualBasic.Left(a, Len(a) - 2), 2)
                bnbo = Microsoft.VisualBasic.Left(a, 3)
                Md = CStr(CDbl(byob) / 60) '分変換
                Bed = CStr(CDbl(Ned) / 60 / 60) '秒変換
                Dim i2 As Double
                i2 = Double.Parse(bnbo) + Double.Parse(Md) + Double.Parse(Bed)

                ' Despite their letters, iw holds the mean of the two longitudes and ie the mean
                ' of the two latitudes. With k1 ≈ 139.6667 and k2 ≈ 139.5833, iw = 139.625.
                Dim iw As Double
                Dim ie As Double

                iw = (k1 + k2) / 2
                ie = (i1 + i2) / 2
                ' For 139.625 keido is "1393730"; the degree part is not zero-padded, so ido for
                ' 35.75 is "354500", six characters.
                keido = DegreesToDms(iw)  '経度最終
                ido = DegreesToDms(ie) '緯度最終
                ' Button3 is shown only when all four boundary strings are non-empty. If any is
                ' empty, Len minus 2 is negative, so Left throws, and CDbl of an empty string
                ' fails. Those statements are skipped under On Error Resume Next, and keido and
                ' ido are still assigned from whatever sums were left.
                Button3.Visible = (e <> "" And Nd <> "" And nb <> "" And a <> "")
            End If

            ' With no 水系-路線情報, one placeholder block is written: a header, four route rows, and a
            ' 測点情報 and a 距離標情報 group, each of four "-" rows.
            If ldpth(0).SelectNodes("水系-路線情報").Count = 0 Then
                hyoukouji.Rows.Add("水", "系-路線情報", "")
                SeaShell(dtgd)
                hyoukouji.Rows.Add("対", "象水系路線名", "-")
                hyoukouji.Rows.Add("現", "道-旧道区分", "-")
                hyoukouji.Rows.Add("対", "象河川コード", "-")
                hyoukouji.Rows.Add("左", "右岸上下線コード", "-")
                hyoukouji.Rows.Add("測", "点情報", "")
                lightyellow(dtgd)
                hyoukouji.Rows.Add("", "起点側測点-ｎ", "-")
                orenge(dtgd)
                hyoukouji.Rows.Add("", "起点側測点-ｍ", "-")
                orenge(dtgd)
                hyoukouji.Rows.Add("", "終点側測点-ｎ", "-")
                orenge(dtgd)
                hyoukouji.Rows.Add("", "終点側測点-ｍ", "-")
                orenge(dtgd)
                hyoukouji.Rows.Add("距", "離標情報", "")
                lightyellow(dtgd)
                hyoukouji.Rows.Add("", "起点側距離標-ｎ", "-")
                orenge(dtgd)
                hyoukouji.Rows.Add("", "起点側距離標-ｍ", "-")
                orenge(dtgd)
                hyoukouji.Rows.Add("", "終点側距離標-ｎ", "-")
                orenge(dtgd)
                hyoukouji.Rows.Add("", "終点側距離標-ｍ", "-")
                orenge(dtgd)
            Else
                ' Every 水系-路線情報 occurrence gets a SeaShell header, its four route fields, then all
                ' of its 測点情報 groups, then all of its 距離標情報 groups, in that order.
                For i = 0 To ldpth(0).SelectNodes("水系-路線情報").Count - 1
                    hyoukouji.Rows.Add("水", "系-路線情報", "")
                    SeaShell(dtgd)
                    If ldpth(0).SelectNodes("水系-路線情報").Item(i).SelectNodes("対象水系路線名").Count <> 0 Then
                        hyoukouji.Rows.Add("対", "象水系路線名", ldpth(0).SelectNodes("水系-路線情報").Item(i).SelectSingleNode("対象水系路線名").InnerText)
                    Else
                        hyoukouji.Rows.Add("対", "象水系路線名", "-")
                    End If

                    If ldpth(0).SelectNodes("水系-路線情報").Item(i).SelectNodes("現道-旧道区分").Count <> 0 Then
                        ' 現道-旧道区分 goes through the same shared-field lookup as the address code,
                        ' using INDE_GEN.CSV.
                        beforcode = ldpth(0).SelectNodes("水系-路線情報").Item(i).SelectSingleNode("現道-旧道区分").InnerText
                        If beforcode = "" Then
                            hyoukouji.Rows.Add("現", "道-旧道区分", ldpth(0).SelectNodes("水系-路線情報").Item(i).SelectSingleNode("現道-旧道区分").InnerText)
                        Else
                            codefile = FolderName & "\CODE\INDE_GEN.CSV"
                            codechenge()
                            If aftercode Is Nothing Then
                                hyoukouji.Rows.Add("現", "道-旧道区分", ldpth(0).SelectNodes("水系-路線情報").Item(i).SelectSingleNode("現道-旧道区分").InnerText)
                            Else
                                hyoukouji.Rows.Add("現", "道-旧道区分", beforcode & " ： " & aftercode)
                                beforcode = ""
                                aftercode = ""
                            End If
                        End If
                    Else
                        hyoukouji.Rows.Add("現", "道-旧道区分", "-")
                    End If


                    If ldpth(0).SelectNodes("水系-路線情報").Item(i).SelectNodes("対象河川コード").Count <> 0 Then
                        ' 対象河川コード is shown raw, without any lookup, even though it is a code.
                        hyoukouji.Rows.Add("対", "象河川コード", ldpth(0).SelectNodes("水系-路線情報").Item(i).SelectSingleNode("対象河川コード").InnerText)
                    Else
                        hyoukouji.Rows.Add("対", "象河川コード", "-")
                    End If


                    If ldpth(0).SelectNodes("水系-路線情報").Item(i).SelectNodes("左右岸上下線コード").Count <> 0 Then
                        ' 左右岸上下線コード is looked up in INDE_JYO.CSV through the same beforcode,
                        ' codefile and aftercode sequence.
                        beforcode = ldpth(0).SelectNodes("水系-路線情報").Item(i).SelectSingleNode("左右岸上下線コード").InnerText
                        If beforcode = "" Then
                            hyoukouji.Rows.Add("左", "右岸上下線コード", ldpth(0).SelectNodes("水系-路線情報").Item(i).SelectSingleNode("左右岸上下線コード").InnerText)
                        Else
                            codefile = FolderName & "\CODE\INDE_JYO.CSV"
                            codechenge()
                            If aftercode Is Nothing Then
                                hyoukouji.Rows.Add("左", "右岸上下線コード", ldpth(0).SelectNodes("水系-路線情報").Item(i).SelectSingleNode("左右岸上下線コード").InnerText)
                            Else
                                hyoukouji.Rows.Add("左", "右岸上下線コード", beforcode & " ： " & aftercode)
                                beforcode = ""
                                aftercode = ""
                            End If
                        End If
                    Else
                        hyoukouji.Rows.Add("左", "右岸上下線コード", "-")
                    End If
                    If ldpth(0).SelectNodes("水系-路線情報").Item(i).SelectNodes("測点情報").Count = 0 Then
                        hyoukouji.Rows.Add("測", "点情報", "")
                        lightyellow(dtgd)
                        hyoukouji.Rows.Add("", "起点側測点-ｎ", "-")
                        orenge(dtgd)
                        hyoukouji.Rows.Add("", "起点側測点-ｍ", "-")
                        orenge(dtgd)
                        hyoukouji.Rows.Add("", "終点側測点-ｎ", "-")
                        orenge(dtgd)
                        hyoukouji.Rows.Add("", "終点側測点-ｍ", "-")
                        orenge(dtgd)
                    Else
                        ' Each 測点情報 occurrence adds a header and four child rows, so a route with
                        ' two such groups adds ten rows.
                        For j = 0 To ldpth(0).SelectNodes("水系-路線情報").Item(i).SelectNodes("測点情報").Count - 1
                            hyoukouji.Rows.Add("測", "点情報", "")
                            lightyellow(dtgd)
                            ' The XPath names use half-width "n" and "m", while the column-1
                            ' labels use full-width "ｎ" and "ｍ". When editing, the selection
                            ' strings must keep the half-width form to match the XML elements.
                            If ldpth(0).SelectNodes("水系-路線情報").Item(i).SelectNodes("測点情報").Item(j).SelectNodes("起点側測点-n").Count <> 0 Then
                                hyoukouji.Rows.Add("", "起点側測点-ｎ", ldpth(0).SelectNodes("水系-路線情報").Item(i).SelectNodes("測点情報").Item(j).SelectSingleNode("起点側測点-n").InnerText)
                                orenge(dtgd)
                            Else
                                hyoukouji.Rows.Add("", "起点側測点-ｎ", "-")
                                orenge(dtgd)
                            End If

                            If ldpth(0).SelectNodes("水系-路線情報").Item(i).SelectNodes("測点情報").Item(j).SelectNodes("起点側測点-m").Count <> 0 Then
                                hyoukouji.Rows.Add("", "起点側測点-ｍ", ldpth(0).SelectNodes("水系-路線情報").Item(i).SelectNodes("測点情報").Item(j).SelectSingleNode("起点側測点-m").InnerText)
                                orenge(dtgd)
                            Else
                                hyoukouji.Rows.Add("", "起点側測点-ｍ", "-")
                                orenge(dtgd)
                            End If
                            If ldpth(0).SelectNodes("水系-路線情報").Item(i).SelectNodes("測点情報").Item(j).SelectNodes("終点側測点-n").Count <> 0 Then
                                hyoukouji.Rows.Add("", "終点側測点-ｎ", ldpth(0).SelectNodes("水系-路線情報").Item(i).SelectNodes("測点情報").Item(j).SelectSingleNode("終点側測点-n").InnerText)
                                orenge(dtgd)
                            Else
                                hyoukouji.Rows.Add("", "終点側測点-ｎ", "-")
                                orenge(dtgd)
                            End If


                            If ldpth(0).SelectNodes("水系-路線情報").Item(i).SelectNodes("測点情報").Item(j).SelectNodes("終点側測点-m").Count <> 0 Then
                                hyoukouji.Rows.Add("", "終点側測点-ｍ", ldpth(0).SelectNodes("水系-路線情報").Item(i).SelectNodes("測点情報").Item(j).SelectSingleNode("終点側測点-m").InnerText)
                                orenge(dtgd)
                            Else
                                hyoukouji.Rows.Add("", "終点側測点-ｍ", "-")
                                orenge(dtgd)
                            End If

                        Next
                    End If
                    If ldpth(0).SelectNodes("水系-路線情報").Item(i).SelectNodes("距離標情報").Count = 0 Then
                        hyoukouji.Rows.Add("距", "離標情報", "")
                        lightyellow(dtgd)
                        hyoukouji.Rows.Add("", "起点側距離標-ｎ", "-")
                        orenge(dtgd)
                        hyoukouji.Rows.Add("", "起点側距離標-ｍ", "-")
                        orenge(dtgd)
                        hyoukouji.Rows.Add("", "終点側距離標-ｎ", "-")
                        orenge(dtgd)
                        hyoukouji.Rows.Add("", "終点側距離標-ｍ", "-")
                        orenge(dtgd)
                    Else
                        ' 距離標情報 follows the same per-occurrence pattern, also with half-width
                        ' names in the selection strings and full-width ones in the labels.
                        For j = 0 To ldpth(0).SelectNodes("水系-路線情報").Item(i).SelectNodes("距離標情報").Count - 1
                            hyoukouji.Rows.Add("距", "離標情報", "")
                            lightyellow(dtgd)

                            If ldpth(0).SelectNodes("水系-路線情報").Item(i).SelectNodes("距離標情報").Item(j).SelectNodes("起点側距離標-n").Count <> 0 Then
                                hyoukouji.Rows.Add("", "起点側距離標-ｎ", ldpth(0).SelectNodes("水系-路線情報").Item(i).SelectNodes("距離標情報").Item(j).SelectSingleNode("起点側距離標-n").InnerText)
                                orenge(dtgd)
                            Else
                                hyoukouji.Rows.Add("", "起点側距離標-ｎ", "-")
                                orenge(dtgd)
                            End If

                            If ldpth(0).SelectNodes("水系-路線情報").Item(i).SelectNodes("距離標情報").Item(j).SelectNodes("起点側距離標-m").Count <> 0 Then
                                hyoukouji.Rows.Add("", "起点側距離標-ｍ", ldpth(0).SelectNodes("水系-路線情報").Item(i).SelectNodes("距離標情報").Item(j).SelectSingleNode("起点側距離標-m").InnerText)
                                orenge(dtgd)
                            Else
                                hyoukouji.Rows.Add("", "起点側距離標-ｍ", "-")
                                orenge(dtgd)
                            End If

                            If ldpth(0).SelectNodes("水系-路線情報").Item(i).SelectNodes("距離標情報").Item(j).SelectNodes("終点側距離標-n").Count <> 0 Then
                                hyoukouji.Rows.Add("", "終点側距離標-ｎ", ldpth(0).SelectNodes("水系-路線情報").Item(i).SelectNodes("距離標情報").Item(j).SelectSingleNode("終点側距離標-n").InnerText)
                                orenge(dtgd)
                            Else
                                hyoukouji.Rows.Add("", "終点側距離標-ｎ", "-")
                                orenge(dtgd)
                            End If


                            If ldpth(0).SelectNodes("水系-路線情報").Item(i).SelectNodes("距離標情報").Item(j).SelectNodes("終点側距離標-m").Count <> 0 Then
                                hyoukouji.Rows.Add("", "終点側距離標-ｍ", ldpth(0).SelectNodes("水系-路線情報").Item(i).SelectNodes("距離標情報").Item(j).SelectSingleNode("終点側距離標-m").InnerText)
                                orenge(dtgd)
                            Else
                                hyoukouji.Rows.Add("", "終点側距離標-ｍ", "-")
                                orenge(dtgd)
                            End If
                        Next
                    End If
                Next
            End If
        End If


        ' Only the 台帳フォルダ field of the first 施設情報 is shown.
        hyoukouji.Rows.Add("施", "設情報", "")
        yellow(dtgd)
        If sstjh.Count = 0 Then
            hyoukouji.Rows.Add("台", "帳フォルダ", "-")
        Else
            If sstjh(0).SelectNodes("台帳フォルダ").Count <> 0 Then
                Dim tdy As String
                tdy = sstjh(0).Item("台帳フォルダ").InnerText
                ' "0" is shown as "0:なし" and "1" as "1:あり". Any other text, such as "2", is shown
                ' unchanged.
                If tdy = "0" Then
                    hyoukouji.Rows.Add("台", "帳フォルダ", "0:なし")
                Else
                    If tdy = "1" Then
                        hyoukouji.Rows.Add("台", "帳フォルダ", "1:あり")
                    Else
                        hyoukouji.Rows.Add("台", "帳フォルダ", sstjh(0).Item("台帳フォルダ").InnerText)
                    End If

                End If
            Else
                hyoukouji.Rows.Add("台", "帳フォルダ", "-")
            End If
        End If


        hyoukouji.Rows.Add("発", "注者情報", "")
        yellow(dtgd)

        ' Only the first 発注者情報 is read. Its three classification fields are shown raw, and only
        ' the 発注者コード goes through a lookup.
        If hcshjh.Count = 0 Then
            With hyoukouji
                .Rows.Add("発", "注者-大分類", "-")
                .Rows.Add("発", "注者-中分類", "-")
                .Rows.Add("発", "注者-小分類", "-")
                .Rows.Add("発", "注者コード", "-")
            End With
        Else
            If hcshjh(0).SelectNodes("発注者-大分類").Count <> 0 Then
                hyoukouji.Rows.Add("発", "注者-大分類", hcshjh(0).Item("発注者-大分類").InnerText)
            Else
                hyoukouji.Rows.Add("発", "注者-大分類", "-")
            End If

            If hcshjh(0).SelectNodes("発注者-中分類").Count <> 0 Then
                hyoukouji.Rows.Add("発", "注者-中分類", hcshjh(0).Item("発注者-中分類").InnerText)
            Else
                hyoukouji.Rows.Add("発", "注者-中分類", "-")
            End If

            If hcshjh(0).SelectNodes("発注者-小分類").Count <> 0 Then
                hyoukouji.Rows.Add("発", "注者-小分類", hcshjh(0).Item("発注者-小分類").InnerText)
            Else
                hyoukouji.Rows.Add("発", "注者-小分類", "-")
            End If


            If hcshjh(0).SelectNodes("発注者コード").Count <> 0 Then
                ' The orderer code uses INDE_HAC.CSV, with the same empty-code, no-match and match
                ' branches as the other lookups.
                beforcode = hcshjh(0).Item("発注者コード").InnerText
                If beforcode = "" Then
                    hyoukouji.Rows.Add("発", "注者コード", hcshjh(0).Item("発注者コード").InnerText)
                Else
                    codefile = FolderName & "\CODE\INDE_HAC.CSV"
                    codechenge()
                    If aftercode Is Nothing Then
                        hyoukouji.Rows.Add("発", "注者コード", hcshjh(0).Item("発注者コード").InnerText)
                    Else
                        hyoukouji.Rows.Add("発", "注者コード", beforcode & " ： " & aftercode)
                        beforcode = ""
                        aftercode = ""
                    End If
                End If
            Else
                hyoukouji.Rows.Add("発", "注者コード", "-")
            End If
        End If

        hyoukouji.Rows.Add("請", "負者情報", "")
        yellow(dtgd)
        ' The contractor name and code are shown exactly as stored, with no code lookup.
        If ukjsjh.Count = 0 Then
            With hyoukouji
                .Rows.Add("請", "負者名", "-")
                .Rows.Add("請", "負者コード", "-")
            End With
        Else
            If ukjsjh(0).SelectNodes("請負者名").Count <> 0 Then
                hyoukouji.Rows.Add("請", "負者名", ukjsjh(0).Item("請負者名").InnerText)
            Else
                hyoukouji.Rows.Add("請", "負者名", "-")
            End If

            If ukjsjh(0).SelectNodes("請負者コード").Count <> 0 Then
                hyoukouji.Rows.Add("請", "負者コード", ukjsjh(0).Item("請負者コード").InnerText)
            Else
                hyoukouji.Rows.Add("請", "負者コード", "-")
            End If
        End If

        ' yptk comes from a whole-document search, so every 予備 element anywhere in the file gets
        ' its own row. Three of them give three rows. InnerText joins all the descendant text of
        ' each element.
        If yptk.Count = 0 Then
            hyoukouji.Rows.Add("予", "備", "-")

        Else
            For k = 0 To yptk.Count - 1
                hyoukouji.Rows.Add("予", "備", yptk(k).InnerText)
            Next
        End If

        ' Every ソフトメーカー用TAG element is listed the same way, one row each, with "-" only when there
        ' are none.
        If trth.Count = 0 Then
            hyoukouji.Rows.Add("ソ", "フトメーカー用TAG", "-")

        Else
            For k = 0 To trth.Count - 1
                hyoukouji.Rows.Add("ソ", "フトメーカー用TAG", trth(k).InnerText)
            Next
        End If
        ' The shared lookup fields are cleared, so code that runs later starts with no leftover
        ' code, file or name from the last lookup.
        codefile = ""
        beforcode = ""
        aftercode = ""

        Dim row_cnt, col_c As Integer
        row_cnt = hyoukouji.RowCount
        col_c = hyoukouji.Width
        ' The grid's height is set to 23 pixels per row, for example 40 rows give 920 pixels,
        ' while its width stays as it was.
        hyoukouji.Size = New Size(col_c, CInt(row_cnt) * 23)
        ' row_c keeps the final row count in a form-level field for use outside this method.
        row_c = hyoukouji.RowCount

        TableLayoutPanel2.Controls.Add(hyoukouji)

        ' The wait cursor is shown and DoEvents lets the form repaint the new label and grid
        ' before the sub-index loaders below run.
        Me.Cursor = Cursors.WaitCursor
        Application.DoEvents()

        ' root is the folder that holds the opened file. Every sub-folder and XML path below is
        ' built on it.
        root = System.IO.Path.GetDirectoryName(openfile)

        '--------------- 平成20 完成図書(DRAWINGS)----------------
        '特記仕様書をタブに記述
        If sjhnk(0).SelectNodes("特記仕様書オリジナルファイルフォルダ名").Count = 0 Then        '特記仕様書オリジナルファイルフォルダ名が無い時
        Else
            '特記仕様書オリジナルファイルフォルダ名が「DRAWINGS/SPEC」の時
            If sjhnk(0).Item("特記仕様書オリジナルファイルフォルダ名").InnerText = "DRAWINGS/SPEC" Then
                ' The special specifications are loaded only when 特記仕様書オリジナルファイルフォルダ名 is exactly
                ' "DRAWINGS/SPEC" and root\DRAWINGS\SPEC exists. tabdras runs before tokkiload.
                Dim chk As String
                chk = root & "\DRAWINGS\SPEC"
                If System.IO.Directory.Exists(chk) Then
                    tabdras()
                    tokkiload()
                End If

            End If
        End If

        '発注図をタブに表示
        '発注図フォルダ名情報が無い時
        If sjhnk(0).SelectNodes("発注図フォルダ名").Count = 0 Then

        Else
            '発注図フォルダ名が「DRAWINGS」の時
            If sjhnk(0).Item("発注図フォルダ名").InnerText = "DRAWINGS" Then
                ' The drawings require 発注図フォルダ名 to be exactly "DRAWINGS" and DRAWINGS.XML to
                ' exist. drafile keeps that path as a form-level field.
                drafile = root & "\DRAWINGS\DRAWINGS.XML"
                If System.IO.File.Exists(drafile) Then
                    ' tabdras is skipped only in the case where the spec block above already
                    ' called it, that is, the name "DRAWINGS/SPEC" with its folder present. Across
                    ' both blocks it therefore runs once when either loads, so any change to
                    ' either condition must keep them in step.
                    If sjhnk(0).SelectNodes("特記仕様書オリジナルファイルフォルダ名").Count = 0 Then
                        tabdras()
                        draload()
                    Else
                        If sjhnk(0).SelectNodes("特記仕様書オリジナルファイルフォルダ名").Item(0).InnerText = "DRAWINGS/SPEC" Then
                            Dim chk As String
                            chk = root & "\DRAWINGS\SPEC"
                            If System.IO.Directory.Exists(chk) Then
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

            End If
        End If

        '打合せ簿
        If sjhnk(0).SelectNodes("打合せ簿フォルダ名").Count = 0 Then
        Else
            If sjhnk(0).Item("打合せ簿フォルダ名").InnerText = "MEET" Then
                ' Each remaining section follows one pattern: an exact folder name, a form-level
                ' path to its XML, and the loader called only if that file exists.
                meetfile = root & "\MEET\MEET.XML"
                If System.IO.File.Exists(meetfile) Then
                    meetload()
                End If
            End If
        End If
        '施工計画書
        If sjhnk(0).SelectNodes("施工計画書フォルダ名").Count = 0 Then
        Else
            If sjhnk(0).Item("施工計画書フォルダ名").InnerText = "PLAN" Then
                ' The construction plan needs the folder name "PLAN" and PLAN.XML under it before
                ' planload runs.
                planfile = root & "\PLAN\PLAN.XML"
                If System.IO.File.Exists(planfile) Then
                    planload()
                End If
            End If
        End If
        '施工図面完成図
        If sjhnk(0).SelectNodes("施工図面完成図フォルダ名").Count = 0 Then
        Else
            If sjhnk(0).Item("施工図面完成図フォルダ名").InnerText = "DRAWINGF" Then
                ' The as-built drawings need the folder name "DRAWINGF" and DRAWINGF.XML before
                ' drafload runs.
                draffile = root & "\DRAWINGF\DRAWINGF.XML"
                If System.IO.File.Exists(draffile) Then
                    drafload()
                End If
            End If
        End If
        '写真
        If sjhnk(0).SelectNodes("写真フォルダ名").Count = 0 Then
        Else
            If sjhnk(0).Item("写真フォルダ名").InnerText = "PHOTO" Then
                ' The photos need the folder name "PHOTO" and PHOTO.XML before photload runs.
                photfile = root & "\PHOTO\PHOTO.XML"
                If System.IO.File.Exists(photfile) Then
                    photload()
                End If
            End If
        End If
        'その他
        If sjhnk(0).SelectNodes("その他フォルダ名").Count = 0 Then
        Else
            If sjhnk(0).Item("その他フォルダ名").InnerText = "OTHRS" Then
                ' The other documents need the folder name "OTHRS" and OTHRS.XML before othload
                ' runs.
                othfile = root & "\OTHRS\OTHRS.XML"
                If System.IO.File.Exists(othfile) Then
                    othload()
                End If
            End If
        End If
        '完成図書
        If sjhnk(0).SelectNodes("完成図書フォルダ名").Count = 0 Then
        Else
            If sjhnk(0).Item("完成図書フォルダ名").InnerText = "K_BOOK" Then
                ' Unlike the sections above, bookload runs on the folder name match alone. No path
                ' field is set here and no file is checked.
                bookload()
            End If
        End If

        ' The default cursor comes back only after every loader has returned, so the wait cursor
        ' covers all of the loading.
        Me.Cursor = Cursors.Default
        TableLayoutPanel2.Select()
        Button2.Visible = True
        ' tlp2 and then actcon are set to the opened file's path, and only after the display and
        ' every loader have finished.
        tlp2 = openfile
        actcon = tlp2
    End Sub
End Class
