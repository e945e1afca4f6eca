' Loads the drawing XML named by draffile and fills TableLayoutPanel4, in order, with a title
' label, a three-column summary grid built from the first 共通情報 element, a legend label, and a grid
' listing every 図面情報 element. Work-type codes in both grids are turned into text through shared
' fields: codefile and beforcode are set, codechenge is called, then aftercode is read. The code
' file used depends on flags set from 適用要領基準 while the summary is built, so the summary must be
' built before the list. A subfolder entry found in the summary decides whether the list's
' subfolder column is shown. Layout is suspended for the whole build and resumed on both exit
' paths.
Option Explicit On

Imports System.IO
Imports System.Xml


Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    Private Sub drafload()
        ' With this in force, any statement that throws is skipped and the next one runs. Missing
        ' elements or bad values therefore leave cells unset or keep earlier values, and they do
        ' not stop the build.
        On Error Resume Next
        tabdraf()

        ' TableLayoutPanel4 places controls in the order they are added, so this title comes
        ' first, then the summary grid, the legend, and the drawing list.
        kansei = New Label
        With kansei
            .Size = New Size(480, 50)
            .Text = "工事完成図面"
            .Font = New Font(15, 15)
            .Dock = DockStyle.Fill
            .TextAlign = ContentAlignment.MiddleCenter
        End With
        TableLayoutPanel4.Controls.Add(kansei)

        Dim xmlDocument As New XmlDocument()
        Dim dqnode As XmlNode
        ' ドキュメントノードをロード
        Dim list1 As System.Xml.XmlNodeList
        Dim list2 As System.Xml.XmlNodeList
        Dim fpath As String
        Dim filenumber As String

        ' Paired with ResumeLayout(False) at the early exit for an empty drawing list and again at
        ' the end. Both paths must resume layout.
        SuspendLayout()
        xmlDocument.Load(draffile)
        list1 = xmlDocument.GetElementsByTagName("共通情報")
        list2 = xmlDocument.GetElementsByTagName("図面情報")

        '図面ファイルの要領バージョンの判定
        '要領_04から基準点情報が追加されたため、04かどうかチェック
        dqnode = xmlDocument.DocumentElement
        ' h20 is only ever set to True here and never cleared, so a value left by an earlier load
        ' stays when the version is not "04".
        If dqnode.Attributes("DTD_version").Value = "04" Then
            h20 = True
        End If

        Dim k As Integer

        '図面ファイルの選択された図面番号を収得し図面表示を作る
        '共通情報
        '要領、対象工種、総枚数の作成
        kyoutu2 = New DataGridView

        With kyoutu2
            '列（縦）の数を指定
            .ColumnCount = 3
            .Anchor = AnchorStyles.Top
            '列ヘッダーの表示選択(true:表示する、false:表示しない)
            .ColumnHeadersVisible = False
            '行ヘッダーの表示選択(true:表示する、false:表示しない)
            .RowHeadersVisible = False
            'グリッドのセルの背景色を設定
            .BackgroundColor = Color.LightYellow
            'グリッドの境界線のスタイルを設定
            .BorderStyle = BorderStyle.None
            '行の追加を禁止
            .AllowUserToAddRows = False
            '行の削除を禁止
            .AllowUserToDeleteRows = False
            '行の幅のサイズ変更を禁止
            .AllowUserToResizeColumns = False
            '行の高さのサイズ変更を禁止
            .AllowUserToResizeRows = False
            .Dock = DockStyle.Top
            .GridColor = Color.Black
            .CurrentCell = Nothing '行の点線を消す
            .Margin = New Padding(20, 0, 10, 10)
            '行の選択の背景色を設定
            .Columns(0).DefaultCellStyle.BackColor = Color.LightCyan
            .Columns(0).DefaultCellStyle.SelectionBackColor = Color.LightCyan
            .Columns(0).DefaultCellStyle.SelectionForeColor = Color.Black
            '列(横)のサイズを指定
            .Columns(0).Width = 13
            With .Columns(0).DefaultCellStyle
                .Alignment = DataGridViewContentAlignment.MiddleLeft
            End With
            .Columns(1).DefaultCellStyle.BackColor = Color.LightCyan
            .Columns(1).DefaultCellStyle.SelectionBackColor = Color.LightCyan
            .Columns(1).DefaultCellStyle.SelectionForeColor = Color.Black
            .Columns(1).Width = 100
            '列(横)のサイズ自動調節
            .Columns(2).AutoSizeMode = DataGridViewAutoSizeColumnMode.AllCells
            .Columns(2).DefaultCellStyle.SelectionBackColor = Color.White
            .Columns(2).DefaultCellStyle.SelectionForeColor = Color.Black
            '行の高さをセルの内容に合わせる
            .AutoSizeRowsMode = System.Windows.Forms.DataGridViewAutoSizeRowsMode.DisplayedCells
            'コピーをしてもヘッダーは貼付されないようにする
            .ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
        End With

        ' A second reference to the same grid. It is passed to lightyellow right after each
        ' section heading row is added, and to orenge after each detail row.
        Dim kyoutuGrid As DataGridView = kyoutu2

        'rowにheaderを作成
        If list1.Count = 0 Then
            ' With no 共通情報 element, every row shows "-". That includes the total sheet count, even
            ' if 図面情報 elements exist.
            With kyoutu2
                '行にデータの追加
                .Rows.Add("共", "通情報", "-")
                '行の背景色を設定
                .Rows(0).DefaultCellStyle.BackColor = Color.Yellow
                .Rows(0).DefaultCellStyle.SelectionBackColor = Color.Yellow
                .Rows(0).DefaultCellStyle.SelectionForeColor = Color.Black
                '行の高さ指定
                .Rows(0).Height = 25
                .Rows.Add("適", "用要領基準", "-")
                .Rows.Add("対", "象工種", "-")
                .Rows.Add("図", "面総枚数", "-")
            End With
        Else '作成

            '通情報

            kyoutu2.Rows.Add("共", "通情報", "") '行にデータの追加
            '行の背景色を設定
            kyoutu2.Rows(0).DefaultCellStyle.BackColor = Color.Yellow
            kyoutu2.Rows(0).DefaultCellStyle.SelectionBackColor = Color.Yellow
            kyoutu2.Rows(0).DefaultCellStyle.SelectionForeColor = Color.Black
            '行の高さ指定
            kyoutu2.Rows(0).Height = 25

            '要領基準
            If list1(0).SelectNodes("適用要領基準").Count <> 0 Then
                kyoutu2.Rows.Add("適", "用要領基準", list1(0)("適用要領基準").InnerText) '行にデータの追加
                fpath = list1(0)("適用要領基準").InnerText
                ' The first two characters of the standard's name pick the code table used below.
                ' This method sets denki_flag2 and kikai_flag2 but never clears them, so flags
                ' from an earlier load carry over. If neither is set, CAD.CSV is used.
                If fpath.Substring(0, 2) = "電通" Then
                    denki_flag2 = True
                ElseIf fpath.Substring(0, 2) = "機械" Then
                    kikai_flag2 = True
                End If
            Else
                kyoutu2.Rows.Add("適", "用要領基準", "-")
            End If

            '対象工種
            If list1(0).SelectNodes("対象工種-数値").Count <> 0 Then
                ' Adds one row per 対象工種-数値 element. The label is numbered from 1, so the second
                ' code is labelled "象工種 2". An empty code adds an unnumbered "-" row instead.
                For k = 0 To list1(0).SelectNodes("対象工種-数値").Count - 1

                    beforcode = list1(0).SelectNodes("対象工種-数値").Item(k).InnerText

                    If beforcode = "" Then
                        kyoutu2.Rows.Add("対", "象工種", "-")
                    Else
                        If denki_flag2 = True Then
                            codefile = FolderName & "\CODE\CAD_E.CSV"
                        ElseIf kikai_flag2 = True Then
                            codefile = FolderName & "\CODE\CAD_M.CSV"
                        Else
                            codefile = FolderName & "\CODE\CAD.CSV"
                        End If
                        ' Runs after beforcode and codefile are set. aftercode is read on the next
                        ' line.
                        codechenge()

                        ' When the lookup gives no text, the raw code alone is shown. Otherwise
                        ' the row reads the code, a space, and the looked-up text.
                        If aftercode Is Nothing = True Or aftercode = "" Then
                            kyoutu2.Rows.Add("対", "象工種 " & k + 1, list1(0).SelectNodes("対象工種-数値").Item(k).InnerText) '行にデータの追加
                        Else
                            kyoutu2.Rows.Add("対", "象工種 " & k + 1, beforcode & " " & aftercode) '行にデータの追加
                        End If
                    End If
                    ' Clears the shared fields so the next code, or the next caller of codechenge,
                    ' does not see this one's values.
                    beforcode = ""
                    aftercode = ""
                Next
            Else
                kyoutu2.Rows.Add("対", "象工種", "-")
            End If

            '追加工種
            If list1(0).SelectNodes("追加工種").Count = 0 Then
            Else
                ' Only the first 追加工種 entry is checked. If both its 数値 and 概要 are empty, the whole
                ' section is left out, even when later entries hold data.
                If list1(0).SelectNodes("追加工種").Item(0).SelectSingleNode("追加対象工種-数値").InnerText = "" And list1(0).SelectNodes("追加工種").Item(0).SelectSingleNode("追加対象工種-概要").InnerText = "" Then 'データなし時一覧に作らない

                Else
                    kyoutu2.Rows.Add("追", "加工種 ", "") '行にデータの追加
                    lightyellow(kyoutuGrid)
                    For k = 0 To list1(0).SelectNodes("追加工種").Count - 1
                        ' Covers three cases: 数値 and 概要 give "数値 ： 概要", 数値 alone gives just the
                        ' number, and no 数値 element gives "-".
                        If list1(0).SelectNodes("追加工種").Item(k).SelectNodes("追加対象工種-数値").Count <> 0 Then
                            If list1(0).SelectNodes("追加工種").Item(k).SelectNodes("追加対象工種-概要").Count <> 0 Then
                                kyoutu2.Rows.Add("", "数値 ： 概要", list1(0).SelectNodes("追加工種").Item(k).SelectSingleNode("追加対象工種-数値").InnerText & " ： " & list1(0).SelectNodes("追加工種").Item(k).SelectSingleNode("追加対象工種-概要").InnerText) '行にデータの追加
                            Else
                                kyoutu2.Rows.Add("", "数値 ： 概要", list1(0).SelectNodes("追加工種").Item(k).SelectSingleNode("追加対象工種-数値").InnerText) '行にデータの追加
                            End If
                        Else
                            kyoutu2.Rows.Add("", "数値 ： 概要", "-") '行にデータの追加
                        End If
                        orenge(kyoutuGrid)
                    Next
                End If
            End If

            'サブフォルダ
            If list1(0).SelectNodes("サブフォルダ").Count = 0 Then
            Else
                ' Follows the same pattern as the added work types. Only the first サブフォルダ entry's
                ' two texts decide whether the section appears at all.
                If list1(0).SelectNodes("サブフォルダ").Item(0).SelectSingleNode("追加サブフォルダ名称").InnerText = "" And list1(0).SelectNodes("サブフォルダ").Item(0).SelectSingleNode("追加サブフォルダ名称の概要").InnerText = "" Then 'データなし時一覧に作らない

                Else
                    kyoutu2.Rows.Add("追", "加サブフォルダ ", "") '行にデータの追加
                    lightyellow(kyoutuGrid)
                    For k = 0 To list1(0).SelectNodes("サブフォルダ").Count - 1
                        If list1(0).SelectNodes("サブフォルダ").Item(k).SelectNodes("追加サブフォルダ名称").Count <> 0 Then
                            If list1(0).SelectNodes("サブフォルダ").Item(k).SelectNodes("追加サブフォルダ名称の概要").Count <> 0 Then
                                kyoutu2.Rows.Add("", "名称 ： 概要", list1(0).SelectNodes("サブフォルダ").Item(k).SelectSingleNode("追加サブフォルダ名称").InnerText & " ： " & list1(0).SelectNodes("サブフォルダ").Item(k).SelectSingleNode("追加サブフォルダ名称の概要").InnerText) '行にデータの追加
                            Else
                                kyoutu2.Rows.Add("", "名称 ： 概要", list1(0).SelectNodes("サブフォルダ").Item(k).SelectSingleNode("追加サブフォルダ名称").InnerText) '行にデータの追加
                            End If
                            ' Set only when a named subfolder row is written. It later makes the
                            ' hidden サブフォルダ column of the list visible. It is not cleared in this
                            ' method.
                            subfol_flag2 = True
                        Else
                            kyoutu2.Rows.Add("", "名称 ： 概要", "-") '行にデータの追加
                        End If
                        orenge(kyoutuGrid)
                    Next
                End If
            End If

            '各図面を選択した時のパス設定ファイルの定義と図面の総枚数設定
            filenumber = list2.Count

            '図面の全数
            kyoutu2.Rows.Add("図", "面総枚数", filenumber & " 枚")

        End If

        '行の高さ指定
        row_k2 = kyoutu2.Rows.Count

        ' Fixes the grid height from the row count: 20 pixels per row plus 25. For example, 5 rows
        ' give 5 × 20 + 25 = 125.
        kyoutu2.Height = row_k2 * 20 + 25
        TableLayoutPanel4.Controls.Add(kyoutu2)

        '凡例表示
        tyu1 = New Label
        With tyu1
            .Size = New Size(480, 15)
            ' Explains the marks written into the 詳細 column by the loop below.
            .Text = "<詳細>に星印が表示されている場合　☆：その他特記事項有り　★：基準点情報有り"
            .Font = New Font(9, 9)
            .Dock = DockStyle.Fill
            .TextAlign = ContentAlignment.MiddleLeft
        End With
        TableLayoutPanel4.Controls.Add(tyu1)

        '全図面一覧表示
        '図面リスト表示
        kanzu = New DataGridView

        With kanzu
            '列（縦）の数を指定
            .ColumnCount = 1
            '列名指定
            .Columns(0).HeaderText = "図面番号"
            '列ヘッダーの境界線のスタイルを設定
            .ColumnHeadersBorderStyle = System.Windows.Forms.DataGridViewHeaderBorderStyle.Single
            'ヘッダー背景色の設定
            .ColumnHeadersDefaultCellStyle.BackColor = Color.LightCyan
            'ヘッダー文字中央位置　(中央そろえ指定　MiddleLeft等にして左寄せ指定)
            .ColumnHeadersDefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
            'データ部中央位置　(中央そろえ指定　MiddleLeft等にして左寄せ指定)
            .Columns(0).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
            '行の選択の背景色を設定
            .Columns(0).DefaultCellStyle.SelectionBackColor = Color.White
            .Columns(0).DefaultCellStyle.SelectionForeColor = Color.Black
            '列(横)のサイズを指定
            .Columns(0).Width = 60
            '行の高さ指定
            .RowTemplate.Height = 30
            '行ヘッダーの表示選択(true:表示する、false:表示しない)
            .RowHeadersVisible = False

            '列ヘッダーの高さ指定　(px)
            .ColumnHeadersHeight = 25
            'グリッドのセルの背景色を設定
            .BackgroundColor = Color.LightYellow
            .AlternatingRowsDefaultCellStyle.BackColor = Color.AliceBlue
            .AlternatingRowsDefaultCellStyle.SelectionBackColor = Color.AliceBlue
            .AlternatingRowsDefaultCellStyle.SelectionForeColor = Color.Black
            'グリッドの境界線のスタイルを設定
            .BorderStyle = BorderStyle.None
            .GridColor = Color.Black
            '行の追加を禁止
            .AllowUserToAddRows = False
            '行の削除を禁止
            .AllowUserToDeleteRows = False
            '行の幅のサイズ変更を禁止
            .AllowUserToResizeColumns = False
            '行の高さのサイズ変更を禁止
            .AllowUserToResizeRows = False
            '列ヘッダー幅　枠に合わせるオプションDisableResizing
            .ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.DisableResizing
            '読み取り専用に設定
            .ReadOnly = True
            .Dock = DockStyle.Fill
            '行の点線を消す
            .CurrentCell = Nothing
            .Margin = New Padding(20, 0, 10, 10)
            .RowsDefaultCellStyle.Padding = New Padding(8, 3, 8, 3)
            '横縦バースクロールバーの表示（必要な時文字が隠れない）
            .ScrollBars = ScrollBars.Both
        End With

        ' The cell indices used in the loop follow the order in which columns are added. They are
        ' 0 番号, 1 名, 2 size, 3 file name, 4 scale, 5 work type, 6 author, 7 subfolder, 8 button, 9
        ' marks and 10 position.
        Dim dlcc1 As New DataGridViewLinkColumn()
        With dlcc1
            .Name = "図 面 名"
            .SortMode = DataGridViewColumnSortMode.NotSortable
            .AutoSizeMode = DataGridViewAutoSizeColumnMode.AllCells
            ' With this False, each link cell shows its own 図面名 value, set per row in the loop.
            .UseColumnTextForLinkValue = False
            .DefaultCellStyle.SelectionBackColor = Color.White
            .DefaultCellStyle.SelectionForeColor = Color.Black
        End With
        kanzu.Columns.Add(dlcc1)

        Dim dgvTextBoxColumn2 As New DataGridViewTextBoxColumn()
        With dgvTextBoxColumn2
            .Name = "ファイルサイズ"
            .AutoSizeMode = DataGridViewAutoSizeColumnMode.AllCells
            .SortMode = DataGridViewColumnSortMode.NotSortable
            .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            .DefaultCellStyle.SelectionBackColor = Color.White
            .DefaultCellStyle.SelectionForeColor = Color.Black
        End With
        kanzu.Columns.Add(dgvTextBoxColumn2)

        Dim dgvTextBoxColumn1 As New DataGridViewTextBoxColumn()
        With dgvTextBoxColumn1
            .Name = "ファイル名"
            .Visible = True
            .SortMode = DataGridViewColumnSortMode.NotSortable
            .AutoSizeMode = DataGridViewAutoSizeColumnMode.AllCells
            .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight '左右寄せ文字隠れ対策
            .DefaultCellStyle.SelectionBackColor = Color.White
            .DefaultCellStyle.SelectionForeColor = Color.Black
        End With
        kanzu.Columns.Add(dgvTextBoxColumn1)


        Dim dgvTextBoxColumn3 As New DataGridViewTextBoxColumn()
        With dgvTextBoxColumn3
            .Name = "縮　尺"
            .AutoSizeMode = DataGridViewAutoSizeColumnMode.AllCells
            .SortMode = DataGridViewColumnSortMode.NotSortable
            .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
            .DefaultCellStyle.SelectionBackColor = Color.White
            .DefaultCellStyle.SelectionForeColor = Color.Black
        End With
        kanzu.Columns.Add(dgvTextBoxColumn3)

        Dim dgvTextBoxColumn4 As New DataGridViewTextBoxColumn()
        With dgvTextBoxColumn4
            .Name = "対象工種"
            .AutoSizeMode = DataGridViewAutoSizeColumnMode.AllCells
            .SortMode = DataGridViewColumnSortMode.NotSortable
            .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
            .DefaultCellStyle.SelectionBackColor = Color.White
            .DefaultCellStyle.SelectionForeColor = Color.Black
        End With
        kanzu.Columns.Add(dgvTextBoxColumn4)


        Dim dgvTextBoxColumn5 As New DataGridViewTextBoxColumn()
        With dgvTextBoxColumn5
            .Name = "作成者名"
            .AutoSizeMode = DataGridViewAutoSizeColumnMode.AllCells
            .SortMode = DataGridViewColumnSortMode.NotSortable
            .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
            .DefaultCellStyle.SelectionBackColor = Color.White
            .DefaultCellStyle.SelectionForeColor = Color.Black
        End With
        kanzu.Columns.Add(dgvTextBoxColumn5)

        ' Hidden by default. It is shown after the loop only when subfol_flag2 is True.
        Dim dgvTextBoxColumn8 As New DataGridViewTextBoxColumn()
        With dgvTextBoxColumn8
            .Name = "サブフォルダ"
            .Visible = False
            .SortMode = DataGridViewColumnSortMode.NotSortable
            .AutoSizeMode = DataGridViewAutoSizeColumnMode.AllCells
            .DefaultCellStyle.SelectionBackColor = Color.White
            .DefaultCellStyle.SelectionForeColor = Color.Black
        End With
        kanzu.Columns.Add(dgvTextBoxColumn8)




        Dim dgvButtonColumn As New DataGridViewButtonColumn()
        With dgvButtonColumn
            .Name = "詳細情報表示"
            ' Every button shows the column text 詳細情報. Cell 8 is never given a value in the loop.
            .UseColumnTextForButtonValue = True
            .Text = "詳細情報"
            .Width = 85
            .DefaultCellStyle.SelectionBackColor = Color.White
            .DefaultCellStyle.SelectionForeColor = Color.Black
        End With
        kanzu.Columns.Add(dgvButtonColumn)


        Dim dgvTextBoxColumn6 As New DataGridViewTextBoxColumn()
        With dgvTextBoxColumn6
            .Name = "詳細"
            .Width = 50
            .SortMode = DataGridViewColumnSortMode.NotSortable
            .DefaultCellStyle.SelectionBackColor = Color.White
            .DefaultCellStyle.SelectionForeColor = Color.Black
        End With
        kanzu.Columns.Add(dgvTextBoxColumn6)

        ' Hidden column that holds each row's position in list2. It is filled at the end of each
        ' loop pass.
        Dim dgvTextBoxColumn7 As New DataGridViewTextBoxColumn()
        With dgvTextBoxColumn7
            .Name = "番号"
            .Visible = False
        End With
        kanzu.Columns.Add(dgvTextBoxColumn7)

        'rowにheaderを作成
        If list2.Count = 0 Then
            ' With no drawings the list grid is never added, and Button2 and the tlp4
            ' assignment below are not reached.
            ResumeLayout(False)
            Exit Sub

        End If
        ' Row k of the grid always matches list2(k), because exactly one row is added per node
        ' before any of its cells are set.
        For k = 0 To list2.Count - 1


            kanzu.Rows.Add() '行にデータの追加
            If list2(k).SelectNodes("図面番号").Count = 0 Then
                kanzu.Rows(k).Cells(0).Value = "-"
            Else
                Dim task As Integer
                Dim task1 As String
                task1 = list2(k)("図面番号").InnerText
                ' The drawing number is shown as an integer, so "007" displays as 7. If the text
                ' is not numeric, the conversion throws and is skipped. task then keeps the value
                ' from the previous pass, since a VB local declared in a loop without an
                ' initializer holds its value between passes.
                task = Convert.ToInt32(task1)
                kanzu.Rows(k).Cells(0).Value = task
            End If
            If list2(k).SelectNodes("図面名").Count = 0 Then
                kanzu.Rows(k).Cells(1).Value = "-"
            Else
                kanzu.Rows(k).Cells(1).Value = list2(k)("図面名").InnerText
            End If

            If list2(k).SelectNodes("縮尺").Count = 0 Then
                kanzu.Rows(k).Cells(4).Value = "-"
            Else
                kanzu.Rows(k).Cells(4).Value = list2(k)("縮尺").InnerText
            End If

            If list2(k).SelectNodes("図面ファイル名").Count = 0 Then
                kanzu.Rows(k).Cells(3).Value = "-"
            Else
                ' Without a 格納サブフォルダ element, or with an empty one, only the file name is stored.
                ' Otherwise the subfolder is joined with a backslash, so "SUB1" and "A.P21" give
                ' "SUB1\A.P21".
                If list2(k).SelectNodes("格納サブフォルダ").Count = 0 Then '_04対応 サブフォルダなし要領基準の場合
                    kanzu.Rows(k).Cells(3).Value = list2(k)("図面ファイル名").InnerText
                Else
                    If list2(k)("格納サブフォルダ").InnerText = "" Then
                        kanzu.Rows(k).Cells(3).Value = list2(k)("図面ファイル名").InnerText
                    Else
                        kanzu.Rows(k).Cells(3).Value = list2(k)("格納サブフォルダ").InnerText & "\" & list2(k)("図面ファイル名").InnerText
                    End If
                End If
            End If

            ' When openfile's file name is DRAWINGF.XML, drawing files are looked for directly
            ' under root. Otherwise they are looked for under root\DRAWINGF. A file-name cell of
            ' "-" builds a path that does not exist, so the size shows "-".
            If Dir(openfile) = "DRAWINGF.XML" Then
                fpath = root + "\" + kanzu.Rows(k).Cells(3).Value
            Else
                fpath = root + "\DRAWINGF\" + kanzu.Rows(k).Cells(3).Value
            End If

            Dim info As New FileInfo(fpath)
            Dim fsize As Long
            Dim fkb As Double
            If File.Exists(fpath) Then
                fsize = info.Length
                ' Divides by 1000, not 1024, and "#,0" rounds to whole units, e.g. 153600 bytes
                ' gives "154 KB". A file under 500 bytes shows "0 KB".
                fkb = fsize / 1000
                kanzu.Rows(k).Cells(2).Value = Format(fkb, "#,0") & " KB"
            Else
                kanzu.Rows(k).Cells(2).Value = "-"
            End If

            '対象工種
            If list2(k).SelectNodes("対象工種-数値").Count = 0 Then
                kanzu.Rows(k).Cells(5).Value = "-"
            Else
                '工種コード確認
                beforcode = list2(k)("対象工種-数値").InnerText
                ' An empty code is copied as it is, so the cell stays blank rather than showing
                ' "-".
                If beforcode = "" Then
                    kanzu.Rows(k).Cells(5).Value = list2(k)("対象工種-数値").InnerText
                Else
                    '工種コード確認
                    If denki_flag2 = True Then
                        codefile = FolderName & "\CODE\CAD_E.CSV"
                    ElseIf kikai_flag2 = True Then
                        codefile = FolderName & "\CODE\CAD_M.CSV"
                    Else
                        codefile = FolderName & "\CODE\CAD.CSV"
                    End If
                    codechenge()

                    ' When the code table gives nothing, the code is matched against the added
                    ' work types in the whole document. That way a user-defined type can still
                    ' show its 概要.
                    If aftercode Is Nothing = True Or aftercode = "" Then
                        Dim fnum As String
                        fnum = list2(k)("対象工種-数値").InnerText
                        Dim ftit1 As String
                        ' Looks for an added work type whose 数値 equals this code. fnum is placed
                        ' inside single quotes, so a code containing ' makes the expression
                        ' invalid. When nothing matches, InnerText throws and ftit1 keeps its
                        ' earlier value (Nothing, or "" after an earlier match); both show the code.
                        ftit1 = xmlDocument.SelectSingleNode("//追加対象工種-概要[../追加対象工種-数値='" & fnum & "']").InnerText
                        If fnum Is Nothing = True Or ftit1 Is Nothing = True Or ftit1 = "" Then
                            kanzu.Rows(k).Cells(5).Value = list2(k)("対象工種-数値").InnerText
                        Else
                            ' For a match, the cell reads the code, a space, "追加工種：" and the
                            ' matched 概要. ftit1 and fnum are then cleared.
                            kanzu.Rows(k).Cells(5).Value = beforcode & " " & "追加工種：" & ftit1
                            ftit1 = ""
                            fnum = ""
                        End If
                    Else
                        kanzu.Rows(k).Cells(5).Value = beforcode & " " & aftercode
                    End If
                End If
                ' Clears the shared fields after every non-missing code, matching the summary loop
                ' above.
                beforcode = ""
                aftercode = ""
            End If

            If list2(k).SelectNodes("作成者名").Count = 0 Then
                kanzu.Rows(k).Cells(6).Value = "-"
            Else
                kanzu.Rows(k).Cells(6).Value = list2(k)("作成者名").InnerText
            End If

            If list2(k).SelectNodes("格納サブフォルダ").Count = 0 Then
                kanzu.Rows(k).Cells(7).Value = "-"
            Else
                kanzu.Rows(k).Cells(7).Value = list2(k)("格納サブフォルダ").InnerText
            End If

            ' 詳細 marks: ☆ when an その他 element exists, ★ when 基準点情報 exists, "☆ ★" when both exist,
            ' and an empty cell when neither does. Only element presence is checked, not content.
            If list2(k).SelectNodes("その他").Count <> 0 Then
                If list2(k).SelectNodes("基準点情報").Count <> 0 Then
                    kanzu.Rows(k).Cells(9).Value = "☆ ★"
                Else
                    kanzu.Rows(k).Cells(9).Value = "☆"
                End If
            Else
                If list2(k).SelectNodes("基準点情報").Count <> 0 Then
                    kanzu.Rows(k).Cells(9).Value = "★"
                Else
                    kanzu.Rows(k).Cells(9).Value = ""
                End If
            End If
            ' Stores the zero-based position of this drawing in list2. This stays true whatever
            ' the displayed drawing number is.
            kanzu.Rows(k).Cells(10).Value = k
        Next
        ' A subfolder column appears only when the summary listed at least one named added
        ' subfolder. The per-row 格納サブフォルダ values alone do not make it visible.
        If subfol_flag2 = True Then
            kanzu.Columns(7).Visible = True
        End If
        ' Clears the shared lookup fields so later code starts with no leftover code file or
        ' codes.
        codefile = ""
        beforcode = ""
        aftercode = ""

        TableLayoutPanel4.Controls.Add(kanzu)
        TableLayoutPanel4.Select()
        ' Reached only when at least one 図面情報 element exists.
        Button2.Visible = True
        tlp4 = draffile '図面本体データにtlp4フラグを立てる --> 整形した詳細一覧からダブルクリックにて詳細を呼び出す
        actcon = tlp4
        ResumeLayout(False)
    End Sub

End Class
