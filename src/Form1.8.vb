' Handles clicks in the zumen grid in two ways. A click in the "図 面 名" column builds a path under
' root from the file name two columns to the right and opens that file with the shell. A click in
' the "詳細情報表示" column reloads drafile as XML and picks one 図面情報 element by the number in cell 10
' of the row. It then lists that element's children as label/value rows in a new Form3. The form
' fields openfile, drafile, root, h20, h22, kikai_flag, denki_flag, chesokuti and hensokuti are
' read here and set elsewhere. IsUnderFolder limits opened files to paths inside root.
Imports System.Xml
Imports System.IO
Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The two If blocks below test different column names, so one click runs at most one of them.
    ''' The open-file branch needs no XML. The detail branch needs drafile to name a readable XML
    ''' file.
    ''' </summary>
    Private Sub zumen_CellContentClick(sender As Object, e As DataGridViewCellEventArgs) Handles zumen.CellContentClick
        Dim view As DataGridView = CType(sender, DataGridView)

        Dim zumen_path As String
        ' A RowIndex of -1 means the column header was clicked, so header clicks do nothing.
        If e.RowIndex >= 0 And view.Columns(e.ColumnIndex).Name = "図 面 名" Then

            ' The grid layout puts the stored file name two columns right of the drawing-name
            ' column. The Object value is assigned to a String without an explicit conversion.
            Dim hyou As String = view(e.ColumnIndex + 2, e.RowIndex).Value
            ' Dir returns only the file name of openfile. When the opened file is itself a drawing
            ' list, the drawing files sit directly in root: with root "C:\w" and hyou "A.P21" the
            ' path is "C:\w\A.P21".
            If Dir(openfile) = "DRAWINGS.XML" Or Dir(openfile) = "DRAWING.XML" Then
                zumen_path = root & "\" & hyou
            ElseIf Dir(openfile) = "INDEX_C.XML" And Dir(drafile) = "DRAWINGS.XML" Then
                zumen_path = root & "\" & "DRAWINGS" & "\" & hyou
            ElseIf Dir(openfile) = "INDEX_D.XML" And Dir(drafile) = "DRAWING.XML" Then
                zumen_path = root & "\" & "DRAWING" & "\" & hyou
            ElseIf Dir(openfile) = "INDEX_EC.XML" And Dir(drafile) = "DRAWINGS.XML" Then
                zumen_path = root & "\" & "DRAWINGS" & "\" & hyou
            ElseIf Dir(openfile) = "INDEX_ED.XML" And Dir(drafile) = "DRAWING.XML" Then
                zumen_path = root & "\" & "DRAWING" & "\" & hyou
            ElseIf Dir(openfile) = "INDEX_MD.XML" And Dir(drafile) = "DRAWING.XML" Then
                zumen_path = root & "\" & "DRAWING" & "\" & hyou
            ElseIf Dir(openfile) = "INDEX_MC.XML" And Dir(drafile) = "DRAWINGS.XML" Then
                zumen_path = root & "\" & "DRAWINGS" & "\" & hyou
            Else
                ' An empty path makes File.Exists return False below, so an unmatched file
                ' combination is reported as a missing file.
                zumen_path = ""
            End If
            ' This rejects a hyou that resolves outside root, such as "..\x.txt" or an absolute
            ' path. The blanked path is then reported as missing, just like an unmatched
            ' combination.
            If zumen_path <> "" AndAlso Not IsUnderFolder(root, zumen_path) Then
                zumen_path = ""
            End If
            If System.IO.File.Exists(zumen_path) = True Then
                Try
                    ' The file is started by path, so Windows picks the program associated with
                    ' its extension.
                    System.Diagnostics.Process.Start(zumen_path)
                Catch ex As Exception
                    ' Every exception from Process.Start ends up here and gets this same message,
                    ' whatever its cause.
                    MsgBox("関連付けされたアプリケーションがありません。", MsgBoxStyle.Information, "ファイルを開く")
                End Try
            Else
                MsgBox("指定されたファイルが存在しません。", MsgBoxStyle.Information, "ファイルを開く")
            End If
        End If


        ' Detail branch: builds a new Form3 and fills its DataGridView2 with one row per displayed
        ' field.
        If e.RowIndex >= 0 And view.Columns(e.ColumnIndex).Name = "詳細情報表示" Then
            ' A fresh Form3 is made on each click and shown without waiting, so several detail
            ' windows can be open at once.
            Dim detailForm As New Form3

            ' The drawing name is read seven columns left of the clicked column. With the detail
            ' column at index 8, that is index 1.
            detailForm.Label1.Text = "図面名：" + view(e.ColumnIndex - 7, e.RowIndex).Value

            Try
                Dim xml_document As XmlDocument = New XmlDocument()
                ' Cell 10 holds a zero-based position in the 図面情報 list built below. A non-numeric
                ' value makes CInt throw, and the Catch then ends the handler.
                Dim index As Integer = CInt(zumen.Rows(e.RowIndex).Cells(10).Value)
                Dim xe As XmlNodeList
                ' The file is read again on every click, so the details reflect drafile as it is
                ' on disk at that moment.
                xml_document.Load(drafile)

                ' GetElementsByTagName returns every 図面情報 element at any depth, in document order.
                ' That order must match the numbers stored in cell 10.
                xe = xml_document.GetElementsByTagName("図面情報")

                ' SelectNodes with a bare name looks only at direct children. An index past the
                ' end makes xe.Item return Nothing, and the resulting exception reaches the Catch.
                ' A missing element shows "-", and the label is split across columns 0 and 1.
                If xe.Item(index).SelectNodes("図面ファイル名").Count = 0 Then
                    detailForm.DataGridView2.Rows.Add("フ", "ァイル名", "-")
                Else
                    ' The element indexer returns the first child with that name, which
                    ' SelectNodes has just shown to exist.
                    detailForm.DataGridView2.Rows.Add("フ", "ァイル名", xe.Item(index)("図面ファイル名").InnerText)
                End If
                If xe.Item(index).SelectNodes("図面ファイル作成ソフトウェア名").Count = 0 Then
                    detailForm.DataGridView2.Rows.Add("作", "成ソフトウェア名", "-")
                Else
                    detailForm.DataGridView2.Rows.Add("作", "成ソフトウェア名", xe.Item(index)("図面ファイル作成ソフトウェア名").InnerText)
                End If

                ' 格納サブフォルダ gets a row only when present and non-empty. It never gets a "-"
                ' placeholder.
                If xe.Item(index).SelectNodes("格納サブフォルダ").Count = 0 Then
                Else
                    If xe.Item(index)("格納サブフォルダ").InnerText = "" Then
                    Else
                        detailForm.DataGridView2.Rows.Add("格", "納サブフォルダ", xe.Item(index)("格納サブフォルダ").InnerText)
                    End If

                End If

                ' The SXF, SAF and raster rows appear only when h20 or h22 is True.
                If h20 = True Or h22 = True Then
                    If xe.Item(index).SelectNodes("SXFのバージョン").Count = 0 Then
                        detailForm.DataGridView2.Rows.Add("S", "XFのバージョン", "-")
                    Else
                        detailForm.DataGridView2.Rows.Add("S", "XFのバージョン", xe.Item(index)("SXFのバージョン").InnerText)

                    End If
                    If xe.Item(index).SelectNodes("SAFファイル名").Count = 0 Then
                        detailForm.DataGridView2.Rows.Add("S", "AFファイル名", "-")
                    Else
                        detailForm.DataGridView2.Rows.Add("S", "AFファイル名", xe.Item(index)("SAFファイル名").InnerText)
                    End If

                    ' A group is shown as a header row with a LightYellow value cell, followed by
                    ' child rows with an Orange label cell. With no ラスタファイル element, the header
                    ' and a "-" count row are still added.
                    If xe.Item(index).SelectNodes("ラスタファイル").Count = 0 Then
                        Dim num As Integer

                        detailForm.DataGridView2.Rows.Add("ラ", "スタファイル", "")
                        ' RowCount is read after each Add, and RowCount - 1 is taken as the row to
                        ' colour.
                        num = detailForm.DataGridView2.RowCount

                        detailForm.DataGridView2(2, num - 1).Style.BackColor = Color.LightYellow
                        detailForm.DataGridView2(2, num - 1).Style.SelectionBackColor = Color.LightYellow

                        detailForm.DataGridView2.Rows.Add("", "ラスタファイル数", "-")
                        num = detailForm.DataGridView2.RowCount

                        detailForm.DataGridView2(1, num - 1).Style.BackColor = Color.Orange
                        detailForm.DataGridView2(1, num - 1).Style.SelectionBackColor = Color.Orange

                    Else
                        Dim num As Integer

                        detailForm.DataGridView2.Rows.Add("ラ", "スタファイル", "")
                        num = detailForm.DataGridView2.RowCount

                        detailForm.DataGridView2(2, num - 1).Style.BackColor = Color.LightYellow
                        detailForm.DataGridView2(2, num - 1).Style.SelectionBackColor = Color.LightYellow

                        ' Only the first ラスタファイル element is read. Any later ones are ignored.
                        If xe.Item(index).SelectNodes("ラスタファイル").Item(0).SelectNodes("ラスタファイル数").Count = 0 Then
                            detailForm.DataGridView2.Rows.Add("", "ラスタファイル数", "-")
                            num = detailForm.DataGridView2.RowCount

                            detailForm.DataGridView2(1, num - 1).Style.BackColor = Color.Orange
                            detailForm.DataGridView2(1, num - 1).Style.SelectionBackColor = Color.Orange
                        Else
                            detailForm.DataGridView2.Rows.Add("", "ラスタファイル数", xe.Item(index).SelectNodes("ラスタファイル").Item(0).SelectNodes("ラスタファイル数").Item(0).InnerText)
                            num = detailForm.DataGridView2.RowCount

                            detailForm.DataGridView2(1, num - 1).Style.BackColor = Color.Orange
                            detailForm.DataGridView2(1, num - 1).Style.SelectionBackColor = Color.Orange
                        End If

                        If xe.Item(index).SelectNodes("ラスタファイル").Item(0).SelectNodes("ラスタファイル名").Count = 0 Then
                        Else
                            ' One row is added per ラスタファイル名 child. For example, three names give
                            ' three Orange-labelled rows after the count row.
                            For k = 0 To xe.Item(index).SelectNodes("ラスタファイル").Item(0).SelectNodes("ラスタファイル名").Count - 1

                                detailForm.DataGridView2.Rows.Add("", "ラスタファイル名", xe.Item(index).SelectNodes("ラスタファイル").Item(0).SelectNodes("ラスタファイル名").Item(k).InnerText)
                                num = detailForm.DataGridView2.RowCount

                                detailForm.DataGridView2(1, num - 1).Style.BackColor = Color.Orange
                                detailForm.DataGridView2(1, num - 1).Style.SelectionBackColor = Color.Orange
                            Next

                        End If
                    End If
                End If

                ' The three rows in this block are optional: each is added only when the element
                ' exists and its text is non-empty.
                If kikai_flag = True Then
                    If xe.Item(index).SelectNodes("施設コード").Count = 0 Then
                    Else
                        If xe.Item(index)("施設コード").InnerText = "" Then
                        Else
                            detailForm.DataGridView2.Rows.Add("施", "設コード", xe.Item(index)("施設コード").InnerText)
                        End If

                    End If


                    If xe.Item(index).SelectNodes("機器コード").Count = 0 Then
                    Else
                        If xe.Item(index)("機器コード").InnerText = "" Then
                        Else
                            detailForm.DataGridView2.Rows.Add("機", "器コード", xe.Item(index)("機器コード").InnerText)
                        End If

                    End If

                    If xe.Item(index).SelectNodes("工期終了日").Count = 0 Then
                    Else
                        If xe.Item(index)("工期終了日").InnerText = "" Then
                        Else
                            detailForm.DataGridView2.Rows.Add("工", "期終了日", xe.Item(index)("工期終了日").InnerText)
                        End If

                    End If

                Else
                End If

                ' The 追加図面種類 group is shown only when denki_flag is False.
                If denki_flag = True Then
                Else
                    If xe.Item(index).SelectNodes("追加図面種類").Count = 0 Then
                    Else
                        ' The group is suppressed only when both 略語 and 概要 exist and both are
                        ' empty. If 略語 is empty and 概要 is missing, the group still shows, with ""
                        ' for 略語 and "-" for 概要.
                        If xe.Item(index).SelectNodes("追加図面種類").Item(0).SelectNodes("追加図面種類-略語").Count > 0 AndAlso xe.Item(index).SelectNodes("追加図面種類").Item(0).SelectNodes("追加図面種類-略語").Item(0).InnerText = "" AndAlso xe.Item(index).SelectNodes("追加図面種類").Item(0).SelectNodes("追加図面種類-概要").Count > 0 AndAlso xe.Item(index).SelectNodes("追加図面種類").Item(0).SelectNodes("追加図面種類-概要").Item(0).InnerText = "" Then
                        Else
                            Dim num As Integer

                            detailForm.DataGridView2.Rows.Add("追", "加図面種類", "")
                            num = detailForm.DataGridView2.RowCount

                            detailForm.DataGridView2(2, num - 1).Style.BackColor = Color.LightYellow
                            detailForm.DataGridView2(2, num - 1).Style.SelectionBackColor = Color.LightYellow

                            ' As with the raster group, only the first 追加図面種類 element is read. A
                            ' missing sub-element shows "-".
                            If xe.Item(index).SelectNodes("追加図面種類").Item(0).SelectNodes("追加図面種類-略語").Count = 0 Then
                                detailForm.DataGridView2.Rows.Add("", "略語", "-")
                                num = detailForm.DataGridView2.RowCount

                                detailForm.DataGridView2(1, num - 1).Style.BackColor = Color.Orange
                                detailForm.DataGridView2(1, num - 1).Style.SelectionBackColor = Color.Orange
                            Else
                                detailForm.DataGridView2.Rows.Add("", "略語", xe.Item(index).SelectNodes("追加図面種類").Item(0).SelectNodes("追加図面種類-略語").Item(0).InnerText)
                                num = detailForm.DataGridView2.RowCount

                                detailForm.DataGridView2(1, num - 1).Style.BackColor = Color.Orange
                                detailForm.DataGridView2(1, num - 1).Style.SelectionBackColor = Color.Orange
                            End If

                            If xe.Item(index).SelectNodes("追加図面種類").Item(0).SelectNodes("追加図面種類-概要").Count = 0 Then
                                detailForm.DataGridView2.Rows.Add("", "概要", "-")
                                num = detailForm.DataGridView2.RowCount

                                detailForm.DataGridView2(1, num - 1).Style.BackColor = Color.Orange
                                detailForm.DataGridView2(1, num - 1).Style.SelectionBackColor = Color.Orange
                            Else
                                detailForm.DataGridView2.Rows.Add("", "概要", xe.Item(index).SelectNodes("追加図面種類").Item(0).SelectNodes("追加図面種類-概要").Item(0).InnerText)
                                num = detailForm.DataGridView2.RowCount

                                detailForm.DataGridView2(1, num - 1).Style.BackColor = Color.Orange
                                detailForm.DataGridView2(1, num - 1).Style.SelectionBackColor = Color.Orange
                            End If

                        End If
                    End If
                End If

                ' Section headings such as その他 colour the whole row SeaShell with black selected
                ' text. Group headers colour only the value cell.
                If xe.Item(index).SelectNodes("その他").Count = 0 Then
                Else

                    detailForm.DataGridView2.Rows.Add("そ", "の他", "")
                    Dim num As Integer = detailForm.DataGridView2.RowCount

                    With detailForm.DataGridView2
                        .Rows(num - 1).DefaultCellStyle.BackColor = Color.SeaShell
                        .Rows(num - 1).DefaultCellStyle.SelectionBackColor = Color.SeaShell
                        .Rows(num - 1).DefaultCellStyle.SelectionForeColor = Color.Black
                    End With

                    If xe.Item(index).SelectNodes("その他").Item(0).SelectNodes("新規レイヤ").Count = 0 Then
                    Else
                        ' Each 新規レイヤ adds a header row plus 略語 and 概要 rows, so two layers add six
                        ' rows.
                        For k = 0 To xe.Item(index).SelectNodes("その他").Item(0).SelectNodes("新規レイヤ").Count - 1
                            detailForm.DataGridView2.Rows.Add("新", "規レイヤ", "")


                            num = detailForm.DataGridView2.RowCount
                            detailForm.DataGridView2(2, num - 1).Style.BackColor = Color.LightYellow
                            detailForm.DataGridView2(2, num - 1).Style.SelectionBackColor = Color.LightYellow
                            ' Item(k) selects the k-th 新規レイヤ under the first その他. Its sub-elements
                            ' are again looked up as direct children.
                            If xe.Item(index).SelectNodes("その他").Item(0).SelectNodes("新規レイヤ").Item(k).SelectNodes("新規レイヤ-略語").Count = 0 Then
                                detailForm.DataGridView2.Rows.Add("", "略語", "-")
                                num = detailForm.DataGridView2.RowCount

                                detailForm.DataGridView2(1, num - 1).Style.BackColor = Color.Orange
                                detailForm.DataGridView2(1, num - 1).Style.SelectionBackColor = Color.Orange
                            Else
                                detailForm.DataGridView2.Rows.Add("", "略語", xe.Item(index).SelectNodes("その他").Item(0).SelectNodes("新規レイヤ").Item(k).SelectNodes("新規レイヤ-略語").Item(0).InnerText)
                                num = detailForm.DataGridView2.RowCount

                                detailForm.DataGridView2(1, num - 1).Style.BackColor = Color.Orange
                                detailForm.DataGridView2(1, num - 1).Style.SelectionBackColor = Color.Orange

                            End If

                            If xe.Item(index).SelectNodes("その他").Item(0).SelectNodes("新規レイヤ").Item(k).SelectNodes("新規レイヤ-概要").Count = 0 Then
                                detailForm.DataGridView2.Rows.Add("", "概要", "-")
                                num = detailForm.DataGridView2.RowCount

                                detailForm.DataGridView2(1, num - 1).Style.BackColor = Color.Orange
                                detailForm.DataGridView2(1, num - 1).Style.SelectionBackColor = Color.Orange
                            Else
                                detailForm.DataGridView2.Rows.Add("", "概要", xe.Item(index).SelectNodes("その他").Item(0).SelectNodes("新規レイヤ").Item(k).SelectNodes("新規レイヤ-概要").Item(0).InnerText)
                                num = detailForm.DataGridView2.RowCount

                                detailForm.DataGridView2(1, num - 1).Style.BackColor = Color.Orange
                                detailForm.DataGridView2(1, num - 1).Style.SelectionBackColor = Color.Orange

                            End If

                        Next
                    End If

                    ' The two description rows are added whenever the element exists, even with
                    ' empty text. There is no "-" row when the element is missing.
                    If xe.Item(index).SelectNodes("その他").Item(0).SelectNodes("受注者説明文").Count = 0 Then
                    Else
                        detailForm.DataGridView2.Rows.Add("受", "注者説明文", xe.Item(index).SelectNodes("その他").Item(0).SelectNodes("受注者説明文").Item(0).InnerText)

                    End If

                    If xe.Item(index).SelectNodes("その他").Item(0).SelectNodes("発注者説明文").Count = 0 Then
                    Else
                        detailForm.DataGridView2.Rows.Add("発", "注者説明文", xe.Item(index).SelectNodes("その他").Item(0).SelectNodes("発注者説明文").Item(0).InnerText)

                    End If

                    If xe.Item(index).SelectNodes("その他").Item(0).SelectNodes("予備").Count = 0 Then
                    Else
                        ' Every 予備 child adds its own row, in document order.
                        For k = 0 To xe.Item(index).SelectNodes("その他").Item(0).SelectNodes("予備").Count - 1
                            detailForm.DataGridView2.Rows.Add("予", "備", xe.Item(index).SelectNodes("その他").Item(0).SelectNodes("予備").Item(k).InnerText)
                        Next
                    End If


                End If

                ' The 基準点情報 section uses the same SeaShell heading style as その他.
                If xe.Item(index).SelectNodes("基準点情報").Count = 0 Then
                Else

                    detailForm.DataGridView2.Rows.Add("基", "準点情報", "")
                    Dim num As Integer = detailForm.DataGridView2.RowCount

                    With detailForm.DataGridView2
                        .Rows(num - 1).DefaultCellStyle.BackColor = Color.SeaShell
                        .Rows(num - 1).DefaultCellStyle.SelectionBackColor = Color.SeaShell
                        .Rows(num - 1).DefaultCellStyle.SelectionForeColor = Color.Black
                    End With

                    If xe.Item(index).SelectNodes("基準点情報").Item(0).SelectNodes("測地系").Count = 0 Then
                        detailForm.DataGridView2.Rows.Add("測", "地系", "-")
                    Else
                        ' chesokuti is set just before chsokuti() is called. The row shows
                        ' chesokuti followed by hensokuti, as both stand after that call.
                        chesokuti = xe.Item(index).SelectNodes("基準点情報").Item(0).SelectNodes("測地系").Item(0).InnerText
                        chsokuti()
                        detailForm.DataGridView2.Rows.Add("測", "地系", chesokuti + hensokuti)
                    End If

                    ' Placeholder groups appear only when neither 緯度経度 nor 平面直角座標 exists; this
                    ' block adds the 緯度経度 placeholder. If only one kind exists, the other kind
                    ' gets no rows at all. Two 緯度経度 and no 平面直角座標 give two groups of three rows
                    ' each.
                    If xe.Item(index).SelectNodes("基準点情報").Item(0).SelectNodes("緯度経度").Count = 0 Then
                        If xe.Item(index).SelectNodes("基準点情報").Item(0).SelectNodes("平面直角座標").Count = 0 Then
                            detailForm.DataGridView2.Rows.Add("緯", "度経度", "")
                            num = detailForm.DataGridView2.RowCount

                            detailForm.DataGridView2(2, num - 1).Style.BackColor = Color.LightYellow
                            detailForm.DataGridView2(2, num - 1).Style.SelectionBackColor = Color.LightYellow

                            detailForm.DataGridView2.Rows.Add("", "緯度", "-")
                            num = detailForm.DataGridView2.RowCount

                            detailForm.DataGridView2(1, num - 1).Style.BackColor = Color.Orange
                            detailForm.DataGridView2(1, num - 1).Style.SelectionBackColor = Color.Orange

                            detailForm.DataGridView2.Rows.Add("", "経度", "-")
                            num = detailForm.DataGridView2.RowCount

                            detailForm.DataGridView2(1, num - 1).Style.BackColor = Color.Orange
                            detailForm.DataGridView2(1, num - 1).Style.SelectionBackColor = Color.Orange
                        End If

                    Else
                        ' Each 緯度経度 element gives a header row and then 緯度 and 経度 rows, with "-"
                        ' for a missing value.
                        For k = 0 To xe.Item(index).SelectNodes("基準点情報").Item(0).SelectNodes("緯度経度").Count - 1
                            detailForm.DataGridView2.Rows.Add("緯", "度経度", "")
                            num = detailForm.DataGridView2.RowCount

                            detailForm.DataGridView2(2, num - 1).Style.BackColor = Color.LightYellow
                            detailForm.DataGridView2(2, num - 1).Style.SelectionBackColor = Color.LightYellow

                            If xe.Item(index).SelectNodes("基準点情報").Item(0).SelectNodes("緯度経度").Item(k).SelectNodes("基準点情報緯度").Count = 0 Then


                                detailForm.DataGridView2.Rows.Add("", "緯度", "-")
                                num = detailForm.DataGridView2.RowCount

                                detailForm.DataGridView2(1, num - 1).Style.BackColor = Color.Orange
                                detailForm.DataGridView2(1, num - 1).Style.SelectionBackColor = Color.Orange
                            Else

                                detailForm.DataGridView2.Rows.Add("", "緯度", xe.Item(index).SelectNodes("基準点情報").Item(0).SelectNodes("緯度経度").Item(k).SelectNodes("基準点情報緯度").Item(0).InnerText)
                                num = detailForm.DataGridView2.RowCount

                                detailForm.DataGridView2(1, num - 1).Style.BackColor = Color.Orange
                                detailForm.DataGridView2(1, num - 1).Style.SelectionBackColor = Color.Orange
                            End If


                            If xe.Item(index).SelectNodes("基準点情報").Item(0).SelectNodes("緯度経度").Item(k).SelectNodes("基準点情報経度").Count = 0 Then


                                detailForm.DataGridView2.Rows.Add("", "経度", "-")
                                num = detailForm.DataGridView2.RowCount

                                detailForm.DataGridView2(1, num - 1).Style.BackColor = Color.Orange
                                detailForm.DataGridView2(1, num - 1).Style.SelectionBackColor = Color.Orange
                            Else

                                detailForm.DataGridView2.Rows.Add("", "経度", xe.Item(index).SelectNodes("基準点情報").Item(0).SelectNodes("緯度経度").Item(k).SelectNodes("基準点情報経度").Item(0).InnerText)
                                num = detailForm.DataGridView2.RowCount

                                detailForm.DataGridView2(1, num - 1).Style.BackColor = Color.Orange
                                detailForm.DataGridView2(1, num - 1).Style.SelectionBackColor = Color.Orange
                            End If


                        Next

                    End If

                    ' This mirrors the 緯度経度 block. The placeholder here is added in the same case,
                    ' so an empty 基準点情報 shows both placeholder groups.
                    If xe.Item(index).SelectNodes("基準点情報").Item(0).SelectNodes("平面直角座標").Count = 0 Then
                        If xe.Item(index).SelectNodes("基準点情報").Item(0).SelectNodes("緯度経度").Count = 0 Then
                            detailForm.DataGridView2.Rows.Add("平", "面直角座標", "")
                            num = detailForm.DataGridView2.RowCount

                            detailForm.DataGridView2(2, num - 1).Style.BackColor = Color.LightYellow
                            detailForm.DataGridView2(2, num - 1).Style.SelectionBackColor = Color.LightYellow

                            detailForm.DataGridView2.Rows.Add("", "座標系番号", "-")
                            num = detailForm.DataGridView2.RowCount

                            detailForm.DataGridView2(1, num - 1).Style.BackColor = Color.Orange
                            detailForm.DataGridView2(1, num - 1).Style.SelectionBackColor = Color.Orange

                            detailForm.DataGridView2.Rows.Add("", "X座標", "-")
                            num = detailForm.DataGridView2.RowCount

                            detailForm.DataGridView2(1, num - 1).Style.BackColor = Color.Orange
                            detailForm.DataGridView2(1, num - 1).Style.SelectionBackColor = Color.Orange

                            detailForm.DataGridView2.Rows.Add("", "Y座標", "-")
                            num = detailForm.DataGridView2.RowCount

                            detailForm.DataGridView2(1, num - 1).Style.BackColor = Color.Orange
                            detailForm.DataGridView2(1, num - 1).Style.SelectionBackColor = Color.Orange

                        End If

                    Else

                        ' Each 平面直角座標 element adds a header row and then three child rows: 座標系番号,
                        ' X座標 and Y座標.
                        For k = 0 To xe.Item(index).SelectNodes("基準点情報").Item(0).SelectNodes("平面直角座標").Count - 1
                            detailForm.DataGridView2.Rows.Add("平", "面直角座標", "")

                            num = detailForm.DataGridView2.RowCount

                            detailForm.DataGridView2(2, num - 1).Style.BackColor = Color.LightYellow
                            detailForm.DataGridView2(2, num - 1).Style.SelectionBackColor = Color.LightYellow

                            If xe.Item(index).SelectNodes("基準点情報").Item(0).SelectNodes("平面直角座標").Item(k).SelectNodes("基準点情報平面直角座標系番号").Count = 0 Then

                                detailForm.DataGridView2.Rows.Add("", "座標系番号", "-")

                                num = detailForm.DataGridView2.RowCount

                                detailForm.DataGridView2(1, num - 1).Style.BackColor = Color.Orange
                                detailForm.DataGridView2(1, num - 1).Style.SelectionBackColor = Color.Orange
                            Else

                                detailForm.DataGridView2.Rows.Add("", "座標系番号", xe.Item(index).SelectNodes("基準点情報").Item(0).SelectNodes("平面直角座標").Item(k).SelectNodes("基準点情報平面直角座標系番号").Item(0).InnerText)
                                num = detailForm.DataGridView2.RowCount

                                detailForm.DataGridView2(1, num - 1).Style.BackColor = Color.Orange
                                detailForm.DataGridView2(1, num - 1).Style.SelectionBackColor = Color.Orange
                            End If


                            If xe.Item(index).SelectNodes("基準点情報").Item(0).SelectNodes("平面直角座標").Item(k).SelectNodes("基準点情報平面直角座標X座標").Count = 0 Then

                                detailForm.DataGridView2.Rows.Add("", "X座標", "-")

                                num = detailForm.DataGridView2.RowCount

                                detailForm.DataGridView2(1, num - 1).Style.BackColor = Color.Orange
                                detailForm.DataGridView2(1, num - 1).Style.SelectionBackColor = Color.Orange
                            Else

                                detailForm.DataGridView2.Rows.Add("", "X座標", xe.Item(index).SelectNodes("基準点情報").Item(0).SelectNodes("平面直角座標").Item(k).SelectNodes("基準点情報平面直角座標X座標").Item(0).InnerText)
                                num = detailForm.DataGridView2.RowCount

                                detailForm.DataGridView2(1, num - 1).Style.BackColor = Color.Orange
                                detailForm.DataGridView2(1, num - 1).Style.SelectionBackColor = Color.Orange
                            End If

                            If xe.Item(index).SelectNodes("基準点情報").Item(0).SelectNodes("平面直角座標").Item(k).SelectNodes("基準点情報平面直角座標Y座標").Count = 0 Then

                                detailForm.DataGridView2.Rows.Add("", "Y座標", "-")

                                num = detailForm.DataGridView2.RowCount

                                detailForm.DataGridView2(1, num - 1).Style.BackColor = Color.Orange
                                detailForm.DataGridView2(1, num - 1).Style.SelectionBackColor = Color.Orange
                            Else

                                detailForm.DataGridView2.Rows.Add("", "Y座標", xe.Item(index).SelectNodes("基準点情報").Item(0).SelectNodes("平面直角座標").Item(k).SelectNodes("基準点情報平面直角座標Y座標").Item(0).InnerText)
                                num = detailForm.DataGridView2.RowCount

                                detailForm.DataGridView2(1, num - 1).Style.BackColor = Color.Orange
                                detailForm.DataGridView2(1, num - 1).Style.SelectionBackColor = Color.Orange
                            End If
                        Next

                    End If

                End If
            Catch ex As Exception
                ' Any failure while loading, indexing or reading nodes ends the handler here.
                ' detailForm is then never shown, and the rows already added go with it.
                Exit Sub
            End Try

            ' Show, not ShowDialog, so the main form stays usable while details are open.
            detailForm.Show()
        End If
    End Sub

    ''' <summary>
    ''' Returns True only when target's full path lies inside folder. The check is case-insensitive.
    ''' </summary>
    Private Function IsUnderFolder(ByVal folder As String, ByVal target As String) As Boolean
        Try
            ' The trailing separator keeps a sibling with a longer name from passing the prefix
            ' test. With folder "C:\w", basePath is "C:\w\", and "C:\w2\a" does not start with it.
            Dim basePath As String = Path.GetFullPath(folder & "\")
            ' GetFullPath resolves "." and "..", so "C:\w\..\x" becomes "C:\x" and fails the test.
            Dim fullPath As String = Path.GetFullPath(target)
            Return fullPath.StartsWith(basePath, StringComparison.OrdinalIgnoreCase)
        Catch ex As Exception
            ' A path that GetFullPath cannot handle counts as outside the folder, and the caller
            ' then reports the file as missing.
            Return False
        End Try
    End Function
End Class
