' Builds the drawing-list view for the drawing index file named by drafile, loading it as XML and
' adding three controls to TableLayoutPanel3: a title label, a summary grid kyoutu built from the
' first 共通情報 element, a legend label, and a one-row-per-drawing grid zumen built from every 図面情報
' element. Work-type codes in both grids go through codechenge, with beforcode and codefile set
' before the call and aftercode read after it, so those shared fields are cleared after each use.
' The flags set while filling kyoutu (denki_flag, kikai_flag, subfol_flag) steer how zumen is
' filled, so kyoutu must be filled first.
Imports System.Xml
Imports System.IO
Imports VB = Microsoft.VisualBasic

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    Private Sub draload()
        ' With Resume Next, a failing statement such as a missing node, attribute or file is
        ' skipped and the method carries on, so a cell or flag can stay at its earlier value
        ' instead of the method stopping.
        On Error Resume Next
        title = New System.Windows.Forms.Label
        With title
            .Size = New System.Drawing.Size(480, 50)
            .Font = New Font(15, 15)
            .Dock = DockStyle.Fill
            .TextAlign = ContentAlignment.MiddleCenter
        End With
        ' Dir returns only the file-name part when the file exists, so the title depends on the
        ' file name alone; any other name leaves the title empty.
        If Dir(drafile) = "DRAWINGS.XML" Then
            title.Text = "工事発注図面"
        ElseIf Dir(drafile) = "DRAWING.XML" Then
            title.Text = "図面"
        End If
        TableLayoutPanel3.Controls.Add(title)

        Dim namenode As XmlNodeList
        Dim drawnode As XmlNodeList
        Dim doc As New XmlDocument()
        ' Layout is suspended after the title is added and resumed near the end, so the grids and
        ' their rows are added as one batch.
        SuspendLayout()
        doc.Load(drafile)
        ' Only namenode(0) is read further on, so a second 共通情報 element is ignored; drawnode holds
        ' every drawing entry and its count becomes the sheet total.
        namenode = doc.GetElementsByTagName("共通情報")
        drawnode = doc.GetElementsByTagName("図面情報")
        ' h20 is only ever set to True here, never back to False. If the DTD_version attribute is
        ' absent, the comparison fails and is skipped, leaving h20 unchanged.
        If doc.DocumentElement.Attributes("DTD_version").Value = "04" Then
            h20 = True
        End If

        'DataGridView 表示
        kyoutu = New DataGridView
        With kyoutu
            ' Three columns: a narrow first column of width 13 holds the first character of each
            ' heading, the second holds the rest of the heading, and the third holds the value.
            ' For example, "共" plus "通情報" reads as one heading across the two cells.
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

            ' Clearing CurrentCell stops the grid from starting with a highlighted cell; the
            ' selection colours below match the normal colours for the same reason.
            .CurrentCell = Nothing
            .Margin = New Padding(20, 0, 10, 10)
            'ヘッダー関係
            .Columns(0).DefaultCellStyle.BackColor = Color.LightCyan
            .Columns(0).DefaultCellStyle.SelectionBackColor = Color.LightCyan
            .Columns(0).DefaultCellStyle.SelectionForeColor = Color.Black
            .Columns(0).Width = 13
            .Columns(0).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft
            .Columns(1).DefaultCellStyle.BackColor = Color.LightCyan
            .Columns(1).DefaultCellStyle.SelectionBackColor = Color.LightCyan
            .Columns(1).DefaultCellStyle.SelectionForeColor = Color.Black
            .Columns(1).Width = 100
            .Columns(2).AutoSizeMode = DataGridViewAutoSizeColumnMode.AllCells
            .Columns(2).DefaultCellStyle.SelectionBackColor = Color.White
            .Columns(2).DefaultCellStyle.SelectionForeColor = Color.Black
            .AutoSizeRowsMode = DataGridViewAutoSizeRowsMode.DisplayedCells
            .ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
        End With
        With kyoutu
            ' With no 共通情報 element, four placeholder rows with "-" values are added, so the grid
            ' keeps the same outline as a filled one.
            If namenode.Count = 0 Then
                With kyoutu.Rows
                    .Add("共", "通情報", "-") : .Add("適", "用要領基準", "-") : .Add("対", "象工種", "-") : .Add("図", "面総枚数", "-")
                End With
                ' Row 0 is the section heading row in both branches, with a yellow background and
                ' a taller height of 25.
                kyoutu.Rows(0).DefaultCellStyle.BackColor = Color.Yellow
                kyoutu.Rows(0).DefaultCellStyle.SelectionBackColor = Color.Yellow
                kyoutu.Rows(0).DefaultCellStyle.SelectionForeColor = Color.Black
                kyoutu.Rows(0).Height = 25
            Else
                With kyoutu.Rows
                    .Add("共", "通情報", "")
                End With
                kyoutu.Rows(0).DefaultCellStyle.BackColor = Color.Yellow
                kyoutu.Rows(0).DefaultCellStyle.SelectionBackColor = Color.Yellow
                kyoutu.Rows(0).DefaultCellStyle.SelectionForeColor = Color.Black
                kyoutu.Rows(0).Height = 25
                ' A non-zero Count counts as True, so the row is taken from the element only when
                ' it exists. The standard text also sets denki_flag or kikai_flag, which later
                ' picks the code table for both grids.
                If namenode(0).SelectNodes("適用要領基準").Count Then
                    kyoutu.Rows.Add("適", "用要領基準", namenode(0)("適用要領基準").InnerText)
                    If namenode(0)("適用要領基準").InnerText = "電通200406-01" Then
                        denki_flag = True
                    ElseIf namenode(0)("適用要領基準").InnerText = "機械200603-01" Then
                        kikai_flag = True
                    End If
                Else
                    kyoutu.Rows.Add("適", "用要領基準", "-")
                End If
                '対象工種
                If namenode(0).SelectNodes("対象工種-数値").Count Then
                    ' Each 対象工種-数値 element gets its own row numbered from 1, e.g. "象工種 1", "象工種
                    ' 2". An empty element gives a "-" row without a number.
                    For i As Integer = 0 To namenode(0).SelectNodes("対象工種-数値").Count - 1
                        beforcode = namenode(0).SelectNodes("対象工種-数値").Item(i).InnerText
                        If beforcode = "" Then
                            kyoutu.Rows.Add("対", "象工種", "-")
                        Else
                            ' The code table is chosen by flag: CAD_E.CSV when denki_flag is set,
                            ' otherwise CAD_M.CSV when kikai_flag is set, otherwise CAD.CSV, all
                            ' under FolderName\CODE.
                            If denki_flag = True Then
                                codefile = FolderName & "\CODE\CAD_E.CSV"
                            Else
                                If kikai_flag = True Then
                                    codefile = FolderName & "\CODE\CAD_M.CSV"
                                Else
                                    codefile = FolderName & "\CODE\CAD.CSV"
                                End If
                            End If
                            Call codechenge()
                            ' If codechenge leaves aftercode empty or Nothing, only the raw code
                            ' is shown; otherwise the code and the text are joined with a space.
                            If aftercode Is Nothing Or aftercode = "" Then
                                kyoutu.Rows.Add("対", "象工種 " & i + 1, namenode(0).SelectNodes("対象工種-数値").Item(i).InnerText)
                            Else
                                kyoutu.Rows.Add("対", "象工種 " & i + 1, beforcode & " " & aftercode)
                            End If
                        End If
                        ' These are cleared after each item so a code or its text cannot carry
                        ' over into the next item or into the drawing grid.
                        beforcode = ""
                        aftercode = ""
                    Next
                Else
                    kyoutu.Rows.Add("対", "象工種", "-")
                End If

                ' The whole 追加工種 section is skipped if there are no such elements, or if the first
                ' one has both its 数値 and 概要 empty. Later entries are not checked in that test, so
                ' a filled second entry is still skipped when the first is empty.
                If namenode(0).SelectNodes("追加工種").Count = 0 Then
                ElseIf namenode(0).SelectNodes("追加工種").Item(0).SelectSingleNode("追加対象工種-数値").InnerText = "" And namenode(0).SelectNodes("追加工種").Item(0).SelectSingleNode("追加対象工種-概要").InnerText = "" Then
                Else
                    ' A heading row is added, then each entry becomes one row, shown as "数値 ： 概要"
                    ' when both children exist, the value alone when only 数値 exists, and "-" when
                    ' 数値 is missing.
                    kyoutu.Rows.Add("追", "加工種 ", "")
                    ' lightyellow and orenge are passed the grid right after a row is added, so
                    ' they act on the grid just as it stands then.
                    lightyellow(kyoutu)
                    For i = 0 To namenode(0).SelectNodes("追加工種").Count - 1
                        If namenode(0).SelectNodes("追加工種").Item(i).SelectNodes("追加対象工種-数値").Count Then
                            If namenode(0).SelectNodes("追加工種").Item(i).SelectNodes("追加対象工種-概要").Count Then
                                kyoutu.Rows.Add("", "数値 ： 概要", namenode(0).SelectNodes("追加工種").Item(i).SelectSingleNode("追加対象工種-数値").InnerText & " ： " & namenode(0).SelectNodes("追加工種").Item(i).SelectSingleNode("追加対象工種-概要").InnerText)
                            Else
                                kyoutu.Rows.Add("", "数値 ： 概要", namenode(0).SelectNodes("追加工種").Item(i).SelectSingleNode("追加対象工種-数値").InnerText)
                            End If
                        Else
                            kyoutu.Rows.Add("", "数値 ： 概要", "-")
                        End If

                        orenge(kyoutu)
                    Next
                End If
                ' The subfolder section follows the same pattern as the added work types, keyed on
                ' the first entry's 名称 and 概要.
                If namenode(0).SelectNodes("サブフォルダ").Count = 0 Then
                ElseIf namenode(0).SelectNodes("サブフォルダ").Item(0).SelectSingleNode("追加サブフォルダ名称").InnerText = "" And namenode(0).SelectNodes("サブフォルダ").Item(0).SelectSingleNode("追加サブフォルダ名称の概要").InnerText = "" Then
                Else
                    kyoutu.Rows.Add("追", "加サブフォルダ ", "")
                    lightyellow(kyoutu)
                    For i = 0 To namenode(0).SelectNodes("サブフォルダ").Count - 1
                        If namenode(0).SelectNodes("サブフォルダ").Item(i).SelectNodes("追加サブフォルダ名称").Count Then
                            If namenode(0).SelectNodes("サブフォルダ").Item(i).SelectNodes("追加サブフォルダ名称の概要").Count Then
                                kyoutu.Rows.Add("", "名称 ： 概要", namenode(0).SelectNodes("サブフォルダ").Item(i).SelectSingleNode("追加サブフォルダ名称").InnerText & " ： " & namenode(0).SelectNodes("サブフォルダ").Item(i).SelectSingleNode("追加サブフォルダ名称の概要").InnerText)
                            Else
                                kyoutu.Rows.Add("", "名称 ： 概要", namenode(0).SelectNodes("サブフォルダ").Item(i).SelectSingleNode("追加サブフォルダ名称").InnerText)
                            End If
                            ' subfol_flag is set only when an entry has a name, and later makes
                            ' the hidden subfolder column of zumen visible. It is never cleared in
                            ' this method.
                            subfol_flag = True
                        Else
                            kyoutu.Rows.Add("", "名称 ： 概要", "-")
                        End If
                        orenge(kyoutu)
                    Next
                End If
                ' The total counts 図面情報 elements, not files on disk, e.g. 12 elements shows "12
                ' 枚".
                Dim zumencount = CStr(drawnode.Count)
                kyoutu.Rows.Add("図", "面総枚数", zumencount & " 枚")
            End If
        End With
        row_k = kyoutu.Rows.Count
        ' The height allows 20 per row plus 25, so six rows give 6 * 20 + 25 = 145, sized so the
        ' whole summary shows.
        kyoutu.Height = row_k * 20 + 25
        TableLayoutPanel3.Controls.Add(kyoutu)

        tyu1 = New Label
        With tyu1
            .Size = New System.Drawing.Size(480, 15)
            ' The legend explains the star marks written into the 詳細 column further down.
            .Text = "<詳細>に星印が表示されている場合　☆：その他特記事項有り　★：基準点情報有り"
            .Font = New Font(9, 9)
            .Dock = DockStyle.Fill
            .TextAlign = ContentAlignment.MiddleLeft
        End With
        TableLayoutPanel3.Controls.Add(tyu1)

        zumen = New DataGridView
        With zumen
            ' Column indices used by Cells(n) below follow the order of creation: 0 number, 1 name
            ' link, 2 size, 3 file name, 4 scale, 5 work type, 6 author, 7 subfolder (hidden), 8
            ' detail button, 9 star marks, 10 row index (hidden). Inserting or reordering a column
            ' shifts every index after it.
            .ColumnCount = 1
            .Columns(0).HeaderText = "図面番号"
            .ColumnHeadersBorderStyle = DataGridViewHeaderBorderStyle.Single
            .ColumnHeadersDefaultCellStyle.BackColor = Color.LightCyan
            .ColumnHeadersDefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
            .Columns(0).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
            .Columns(0).DefaultCellStyle.SelectionBackColor = Color.White
            .Columns(0).DefaultCellStyle.SelectionForeColor = Color.Black
            .Columns(0).Width = 60
            .RowTemplate.Height = 30
            .RowHeadersVisible = False
            .ColumnHeadersHeight = 25
            .BackgroundColor = Color.LightYellow
            .AlternatingRowsDefaultCellStyle.BackColor = Color.AliceBlue
            .AlternatingRowsDefaultCellStyle.SelectionBackColor = Color.AliceBlue
            .AlternatingRowsDefaultCellStyle.SelectionForeColor = Color.Black
            .BorderStyle = BorderStyle.None
            .GridColor = Color.Black
            .AllowUserToAddRows = False
            .AllowUserToDeleteRows = False
            .AllowUserToResizeColumns = False
            .AllowUserToResizeRows = False
            .ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.DisableResizing
            .ReadOnly = True
            .Dock = DockStyle.Fill
            .CurrentCell = Nothing
            .Margin = New Padding(20, 0, 10, 10)
            .RowsDefaultCellStyle.Padding = New Padding(8, 3, 8, 3)
            .ScrollBars = ScrollBars.Both
        End With

        With zumen
            Dim column1 As New DataGridViewLinkColumn
            With column1
                .Name = "図 面 名"
                .SortMode = DataGridViewColumnSortMode.NotSortable
                .AutoSizeMode = DataGridViewAutoSizeColumnMode.AllCells
                ' With UseColumnTextForLinkValue off, each link cell shows its own value, which is
                ' the drawing name set per row.
                .UseColumnTextForLinkValue = False
                .DefaultCellStyle.SelectionBackColor = Color.White
                .DefaultCellStyle.SelectionForeColor = Color.Black
            End With
            zumen.Columns.Add(column1)
            Dim column3 As New DataGridViewTextBoxColumn
            With column3
                .Name = "ファイルサイズ"
                .AutoSizeMode = DataGridViewAutoSizeColumnMode.AllCells
                .SortMode = DataGridViewColumnSortMode.NotSortable
                .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                .DefaultCellStyle.SelectionBackColor = Color.White
                .DefaultCellStyle.SelectionForeColor = Color.Black
            End With
            zumen.Columns.Add(column3)
            Dim column4 As New DataGridViewTextBoxColumn
            With column4
                .Name = "ファイル名"
                .Visible = True
                .SortMode = DataGridViewColumnSortMode.NotSortable
                .AutoSizeMode = DataGridViewAutoSizeColumnMode.AllCells
                .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                .DefaultCellStyle.SelectionBackColor = Color.White
                .DefaultCellStyle.SelectionForeColor = Color.Black
            End With
            zumen.Columns.Add(column4)
            Dim column5 As New DataGridViewTextBoxColumn
            With column5
                .Name = "縮　尺"
                .AutoSizeMode = DataGridViewAutoSizeColumnMode.AllCells
                .SortMode = DataGridViewColumnSortMode.NotSortable
                .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
                .DefaultCellStyle.SelectionBackColor = Color.White
                .DefaultCellStyle.SelectionForeColor = Color.Black
            End With
            zumen.Columns.Add(column5)
            Dim column6 As New DataGridViewTextBoxColumn
            With column6
                .Name = "対象工種"
                .AutoSizeMode = DataGridViewAutoSizeColumnMode.AllCells
                .SortMode = DataGridViewColumnSortMode.NotSortable
                .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
                .DefaultCellStyle.SelectionBackColor = Color.White
                .DefaultCellStyle.SelectionForeColor = Color.Black
            End With
            zumen.Columns.Add(column6)
            Dim column7 As New DataGridViewTextBoxColumn
            With column7
                .Name = "作成者名"
                .AutoSizeMode = DataGridViewAutoSizeColumnMode.AllCells
                .SortMode = DataGridViewColumnSortMode.NotSortable

                .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
                .DefaultCellStyle.SelectionBackColor = Color.White
                .DefaultCellStyle.SelectionForeColor = Color.Black
            End With
            zumen.Columns.Add(column7)
            Dim column9 As New DataGridViewTextBoxColumn
            With column9
                .Name = "サブフォルダ"
                .Visible = False
                .SortMode = DataGridViewColumnSortMode.NotSortable
                .AutoSizeMode = DataGridViewAutoSizeColumnMode.AllCells
                .DefaultCellStyle.SelectionBackColor = Color.White
                .DefaultCellStyle.SelectionForeColor = Color.Black
            End With
            zumen.Columns.Add(column9)

            Dim column8 As New DataGridViewButtonColumn
            With column8
                .Name = "詳細情報表示"
                ' UseColumnTextForButtonValue makes every button show the column Text "詳細情報", so
                ' no per-row value is needed.
                .UseColumnTextForButtonValue = True
                .Text = "詳細情報"
                .Width = 85
                .DefaultCellStyle.SelectionBackColor = Color.White
                .DefaultCellStyle.SelectionForeColor = Color.Black
            End With
            zumen.Columns.Add(column8)
            Dim column2 As New DataGridViewTextBoxColumn
            With column2
                .Name = "詳細"
                .Width = 50
                .SortMode = DataGridViewColumnSortMode.NotSortable
                .DefaultCellStyle.SelectionBackColor = Color.White
                .DefaultCellStyle.SelectionForeColor = Color.Black
            End With
            zumen.Columns.Add(column2)
            Dim num As New DataGridViewTextBoxColumn
            With num
                .Name = "番号"
                .Visible = False
            End With
            zumen.Columns.Add(num)
        End With
        If drawnode.Count = 0 Then
        Else
            ' Rows are added one at a time and addressed by i, so row i always matches
            ' drawnode(i).
            For i = 0 To drawnode.Count - 1
                zumen.Rows.Add()
                If drawnode(i).SelectNodes("図面番号").Count = 0 Then
                    zumen.Rows(i).Cells(0).Value = "-"
                Else
                    Dim zuban As String
                    Dim zumen_num As Integer
                    zuban = drawnode(i)("図面番号").InnerText
                    ' The drawing number is stored as an integer, so leading zeros are dropped,
                    ' e.g. "007" shows as 7. Text that is not a number makes the conversion fail
                    ' and the statement is skipped.
                    zumen_num = Convert.ToInt32(zuban)
                    zumen.Rows(i).Cells(0).Value = zumen_num
                End If
                If drawnode(i).SelectNodes("図面名").Count = 0 Then
                    zumen.Rows(i).Cells(1).Value = "-"
                Else
                    zumen.Rows(i).Cells(1).Value = drawnode(i)("図面名").InnerText
                End If
                If drawnode(i).SelectNodes("縮尺").Count = 0 Then
                    zumen.Rows(i).Cells(4).Value = "-"
                Else
                    zumen.Rows(i).Cells(4).Value = drawnode(i)("縮尺").InnerText
                End If
                If drawnode(i).SelectNodes("図面ファイル名").Count = 0 Then
                    zumen.Rows(i).Cells(3).Value = "-"
                Else
                    ' The file-name cell includes the subfolder when one is given and not empty,
                    ' e.g. subfolder "SUB" and file "A01" give "SUB\A01". This cell also feeds the
                    ' path used for the file size.
                    If drawnode(i).SelectNodes("格納サブフォルダ").Count = 0 Then
                        zumen.Rows(i).Cells(3).Value = drawnode(i)("図面ファイル名").InnerText
                    Else
                        If drawnode(i)("格納サブフォルダ").InnerText = "" Then
                            zumen.Rows(i).Cells(3).Value = drawnode(i)("図面ファイル名").InnerText
                        Else
                            zumen.Rows(i).Cells(3).Value = drawnode(i)("格納サブフォルダ").InnerText & "\" & drawnode(i)("図面ファイル名").InnerText
                        End If
                    End If
                End If
                Dim zumen_file_path As String
                ' The folder prefix depends on which file was opened. Opening the drawing file
                ' itself uses root directly. An index file uses root plus \DRAWINGS\ or \DRAWING\,
                ' but only when drafile has the matching name. Any other pairing gives an empty
                ' path.
                If Dir(openfile) = "DRAWINGS.XML" Or Dir(openfile) = "DRAWING.XML" Then
                    zumen_file_path = root + "\" + zumen.Rows(i).Cells(3).Value
                ElseIf Dir(openfile) = "INDEX_C.XML" And Dir(drafile) = "DRAWINGS.XML" Then
                    zumen_file_path = root + "\DRAWINGS\" + zumen.Rows(i).Cells(3).Value
                ElseIf Dir(openfile) = "INDEX_D.XML" And Dir(drafile) = "DRAWING.XML" Then
                    zumen_file_path = root + "\DRAWING\" + zumen.Rows(i).Cells(3).Value
                ElseIf Dir(openfile) = "INDEX_ED.XML" And Dir(drafile) = "DRAWING.XML" Then
                    zumen_file_path = root + "\DRAWING\" + zumen.Rows(i).Cells(3).Value
                ElseIf Dir(openfile) = "INDEX_EC.XML" And Dir(drafile) = "DRAWINGS.XML" Then
                    zumen_file_path = root + "\DRAWINGS\" + zumen.Rows(i).Cells(3).Value
                ElseIf Dir(openfile) = "INDEX_MD.XML" And Dir(drafile) = "DRAWING.XML" Then
                    zumen_file_path = root + "\DRAWING\" + zumen.Rows(i).Cells(3).Value
                ElseIf Dir(openfile) = "INDEX_MC.XML" And Dir(drafile) = "DRAWINGS.XML" Then
                    zumen_file_path = root + "\DRAWINGS\" + zumen.Rows(i).Cells(3).Value
                Else
                    zumen_file_path = ""
                End If
                Dim fi As New System.IO.FileInfo(zumen_file_path)
                ' File.Exists returns False for an empty path or a missing file, so those rows
                ' show "-" in the size column.
                If File.Exists(zumen_file_path) Then
                    Dim sz As Long
                    Dim kb As Double
                    sz = fi.Length
                    ' Sizes use 1000 bytes per KB and are rounded. For example, 1,234,567 bytes
                    ' gives 1234.567 and shows "1,235 KB". With "#,0", a value that rounds to 0
                    ' shows "0 KB".
                    kb = sz / 1000
                    zumen.Rows(i).Cells(2).Value = VB.Format(kb, "#,0") & " KB"
                Else
                    zumen.Rows(i).Cells(2).Value = "-"
                End If

                If drawnode(i).SelectNodes("対象工種-数値").Count = 0 Then
                    zumen.Rows(i).Cells(5).Value = "-"
                Else
                    beforcode = drawnode(i)("対象工種-数値").InnerText
                    ' An empty code is written through as it stands, leaving the cell blank rather
                    ' than "-".
                    If beforcode = "" Then
                        zumen.Rows(i).Cells(5).Value = drawnode(i)("対象工種-数値").InnerText
                    Else
                        If denki_flag = True Then
                            codefile = FolderName & "\CODE\CAD_E.CSV"
                        Else
                            If kikai_flag = True Then
                                codefile = FolderName & "\CODE\CAD_M.CSV"
                            Else
                                codefile = FolderName & "\CODE\CAD.CSV"
                            End If
                        End If
                        Call codechenge()
                        ' When codechenge gives no text, the XPath looks for the first 追加対象工種-概要
                        ' whose sibling 追加対象工種-数値 equals this code anywhere in the document. If it
                        ' finds one, the cell shows the code with "追加工種：" and that text.
                        If aftercode Is Nothing Or aftercode = "" Then
                            Dim code_arini = drawnode(i)("対象工種-数値").InnerText
                            Dim add_code_arfter = doc.SelectSingleNode("//追加対象工種-概要[../追加対象工種-数値='" + code_arini + "']").InnerText
                            If code_arini Is Nothing Or add_code_arfter Is Nothing Or add_code_arfter = "" Then
                                zumen.Rows(i).Cells(5).Value = drawnode(i)("対象工種-数値").InnerText
                            Else
                                zumen.Rows(i).Cells(5).Value = beforcode & " 追加工種：" & add_code_arfter
                                add_code_arfter = ""
                                code_arini = ""
                            End If
                        Else
                            ' A found code shows as the code, a space, and the text, the same form
                            ' as in the summary grid.
                            zumen.Rows(i).Cells(5).Value = beforcode & " " & aftercode
                        End If
                    End If
                    beforcode = ""
                    aftercode = ""
                End If


                If drawnode(i).SelectNodes("作成者名").Count = 0 Then
                    zumen.Rows(i).Cells(6).Value = "-"
                Else
                    zumen.Rows(i).Cells(6).Value = drawnode(i)("作成者名").InnerText
                End If
                If drawnode(i).SelectNodes("格納サブフォルダ").Count = 0 Then
                    zumen.Rows(i).Cells(7).Value = "-"
                Else
                    zumen.Rows(i).Cells(7).Value = drawnode(i)("格納サブフォルダ").InnerText
                End If

                ' The stars come from element presence alone: その他 gives ☆, 基準点情報 gives ★, both
                ' give "☆ ★", and neither gives an empty cell.
                If drawnode(i).SelectNodes("その他").Count Then
                    If drawnode(i).SelectNodes("基準点情報").Count Then
                        zumen.Rows(i).Cells(9).Value = "☆ ★"
                    Else
                        zumen.Rows(i).Cells(9).Value = "☆"
                    End If
                Else
                    If drawnode(i).SelectNodes("基準点情報").Count Then
                        zumen.Rows(i).Cells(9).Value = "★"
                    Else
                        zumen.Rows(i).Cells(9).Value = ""
                    End If
                End If
                ' The hidden 番号 column keeps the entry's position in drawnode, so a row can be
                ' matched back to its XML element even if the rows are reordered.
                zumen.Rows(i).Cells(10).Value = i
            Next
        End If
        TableLayoutPanel3.Controls.Add(zumen)

        If subfol_flag = True Then
            ' The subfolder column starts hidden and is shown only when the summary found a named
            ' subfolder.
            zumen.Columns(7).Visible = True
        End If
        ' The shared code fields are cleared so the next codechenge caller starts from empty
        ' values.
        codefile = ""
        beforcode = ""
        aftercode = ""
        ' False resumes layout without forcing an immediate layout pass.
        ResumeLayout(False)

        TableLayoutPanel3.Select()

        Button2.Visible = True

        ' The loaded path is copied into tlp3 and then into actcon, so both hold drafile once the
        ' view is built.
        tlp3 = drafile
        actcon = tlp3
    End Sub
End Class
