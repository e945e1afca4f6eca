' Handles clicks in the ragister grid by opening one of two detail windows, each filled from the
' XML file named by ragifile. Every clickable row carries two integer indexes in neighbouring
' cells. d picks the d-th サブフォルダ情報 element in document order, and c picks the c-th 台帳情報 beneath
' it. A click in the 資料名 column lists that ledger's original files in Form2 with a display name, a
' type label and a full path. A click in the 詳細情報表示 column fills Form3 with a shaded listing of
' classifications, その他 notes and every original file's fields.
Imports System.Security.Permissions
Imports System.Xml

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' WithEvents lets methods of Form1 attach to these controls' events through Handles clauses.
    ''' </summary>
    Private WithEvents syatree As TreeView
    Private WithEvents pkubun1 As RadioButton
    Private WithEvents pkubun2 As RadioButton
    Private WithEvents pkubun3 As RadioButton
    Private WithEvents thum As FlowLayoutPanel
    Private WithEvents album As FlowLayoutPanel
    Private WithEvents TableLayoutPanelall As TableLayoutPanel
    Private WithEvents TableLayoutPanels As TableLayoutPanel
    Private WithEvents syatrees As TreeView

    Private Sub ragister_CellContentClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles ragister.CellContentClick
        ' Any error from here on ends the click and is reported, so a missing node or bad index
        ' does not show a window with wrong rows.
        On Error GoTo CellClickFailed
        Dim dgv As DataGridView = CType(sender, DataGridView)
        ' A Form2 is created on every click, but it is filled and shown only when the 資料名 branch
        ' runs.
        Dim Form2 As Form2 = New Form2
        Dim c As Integer
        Dim d As Integer
        ' And evaluates both operands, so the column name is read even for a header click where
        ' RowIndex is -1. Only rows at index 0 or above enter the branch.
        If e.RowIndex >= 0 And dgv.Columns(e.ColumnIndex).Name = "資料名" Then
            Form2.Label3.Text = dgv(e.ColumnIndex, e.RowIndex).Value
            ' The indexes sit one and two columns to the right of 資料名. Reordering the grid's
            ' columns would make them read the wrong cells.
            d = CInt(dgv(e.ColumnIndex + 1, e.RowIndex).Value)
            c = CInt(dgv(e.ColumnIndex + 2, e.RowIndex).Value)
            Dim xmld1 As XmlDocument = New XmlDocument
            Dim xnumlm As XmlNodeList
            ' The file is reloaded on every click, so the lists match its current contents rather
            ' than a cached copy.
            xmld1.Load(ragifile)
            xnumlm = xmld1.GetElementsByTagName("サブフォルダ情報")

            ' An index past the end of either node list ends in the error handler rather than in a
            ' partly filled window.
            If xnumlm(d).SelectNodes("台帳情報").Item(c).SelectNodes("オリジナルファイル情報").Count = 0 Then
                Form2.DataGridView1.Rows.Add("オリジナルファイル情報がありません", "", "")
            Else
                For ct1 As Integer = 0 To xnumlm(d).SelectNodes("台帳情報").Item(c).SelectNodes("オリジナルファイル情報").Count - 1
                    Dim a2 As String
                    ' The display name falls back to オリジナルファイル名 both when the 日本語名 element is
                    ' absent and when its text is empty.
                    If xnumlm(d).SelectNodes("台帳情報").Item(c).SelectNodes("オリジナルファイル情報").Item(ct1).SelectNodes("オリジナルファイル日本語名").Count = 0 Then
                        a2 = xnumlm(d).SelectNodes("台帳情報").Item(c).SelectNodes("オリジナルファイル情報").Item(ct1).SelectNodes("オリジナルファイル名").Item(0).InnerText
                    Else
                        If xnumlm(d).SelectNodes("台帳情報").Item(c).SelectNodes("オリジナルファイル情報").Item(ct1).SelectNodes("オリジナルファイル日本語名").Item(0).InnerText = "" Then
                            a2 = xnumlm(d).SelectNodes("台帳情報").Item(c).SelectNodes("オリジナルファイル情報").Item(ct1).SelectNodes("オリジナルファイル名").Item(0).InnerText
                        Else
                            a2 = xnumlm(d).SelectNodes("台帳情報").Item(c).SelectNodes("オリジナルファイル情報").Item(ct1).SelectNodes("オリジナルファイル日本語名").Item(0).InnerText
                        End If
                    End If
                    Dim a As String = xnumlm(d).SelectNodes("台帳情報").Item(c).SelectNodes("オリジナルファイル情報").Item(ct1).SelectNodes("オリジナルファイル名").Item(0).InnerText
                    Dim b As String
                    ' The type comes from the last three characters of the file name. For example,
                    ' "PLAN01.XLS" gives "XLS" and is shown as "EXCEL", while "a.pdf" gives "pdf",
                    ' which no Case matches, so it is shown as is.
                    Dim filein As String = Microsoft.VisualBasic.Right(a, 3)
                    Select Case filein
                        Case "XLS"

                            b = "EXCEL"
                        Case "DOC"

                            b = "WORD"

                        Case "JTD"

                            b = "一太郎"
                        Case Else

                            b = filein
                    End Select
                    Dim filepath As String
                    ' Only the first 台帳サブフォルダ名 under the chosen subfolder is used to build the
                    ' path.
                    Dim foldername As String = xnumlm(d).SelectNodes("台帳サブフォルダ名").Item(0).InnerText
                    ' Dir returns just the file name when the file exists. When openfile is
                    ' REGISTER.XML, root already points at the register folder. Otherwise REGISTER
                    ' is inserted under root.
                    If Dir(openfile) = "REGISTER.XML" Then
                        filepath = (root & "\" & foldername & "\" & a)
                    Else
                        ' This test avoids a doubled backslash. With root "C:\data\" or "C:\data",
                        ' folder "F1" and file "A.XLS", both paths give
                        ' "C:\data\REGISTER\F1\A.XLS".
                        If Microsoft.VisualBasic.Right(root, 1) = "\" Then

                            filepath = (root & "REGISTER\" & foldername & "\" & a)

                        Else
                            filepath = (root & "\REGISTER\" & foldername & "\" & a)
                        End If
                    End If
                    ' Each Form2 row holds the display name, the type label and the full path, in
                    ' that order.
                    Form2.DataGridView1.Rows.Add(a2, b, filepath)

                Next

            End If


            Form2.Show()

        End If
        ' This is a separate If rather than ElseIf, but one column cannot carry both names, so at
        ' most one window opens per click.
        If e.RowIndex >= 0 And dgv.Columns(e.ColumnIndex).Name = "詳細情報表示" Then
            Dim Form3 As Form3 = New Form3
            ' Here the offsets run left of the clicked column: the label text is four columns
            ' back, d two back and c one back.
            Form3.Label1.Text = dgv(e.ColumnIndex - 4, e.RowIndex).Value
            d = CInt(dgv(e.ColumnIndex - 2, e.RowIndex).Value)
            c = CInt(dgv(e.ColumnIndex - 1, e.RowIndex).Value)
            Dim xmld As XmlDocument = New XmlDocument
            Dim xnuml As XmlNodeList
            xmld.Load(ragifile)
            xnuml = xmld.GetElementsByTagName("サブフォルダ情報")


            If xnuml(d).SelectNodes("台帳情報").Item(c).SelectNodes("台帳管理区分-大分類").Count = 0 Then
                ' Keys are split so their first character fills column 0 and the rest fills column
                ' 1. A missing classification still gets a row, with "-" as its value.
                Form3.DataGridView2.Rows.Add("管", "理区分-大分類", "-")
            Else
                Dim a As String = xnuml(d).SelectNodes("台帳情報").Item(c).SelectNodes("台帳管理区分-大分類").Item(0).InnerText
                Form3.DataGridView2.Rows.Add("管", "理区分-大分類", a)
            End If
            If xnuml(d).SelectNodes("台帳情報").Item(c).SelectNodes("台帳管理区分-小分類").Count = 0 Then
                Form3.DataGridView2.Rows.Add("管", "理区分-小分類", "-")
            Else
                Dim b As String = xnuml(d).SelectNodes("台帳情報").Item(c).SelectNodes("台帳管理区分-小分類").Item(0).InnerText
                Form3.DataGridView2.Rows.Add("管", "理区分-小分類", b)
            End If
            Dim g As Integer


            ' The その他 block appears only when the ledger has one. Only its first occurrence, and
            ' the first of each child, is read.
            If xnuml(d).SelectNodes("台帳情報").Item(c).SelectNodes("その他").Count = 0 Then
            Else
                Form3.DataGridView2.Rows.Add("そ", "の他", "")
                ' RowCount is read straight after Add, and RowCount - 1 is the row that gets
                ' styled.
                g = Form3.DataGridView2.RowCount
                With Form3.DataGridView2
                    ' Section header rows use SeaShell for both the normal and the selection
                    ' colours, so selecting them does not change how they look.
                    .Rows(g - 1).DefaultCellStyle.BackColor = Color.SeaShell
                    .Rows(g - 1).DefaultCellStyle.SelectionBackColor = Color.SeaShell
                    .Rows(g - 1).DefaultCellStyle.SelectionForeColor = Color.Black
                End With
                If xnuml(d).SelectNodes("台帳情報").Item(c).SelectNodes("その他").Item(0).SelectNodes("受注者説明文").Count = 0 Then
                Else
                    Form3.DataGridView2.Rows.Add("受", "注者説明文", xnuml(d).SelectNodes("台帳情報").Item(c).SelectNodes("その他").Item(0).SelectNodes("受注者説明文").Item(0).InnerText)


                End If
                If xnuml(d).SelectNodes("台帳情報").Item(c).SelectNodes("その他").Item(0).SelectNodes("発注者説明文").Count = 0 Then
                Else
                    Form3.DataGridView2.Rows.Add("発", "注者説明文", xnuml(d).SelectNodes("台帳情報").Item(c).SelectNodes("その他").Item(0).SelectNodes("発注者説明文").Item(0).InnerText)


                End If
                If xnuml(d).SelectNodes("台帳情報").Item(c).SelectNodes("その他").Item(0).SelectNodes("予備").Count = 0 Then
                Else
                    Form3.DataGridView2.Rows.Add("予", "備", xnuml(d).SelectNodes("台帳情報").Item(c).SelectNodes("その他").Item(0).SelectNodes("予備").Item(0).InnerText)


                End If
            End If

            'オリジナルファイル情報


            If xnuml(d).SelectNodes("台帳情報").Item(c).SelectNodes("オリジナルファイル情報").Count = 0 Then

            Else
                ' Original files get a header row only when at least one entry exists. Otherwise
                ' the section is left out entirely.
                Form3.DataGridView2.Rows.Add("オ", "リジナルファイル情報", "")
                g = Form3.DataGridView2.RowCount
                With Form3.DataGridView2
                    .Rows(g - 1).DefaultCellStyle.BackColor = Color.SeaShell
                    .Rows(g - 1).DefaultCellStyle.SelectionBackColor = Color.SeaShell
                    .Rows(g - 1).DefaultCellStyle.SelectionForeColor = Color.Black
                End With
                ' Each file is numbered from 1 in its header row, whose value cell is shaded
                ' LightYellow. The field rows after it have an empty column 0 and an orange label
                ' cell.
                For ctp As Integer = 0 To xnuml(d).SelectNodes("台帳情報").Item(c).SelectNodes("オリジナルファイル情報").Count - 1
                    Dim a As Integer = ctp + 1
                    Dim num As String = a.ToString
                    Form3.DataGridView2.Rows.Add("オ", "リジナルファイル " & num, "")
                    g = Form3.DataGridView2.RowCount
                    Form3.DataGridView2(2, g - 1).Style.BackColor = Color.LightYellow
                    Form3.DataGridView2(2, g - 1).Style.SelectionBackColor = Color.LightYellow
                    ' シリアル番号, ファイル名, 作成ソフト and ファイル内容 always get a row and show "-" when missing.
                    ' 日本語名 is added only when present.
                    If xnuml(d).SelectNodes("台帳情報").Item(c).SelectNodes("オリジナルファイル情報").Item(ctp).SelectNodes("シリアル番号").Count = 0 Then
                        Form3.DataGridView2.Rows.Add("", "シリアル番号", "-")
                        g = Form3.DataGridView2.RowCount
                        Form3.DataGridView2(1, g - 1).Style.BackColor = Color.Orange
                        Form3.DataGridView2(1, g - 1).Style.SelectionBackColor = Color.Orange
                    Else
                        Dim SERI As String = xnuml(d).SelectNodes("台帳情報").Item(c).SelectNodes("オリジナルファイル情報").Item(ctp).SelectNodes("シリアル番号").Item(0).InnerText
                        Form3.DataGridView2.Rows.Add("", "シリアル番号", SERI)
                        g = Form3.DataGridView2.RowCount
                        Form3.DataGridView2(1, g - 1).Style.BackColor = Color.Orange
                        Form3.DataGridView2(1, g - 1).Style.SelectionBackColor = Color.Orange
                    End If
                    If xnuml(d).SelectNodes("台帳情報").Item(c).SelectNodes("オリジナルファイル情報").Item(ctp).SelectNodes("オリジナルファイル名").Count = 0 Then
                        Form3.DataGridView2.Rows.Add("", "ファイル名", "-")
                        g = Form3.DataGridView2.RowCount
                        Form3.DataGridView2(1, g - 1).Style.BackColor = Color.Orange
                        Form3.DataGridView2(1, g - 1).Style.SelectionBackColor = Color.Orange
                    Else
                        Dim FNAME As String = xnuml(d).SelectNodes("台帳情報").Item(c).SelectNodes("オリジナルファイル情報").Item(ctp).SelectNodes("オリジナルファイル名").Item(0).InnerText

                        Form3.DataGridView2.Rows.Add("", "ファイル名", FNAME)
                        g = Form3.DataGridView2.RowCount
                        Form3.DataGridView2(1, g - 1).Style.BackColor = Color.Orange
                        Form3.DataGridView2(1, g - 1).Style.SelectionBackColor = Color.Orange
                    End If
                    If xnuml(d).SelectNodes("台帳情報").Item(c).SelectNodes("オリジナルファイル情報").Item(ctp).SelectNodes("オリジナルファイル日本語名").Count = 0 Then
                    Else
                        Dim FJAPA As String = xnuml(d).SelectNodes("台帳情報").Item(c).SelectNodes("オリジナルファイル情報").Item(ctp).SelectNodes("オリジナルファイル日本語名").Item(0).InnerText

                        Form3.DataGridView2.Rows.Add("", "日本語名", FJAPA)
                        g = Form3.DataGridView2.RowCount
                        Form3.DataGridView2(1, g - 1).Style.BackColor = Color.Orange
                        Form3.DataGridView2(1, g - 1).Style.SelectionBackColor = Color.Orange
                    End If
                    If xnuml(d).SelectNodes("台帳情報").Item(c).SelectNodes("オリジナルファイル情報").Item(ctp).SelectNodes("オリジナルファイル作成ソフトバージョン情報").Count = 0 Then
                        Form3.DataGridView2.Rows.Add("", "作成ソフト", "-")
                        g = Form3.DataGridView2.RowCount
                        Form3.DataGridView2(1, g - 1).Style.BackColor = Color.Orange
                        Form3.DataGridView2(1, g - 1).Style.SelectionBackColor = Color.Orange
                    Else
                        Dim FVER As String = xnuml(d).SelectNodes("台帳情報").Item(c).SelectNodes("オリジナルファイル情報").Item(ctp).SelectNodes("オリジナルファイル作成ソフトバージョン情報").Item(0).InnerText

                        Form3.DataGridView2.Rows.Add("", "作成ソフト", FVER)
                        g = Form3.DataGridView2.RowCount
                        Form3.DataGridView2(1, g - 1).Style.BackColor = Color.Orange
                        Form3.DataGridView2(1, g - 1).Style.SelectionBackColor = Color.Orange
                    End If
                    If xnuml(d).SelectNodes("台帳情報").Item(c).SelectNodes("オリジナルファイル情報").Item(ctp).SelectNodes("オリジナルファイル内容").Count = 0 Then
                        Form3.DataGridView2.Rows.Add("", "ファイル内容", "-")
                        g = Form3.DataGridView2.RowCount
                        Form3.DataGridView2(1, g - 1).Style.BackColor = Color.Orange
                        Form3.DataGridView2(1, g - 1).Style.SelectionBackColor = Color.Orange
                    Else
                        Dim FINLN As String = xnuml(d).SelectNodes("台帳情報").Item(c).SelectNodes("オリジナルファイル情報").Item(ctp).SelectNodes("オリジナルファイル内容").Item(0).InnerText

                        Form3.DataGridView2.Rows.Add("", "ファイル内容", FINLN)
                        g = Form3.DataGridView2.RowCount
                        Form3.DataGridView2(1, g - 1).Style.BackColor = Color.Orange
                        Form3.DataGridView2(1, g - 1).Style.SelectionBackColor = Color.Orange
                    End If
                    ' Unlike the other fields, every 予備 child of the file is listed as its own
                    ' row, not just the first one.
                    If xnuml(d).SelectNodes("台帳情報").Item(c).SelectNodes("オリジナルファイル情報").Item(ctp).SelectNodes("予備").Count = 0 Then

                    Else
                        For ctp2 As Integer = 0 To xnuml(d).SelectNodes("台帳情報").Item(c).SelectNodes("オリジナルファイル情報").Item(ctp).SelectNodes("予備").Count - 1
                            Dim FYOBI As String = xnuml(d).SelectNodes("台帳情報").Item(c).SelectNodes("オリジナルファイル情報").Item(ctp).SelectNodes("予備").Item(ctp2).InnerText

                            Form3.DataGridView2.Rows.Add("", "予備", FYOBI)
                            g = Form3.DataGridView2.RowCount
                            Form3.DataGridView2(1, g - 1).Style.BackColor = Color.Orange
                            Form3.DataGridView2(1, g - 1).Style.SelectionBackColor = Color.Orange
                        Next

                    End If


                Next



            End If

            ' Form3 is shown only after all of its rows are built. An error before this point
            ' leaves it unshown.
            Form3.Show()

        End If
        ' Focus moves to TableLayoutPanel11 on both the normal path and the error path.
        Me.TableLayoutPanel11.Select()
        ' Exit Sub stops normal completion from falling through into the error handler.
        Exit Sub
CellClickFailed:
        ' Err.Description carries whatever failed first, such as a missing file, a bad index or a
        ' non-numeric index cell.
        MessageBox.Show(Err.Description)
        Me.TableLayoutPanel11.Select()
    End Sub


End Class
