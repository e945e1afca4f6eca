' Builds and fills the photo screen, and opens the folder that holds the current file. The photo
' loader adds a heading, a row of view-choice buttons and a split area to TableLayoutPanel8. It
' then reads the photo XML named by photfile. The left tree lists the total and one node per major
' category with its count. The right grid is bound to a DataTable2 with one row per 写真情報 record.
' Hidden thumbnail and album panels share the right pane. Last, it stores the file path in tlp8
' and starts bgWorker.
Imports System.Xml
Imports System.IO

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

#Region "格納変数"

#End Region

    ''' <summary>
    ''' Opens the directory part of actcon in the shell. A missing directory and any exception, such
    ''' as an invalid path, both end in the same message box.
    ''' </summary>
    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        Try
            ' If actcon is Nothing this yields Nothing, and Directory.Exists then returns False,
            ' so the else branch runs.
            Dim folderName = System.IO.Path.GetDirectoryName(actcon)
            If Directory.Exists(folderName) Then
                System.Diagnostics.Process.Start(folderName)
            Else
                MsgBox("指定されたフォルダが存在しません。", vbInformation, "フォルダを開く")
            End If
        Catch ex As Exception
            MsgBox("指定されたフォルダが存在しません。", vbInformation, "フォルダを開く")
        End Try
    End Sub

    ''' <summary>
    ''' Rebuilds every photo control from scratch and reloads the XML each time it is called.
    ''' </summary>
    Private Sub photdload()

        ' Ar5 holds the category names already turned into tree nodes, so it is emptied before the
        ' tree is rebuilt.
        Ar5.Clear()
        tabphot()
        ' From here on, any runtime error skips to the next statement. For example, a record
        ' without 撮影工種区分 fails at the category lookup, and the loop moves on with the previous
        ' value still in phomdai.
        On Error Resume Next

        syasin = New Label
        With syasin
            .Size = New Size(500, 50)
            .Text = "写　真"
            .Font = New Font(15, 15)
            .Dock = DockStyle.Fill
            .TextAlign = ContentAlignment.MiddleCenter
        End With
        ' With no cell given, TableLayoutPanel places controls in the order they are added. So the
        ' heading, the button bar and the split container fill successive cells.
        Me.TableLayoutPanel8.Controls.Add(syasin)

        Dim i As Integer
        Dim num As Integer

        Dim photxml As XmlDocument
        Dim photnodes As XmlNodeList

        Dim pho As String
        Dim phoj As String

        Dim phoserial1 As String
        Dim phomnum As String
        Dim phommedia As String
        Dim phomfname As String
        Dim phomtitle As String

        Dim phomdai As String
        Dim phomrank As String
        Dim phomfreq As String

        Dim phomcheck As String
        Dim phomkou As String
        Dim phomsyu As String
        Dim phomsai As String

        Dim phomcatuday As String
        Dim phomcatupoint As String

        sentakup = New FlowLayoutPanel

        With sentakup
            .Dock = DockStyle.Fill
            .BackColor = Color.LightYellow
            .BorderStyle = BorderStyle.FixedSingle
            .Margin = New Padding(5, 5, 5, 5)
            .Padding = New Padding(2, 3, 2, 3)
            .AutoSize = True

        End With
        Me.TableLayoutPanel8.Controls.Add(sentakup)
        pkubun = New Label
        With pkubun
            .Text = "表示設定："
            .Size = New Size(65, 25)
            .TextAlign = ContentAlignment.MiddleCenter
        End With
        sentakup.Controls.Add(pkubun)

        pkubun1 = New RadioButton
        With pkubun1
            .Text = "リスト一覧"
            ' List view is the starting mode, which matches the grid being visible while the
            ' thumbnail and album panels start hidden. Radio buttons in one container are mutually
            ' exclusive.
            .Checked = True
            .Appearance = Appearance.Button
            .BackColor = Color.AliceBlue
            .Margin = New Padding(7, 5, 7, 5)
            .TextAlign = ContentAlignment.MiddleCenter


        End With
        sentakup.Controls.Add(pkubun1)
        pkubun2 = New RadioButton
        With pkubun2
            .Text = "サムネイル"
            .Appearance = Appearance.Button
            .BackColor = Color.AliceBlue
            .Margin = New Padding(7, 5, 7, 5)
            .TextAlign = ContentAlignment.MiddleCenter


        End With
        sentakup.Controls.Add(pkubun2)

        pkubun3 = New RadioButton
        With pkubun3
            .Text = "アルバム"
            .Appearance = Appearance.Button
            .BackColor = Color.AliceBlue
            .Margin = New Padding(7, 5, 7, 5)
            .TextAlign = ContentAlignment.MiddleCenter

        End With
        sentakup.Controls.Add(pkubun3)

        syaspl = New SplitContainer
        With syaspl
            .BorderStyle = BorderStyle.Fixed3D
            .Dock = DockStyle.Fill
            .Panel2.AutoScroll = True

        End With
        Me.TableLayoutPanel8.Controls.Add(syaspl)

        photo = New DataGridView
        With photo
            .ColumnHeadersBorderStyle = DataGridViewHeaderBorderStyle.Single
            .ColumnHeadersDefaultCellStyle.BackColor = Color.LightCyan
            .ColumnHeadersDefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
            .DefaultCellStyle.BackColor = Color.White
            .RowHeadersVisible = False
            .ColumnHeadersHeight = 25
            .BackgroundColor = Color.LightYellow
            .BorderStyle = BorderStyle.None
            .GridColor = System.Drawing.Color.Black
            .AllowUserToAddRows = False
            .AllowUserToDeleteRows = False
            .AllowUserToResizeColumns = True
            .AllowUserToResizeRows = False
            .ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.DisableResizing
            .ReadOnly = True
            .Dock = System.Windows.Forms.DockStyle.Fill
            ' Starts the grid with no current cell, so nothing is highlighted until the user
            ' clicks.
            .CurrentCell = Nothing
            .Margin = New Padding(10, 10, 10, 10)
            .ScrollBars = ScrollBars.Both
            .SelectionMode = DataGridViewSelectionMode.FullRowSelect
            .MultiSelect = False
            .ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText


        End With

        Dim myDataSet As DataSet2


        syatree = New TreeView
        With syatree
            .Dock = DockStyle.Fill
            .BackColor = Color.White
            .Scrollable = True
            .ItemHeight = 18
            .Font = New Drawing.Font(Me.Font.FontFamily, Me.Font.Size, Font.Style, Font.Unit, Font.GdiCharSet, False)
            .HideSelection = False

        End With
        syaspl.Panel1.Controls.Add(syatree)
        pho = "全体"
        photxml = New XmlDocument()
        ' With no resolver, external DTDs and entities referenced by the file are not fetched
        ' while it is parsed.
        photxml.XmlResolver = Nothing
        LoadTelling(photxml, photfile, "写真情報ファイルを読み込めません。", "写真")

        photnodes = photxml.GetElementsByTagName("写真情報")

        ' phoj is a String holding the record count and is converted implicitly in the loop
        ' bounds. With 0 records the loops run 0 To -1 and do nothing.
        phoj = photnodes.Count

        ' The root node shows the total, for example 全体 (3) for three records.
        syatree.Nodes.Add(pho & " (" & phoj & ")")
        Dim photnode As TreeNode = syatree.Nodes(0)

        syatree.BeginUpdate()
        ' Adds one node per distinct major category, in order of first appearance. For records
        ' with categories A, B, A, the tree becomes 全体 (3), A (2), B (1).
        For i = 0 To phoj - 1
            phomdai = photnodes.Item(i).SelectSingleNode("撮影工種区分").SelectSingleNode("写真-大分類").InnerText
            If Ar5.Contains(phomdai) Then
            Else
                Ar5.Add(phomdai)
                Dim daicount As Integer = 0
                ' Counts every 写真-大分類 element in the whole document whose text matches, so the
                ' work grows with records times distinct categories.
                For Each dainode As XmlNode In photxml.GetElementsByTagName("写真-大分類")
                    If dainode.InnerText = phomdai Then daicount += 1
                Next
                phomrank = daicount
                syatree.Nodes.Add(phomdai & " (" & phomrank & ")")
            End If
        Next i
        syatree.Nodes(0).Expand()
        syatree.EndUpdate()
        ' The tree stays disabled while the grid is being filled and is enabled again only after
        ' the columns are set up.
        syatree.Enabled = False



        myDataSet = New DataSet2()
        For i = 0 To phoj - 1
            ' Each field is first tested with SelectNodes, relative to the current record, so a
            ' missing element becomes "-" instead of a null node.
            If photnodes.Item(i).SelectNodes("写真ファイル情報/シリアル番号").Count = 0 Then
                phomnum = "-"
            Else
                phoserial1 = photnodes.Item(i).SelectSingleNode("写真ファイル情報").SelectSingleNode("シリアル番号").InnerText
                ' Converts the serial number text to an integer, so a serial like 007 is stored as
                ' 7.
                num = Convert.ToInt32(phoserial1)
                phomnum = num
            End If
            If photnodes.Item(i).SelectNodes("撮影工種区分/写真タイトル").Count = 0 Then
                phomtitle = "-"
            Else
                phomtitle = photnodes.Item(i).SelectSingleNode("撮影工種区分").SelectSingleNode("写真タイトル").InnerText
            End If
            If photnodes.Item(i).SelectNodes("撮影工種区分/写真-大分類").Count = 0 Then
                phomdai = "-"
            Else
                phomdai = photnodes.Item(i).SelectSingleNode("撮影工種区分").SelectSingleNode("写真-大分類").InnerText
            End If
            If photnodes.Item(i).SelectNodes("撮影工種区分/写真区分").Count = 0 Then
                phomrank = "-"
            Else
                phomrank = photnodes.Item(i).SelectSingleNode("撮影工種区分").SelectSingleNode("写真区分").InnerText
            End If
            If photnodes.Item(i).SelectNodes("撮影工種区分/工種").Count = 0 Then
                phomkou = "-"
            Else
                phomkou = photnodes.Item(i).SelectSingleNode("撮影工種区分").SelectSingleNode("工種").InnerText
            End If
            If photnodes.Item(i).SelectNodes("撮影工種区分/種別").Count = 0 Then
                phomsyu = "-"
            Else
                phomsyu = photnodes.Item(i).SelectSingleNode("撮影工種区分").SelectSingleNode("種別").InnerText
            End If
            If photnodes.Item(i).SelectNodes("撮影工種区分/細別").Count = 0 Then
                phomsai = "-"
            Else
                phomsai = photnodes.Item(i).SelectSingleNode("撮影工種区分").SelectSingleNode("細別").InnerText
            End If
            If photnodes.Item(i).SelectNodes("撮影情報/撮影年月日").Count = 0 Then
                phomcatuday = "-"
            Else
                phomcatuday = photnodes.Item(i).SelectSingleNode("撮影情報").SelectSingleNode("撮影年月日").InnerText
            End If
            If photnodes.Item(i).SelectNodes("撮影情報/撮影箇所").Count = 0 Then
                phomcatupoint = "-"
            Else
                phomcatupoint = photnodes.Item(i).SelectSingleNode("撮影情報").SelectSingleNode("撮影箇所").InnerText
            End If
            If photnodes.Item(i).SelectNodes("写真ファイル情報/メディア番号").Count = 0 Then
                phommedia = "-"
            Else
                phommedia = photnodes.Item(i).SelectSingleNode("写真ファイル情報").SelectSingleNode("メディア番号").InnerText
            End If
            If photnodes.Item(i).SelectNodes("写真ファイル情報/写真ファイル名").Count = 0 Then
                phomfname = "-"
            Else
                phomfname = photnodes.Item(i).SelectSingleNode("写真ファイル情報").SelectSingleNode("写真ファイル名").InnerText
            End If
            ' A missing frequency flag defaults to "0", not "-" like the other fields.
            If photnodes.Item(i).SelectNodes("写真ファイル情報/提出頻度写真").Count = 0 Then
                phomfreq = "0"
            Else
                phomfreq = photnodes.Item(i).SelectSingleNode("写真ファイル情報").SelectSingleNode("提出頻度写真").InnerText

            End If
            ' The record's position in photnodes is stored with the row, linking a grid row back
            ' to its XML element.
            phomcheck = i
            myDataSet.DataTable2.AddDataTable2Row(CUInt(phomnum), phomtitle, phomdai, phomrank, phomkou, phomsyu, phomsai, phomcatuday, phomcatupoint, phommedia, phomfname, CInt(phomcheck), phomfreq)
        Next i

        ' The grid takes its columns from DataTable2, so the numeric column indexes below depend
        ' on that table's column order.
        photo.DataSource = myDataSet.DataTable2

        ' The handlers are attached to the newly created grid, so repeated loads do not stack
        ' handlers on one control.
        AddHandler photo.CellDoubleClick, AddressOf hyou_DoubleClick
        AddHandler photo.CellMouseClick, AddressOf hyou_CellMouseClick
        Dim shono As Integer
        shono = photo.RowCount
        With photo
            ' The height allows 20 pixels per row plus 27 for the header, for example 227 for 10
            ' rows. Because Dock is Fill, the parent's layout sets the final size once the grid is
            ' added.
            .Size = New Size(510, shono * 20 + 27)

        End With

        syaspl.Panel2.Controls.Add(photo)

        With photo.Columns.Item(0)
            .Width = 45

        End With

        With photo.Columns.Item(1)
            .Width = 150

        End With

        With photo.Columns.Item(2)
            .Width = 50

        End With

        With photo.Columns.Item(3)
            .Width = 100

        End With

        With photo.Columns.Item(4)
            .Width = 100

        End With

        With photo.Columns.Item(5)
            .Width = 100

        End With
        With photo.Columns.Item(6)
            .Width = 100

        End With
        With photo.Columns.Item(7)
            .Width = 70

        End With
        With photo.Columns.Item(8)
            .Width = 100

        End With
        With photo.Columns.Item(9)
            .Width = 70
            .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
        End With
        ' Columns 10 to 12 stay in the bound table but are not shown, so row data remains
        ' reachable from the row while the user sees only the first ten columns.
        With photo.Columns.Item(10)
            .Visible = False
        End With
        With photo.Columns.Item(11)
            .Visible = False
        End With
        With photo.Columns.Item(12)
            .Visible = False
        End With
        syatree.Enabled = True
        syatree.Select()

        ' The thumbnail panel shares Panel2 with the grid and starts hidden; it scrolls on its own
        ' through AutoScroll.
        thum = New FlowLayoutPanel
        With thum
            .Dock = DockStyle.Fill
            .BackColor = Color.LightYellow
            .BorderStyle = BorderStyle.FixedSingle
            .Margin = New Padding(5, 5, 5, 5)
            .Padding = New Padding(2, 3, 2, 3)
            .AutoSize = True
            .AutoSizeMode = AutoSizeMode.GrowAndShrink
            .Visible = False
            .AutoScroll = True
        End With
        syaspl.Panel2.Controls.Add(thum)

        ' The album panel is built the same way and is also hidden, so only the grid shows after
        ' loading.
        album = New FlowLayoutPanel
        With album
            .Dock = DockStyle.Fill
            .BackColor = Color.LightYellow
            .BorderStyle = BorderStyle.FixedSingle
            .Margin = New Padding(5, 5, 5, 5)
            .Padding = New Padding(2, 3, 2, 3)
            .AutoSize = True
            .AutoSizeMode = AutoSizeMode.GrowAndShrink
            .Visible = False
            .AutoScroll = True
        End With
        syaspl.Panel2.Controls.Add(album)

        ' tlp8 receives the photo file path before the background work begins.
        tlp8 = photfile
        ' The value 100 is passed to the worker as its argument.
        bgWorker.RunWorkerAsync(100)

    End Sub

End Class
