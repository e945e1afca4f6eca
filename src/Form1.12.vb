' Handles clicks in the kanzu drawing grid. A click in the "図 面 名" column opens the listed drawing
' file with the application associated with it. A click in the "詳細情報表示" column builds a Form3
' detail table from the matching 図面情報 element of the XML file at draffile. The file path is built
' from root, the name Dir reports for openfile and a grid cell, and IsInsideFolder checks it
' before Process.Start runs. The detail table is filled top to bottom in a fixed section order:
' the shared flags h20 and kikai_flag2 decide whether some sections appear, and the shared fields
' chesokuti and hensokuti are used around a call to chsokuti.
Imports System.IO
Imports System.Xml

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The two column tests are independent If blocks, so a click in any other column only reaches
    ''' the focus change at the end. A RowIndex of -1, the header row, fails both tests.
    ''' </summary>
    Private Sub kanzu_CellContentClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles kanzu.CellContentClick
        Dim grid As DataGridView = CType(sender, DataGridView)
        If e.RowIndex >= 0 And grid.Columns(e.ColumnIndex).Name = "図 面 名" Then
            Dim d_pass As String
            Dim d_base As String
            ' The file name is read two columns to the right of the clicked "図 面 名" column, so
            ' adding or moving columns between them changes which cell is read. An empty cell
            ' gives Nothing, and the path built below then ends in "\".
            Dim openfilename As String = grid(e.ColumnIndex + 2, e.RowIndex).Value()
            ' Dir returns the name part of openfile when a matching file is found and an empty
            ' string otherwise. Drawings are looked up directly in root only when that name is
            ' "DRAWINGF.XML"; in every other case, including no match, they are looked up in the
            ' DRAWINGF subfolder of root.
            If Dir(openfile, FileAttribute.Normal) = "DRAWINGF.XML" Then
                d_base = root
            Else
                d_base = root & "\DRAWINGF"
            End If
            ' Example: with root "C:\work" in the subfolder case and a cell value of "A001.dat",
            ' d_pass becomes "C:\work\DRAWINGF\A001.dat".
            d_pass = d_base & "\" & openfilename

            ' The containment check runs before the existence check. A name such as "..\other.dat"
            ' resolves outside d_base, so it gets the "cannot open" message even when that file
            ' exists.
            If Not IsInsideFolder(d_base, d_pass) Then
                MsgBox("このファイルは開けません。", MsgBoxStyle.Information, "ファイルを開く")
            ElseIf System.IO.File.Exists(d_pass) Then
                Dim er As System.Exception
                Try
                    ' Process.Start with a bare path hands the file to the shell, which opens it
                    ' in the application associated with its extension. A missing association or a
                    ' failed launch lands in the Catch and shows the same message as a failed
                    ' containment check.
                    System.Diagnostics.Process.Start(d_pass)
                Catch er
                    MsgBox("このファイルは開けません。", MsgBoxStyle.Information, "ファイルを開く")
                End Try
            Else
                MsgBox("指定されたファイルが存在しません。", MsgBoxStyle.Information, "ファイルを開く")
            End If
        End If
        If e.RowIndex >= 0 And grid.Columns(e.ColumnIndex).Name = "詳細情報表示" Then
            ' A new Form3 is created on every click, so repeated clicks open separate detail
            ' windows instead of reusing one.
            Dim detailForm As New Form3
            ' The drawing name is read seven columns to the left of the "詳細情報表示" column. It is set
            ' before the Try, so the label still shows when the XML part fails.
            detailForm.Label1.Text = "図面名：" + grid(e.ColumnIndex - 7, e.RowIndex).Value
            Try
                Dim xmlDoc As XmlDocument
                xmlDoc = New XmlDocument()
                ' Cell 10 of the clicked row holds the zero-based position of this drawing among
                ' all 図面情報 elements in document order; for example, 2 selects the third 図面情報. The
                ' index is positional, so it must match that element's position in draffile at the
                ' time of the click.
                Dim number As Integer = Me.kanzu.Rows(e.RowIndex).Cells(10).Value
                ' The XML is loaded from draffile again on each click. Changes made to the file
                ' since the grid was filled therefore appear here, while the index from cell 10
                ' may no longer match.
                xmlDoc.Load(draffile)
                ' GetElementsByTagName searches the whole document, not just the children of the
                ' root, so every 図面情報 element at any depth counts toward the index.
                Dim element_kanzu As XmlNodeList = xmlDoc.GetElementsByTagName("図面情報")

                '図面ファイル
                If element_kanzu(number).SelectNodes("図面ファイル名").Count = 0 Then
                    ' Each row has three cells: the first character of the label, the rest of the
                    ' label, and the value. "フ" plus "ァイル名" therefore reads as one label across
                    ' the first two columns. A missing element shows "-" as its value.
                    detailForm.DataGridView2.Rows.Add("フ", "ァイル名", "-")
                Else
                    ' The node indexer returns the first child element with that name, so only the
                    ' first of any duplicate children is shown.
                    detailForm.DataGridView2.Rows.Add("フ", "ァイル名", element_kanzu(number)("図面ファイル名").InnerText)
                End If
                If element_kanzu(number).SelectNodes("図面ファイル作成ソフトウェア名").Count = 0 Then
                    detailForm.DataGridView2.Rows.Add("作", "成ソフトウェア名", "-")
                Else
                    detailForm.DataGridView2.Rows.Add("作", "成ソフトウェア名", element_kanzu(number)("図面ファイル作成ソフトウェア名").InnerText)
                End If
                ' Unlike the two fields above, 格納サブフォルダ adds no row at all when it is missing, and
                ' the GoTo also skips the Add when it is present but empty.
                If element_kanzu(number).SelectNodes("格納サブフォルダ").Count = 0 Then

                Else
                    If element_kanzu(number)("格納サブフォルダ").InnerText = "" Then
                        GoTo Line10
                    End If
                    detailForm.DataGridView2.Rows.Add("格", "納サブフォルダ", element_kanzu(number)("格納サブフォルダ").InnerText)
                End If
