' Opens a detail window for one photo row in the photo grid, reading that photo's 写真情報 element
' from the XML file at photfile. The grid row chosen by pic_num gives, in its cell 11, the
' position of the element within the document's 写真情報 list. From that element the code builds the
' photo and reference-drawing paths under root and picks a disc label when the photo file is
' absent. It then fills a new Form4's title, size label and two-column grid with header rows and
' field rows, and shows it. The shared fields pi_name, dra_name, pi_file, dra_file and disc are
' set here and handed to Form4.
Imports System.IO
Imports System.Xml

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

#Region "写真詳細画面を開く"
    ''' <summary>
    ''' Each call builds and shows a new Form4 instance from the current contents of photfile.
    ''' </summary>
    Private Sub pic_syousai()
        Dim i, ii, iii As Integer           '回数
        Dim pic_list As XmlNodeList         'XMLの階層下各宣言
        Dim pic_document As New XmlDocument
        Dim pic_num_int As Integer
        Dim pic_num2 As Integer
        pic_num_int = photo.Rows(pic_num2).Cells(11).Value
        ' The file is loaded again on every call, so the window reflects photfile as it is at the
        ' moment of opening.
        pic_document.Load(photfile)
        ' GetElementsByTagName collects 写真情報 elements at any depth in document order, and the
        ' index from the grid cell is a position in this list, so a cell value of 3 selects the
        ' fourth element.
        pic_list = pic_document.GetElementsByTagName("写真情報")

        pic_num2 = pic_num
        ' The element position comes from the row's cell 11 rather than from pic_num itself, so
        ' grid row order and document order need not match; the cell value is converted implicitly
        ' to Integer.
        pic_num_int = photo.Rows(pic_num2).Cells(11).Value
        '------------------------------------------

        If pic_list.Item(pic_num_int).SelectSingleNode("写真ファイル情報").SelectNodes("写真ファイル名").Count = 0 Then
            ' An empty name makes pi_file end in the folder separator, so the File.Exists test
            ' below fails and the disc label is used instead.
            pi_name = ""
        Else
            pi_name = pic_list.Item(pic_num_int).SelectSingleNode("写真ファイル情報").SelectSingleNode("写真ファイル名").InnerText
        End If

        ' Only the first 付加情報 element supplies the drawing for dra_file; any later ones appear
        ' only in the grid.
        If pic_list.Item(pic_num_int).SelectNodes("付加情報").Count = 0 Then
            dra_name = ""
        Else
            If pic_list.Item(pic_num_int).SelectNodes("付加情報").Item(0).SelectNodes("参考図ファイル名").Count = 0 Then
                dra_name = ""
            Else
                ' A missing element and empty text both leave dra_name as "", so dra_file then
                ' ends with the folder separator.
                If pic_list.Item(pic_num_int).SelectNodes("付加情報").Item(0).SelectSingleNode("参考図ファイル名").InnerText = "" Then
                    dra_name = ""
                Else
                    dra_name = pic_list.Item(pic_num_int).SelectNodes("付加情報").Item(0).SelectSingleNode("参考図ファイル名").InnerText
                End If
            End If
        End If

        ' Dir gives only the file-name part of openfile, or "" if it does not exist, so the folder
        ' layout is chosen by the opened file's name: PHOTO.XML has PIC and DRA directly under
        ' root, while the INDEX_*.XML names keep them under root\PHOTO.
        If Dir(openfile, FileAttribute.Normal) = "PHOTO.XML" Then
            pi_file = root + "\PIC\" + pi_name 'ファイル指定した写真
            dra_file = root + "\DRA\" + dra_name
        Else
            If Dir(openfile, FileAttribute.Normal) = "INDEX_C.XML" Or Dir(openfile, FileAttribute.Normal) = "INDEX_D.XML" Or Dir(openfile, FileAttribute.Normal) = "INDEX_EC.XML" Or Dir(openfile, FileAttribute.Normal) = "INDEX_ED.XML" Or Dir(openfile, FileAttribute.Normal) = "INDEX_MD.XML" Or Dir(openfile, FileAttribute.Normal) = "INDEX_MC.XML" Then
                pi_file = root + "\PHOTO\PIC\" + pi_name 'ファイル指定した写真
                dra_file = root + "\PHOTO\DRA\" + dra_name
            Else
                ' Any other name gives empty paths, which fail File.Exists, so the size label is
                ' blank and the disc label is chosen.
                pi_file = ""
                dra_file = ""
            End If
        End If
        ' disc is assigned only when the photo file is missing; when the file exists, disc keeps
        ' whatever value it held before this call.
        If File.Exists(pi_file) = True Then
        Else
            If pic_list.Item(pic_num_int).SelectNodes("写真ファイル情報/メディア番号").Count = 0 Then
                disc = "NoFile"
            Else
                ' For example, メディア番号 text "2" gives the label "DISC2".
                disc = "DISC" + pic_list.Item(pic_num_int).SelectSingleNode("写真ファイル情報").SelectSingleNode("メディア番号").InnerText
            End If
        End If

        ' Form4 receives the paths and labels at construction; its grid and labels are filled
        ' afterwards on this same instance, before Show.
        Dim F4 As Form4 = New Form4(pi_file, disc, dra_file, pic_num, openfile, photfile, root)

        '-----ファイルサイズ----
        If File.Exists(pi_file) = True Then
            Dim photinfo As New FileInfo(pi_file)
            Dim pitoko As Long
            Dim kbsize As Double
            pitoko = photinfo.Length
            ' Sizes use 1000 bytes per KB, so 2,560,000 bytes shows as "2,560 KB". The "#,0"
            ' format prints no decimals, and a size that rounds to 0 prints "0".
            kbsize = pitoko / 1000
            F4.Label2.Text = "ファイルサイズ：" + Format(kbsize, "#,0") + " KB"
        Else
            ' A missing photo leaves the label blank instead of showing "0 KB", so it is not
            ' confused with an empty file.
            F4.Label2.Text = ""
        End If
        '-------------------------------

        '----datagridview----
        F4.DataGridView1.Rows.Add("写真ファイル情報", "")
        ' RowCount read right after Add is one past the new row's index, so line - 1 addresses the
        ' header row; this holds only while the added row is the last row of the grid.
        Dim line As Integer = F4.DataGridView1.RowCount
        With F4.DataGridView1
            ' Selection colours match the normal colours so that a header row does not look
            ' selected when clicked.
            .Rows(line - 1).DefaultCellStyle.BackColor = Color.SeaShell
            .Rows(line - 1).DefaultCellStyle.SelectionBackColor = Color.SeaShell
            .Rows(line - 1).DefaultCellStyle.SelectionForeColor = Color.Black
        End With

        ' Pattern for the fields below: presence is tested with a path query, and a missing field
        ' that always gets a row shows "-"; fields such as 写真ファイル日本語名 are left out entirely when
        ' absent.
        If pic_list.Item(pic_num_int).SelectNodes("写真ファイル情報/シリアル番号").Count = 0 Then
            F4.DataGridView1.Rows.Add("シリアル番号", "-")
        Else
            F4.DataGridView1.Rows.Add("シリアル番号", pic_list.Item(pic_num_int).SelectSingleNode("写真ファイル情報").SelectSingleNode("シリアル番号").InnerText)
        End If

        If pic_list.Item(pic_num_int).SelectNodes("写真ファイル情報/写真ファイル名").Count = 0 Then
            F4.DataGridView1.Rows.Add("写真ファイル名", "-")
        Else
            F4.DataGridView1.Rows.Add("写真ファイル名", pic_list.Item(pic_num_int).SelectSingleNode("写真ファイル情報").SelectSingleNode("写真ファイル名").InnerText)
        End If

        If pic_list.Item(pic_num_int).SelectNodes("写真ファイル情報/写真ファイル日本語名").Count = 0 Then
        Else
            F4.DataGridView1.Rows.Add("写真ファイル日本語名", pic_list.Item(pic_num_int).SelectSingleNode("写真ファイル情報").SelectSingleNode("写真ファイル日本語名").InnerText)
        End If

        If pic_list.Item(pic_num_int).SelectNodes("写真ファイル情報/メディア番号").Count = 0 Then
            F4.DataGridView1.Rows.Add("メディア番号", "-")
        Else
            F4.DataGridView1.Rows.Add("メディア番号", pic_list.Item(pic_num_int).SelectSingleNode("写真ファイル情報").SelectSingleNode("メディア番号").InnerText)
        End If

        F4.DataGridView1.Rows.Add("撮影工種区分", "")
        Dim line2 As Integer = F4.DataGridView1.RowCount
        With F4.DataGridView1
            .Rows(line2 - 1).DefaultCellStyle.BackColor = Color.SeaShell
            .Rows(line2 - 1).DefaultCellStyle.SelectionBackColor = Color.SeaShell
            .Rows(line2 - 1).DefaultCellStyle.SelectionForeColor = Color.Black
        End With

        If pic_list.Item(pic_num_int).SelectNodes("撮影工種区分/写真-大分類").Count = 0 Then
            F4.DataGridView1.Rows.Add("写真-大分類", "-")
        Else
            F4.DataGridView1.Rows.Add("写真-大分類", pic_list.Item(pic_num_int).SelectSingleNode("撮影工種区分").SelectSingleNode("写真-大分類").InnerText)
        End If

        If pic_list.Item(pic_num_int).SelectNodes("撮影工種区分/写真区分").Count = 0 Then
            F4.DataGridView1.Rows.Add("写真区分", "-")
        Else
            F4.DataGridView1.Rows.Add("写真区分", pic_list.Item(pic_num_int).SelectSingleNode("撮影工種区分").SelectSingleNode("写真区分").InnerText)
        End If

        If pic_list.Item(pic_num_int).SelectNodes("撮影工種区分/工種").Count = 0 Then
            F4.DataGridView1.Rows.Add("工種", "-")
        Else
            F4.DataGridView1.Rows.Add("工種", pic_list.Item(pic_num_int).SelectSingleNode("撮影工種区分").SelectSingleNode("工種").InnerText)
        End If

        If pic_list.Item(pic_num_int).SelectNodes("撮影工種区分/種別").Count = 0 Then
            F4.DataGridView1.Rows.Add("種別", "-")
        Else
            F4.DataGridView1.Rows.Add("種別", pic_list.Item(pic_num_int).SelectSingleNode("撮影工種区分").SelectSingleNode("種別").InnerText)
        End If

        If pic_list.Item(pic_num_int).SelectNodes("撮影工種区分/細別").Count = 0 Then
            F4.DataGridView1.Rows.Add("細別", "-")
        Else
            F4.DataGridView1.Rows.Add("細別", pic_list.Item(pic_num_int).SelectSingleNode("撮影工種区分").SelectSingleNode("細別").InnerText)
        End If

        ' The title also becomes Label1's text, and Label1 is cleared when there is none.
        If pic_list.Item(pic_num_int).SelectNodes("撮影工種区分/写真タイトル").Count = 0 Then
            F4.DataGridView1.Rows.Add("写真タイトル", "-")
            F4.Label1.Text = ""
        Else
            F4.DataGridView1.Rows.Add("写真タイトル", pic_list.Item(pic_num_int).SelectSingleNode("撮影工種区分").SelectSingleNode("写真タイトル").InnerText)
            F4.Label1.Text = pic_list.Item(pic_num_int).SelectSingleNode("撮影工種区分").SelectSingleNode("写真タイトル").InnerText
        End If

        If pic_list.Item(pic_num_int).SelectNodes("撮影工種区分/工種区分予備").Count = 0 Then
        Else
            ' One row per 工種区分予備 element, all with the same label, in document order.
            For i = 0 To pic_list.Item(pic_num_int).SelectSingleNode("撮影工種区分").SelectNodes("工種区分予備").Count - 1
                F4.DataGridView1.Rows.Add("工種区分予備", pic_list.Item(pic_num_int).SelectSingleNode("撮影工種区分").SelectNodes("工種区分予備").Item(i).InnerText)
            Next
        End If

        F4.DataGridView1.Rows.Add("撮影情報", "")
        Dim line3 As Integer = F4.DataGridView1.RowCount
        With F4.DataGridView1
            .Rows(line3 - 1).DefaultCellStyle.BackColor = Color.SeaShell
            .Rows(line3 - 1).DefaultCellStyle.SelectionBackColor = Color.SeaShell
            .Rows(line3 - 1).DefaultCellStyle.SelectionForeColor = Color.Black
        End With

        ' 撮影箇所 gets no row at all when absent, unlike 撮影年月日 just below, which shows "-".
        If pic_list.Item(pic_num_int).SelectNodes("撮影情報/撮影箇所").Count = 0 Then
        Else
            F4.DataGridView1.Rows.Add("撮影箇所", pic_list.Item(pic_num_int).SelectSingleNode("撮影情報").SelectSingleNode("撮影箇所").InnerText)
        End If

        If pic_list.Item(pic_num_int).SelectNodes("撮影情報/撮影年月日").Count = 0 Then
            F4.DataGridView1.Rows.Add("撮影年月日", "-")
        Else
            F4.DataGridView1.Rows.Add("撮影年月日", pic_list.Item(pic_num_int).SelectSingleNode("撮影情報").SelectSingleNode("撮影年月日").InnerText)
        End If

        If pic_list.Item(pic_num_int).SelectNodes("付加情報").Count = 0 Then
        Else
            For i = 0 To pic_list.Item(pic_num_int).SelectNodes("付加情報").Count - 1
                ' Headers are numbered from 1, so the first 付加情報 element gets the header "付加情報 1",
                ' the second "付加情報 2".
                ii = i + 1
                Dim strii As String
                strii = ii.ToString
                F4.DataGridView1.Rows.Add("付加情報 " + strii, "")
                Dim line4 As Integer = F4.DataGridView1.RowCount
                With F4.DataGridView1
                    .Rows(line4 - 1).DefaultCellStyle.BackColor = Color.SeaShell
                    .Rows(line4 - 1).DefaultCellStyle.SelectionBackColor = Color.SeaShell
                    .Rows(line4 - 1).DefaultCellStyle.SelectionForeColor = Color.Black
                End With

                ' Every field in this loop is read from the i-th 付加情報 element, so its rows sit
                ' under that element's own numbered header.
                If pic_list.Item(pic_num_int).SelectNodes("付加情報").Item(i).SelectNodes("参考図ファイル名").Count = 0 Then
                    F4.DataGridView1.Rows.Add("参考図ファイル名", "-")
                Else
                    F4.DataGridView1.Rows.Add("参考図ファイル名", pic_list.Item(pic_num_int).SelectNodes("付加情報").Item(i).SelectSingleNode("参考図ファイル名").InnerText)
                End If

                If pic_list.Item(pic_num_int).SelectNodes("付加情報").Item(i).SelectNodes("参考図ファイル日本語名").Count = 0 Then
                Else
                    F4.DataGridView1.Rows.Add("参考図ファイル日本語名", pic_list.Item(pic_num_int).SelectNodes("付加情報").Item(i).SelectSingleNode("参考図ファイル日本語名").InnerText)
                End If

                If pic_list.Item(pic_num_int).SelectNodes("付加情報").Item(i).SelectNodes("参考図タイトル").Count = 0 Then
                    F4.DataGridView1.Rows.Add("参考図タイトル", "-")
                Else
                    F4.DataGridView1.Rows.Add("参考図タイトル", pic_list.Item(pic_num_int).SelectNodes("付加情報").Item(i).SelectSingleNode("参考図タイトル").InnerText)
                End If

                ' Each 付加情報予備 inside the current 付加情報 gets its own row, with iii as the inner
                ' counter so i is left unchanged for the outer loop.
                If pic_list.Item(pic_num_int).SelectNodes("付加情報").Item(i).SelectNodes("付加情報予備").Count = 0 Then
                Else
                    For iii = 0 To pic_list.Item(pic_num_int).SelectNodes("付加情報").Item(i).SelectNodes("付加情報予備").Count - 1
                        F4.DataGridView1.Rows.Add("付加情報予備", pic_list.Item(pic_num_int).SelectNodes("付加情報").Item(i).SelectNodes("付加情報予備").Item(iii).InnerText)
                    Next
                End If
            Next
        End If

        ' The その他 header is added only when at least one of 代表写真, 施工管理値 or 請負者説明文 exists, so an
        ' empty section never appears; inside it each present element gets a row and absent ones
        ' are skipped without "-".
        If pic_list.Item(pic_num_int).SelectNodes("代表写真").Count = 0 And pic_list.Item(pic_num_int).SelectNodes("施工管理値").Count = 0 And pic_list.Item(pic_num_int).SelectNodes("請負者説明文").Count = 0 Then
        Else
            F4.DataGridView1.Rows.Add("その他", "")
            Dim line5 As Integer = F4.DataGridView1.RowCount
            With F4.DataGridView1
                .Rows(line5 - 1).DefaultCellStyle.BackColor = Color.SeaShell
                .Rows(line5 - 1).DefaultCellStyle.SelectionBackColor = Color.SeaShell
                .Rows(line5 - 1).DefaultCellStyle.SelectionForeColor = Color.Black
            End With

            If pic_list.Item(pic_num_int).SelectNodes("代表写真").Count = 0 Then
            Else
                F4.DataGridView1.Rows.Add("代表写真", pic_list.Item(pic_num_int).SelectSingleNode("代表写真").InnerText)
            End If

            If pic_list.Item(pic_num_int).SelectNodes("施工管理値").Count = 0 Then
            Else
                F4.DataGridView1.Rows.Add("施工管理値", pic_list.Item(pic_num_int).SelectSingleNode("施工管理値").InnerText)
            End If

            If pic_list.Item(pic_num_int).SelectNodes("請負者説明文").Count = 0 Then
            Else
                F4.DataGridView1.Rows.Add("請負者説明文", pic_list.Item(pic_num_int).SelectSingleNode("請負者説明文").InnerText)
            End If
        End If
        '-------------------------------------------------------

        F4.Show() '写真詳細画面起動

    End Sub

#End Region

End Class