Line10:
                ' The SXF and raster rows appear only while h20 is true; otherwise this whole
                ' block adds nothing.
                If h20 Then
                    If element_kanzu(number).SelectNodes("SXFのバージョン").Count = 0 Then
                        detailForm.DataGridView2.Rows.Add("S", "XFのバージョン", "-")
                    Else
                        detailForm.DataGridView2.Rows.Add("S", "XFのバージョン", element_kanzu(number)("SXFのバージョン").InnerText)
                    End If
                    If element_kanzu(number).SelectNodes("SAFファイル名").Count = 0 Then
                        detailForm.DataGridView2.Rows.Add("S", "AFファイル名", "-")
                    Else
                        detailForm.DataGridView2.Rows.Add("S", "AFファイル名", element_kanzu(number)("SAFファイル名").InnerText)
                    End If
                    ' A row with an empty value cell colored LightYellow acts as a group heading.
                    ' The indented rows under it have an empty first cell and an Orange label
                    ' cell. RowCount minus one addresses the row just added only while the grid
                    ' has no trailing new-row line.
                    If element_kanzu(number).SelectNodes("ラスタファイル").Count = 0 Then
                        detailForm.DataGridView2.Rows.Add("ラ", "スタファイル", "")
                        Dim a As Integer = detailForm.DataGridView2.RowCount
                        detailForm.DataGridView2.Item(2, a - 1).Style.BackColor = Color.LightYellow
                        detailForm.DataGridView2.Item(2, a - 1).Style.SelectionBackColor = Color.LightYellow
                        ' With no ラスタファイル element, the heading still shows, followed by a count of
                        ' "-" and no name rows.
                        detailForm.DataGridView2.Rows.Add("", "ラスタファイル数", "-")
                        a = detailForm.DataGridView2.RowCount
                        detailForm.DataGridView2.Item(1, a - 1).Style.BackColor = Color.Orange
                        detailForm.DataGridView2.Item(1, a - 1).Style.SelectionBackColor = Color.Orange
                    Else
                        detailForm.DataGridView2.Rows.Add("ラ", "スタファイル", "")
                        Dim a As Integer = detailForm.DataGridView2.RowCount
                        detailForm.DataGridView2.Item(2, a - 1).Style.BackColor = Color.LightYellow
                        detailForm.DataGridView2.Item(2, a - 1).Style.SelectionBackColor = Color.LightYellow
                        ' Only the first ラスタファイル element is read; any further ones are ignored.
                        If element_kanzu(number).SelectNodes("ラスタファイル").Item(0).SelectNodes("ラスタファイル数").Count = 0 Then
                            detailForm.DataGridView2.Rows.Add("", "ラスタファイル数", "-")
                            a = detailForm.DataGridView2.RowCount
                            detailForm.DataGridView2.Item(1, a - 1).Style.BackColor = Color.Orange
                            detailForm.DataGridView2.Item(1, a - 1).Style.SelectionBackColor = Color.Orange
                        Else
                            ' The count shown is the element's own text; it is not computed from
                            ' the ラスタファイル名 rows that follow.
                            detailForm.DataGridView2.Rows.Add("", "ラスタファイル数", element_kanzu(number).SelectNodes("ラスタファイル").Item(0).SelectNodes("ラスタファイル数").Item(0).InnerText)
                            a = detailForm.DataGridView2.RowCount
                            detailForm.DataGridView2.Item(1, a - 1).Style.BackColor = Color.Orange
                            detailForm.DataGridView2.Item(1, a - 1).Style.SelectionBackColor = Color.Orange
                        End If
                        If element_kanzu(number).SelectNodes("ラスタファイル").Item(0).SelectNodes("ラスタファイル名").Count = 0 Then

                        Else
                            ' Each ラスタファイル名 gets its own row in document order. When there are
                            ' none, nothing follows the count row.
                            For ii As Integer = 0 To element_kanzu(number).SelectNodes("ラスタファイル").Item(0).SelectNodes("ラスタファイル名").Count - 1
                                detailForm.DataGridView2.Rows.Add("", "ラスタファイル名", element_kanzu(number).SelectNodes("ラスタファイル").Item(0).SelectNodes("ラスタファイル名").Item(ii).InnerText)
                                a = detailForm.DataGridView2.RowCount
                                detailForm.DataGridView2.Item(1, a - 1).Style.BackColor = Color.Orange
                                detailForm.DataGridView2.Item(1, a - 1).Style.SelectionBackColor = Color.Orange
                            Next
                        End If
                    End If
                Else
                End If
                ' Facility code, equipment code and end date appear only while kikai_flag2 is
                ' true. Each follows the 格納サブフォルダ rule: no row when the element is missing or
                ' empty.
                If kikai_flag2 Then
                    If element_kanzu(number).SelectNodes("施設コード").Count = 0 Then

                    Else
                        If element_kanzu(number)("施設コード").InnerText = "" Then
                            GoTo Line20
                        End If
                        detailForm.DataGridView2.Rows.Add("施", "設コード", element_kanzu(number)("施設コード").InnerText)
                    End If
' Line20, Line30 and Line40 are only jump targets that skip a single Add. The next field is
' checked in every case.
Line20:
                    If element_kanzu(number).SelectNodes("機器コード").Count = 0 Then

                    Else
                        If element_kanzu(number)("機器コード").InnerText = "" Then
                            GoTo Line30
                        End If
                        detailForm.DataGridView2.Rows.Add("機", "器コード", element_kanzu(number)("機器コード").InnerText)
                    End If
Line30:
                    If element_kanzu(number).SelectNodes("工期終了日").Count = 0 Then

                    Else
                        If element_kanzu(number)("工期終了日").InnerText = "" Then
                            GoTo Line40
                        End If
                        detailForm.DataGridView2.Rows.Add("工", "期終了日", element_kanzu(number)("工期終了日").InnerText)
                    End If
Line40:
                Else

                End If

                If element_kanzu(number).SelectNodes("追加図面種類").Count = 0 Then

                Else
                    ' The heading is left out when both the abbreviation and the summary are
                    ' empty strings. A missing one shows "-" below.
                    If element_kanzu(number).SelectNodes("追加図面種類").Item(0).SelectNodes("追加図面種類-略語").Count > 0 AndAlso element_kanzu(number).SelectNodes("追加図面種類").Item(0).SelectNodes("追加図面種類-略語").Item(0).InnerText = "" AndAlso element_kanzu(number).SelectNodes("追加図面種類").Item(0).SelectNodes("追加図面種類-概要").Count > 0 AndAlso element_kanzu(number).SelectNodes("追加図面種類").Item(0).SelectNodes("追加図面種類-概要").Item(0).InnerText = "" Then
                        GoTo Line50
                    End If
                    ' Once the heading is shown, 略語 and 概要 each get a row, with "-" when the child
                    ' is missing and an empty value when it is present but empty. Example: an
                    ' empty 略語 with no 概要 does not meet the skip test, so the block shows an empty
                    ' abbreviation and "-" for the summary.
                    detailForm.DataGridView2.Rows.Add("追", "加図面種類", "")
                    Dim a As Integer = detailForm.DataGridView2.RowCount
                    detailForm.DataGridView2.Item(2, a - 1).Style.BackColor = Color.LightYellow
                    detailForm.DataGridView2.Item(2, a - 1).Style.SelectionBackColor = Color.LightYellow

                    If element_kanzu(number).SelectNodes("追加図面種類").Item(0).SelectNodes("追加図面種類-略語").Count = 0 Then
                        detailForm.DataGridView2.Rows.Add("", "略語", "-")
                        a = detailForm.DataGridView2.RowCount
                        detailForm.DataGridView2.Item(1, a - 1).Style.BackColor = Color.Orange
                        detailForm.DataGridView2.Item(1, a - 1).Style.SelectionBackColor = Color.Orange
                    Else
                        detailForm.DataGridView2.Rows.Add("", "略語", element_kanzu(number).SelectNodes("追加図面種類").Item(0).SelectNodes("追加図面種類-略語").Item(0).InnerText)
                        a = detailForm.DataGridView2.RowCount
                        detailForm.DataGridView2.Item(1, a - 1).Style.BackColor = Color.Orange
                        detailForm.DataGridView2.Item(1, a - 1).Style.SelectionBackColor = Color.Orange
                    End If
                    If element_kanzu(number).SelectNodes("追加図面種類").Item(0).SelectNodes("追加図面種類-概要").Count = 0 Then
                        detailForm.DataGridView2.Rows.Add("", "概要", "-")
                        a = detailForm.DataGridView2.RowCount
                        detailForm.DataGridView2.Item(1, a - 1).Style.BackColor = Color.Orange
                        detailForm.DataGridView2.Item(1, a - 1).Style.SelectionBackColor = Color.Orange
                    Else
                        detailForm.DataGridView2.Rows.Add("", "概要", element_kanzu(number).SelectNodes("追加図面種類").Item(0).SelectNodes("追加図面種類-概要").Item(0).InnerText)
                        a = detailForm.DataGridView2.RowCount
                        detailForm.DataGridView2.Item(1, a - 1).Style.BackColor = Color.Orange
                        detailForm.DataGridView2.Item(1, a - 1).Style.SelectionBackColor = Color.Orange
                    End If
                End If
' Line50 comes before the その他 section, so skipping the additional-type block never skips the later
' sections.
Line50:
                'その他
                If element_kanzu(number).SelectNodes("その他").Count = 0 Then

                Else
                    ' Section headings such as "その他" and "基準点情報" color the whole row SeaShell
                    ' through its default cell style and keep black text when selected. This sets
                    ' them apart from the LightYellow group headings.
                    detailForm.DataGridView2.Rows.Add("そ", "の他", "")
                    Dim a As Integer = detailForm.DataGridView2.RowCount
                    With detailForm.DataGridView2
                        .Rows(a - 1).DefaultCellStyle.BackColor = Color.SeaShell
                        .Rows(a - 1).DefaultCellStyle.SelectionBackColor = Color.SeaShell
                        .Rows(a - 1).DefaultCellStyle.SelectionForeColor = Color.Black
                    End With
                    If element_kanzu(number).SelectNodes("その他").Item(0).SelectNodes("新規レイヤ").Count = 0 Then

                    Else
                        ' Each 新規レイヤ element under the first その他 becomes a heading followed by 略語
                        ' and 概要 rows, so two layers add six rows.
                        For ii As Integer = 0 To element_kanzu(number).SelectNodes("その他").Item(0).SelectNodes("新規レイヤ").Count - 1
                            detailForm.DataGridView2.Rows.Add("新", "規レイヤ", "")
                            a = detailForm.DataGridView2.RowCount
                            detailForm.DataGridView2.Item(2, a - 1).Style.BackColor = Color.LightYellow
                            detailForm.DataGridView2.Item(2, a - 1).Style.SelectionBackColor = Color.LightYellow
                            If element_kanzu(number).SelectNodes("その他").Item(0).SelectNodes("新規レイヤ").Item(ii).SelectNodes("新規レイヤ-略語").Count = 0 Then
                                detailForm.DataGridView2.Rows.Add("", "略語", "-")
                                a = detailForm.DataGridView2.RowCount
                                detailForm.DataGridView2.Item(1, a - 1).Style.BackColor = Color.Orange
                                detailForm.DataGridView2.Item(1, a - 1).Style.SelectionBackColor = Color.Orange
                            Else
                                detailForm.DataGridView2.Rows.Add("", "略語", element_kanzu(number).SelectNodes("その他").Item(0).SelectNodes("新規レイヤ").Item(ii).SelectNodes("新規レイヤ-略語").Item(0).InnerText)
                                a = detailForm.DataGridView2.RowCount
                                detailForm.DataGridView2.Item(1, a - 1).Style.BackColor = Color.Orange
                                detailForm.DataGridView2.Item(1, a - 1).Style.SelectionBackColor = Color.Orange
                            End If
                            If element_kanzu(number).SelectNodes("その他").Item(0).SelectNodes("新規レイヤ").Item(ii).SelectNodes("新規レイヤ-概要").Count = 0 Then
                                detailForm.DataGridView2.Rows.Add("", "概要", "-")
                                a = detailForm.DataGridView2.RowCount
                                detailForm.DataGridView2.Item(1, a - 1).Style.BackColor = Color.Orange
                                detailForm.DataGridView2.Item(1, a - 1).Style.SelectionBackColor = Color.Orange
                            Else
                                detailForm.DataGridView2.Rows.Add("", "概要", element_kanzu(number).SelectNodes("その他").Item(0).SelectNodes("新規レイヤ").Item(ii).SelectNodes("新規レイヤ-概要").Item(0).InnerText)
                                a = detailForm.DataGridView2.RowCount
                                detailForm.DataGridView2.Item(1, a - 1).Style.BackColor = Color.Orange
                                detailForm.DataGridView2.Item(1, a - 1).Style.SelectionBackColor = Color.Orange
                            End If
                        Next
                    End If
                    ' The two description fields and 予備 add a row only when present. An empty
                    ' element still adds a row with an empty value, which differs from the
                    ' 格納サブフォルダ rule.
                    If element_kanzu(number).SelectNodes("その他").Item(0).SelectNodes("受注者説明文").Count = 0 Then

                    Else
                        detailForm.DataGridView2.Rows.Add("受", "注者説明文", element_kanzu(number).SelectNodes("その他").Item(0).SelectNodes("受注者説明文").Item(0).InnerText)
                    End If
                    If element_kanzu(number).SelectNodes("その他").Item(0).SelectNodes("発注者説明文").Count = 0 Then

                    Else
                        detailForm.DataGridView2.Rows.Add("発", "注者説明文", element_kanzu(number).SelectNodes("その他").Item(0).SelectNodes("発注者説明文").Item(0).InnerText)
                    End If
                    If element_kanzu(number).SelectNodes("その他").Item(0).SelectNodes("予備").Count = 0 Then

                    Else
                        detailForm.DataGridView2.Rows.Add("予", "備", element_kanzu(number).SelectNodes("その他").Item(0).SelectNodes("予備").Item(0).InnerText)
                    End If

                End If
                '基準点情報
                If element_kanzu(number).SelectNodes("基準点情報").Count = 0 Then

                Else
                    detailForm.DataGridView2.Rows.Add("基", "準点情報", "")
                    Dim a As Integer = detailForm.DataGridView2.RowCount
                    With detailForm.DataGridView2
                        .Rows(a - 1).DefaultCellStyle.BackColor = Color.SeaShell
                        .Rows(a - 1).DefaultCellStyle.SelectionBackColor = Color.SeaShell
                        .Rows(a - 1).DefaultCellStyle.SelectionForeColor = Color.Black
                    End With
                    If element_kanzu(number).SelectNodes("基準点情報").Item(0).SelectNodes("測地系").Count = 0 Then

                        ' A missing 測地系 shows "-", and chsokuti is not called in that case.
                        detailForm.DataGridView2.Rows.Add("測", "地系", "-")
                    Else
                        ' The element text is stored in the shared field chesokuti before chsokuti
                        ' is called. The Add reads chesokuti and hensokuti only after that call,
                        ' so this three-step order must be kept.
                        chesokuti = element_kanzu(number).SelectNodes("基準点情報").Item(0).SelectNodes("測地系").Item(0).InnerText
                        chsokuti()
                        detailForm.DataGridView2.Rows.Add("測", "地系", chesokuti + hensokuti)
                    End If
                    ' When 緯度経度 is missing, the placeholder latitude and longitude rows appear
                    ' only if 平面直角座標 is also missing. With plane coordinates present, no latitude
                    ' or longitude rows appear at all.
                    If element_kanzu(number).SelectNodes("基準点情報").Item(0).SelectNodes("緯度経度").Count = 0 Then

                        If element_kanzu(number).SelectNodes("基準点情報").Item(0).SelectNodes("平面直角座標").Count = 0 Then
                            detailForm.DataGridView2.Rows.Add("緯", "度経度", "")
                            a = detailForm.DataGridView2.RowCount
                            detailForm.DataGridView2.Item(2, a - 1).Style.BackColor = Color.LightYellow
                            detailForm.DataGridView2.Item(2, a - 1).Style.SelectionBackColor = Color.LightYellow
                            detailForm.DataGridView2.Rows.Add("", "緯度", "-")
                            a = detailForm.DataGridView2.RowCount
                            detailForm.DataGridView2.Item(1, a - 1).Style.BackColor = Color.Orange
                            detailForm.DataGridView2.Item(1, a - 1).Style.SelectionBackColor = Color.Orange
                            detailForm.DataGridView2.Rows.Add("", "経度", "-")
                            a = detailForm.DataGridView2.RowCount
                            detailForm.DataGridView2.Item(1, a - 1).Style.BackColor = Color.Orange
                            detailForm.DataGridView2.Item(1, a - 1).Style.SelectionBackColor = Color.Orange

                        End If
                    Else
                        ' Each 緯度経度 element adds a heading plus its 緯度 and 経度 rows, so two points
                        ' add six rows. Each child that is missing shows "-".
                        For ii As Integer = 0 To element_kanzu(number).SelectNodes("基準点情報").Item(0).SelectNodes("緯度経度").Count - 1

                            detailForm.DataGridView2.Rows.Add("緯", "度経度", "")
                            a = detailForm.DataGridView2.RowCount
                            detailForm.DataGridView2.Item(2, a - 1).Style.BackColor = Color.LightYellow
                            detailForm.DataGridView2.Item(2, a - 1).Style.SelectionBackColor = Color.LightYellow

                            If element_kanzu(number).SelectNodes("基準点情報").Item(0).SelectNodes("緯度経度").Item(ii).SelectNodes("基準点情報緯度").Count = 0 Then
                                detailForm.DataGridView2.Rows.Add("", "緯度", "-")
                                a = detailForm.DataGridView2.RowCount
                                detailForm.DataGridView2.Item(1, a - 1).Style.BackColor = Color.Orange
                                detailForm.DataGridView2.Item(1, a - 1).Style.SelectionBackColor = Color.Orange
                            Else
                                detailForm.DataGridView2.Rows.Add("", "緯度", element_kanzu(number).SelectNodes("基準点情報").Item(0).SelectNodes("緯度経度").Item(ii).SelectNodes("基準点情報緯度").Item(0).InnerText)
                                a = detailForm.DataGridView2.RowCount
                                detailForm.DataGridView2.Item(1, a - 1).Style.BackColor = Color.Orange
                                detailForm.DataGridView2.Item(1, a - 1).Style.SelectionBackColor = Color.Orange
                            End If
                            If element_kanzu(number).SelectNodes("基準点情報").Item(0).SelectNodes("緯度経度").Item(ii).SelectNodes("基準点情報経度").Count = 0 Then
                                detailForm.DataGridView2.Rows.Add("", "経度", "-")
                                a = detailForm.DataGridView2.RowCount
                                detailForm.DataGridView2.Item(1, a - 1).Style.BackColor = Color.Orange
                                detailForm.DataGridView2.Item(1, a - 1).Style.SelectionBackColor = Color.Orange
                            Else
                                detailForm.DataGridView2.Rows.Add("", "経度", element_kanzu(number).SelectNodes("基準点情報").Item(0).SelectNodes("緯度経度").Item(ii).SelectNodes("基準点情報経度").Item(0).InnerText)
                                a = detailForm.DataGridView2.RowCount
                                detailForm.DataGridView2.Item(1, a - 1).Style.BackColor = Color.Orange
                                detailForm.DataGridView2.Item(1, a - 1).Style.SelectionBackColor = Color.Orange
                            End If

                        Next

                    End If
                    '平面直角座標
                    If element_kanzu(number).SelectNodes("基準点情報").Item(0).SelectNodes("平面直角座標").Count = 0 Then

                        ' This mirrors the check above. When both groups are missing, the
                        ' plane-coordinate placeholder follows the latitude and longitude
                        ' placeholder, so a 基準点情報 with neither group still shows both blocks with
                        ' "-" values.
                        If element_kanzu(number).SelectNodes("基準点情報").Item(0).SelectNodes("緯度経度").Count = 0 Then
                            detailForm.DataGridView2.Rows.Add("平", "面直角座標", "")
                            a = detailForm.DataGridView2.RowCount
                            detailForm.DataGridView2.Item(2, a - 1).Style.BackColor = Color.LightYellow
                            detailForm.DataGridView2.Item(2, a - 1).Style.SelectionBackColor = Color.LightYellow

                            detailForm.DataGridView2.Rows.Add("", "座標系番号", "-")
                            a = detailForm.DataGridView2.RowCount
                            detailForm.DataGridView2.Item(1, a - 1).Style.BackColor = Color.Orange
                            detailForm.DataGridView2.Item(1, a - 1).Style.SelectionBackColor = Color.Orange

                            detailForm.DataGridView2.Rows.Add("", "X座標", "-")
                            a = detailForm.DataGridView2.RowCount
                            detailForm.DataGridView2.Item(1, a - 1).Style.BackColor = Color.Orange
                            detailForm.DataGridView2.Item(1, a - 1).Style.SelectionBackColor = Color.Orange

                            detailForm.DataGridView2.Rows.Add("", "Y座標", "-")
                            a = detailForm.DataGridView2.RowCount
                            detailForm.DataGridView2.Item(1, a - 1).Style.BackColor = Color.Orange
                            detailForm.DataGridView2.Item(1, a - 1).Style.SelectionBackColor = Color.Orange

                        End If
                    Else
                        ' Each 平面直角座標 element adds four rows: a heading plus 座標系番号, X座標 and Y座標,
                        ' with "-" for any missing child.
                        For ii As Integer = 0 To element_kanzu(number).SelectNodes("基準点情報").Item(0).SelectNodes("平面直角座標").Count - 1
                            detailForm.DataGridView2.Rows.Add("平", "面直角座標", "")
                            a = detailForm.DataGridView2.RowCount
                            detailForm.DataGridView2.Item(2, a - 1).Style.BackColor = Color.LightYellow
                            detailForm.DataGridView2.Item(2, a - 1).Style.SelectionBackColor = Color.LightYellow
                            If element_kanzu(number).SelectNodes("基準点情報").Item(0).SelectNodes("平面直角座標").Item(ii).SelectNodes("基準点情報平面直角座標系番号").Count = 0 Then
                                detailForm.DataGridView2.Rows.Add("", "座標系番号", "-")
                                a = detailForm.DataGridView2.RowCount
                                detailForm.DataGridView2.Item(1, a - 1).Style.BackColor = Color.Orange
                                detailForm.DataGridView2.Item(1, a - 1).Style.SelectionBackColor = Color.Orange
                            Else
                                detailForm.DataGridView2.Rows.Add("", "座標系番号", element_kanzu(number).SelectNodes("基準点情報").Item(0).SelectNodes("平面直角座標").Item(ii).SelectNodes("基準点情報平面直角座標系番号").Item(0).InnerText)
                                a = detailForm.DataGridView2.RowCount
                                detailForm.DataGridView2.Item(1, a - 1).Style.BackColor = Color.Orange
                                detailForm.DataGridView2.Item(1, a - 1).Style.SelectionBackColor = Color.Orange
                            End If
                            If element_kanzu(number).SelectNodes("基準点情報").Item(0).SelectNodes("平面直角座標").Item(ii).SelectNodes("基準点情報平面直角座標X座標").Count = 0 Then
                                detailForm.DataGridView2.Rows.Add("", "X座標", "-")
                                a = detailForm.DataGridView2.RowCount
                                detailForm.DataGridView2.Item(1, a - 1).Style.BackColor = Color.Orange
                                detailForm.DataGridView2.Item(1, a - 1).Style.SelectionBackColor = Color.Orange
                            Else
                                detailForm.DataGridView2.Rows.Add("", "X座標", element_kanzu(number).SelectNodes("基準点情報").Item(0).SelectNodes("平面直角座標").Item(ii).SelectNodes("基準点情報平面直角座標X座標").Item(0).InnerText)
                                a = detailForm.DataGridView2.RowCount
                                detailForm.DataGridView2.Item(1, a - 1).Style.BackColor = Color.Orange
                                detailForm.DataGridView2.Item(1, a - 1).Style.SelectionBackColor = Color.Orange
                            End If
                            If element_kanzu(number).SelectNodes("基準点情報").Item(0).SelectNodes("平面直角座標").Item(ii).SelectNodes("基準点情報平面直角座標Y座標").Count = 0 Then
                                detailForm.DataGridView2.Rows.Add("", "Y座標", "-")
                                a = detailForm.DataGridView2.RowCount
                                detailForm.DataGridView2.Item(1, a - 1).Style.BackColor = Color.Orange
                                detailForm.DataGridView2.Item(1, a - 1).Style.SelectionBackColor = Color.Orange
                            Else
                                detailForm.DataGridView2.Rows.Add("", "Y座標", element_kanzu(number).SelectNodes("基準点情報").Item(0).SelectNodes("平面直角座標").Item(ii).SelectNodes("基準点情報平面直角座標Y座標").Item(0).InnerText)
                                a = detailForm.DataGridView2.RowCount
                                detailForm.DataGridView2.Item(1, a - 1).Style.BackColor = Color.Orange
                                detailForm.DataGridView2.Item(1, a - 1).Style.SelectionBackColor = Color.Orange
                            End If

                        Next
                    End If

                End If
            Catch er As System.Exception
            End Try
            ' Any exception inside the Try ends the filling silently. Examples are a missing
            ' draffile, a non-numeric cell 10, or an index past the last 図面情報, for which the node
            ' list returns Nothing. The form still opens with whatever rows were added before the
            ' failure.
            detailForm.Show()
        End If
        ' Focus moves to TableLayoutPanel4 after every content click in the grid, whichever column
        ' was hit.
        TableLayoutPanel4.Select()
    End Sub

    ''' <summary>
    ''' Returns True only when target, once made absolute, lies below baseFolder.
    ''' </summary>
    Private Function IsInsideFolder(ByVal baseFolder As String, ByVal target As String) As Boolean
        Try
            ' Trailing separators are trimmed and exactly one is appended, so "C:\work\DRAWINGF"
            ' and "C:\work\DRAWINGF\" both become "C:\work\DRAWINGF\". A sibling such as
            ' "C:\work\DRAWINGF2\a.dat" then fails the prefix test, which it would pass against
            ' "C:\work\DRAWINGF" without the separator.
            Dim baseFull As String = Path.GetFullPath(baseFolder).TrimEnd(Path.DirectorySeparatorChar, Path.AltDirectorySeparatorChar) & Path.DirectorySeparatorChar
            ' GetFullPath resolves relative segments before the comparison, so
            ' "C:\work\DRAWINGF\..\x.dat" becomes "C:\work\x.dat" and fails the prefix test. A
            ' relative input is resolved against the current directory.
            Dim targetFull As String = Path.GetFullPath(target)
            ' The comparison ignores case, so "c:\WORK\drawingf\a.dat" counts as inside
            ' "C:\work\DRAWINGF".
            Return targetFull.StartsWith(baseFull, StringComparison.OrdinalIgnoreCase)
        Catch ex As System.Exception
            ' Any exception from GetFullPath, for example from invalid path characters or a
            ' Nothing argument, makes the result False, so the caller shows the "cannot open"
            ' message.
            Return False
        End Try
    End Function

End Class
