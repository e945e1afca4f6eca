Imports System.Xml
Imports System.Xml.Serialization
Imports System.IO.Compression
Imports Microsoft.Win32
Imports System.Runtime.InteropServices
Imports Microsoft.VisualBasic.FileSystem
Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Builds the photo view: the heading, the view switches, the category tree (two trees in tabs
    ''' when DTD_version is "05"), and a read-only grid with one row per 写真情報. It then starts
    ''' bgWorker.
    ''' </summary>
    Private Sub photload()

        ' The category lists start over for every load, so a second deliverable gets its own
        ' 工種, 種別 and 細別 nodes; Ar1 keeps only its eight preset names.
        Ar1.RemoveRange(8, Ar1.Count - 8)
        ' Ar2, Ar3 and Ar4 hold the first tree's 工種, 種別 and 細別 keys, Ar5 its non-工事 root names,
        ' Ar6 to Ar8 the second tree's keys and Ar9 its root names. Emptying each one keeps a
        ' Contains test from treating a name as placed when its node belonged to the previous
        ' load's tree. The RemoveRange just above needs at least eight entries in Ar1, and it runs
        ' before On Error Resume Next, so a shorter list would end photload with an exception.
        Ar2.Clear()
        Ar3.Clear()
        Ar4.Clear()
        Ar5.Clear()
        Ar6.Clear()
        Ar7.Clear()
        Ar8.Clear()
        Ar9.Clear()
        tabphot()
        ' From here to the end, any runtime error makes execution continue at the next statement.
        ' The chained SelectSingleNode(...).InnerText calls throw when an element is absent, so
        ' such a photo is partly skipped instead of stopping the load. tabphot above runs before
        ' this line and its errors still propagate.
        On Error Resume Next
        ' syasin is the heading across the top of TableLayoutPanel8. Dock Fill makes it take the
        ' size of its cell, so the 500 by 50 Size applies only until the panel lays it out.
        syasin = New Label
        With syasin
            .Size = New Size(500, 50)
            .Text = "工事写真"
            .Font = New Font(15, 15)
            .Dock = DockStyle.Fill
            .TextAlign = ContentAlignment.MiddleCenter
        End With
        ' TableLayoutPanel8 places controls in the order they are added, so the heading, the
        ' switch bar and the split container fill its cells in that sequence.
        TableLayoutPanel8.Controls.Add(syasin)

        ' Dir returns just the file name when openfile exists and an empty string when it does
        ' not. The label therefore reads 工事写真 only for these three index names, compared exactly
        ' as written.
        If Dir(openfile) = "INDEX_C.XML" Or Dir(openfile) = "INDEX_EC.XML" Or Dir(openfile) = "INDEX_MC.XML" Then
            syasin.Text = "工事写真"
        Else
            syasin.Text = "写真"
        End If

        ' sentakup is the bar of view switches. As a FlowLayoutPanel it lays out the caption and
        ' the three buttons left to right in the order they are added, and AutoSize lets it grow
        ' to fit them.
        sentakup = New FlowLayoutPanel
        With sentakup
            .Dock = DockStyle.Fill
            .BackColor = Color.LightYellow
            .BorderStyle = BorderStyle.FixedSingle
            .Margin = New Padding(5, 5, 5, 5)
            .Padding = New Padding(2, 3, 2, 3)
            .AutoSize = True
        End With
        TableLayoutPanel8.Controls.Add(sentakup)

        ' pkubun is a plain caption placed before the buttons. No handler is attached to it.
        pkubun = New Label
        With pkubun
            .Text = "表示設定："
            .Size = New Size(65, 25)
            .TextAlign = ContentAlignment.MiddleCenter
        End With
        sentakup.Controls.Add(pkubun)

        ' The three radio buttons share sentakup as their container, so checking one clears the
        ' others. Appearance.Button draws them as toggle buttons.
        pkubun1 = New RadioButton
        With pkubun1
            .Text = "リスト一覧"
            ' pkubun1 starts checked, so the list view is the mode in effect when the load
            ' finishes, and the other two buttons start cleared.
            .Checked = True
            .Appearance = Appearance.Button
            .BackColor = Color.AliceBlue
            .Margin = New Padding(7, 5, 7, 5)
            .TextAlign = ContentAlignment.MiddleCenter
        End With
        sentakup.Controls.Add(pkubun1)

        ' This method attaches no CheckedChanged or Click handler to any of the three buttons.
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

        ' xdc is local, so the parsed document lives only for this call. The tree and the grid
        ' keep text copied out of it, not references to its nodes.
        Dim xdc As XmlDocument = New XmlDocument
        Dim photnodeall As XmlNodeList
        ' Load reads photfile from disk and parses it whole. If it fails, execution continues with
        ' an empty document, photnodeall comes back empty and none of the per-photo loops below
        ' run.
        xdc.Load(photfile)
        ' GetElementsByTagName finds 写真情報 elements at any depth, in document order. The three
        ' loops below walk this same list by index, so photo i in the tree passes is the same node
        ' as row i in the grid and the position stored with that row.
        photnodeall = xdc.GetElementsByTagName("写真情報")

        ' DTD_version "05" switches on the newer layout: two tabs, each with its own tree, plus
        ' the counts of photos whose 提出頻度写真 is 1. Any other value keeps the single tree in Panel1.
        If xdc.DocumentElement.Attributes("DTD_version").Value = "05" Then
            ' h20 decides three things below: whether Panel1 gets two trees in tabs, whether the
            ' category nodes under the second root get counts, and whether the second pass over
            ' the photos runs.
            h20 = True
        End If

        ' Panel1 holds the tree or the tabs. Panel2 holds the grid and the two view panels.
        syaspl = New SplitContainer
        With syaspl
            .BorderStyle = BorderStyle.None
            .Dock = DockStyle.Fill
            ' AutoScroll on Panel2 adds scroll bars when the controls it holds extend past its
            ' edges.
            .Panel2.AutoScroll = True
            .BackColor = Color.LightYellow
        End With
        TableLayoutPanel8.Controls.Add(syaspl)

        ' photo is the list view, with one read-only row per 写真情報. It is bound to a typed table
        ' after both trees are built.
        photo = New DataGridView
        With photo
            '枠線設定
            .ColumnHeadersBorderStyle = DataGridViewHeaderBorderStyle.Single
            .ColumnHeadersDefaultCellStyle.BackColor = Color.LightCyan
            .ColumnHeadersDefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
            .DefaultCellStyle.BackColor = Color.White
            .RowHeadersVisible = False
            ' The header height stays at 25 because header height resizing is disabled a few
            ' settings below.
            .ColumnHeadersHeight = 25
            .BackgroundColor = Color.LightYellow
            .BorderStyle = BorderStyle.None
            .GridColor = Color.Black
            .AllowUserToAddRows = False
            .AllowUserToDeleteRows = False
            ' Users can widen columns but cannot change row heights, so the widths set after
            ' binding are only starting values.
            .AllowUserToResizeColumns = True
            .AllowUserToResizeRows = False
            .ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.DisableResizing
            ' ReadOnly, together with adding and deleting rows turned off, keeps every row
            ' identical to the values read from the XML. Nothing typed in the grid can change
            ' them.
            .ReadOnly = True
            .Dock = DockStyle.Fill
            .CurrentCell = Nothing
            .Margin = New Padding(10, 10, 10, 10)
            .ScrollBars = ScrollBars.Both
            ' Full-row selection without multi-select means a click always yields exactly one
            ' photo row.
            .SelectionMode = DataGridViewSelectionMode.FullRowSelect
            .MultiSelect = False
            ' Copying rows puts only cell values on the clipboard, without the header text.
            .ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText

        End With

        ' kj is the 写真-大分類 value that sends a photo into the category hierarchy. Photos with any
        ' other value become roots of their own. It also forms the label of the first root in each
        ' tree.
        Dim kj = "工事"
        ' The newer layout puts two trees in tabs, 全体 for all photos and 提出頻度 for photos marked 1.
        ' Otherwise one tree goes straight into Panel1.
        If h20 = True Then

            ' TabControl2, the tab pages, the inner panels and the trees are not declared in this
            ' method. Each call points them at newly created controls inside the new split
            ' container.
            TabControl2 = New TabControl()
            With TabControl2
                .Name = "TabControl2"
                .Text = "ZENTAI"
                .Alignment = TabAlignment.Top
                .Dock = DockStyle.Fill
                .BackColor = Color.LightYellow
                ' Each control gets its own Font built from the form's family, size, style, unit
                ' and character set, with the vertical-font flag off.
                .Font = New Font(Me.Font.FontFamily, Me.Font.Size, Me.Font.Style, Me.Font.Unit, Me.Font.GdiCharSet, False)
            End With
            ' The tab control fills Panel1, and each of its two pages holds one tree.
            syaspl.Panel1.Controls.Add(TabControl2)

            '全体タブ
            TabPageall = New TabPage()
            With TabPageall
                .Name = "TabPageall"
                .Text = "全体"
                .BackColor = Color.White
                .ForeColor = Color.Black
                .BorderStyle = BorderStyle.None
                .Font = New Font(Me.Font.FontFamily, Me.Font.Size, Me.Font.Style, Me.Font.Unit, Me.Font.GdiCharSet, False)
            End With
            ' TabPageall is added first, so the 全体 tab is the one shown when the load finishes.
            TabControl2.TabPages.Add(TabPageall)

            ' A one-cell TableLayoutPanel sits between each tab page and its tree. The tree fills
            ' that cell through Dock Fill.
            TableLayoutPanelall = New TableLayoutPanel
            With TableLayoutPanelall
                .RowCount = 1
                .ColumnCount = 1
                .Dock = DockStyle.Fill
                .BackColor = Color.LightYellow
                .GrowStyle = TableLayoutPanelGrowStyle.AddRows
                .CellBorderStyle = TableLayoutPanelCellBorderStyle.None
                .AutoScroll = True
            End With
            TabPageall.Controls.Add(TableLayoutPanelall)

            '頻度タブ
            TabPages = New TabPage()
            With TabPages
                .Name = "TabPages"
                .Text = "提出頻度"
                .BackColor = Color.White
                .ForeColor = Color.Black
                .BorderStyle = BorderStyle.None
                .Font = New Font(Me.Font.FontFamily, Me.Font.Size, Me.Font.Style, Me.Font.Unit, Me.Font.GdiCharSet, False)
            End With
            ' TabPages is the second tab. Its tree becomes visible only after the user switches to
            ' it.
            TabControl2.TabPages.Add(TabPages)

            TableLayoutPanels = New TableLayoutPanel
            With TableLayoutPanels
                .RowCount = 1
                .ColumnCount = 1
                .Dock = DockStyle.Fill
                .BackColor = Color.LightYellow
                .GrowStyle = TableLayoutPanelGrowStyle.AddRows
                .CellBorderStyle = TableLayoutPanelCellBorderStyle.None
                .AutoScroll = True
            End With
            TabPages.Controls.Add(TableLayoutPanels)

            '全体TreeView
            syatree = New TreeView
            With syatree
                .Dock = DockStyle.Fill
                .BackColor = Color.White
                .Scrollable = True
                ' ItemHeight 18 is used for both trees and for the single tree, so node rows look
                ' the same in either layout.
                .ItemHeight = 18
                .Font = New Font(Me.Font.FontFamily, Me.Font.Size, Me.Font.Style, Me.Font.Unit, Me.Font.GdiCharSet, False)
                ' With HideSelection False, the selected node stays highlighted while focus is in
                ' the grid.
                .HideSelection = False
            End With
            TableLayoutPanelall.Controls.Add(syatree)

            '写真頻度TreeView
            syatrees = New TreeView
            With syatrees
                .Dock = DockStyle.Fill
                .BackColor = Color.White
                .Scrollable = True
                .ItemHeight = 18
                .Font = New Font(Me.Font.FontFamily, Me.Font.Size, Me.Font.Style, Me.Font.Unit, Me.Font.GdiCharSet, False)
                .HideSelection = False
            End With
            TableLayoutPanels.Controls.Add(syatrees)

        Else
            ' Without the tab layout only syatree is created here, and it goes straight into
            ' Panel1.
            syatree = New TreeView
            With syatree
                .Dock = DockStyle.Fill
                .BackColor = Color.White
                .Scrollable = True
                .ItemHeight = 18
                .Font = New Font(Me.Font.FontFamily, Me.Font.Size, Me.Font.Style, Me.Font.Unit, Me.Font.GdiCharSet, False)
                .HideSelection = False
            End With
            syaspl.Panel1.Controls.Add(syatree)

        End If
        ' A new DataSet2 is made on every call, so rows from an earlier load are not carried into
        ' this grid.
        Dim photds As New DataSet2
        ' photcount, kind and photccount are Strings because they are joined into node labels.
        ' Each Count assigned to them is converted to text.
        Dim photcount As String
        Dim kind As String
        Dim i As Integer
        Dim photccount As String


        ' photcount is a String holding the node count, and the For loops below convert it back to
        ' a number. With no 写真情報 elements it is "0" and none of the loops run.
        photcount = photnodeall.Count
        ' This counts 提出頻度写真 elements anywhere in the document whose value is numerically 1. The
        ' result labels the root of the submission-frequency tree.
        kind = xdc.SelectNodes("//提出頻度写真[number(.)=1]").Count

        ' phn and kind20n are the two 工事 roots. Every category node is added under one of them.
        Dim phn As TreeNode
        Dim kind20n As TreeNode
        ' The root count is the number of all 写真情報 elements, whatever their 写真-大分類. With 12
        ' photos, 3 of them under another 写真-大分類, this root still reads 工事 (12), and those 3 are
        ' counted again under their own root.
        syatree.Nodes.Add(kj & " (" & photcount & ")")
        ' kind is counted over the whole document, so a photo under another 写真-大分類 that is marked
        ' 1 also adds to this root's number.
        syatrees.Nodes.Add(kj & " (" & kind & ")")
        ' syatree was created empty a few lines up, so the root just added is its only node and
        ' sits at index 0.
        phn = syatree.Nodes(0)
        kind20n = syatrees.Nodes(0)
        ' BeginUpdate stops both trees repainting while many nodes are added. The matching
        ' EndUpdate calls follow the loops.
        syatree.BeginUpdate()
        syatrees.BeginUpdate()
        ' This counts every 写真区分 element with this text in the whole document, whatever the
        ' photo's 写真-大分類. The 工種 nodes below come only from photos whose 写真-大分類 is 工事.
        photccount = xdc.SelectNodes("//写真区分[text()='" & "着手前及び完成写真" & "']").Count
        ' Each count uses a literal category name while the label uses Ar1 at the same index.
        ' Ar1(0) to Ar1(7) must hold these eight names in this order for every label and its count
        ' to agree.
        phn.Nodes.Add(Ar1(0) + " (" + photccount + ")")
        ' text()='…' is true when a text node of the element equals the name exactly, so spaces or
        ' line breaks around the name keep that element out of the count.
        photccount = xdc.SelectNodes("//写真区分[text()='" & "施工状況写真" & "']").Count
        phn.Nodes.Add(Ar1(1) + " (" + photccount + ")")
        ' Each of these counts is computed once per load. The passes below add nodes beneath these
        ' labels but never change the labels.
        photccount = xdc.SelectNodes("//写真区分[text()='" & "安全管理写真" & "']").Count
        phn.Nodes.Add(Ar1(2) + " (" + photccount + ")")
        photccount = xdc.SelectNodes("//写真区分[text()='" & "使用材料写真" & "']").Count
        phn.Nodes.Add(Ar1(3) + " (" + photccount + ")")
        photccount = xdc.SelectNodes("//写真区分[text()='" & "品質管理写真" & "']").Count
        phn.Nodes.Add(Ar1(4) + " (" + photccount + ")")
        photccount = xdc.SelectNodes("//写真区分[text()='" & "出来形管理写真" & "']").Count
        phn.Nodes.Add(Ar1(5) + " (" + photccount + ")")
        photccount = xdc.SelectNodes("//写真区分[text()='" & "災害写真" & "']").Count
        phn.Nodes.Add(Ar1(6) + " (" + photccount + ")")
        photccount = xdc.SelectNodes("//写真区分[text()='" & "その他" & "']").Count
        phn.Nodes.Add(Ar1(7) + " (" + photccount + ")")

        ' Only the tab layout fills the category nodes of the second root. Otherwise kind20n gets
        ' no children here.
        If h20 = True Then
            ' The path goes from 写真区分 up to 撮影工種区分, then up to 写真情報, and takes that photo's 提出頻度写真
            ' child. number(.)=1 compares the parsed number, so "1" and "01" count, while "0",
            ' non-numeric text or an absent element do not.
            photccount = xdc.SelectNodes("//写真区分[text()='" & "着手前及び完成写真" & "']/../../提出頻度写真[number(.)=1]").Count
            kind20n.Nodes.Add(Ar1(0) + " (" + photccount + ")")
            ' For example, if three 施工状況写真 photos carry 提出頻度写真 values 1, 0 and none, this label
            ' reads (1), while the matching node under phn reads (3).
            photccount = xdc.SelectNodes("//写真区分[text()='" & "施工状況写真" & "']/../../提出頻度写真[number(.)=1]").Count
            kind20n.Nodes.Add(Ar1(1) + " (" + photccount + ")")
            photccount = xdc.SelectNodes("//写真区分[text()='" & "安全管理写真" & "']/../../提出頻度写真[number(.)=1]").Count
            kind20n.Nodes.Add(Ar1(2) + " (" + photccount + ")")
            photccount = xdc.SelectNodes("//写真区分[text()='" & "使用材料写真" & "']/../../提出頻度写真[number(.)=1]").Count
            kind20n.Nodes.Add(Ar1(3) + " (" + photccount + ")")
            photccount = xdc.SelectNodes("//写真区分[text()='" & "品質管理写真" & "']/../../提出頻度写真[number(.)=1]").Count
            kind20n.Nodes.Add(Ar1(4) + " (" + photccount + ")")
            photccount = xdc.SelectNodes("//写真区分[text()='" & "出来形管理写真" & "']/../../提出頻度写真[number(.)=1]").Count
            kind20n.Nodes.Add(Ar1(5) + " (" + photccount + ")")
            photccount = xdc.SelectNodes("//写真区分[text()='" & "災害写真" & "']/../../提出頻度写真[number(.)=1]").Count
            kind20n.Nodes.Add(Ar1(6) + " (" + photccount + ")")
            photccount = xdc.SelectNodes("//写真区分[text()='" & "その他" & "']/../../提出頻度写真[number(.)=1]").Count
            kind20n.Nodes.Add(Ar1(7) + " (" + photccount + ")")
        End If

        ' In the first pass, photos whose 写真-大分類 equals kj are filed in syatree under 写真区分, 工種, 種別
        ' and 細別. Each level is added once, tracked in Ar1 to Ar4 by keys made by joining the
        ' names from the top down. Any other 写真-大分類 becomes a root node of its own.
        For i = 0 To photcount - 1

            ' Every pass reads the path 撮影工種区分/写真-大分類 for each photo, and the text alone decides
            ' which branch runs.
            If photnodeall(i).SelectSingleNode("撮影工種区分").SelectSingleNode("写真-大分類").InnerText = kj Then


                ' Locals declared inside a VB loop body without an initializer keep their values
                ' from the previous iteration. Each branch below assigns every name it uses before
                ' using it, so no value from one photo reaches another photo's labels.
                Dim kbun201, kou201, syu201, sai201 As String
                Dim lvtkou201 As Integer
                Dim photkbunz201, photkouz201, photsyuz201, photkou20z201 As String

                ' A photo without 写真区分 gets no tree node but still gets a grid row in the loop
                ' further down.
                If photnodeall(i).SelectNodes("撮影工種区分/写真区分").Count = 0 Then
                Else
                    ' kbun201 is the element's InnerText, whitespace included. It serves both as
                    ' the Ar1 lookup and as the label text when the category is new.
                    kbun201 = photnodeall(i).SelectSingleNode("撮影工種区分").SelectSingleNode("写真区分").InnerText

                    ' An Ar1 index is also the child index under phn and kind20n. The eight preset
                    ' categories sit at 0 to 7 from the adds above, and a new category is appended
                    ' to Ar1 and to phn in one step, so Ar1.IndexOf(kbun201) picks its node. This
                    ' holds only if Ar1 holds exactly those eight entries when this method starts.
                    If Ar1.Contains(kbun201) Then

                        ' When 工種 is absent, the photo goes no deeper than its category, and no
                        ' 工種, 種別 or 細別 node is made for it.
                        If photnodeall(i).SelectNodes("撮影工種区分/工種").Count = 0 Then
                        Else
                            ' kou201 becomes part of every key below this level, joined to kbun201
                            ' with no separator.
                            kou201 = photnodeall(i).SelectSingleNode("撮影工種区分").SelectSingleNode("工種").InnerText

                            ' Ar2 holds the 写真区分 & 工種 keys that already have a node under phn.
                            If Ar2.Contains(kbun201 & kou201) Then

                                ' Without a 種別, the photo needs nothing more here because its 工種
                                ' node already exists.
                                If photnodeall(i).SelectNodes("撮影工種区分/種別").Count = 0 Then
                                Else
                                    syu201 = photnodeall(i).SelectSingleNode("撮影工種区分").SelectSingleNode("種別").InnerText

                                    ' Ar3 keys are the three names joined in order. A match means
                                    ' a 種別 node for this path has already been added.
                                    If Ar3.Contains(kbun201 & kou201 & syu201) Then

                                        ' Without a 細別, the photo adds nothing at this depth
                                        ' because its 種別 node already exists.
                                        If photnodeall(i).SelectNodes("撮影工種区分/細別").Count = 0 Then
                                        Else
                                            sai201 = photnodeall(i).SelectSingleNode("撮影工種区分").SelectSingleNode("細別").InnerText

                                            ' When the 細別 key is already in Ar4, its node exists
                                            ' and this photo adds nothing.
                                            If Ar4.Contains(kbun201 & kou201 & syu201 & sai201) Then
                                            Else

                                                Ar4.Add(kbun201 & kou201 & syu201 & sai201)

                                                ' All three counts are needed. The first labels the
                                                ' new 細別 node, and the other two rebuild the 工種 and
                                                ' 種別 labels so the search below can find those nodes
                                                ' by text.
                                                photkouz201 = xdc.SelectNodes("//写真区分[text()='" & kbun201 & "']/../工種[text()='" & kou201 & "']/../種別[text()='" & syu201 & "']/../細別[text()='" & sai201 & "']").Count
                                                ' Each .. step returns to 撮影工種区分, so the names are
                                                ' counted only when they are all children of the
                                                ' same 撮影工種区分, which means the same photo.
                                                photsyuz201 = xdc.SelectNodes("//写真区分[text()='" & kbun201 & "']/../工種[text()='" & kou201 & "']/../種別[text()='" & syu201 & "']").Count
                                                ' This is the same XPath that built the 工種 label
                                                ' when that node was created, and that match is what
                                                ' lets the label search below succeed.
                                                photkou20z201 = xdc.SelectNodes("//写真区分[text()='" & kbun201 & "']/../工種[text()='" & kou201 & "']").Count

                                                ' IndexOf returns the first position of kbun201 in
                                                ' Ar1, which is also the index of its category node
                                                ' under phn.
                                                lvtkou201 = Ar1.IndexOf(kbun201)

                                                ' Only the 工種 children of this one category are
                                                ' searched, so equal 工種 names under two categories
                                                ' do not collide.
                                                For Each cn As TreeNode In phn.Nodes(lvtkou201).Nodes
                                                    ' Nodes are found by their full label text, the name
                                                    ' plus " (count)". The count here must come from the
                                                    ' same XPath used when the 工種 node was created, or
                                                    ' the lookup misses. For a 工種 counted 3 times, the
                                                    ' text sought is the name followed by " (3)".
                                                    If cn.Text = kou201 & " (" & photkou20z201 & ")" Then
                                                        ' SelectedNode serves as a cursor. It carries the
                                                        ' found node past the loops to the Add after the
                                                        ' label, where the new child is attached.
                                                        syatree.SelectedNode = cn
                                                        For Each sn As TreeNode In cn.Nodes
                                                            If sn.Text = syu201 & " (" & photsyuz201 & ")" Then
                                                                syatree.SelectedNode = sn
                                                                ' GoTo leaves both For Each loops at once, so the
                                                                ' search stops at the first label that matches.
                                                                GoTo yeslook101
                                                            End If
                                                        Next
                                                        ' Leaving after a 工種 match with no 種別 match keeps
                                                        ' SelectedNode on the 工種 node, so the 細別 below is
                                                        ' added directly under the 工種.
                                                        GoTo yeslook101
                                                    End If
                                                Next

yeslook101:

                                                ' If no 工種 label matched, SelectedNode is still
                                                ' Nothing from the last reset. This Add then fails
                                                ' and On Error Resume Next moves on without adding
                                                ' the node.
                                                syatree.SelectedNode.Nodes.Add(sai201 & " (" & photkouz201 & ")")
                                                ' Collapse keeps each parent closed, so the tree
                                                ' opens showing the roots and their first level
                                                ' only.
                                                syatree.SelectedNode.Collapse()
                                                ' Resetting SelectedNode makes each search start
                                                ' from nothing, so a search that finds no node
                                                ' cannot add a child under the previous photo's
                                                ' parent.
                                                syatree.SelectedNode = Nothing
                                            End If
                                        End If
                                    Else

                                        ' This 種別 is new under a 工種 that already exists, so only
                                        ' the 工種 label has to be rebuilt for the search.
                                        Ar3.Add(kbun201 & kou201 & syu201)

                                        ' The 種別 count labels the new node, and the 工種 count
                                        ' rebuilds the label of the parent to be found.
                                        photsyuz201 = xdc.SelectNodes("//写真区分[text()='" & kbun201 & "']/../工種[text()='" & kou201 & "']/../種別[text()='" & syu201 & "']").Count
                                        photkou20z201 = xdc.SelectNodes("//写真区分[text()='" & kbun201 & "']/../工種[text()='" & kou201 & "']").Count

                                        lvtkou201 = Ar1.IndexOf(kbun201)

                                        For Each cn As TreeNode In phn.Nodes(lvtkou201).Nodes
                                            If cn.Text = kou201 & " (" & photkou20z201 & ")" Then
                                                syatree.SelectedNode = cn
                                                GoTo yeslook102
                                            End If
                                        Next

yeslook102:

                                        ' The new 種別 goes under the 工種 found by the search, and
                                        ' Collapse leaves that 工種 closed.
                                        syatree.SelectedNode.Nodes.Add(syu201 & " (" & photsyuz201 & ")")
                                        syatree.SelectedNode.Collapse()
                                        syatree.SelectedNode = Nothing

                                        ' After a new 種別 node is added, the same photo may still
                                        ' carry a 細別. It is then placed under that 種別 in the same
                                        ' way.
                                        If photnodeall(i).SelectNodes("撮影工種区分/細別").Count = 0 Then
                                        Else
                                            ' syu201 still names the 種別 just added, so this 細別
                                            ' goes under the node created a few lines up.
                                            sai201 = photnodeall(i).SelectSingleNode("撮影工種区分").SelectSingleNode("細別").InnerText

                                            If Ar4.Contains(kbun201 & kou201 & syu201 & sai201) Then
                                            Else

                                                Ar4.Add(kbun201 & kou201 & syu201 & sai201)

                                                photkouz201 = xdc.SelectNodes("//写真区分[text()='" & kbun201 & "']/../工種[text()='" & kou201 & "']/../種別[text()='" & syu201 & "']/../細別[text()='" & sai201 & "']").Count
                                                photsyuz201 = xdc.SelectNodes("//写真区分[text()='" & kbun201 & "']/../工種[text()='" & kou201 & "']/../種別[text()='" & syu201 & "']").Count
                                                photkou20z201 = xdc.SelectNodes("//写真区分[text()='" & kbun201 & "']/../工種[text()='" & kou201 & "']").Count

                                                lvtkou201 = Ar1.IndexOf(kbun201)

                                                For Each cn As TreeNode In phn.Nodes(lvtkou201).Nodes
                                                    If cn.Text = kou201 & " (" & photkou20z201 & ")" Then
                                                        syatree.SelectedNode = cn
                                                        For Each sn As TreeNode In cn.Nodes
                                                            If sn.Text = syu201 & " (" & photsyuz201 & ")" Then
                                                                syatree.SelectedNode = sn
                                                                GoTo yeslook1012
                                                            End If
                                                        Next
                                                        GoTo yeslook1012
                                                    End If
                                                Next

yeslook1012:

                                                syatree.SelectedNode.Nodes.Add(sai201 & " (" & photkouz201 & ")")
                                                syatree.SelectedNode.Collapse()
                                                syatree.SelectedNode = Nothing
                                            End If
                                        End If
                                    End If

                                End If
                            Else

                                ' A new 工種 goes straight under its category node, which is found
                                ' by index, so this level needs no text search.
                                Ar2.Add(kbun201 & kou201)

                                ' Only the 工種 count is needed at this level, since the node is
                                ' added by index and not found by a search.
                                photkou20z201 = xdc.SelectNodes("//写真区分[text()='" & kbun201 & "']/../工種[text()='" & kou201 & "']").Count

                                lvtkou201 = Ar1.IndexOf(kbun201)

                                ' For example, if 3 写真区分 elements equal kbun201 and each has a
                                ' sibling 工種 equal to kou201, this node reads kou201 followed by "
                                ' (3)".
                                phn.Nodes(lvtkou201).Nodes.Add(kou201 & " (" & photkou20z201 & ")")

                                ' The photo that creates a 工種 may also carry a 種別 and a 細別. The
                                ' branches below place them in the same iteration, so one photo
                                ' can add up to three nodes.
                                If photnodeall(i).SelectNodes("撮影工種区分/種別").Count = 0 Then
                                Else
                                    syu201 = photnodeall(i).SelectSingleNode("撮影工種区分").SelectSingleNode("種別").InnerText

                                    If Ar3.Contains(kbun201 & kou201 & syu201) Then

                                        If photnodeall(i).SelectNodes("撮影工種区分/細別").Count = 0 Then
                                        Else
                                            sai201 = photnodeall(i).SelectSingleNode("撮影工種区分").SelectSingleNode("細別").InnerText

                                            If Ar4.Contains(kbun201 & kou201 & syu201 & sai201) Then
                                            Else

                                                Ar4.Add(kbun201 & kou201 & syu201 & sai201)

                                                photkouz201 = xdc.SelectNodes("//写真区分[text()='" & kbun201 & "']/../工種[text()='" & kou201 & "']/../種別[text()='" & syu201 & "']/../細別[text()='" & sai201 & "']").Count
                                                photsyuz201 = xdc.SelectNodes("//写真区分[text()='" & kbun201 & "']/../工種[text()='" & kou201 & "']/../種別[text()='" & syu201 & "']").Count
                                                photkou20z201 = xdc.SelectNodes("//写真区分[text()='" & kbun201 & "']/../工種[text()='" & kou201 & "']").Count

                                                lvtkou201 = Ar1.IndexOf(kbun201)

                                                For Each cn As TreeNode In phn.Nodes(lvtkou201).Nodes
                                                    If cn.Text = kou201 & " (" & photkou20z201 & ")" Then
                                                        syatree.SelectedNode = cn
                                                        For Each sn As TreeNode In cn.Nodes
                                                            If sn.Text = syu201 & " (" & photsyuz201 & ")" Then
                                                                syatree.SelectedNode = sn
                                                                GoTo yeslook103
                                                            End If
                                                        Next
                                                        GoTo yeslook103
                                                    End If
                                                Next

yeslook103:

                                                syatree.SelectedNode.Nodes.Add(sai201 & " (" & photkouz201 & ")")
                                                syatree.SelectedNode.Collapse()
                                                syatree.SelectedNode = Nothing
                                            End If

                                        End If
                                    Else

                                        ' This is the usual path for the first photo of a 工種: this
                                        ' photo creates both the 工種 node and its 種別 node.
                                        Ar3.Add(kbun201 & kou201 & syu201)

                                        photsyuz201 = xdc.SelectNodes("//写真区分[text()='" & kbun201 & "']/../工種[text()='" & kou201 & "']/../種別[text()='" & syu201 & "']").Count
                                        photkou20z201 = xdc.SelectNodes("//写真区分[text()='" & kbun201 & "']/../工種[text()='" & kou201 & "']").Count

                                        lvtkou201 = Ar1.IndexOf(kbun201)

                                        For Each cn As TreeNode In phn.Nodes(lvtkou201).Nodes
                                            If cn.Text = kou201 & " (" & photkou20z201 & ")" Then
                                                syatree.SelectedNode = cn
                                                GoTo yeslook104
                                            End If
                                        Next

yeslook104:

                                        ' The search just above finds the 工種 added earlier in this
                                        ' iteration, because its label was built from the same
                                        ' count.
                                        syatree.SelectedNode.Nodes.Add(syu201 & " (" & photsyuz201 & ")")
                                        syatree.SelectedNode.Collapse()
                                        syatree.SelectedNode = Nothing


                                        If photnodeall(i).SelectNodes("撮影工種区分/細別").Count = 0 Then
                                        Else
                                            sai201 = photnodeall(i).SelectSingleNode("撮影工種区分").SelectSingleNode("細別").InnerText

                                            If Ar4.Contains(kbun201 & kou201 & syu201 & sai201) Then
                                            Else

                                                Ar4.Add(kbun201 & kou201 & syu201 & sai201)

                                                photkouz201 = xdc.SelectNodes("//写真区分[text()='" & kbun201 & "']/../工種[text()='" & kou201 & "']/../種別[text()='" & syu201 & "']/../細別[text()='" & sai201 & "']").Count
                                                photsyuz201 = xdc.SelectNodes("//写真区分[text()='" & kbun201 & "']/../工種[text()='" & kou201 & "']/../種別[text()='" & syu201 & "']").Count
                                                photkou20z201 = xdc.SelectNodes("//写真区分[text()='" & kbun201 & "']/../工種[text()='" & kou201 & "']").Count

                                                lvtkou201 = Ar1.IndexOf(kbun201)

                                                For Each cn As TreeNode In phn.Nodes(lvtkou201).Nodes
                                                    If cn.Text = kou201 & " (" & photkou20z201 & ")" Then
                                                        syatree.SelectedNode = cn
                                                        For Each sn As TreeNode In cn.Nodes
                                                            If sn.Text = syu201 & " (" & photsyuz201 & ")" Then
                                                                syatree.SelectedNode = sn
                                                                GoTo yeslook1014
                                                            End If
                                                        Next
                                                        GoTo yeslook1014
                                                    End If
                                                Next

yeslook1014:

                                                syatree.SelectedNode.Nodes.Add(sai201 & " (" & photkouz201 & ")")
                                                syatree.SelectedNode.Collapse()
                                                syatree.SelectedNode = Nothing
                                            End If
                                        End If
                                    End If

                                End If
                            End If
                        End If
                    Else

                        ' A category outside the preset eight is appended to Ar1 and to phn
                        ' together, so their indexes stay aligned.
                        Ar1.Add(kbun201)

                        ' Like the preset categories, this count covers every photo in the
                        ' document, not only 工事 photos.
                        photkbunz201 = xdc.SelectNodes("//写真区分[text()='" & kbun201 & "']").Count

                        phn.Nodes.Add(kbun201 & " (" & photkbunz201 & ")")

                        ' From here the steps repeat those for a known category, now starting
                        ' under the category node just appended.
                        If photnodeall(i).SelectNodes("撮影工種区分/工種").Count = 0 Then
                        Else
                            kou201 = photnodeall(i).SelectSingleNode("撮影工種区分").SelectSingleNode("工種").InnerText

                            If Ar2.Contains(kbun201 & kou201) Then

                                If photnodeall(i).SelectNodes("撮影工種区分/種別").Count = 0 Then
                                Else
                                    syu201 = photnodeall(i).SelectSingleNode("撮影工種区分").SelectSingleNode("種別").InnerText

                                    If Ar3.Contains(kbun201 & kou201 & syu201) Then

                                        If photnodeall(i).SelectNodes("撮影工種区分/細別").Count = 0 Then
                                        Else
                                            sai201 = photnodeall(i).SelectSingleNode("撮影工種区分").SelectSingleNode("細別").InnerText

                                            If Ar4.Contains(kbun201 & kou201 & syu201 & sai201) Then
                                            Else

                                                Ar4.Add(kbun201 & kou201 & syu201 & sai201)

                                                photkouz201 = xdc.SelectNodes("//写真区分[text()='" & kbun201 & "']/../工種[text()='" & kou201 & "']/../種別[text()='" & syu201 & "']/../細別[text()='" & sai201 & "']").Count
                                                photsyuz201 = xdc.SelectNodes("//写真区分[text()='" & kbun201 & "']/../工種[text()='" & kou201 & "']/../種別[text()='" & syu201 & "']").Count
                                                photkou20z201 = xdc.SelectNodes("//写真区分[text()='" & kbun201 & "']/../工種[text()='" & kou201 & "']").Count

                                                lvtkou201 = Ar1.IndexOf(kbun201)

                                                For Each cn As TreeNode In phn.Nodes(lvtkou201).Nodes
                                                    If cn.Text = kou201 & " (" & photkou20z201 & ")" Then
                                                        syatree.SelectedNode = cn
                                                        For Each sn As TreeNode In cn.Nodes
                                                            If sn.Text = syu201 & " (" & photsyuz201 & ")" Then
                                                                syatree.SelectedNode = sn
                                                                GoTo yeslook105
                                                            End If
                                                        Next
                                                        GoTo yeslook105
                                                    End If
                                                Next

yeslook105:

                                                syatree.SelectedNode.Nodes.Add(sai201 & " (" & photkouz201 & ")")
                                                syatree.SelectedNode.Collapse()
                                                syatree.SelectedNode = Nothing
                                            End If

                                        End If
                                    Else

                                        Ar3.Add(kbun201 & kou201 & syu201)

                                        photsyuz201 = xdc.SelectNodes("//写真区分[text()='" & kbun201 & "']/../工種[text()='" & kou201 & "']/../種別[text()='" & syu201 & "']").Count
                                        photkou20z201 = xdc.SelectNodes("//写真区分[text()='" & kbun201 & "']/../工種[text()='" & kou201 & "']").Count

                                        lvtkou201 = Ar1.IndexOf(kbun201)

                                        For Each cn As TreeNode In phn.Nodes(lvtkou201).Nodes
                                            If cn.Text = kou201 & " (" & photkou20z201 & ")" Then
                                                syatree.SelectedNode = cn
                                                GoTo yeslook1041
                                            End If
                                        Next

yeslook1041:

                                        syatree.SelectedNode.Nodes.Add(syu201 & " (" & photsyuz201 & ")")
                                        syatree.SelectedNode.Collapse()
                                        syatree.SelectedNode = Nothing

                                        If photnodeall(i).SelectNodes("撮影工種区分/細別").Count = 0 Then
                                        Else
                                            sai201 = photnodeall(i).SelectSingleNode("撮影工種区分").SelectSingleNode("細別").InnerText

                                            If Ar4.Contains(kbun201 & kou201 & syu201 & sai201) Then
                                            Else

                                                Ar4.Add(kbun201 & kou201 & syu201 & sai201)

                                                photkouz201 = xdc.SelectNodes("//写真区分[text()='" & kbun201 & "']/../工種[text()='" & kou201 & "']/../種別[text()='" & syu201 & "']/../細別[text()='" & sai201 & "']").Count
                                                photsyuz201 = xdc.SelectNodes("//写真区分[text()='" & kbun201 & "']/../工種[text()='" & kou201 & "']/../種別[text()='" & syu201 & "']").Count
                                                photkou20z201 = xdc.SelectNodes("//写真区分[text()='" & kbun201 & "']/../工種[text()='" & kou201 & "']").Count

                                                lvtkou201 = Ar1.IndexOf(kbun201)

                                                For Each cn As TreeNode In phn.Nodes(lvtkou201).Nodes
                                                    If cn.Text = kou201 & " (" & photkou20z201 & ")" Then
                                                        syatree.SelectedNode = cn
                                                        For Each sn As TreeNode In cn.Nodes
                                                            If sn.Text = syu201 & " (" & photsyuz201 & ")" Then
                                                                syatree.SelectedNode = sn
                                                                GoTo yeslook1016
                                                            End If
                                                        Next
                                                        GoTo yeslook1016
                                                    End If
                                                Next

yeslook1016:

                                                syatree.SelectedNode.Nodes.Add(sai201 & " (" & photkouz201 & ")")
                                                syatree.SelectedNode.Collapse()
                                                syatree.SelectedNode = Nothing
                                            End If
                                        End If
                                    End If

                                End If
                            Else

                                ' This is the usual path for the first photo of a new category.
                                ' The category, its 工種 and, further down, its 種別 and 細別 are all
                                ' created by this one photo.
                                Ar2.Add(kbun201 & kou201)
                                photkou20z201 = xdc.SelectNodes("//写真区分[text()='" & kbun201 & "']/../工種[text()='" & kou201 & "']").Count

                                lvtkou201 = Ar1.IndexOf(kbun201)

                                phn.Nodes(lvtkou201).Nodes.Add(kou201 & " (" & photkou20z201 & ")")

                                If photnodeall(i).SelectNodes("撮影工種区分/種別").Count = 0 Then
                                Else
                                    syu201 = photnodeall(i).SelectSingleNode("撮影工種区分").SelectSingleNode("種別").InnerText

                                    If Ar3.Contains(kbun201 & kou201 & syu201) Then

                                        If photnodeall(i).SelectNodes("撮影工種区分/細別").Count = 0 Then
                                        Else
                                            sai201 = photnodeall(i).SelectSingleNode("撮影工種区分").SelectSingleNode("細別").InnerText

                                            If Ar4.Contains(kbun201 & kou201 & syu201 & sai201) Then
                                            Else

                                                Ar4.Add(kbun201 & kou201 & syu201 & sai201)

                                                photkouz201 = xdc.SelectNodes("//写真区分[text()='" & kbun201 & "']/../工種[text()='" & kou201 & "']/../種別[text()='" & syu201 & "']/../細別[text()='" & sai201 & "']").Count
                                                photsyuz201 = xdc.SelectNodes("//写真区分[text()='" & kbun201 & "']/../工種[text()='" & kou201 & "']/../種別[text()='" & syu201 & "']").Count
                                                photkou20z201 = xdc.SelectNodes("//写真区分[text()='" & kbun201 & "']/../工種[text()='" & kou201 & "']").Count

                                                lvtkou201 = Ar1.IndexOf(kbun201)

                                                For Each cn As TreeNode In phn.Nodes(lvtkou201).Nodes
                                                    If cn.Text = kou201 & " (" & photkou20z201 & ")" Then
                                                        syatree.SelectedNode = cn
                                                        For Each sn As TreeNode In cn.Nodes
                                                            If sn.Text = syu201 & " (" & photsyuz201 & ")" Then
                                                                syatree.SelectedNode = sn
                                                                GoTo yeslook106
                                                            End If
                                                        Next
                                                        GoTo yeslook106
                                                    End If
                                                Next

yeslook106:

                                                syatree.SelectedNode.Nodes.Add(sai201 & " (" & photkouz201 & ")")
                                                syatree.SelectedNode.Collapse()
                                                syatree.SelectedNode = Nothing
                                            End If

                                        End If
                                    Else

                                        Ar3.Add(kbun201 & kou201 & syu201)

                                        photsyuz201 = xdc.SelectNodes("//写真区分[text()='" & kbun201 & "']/../工種[text()='" & kou201 & "']/../種別[text()='" & syu201 & "']").Count
                                        photkou20z201 = xdc.SelectNodes("//写真区分[text()='" & kbun201 & "']/../工種[text()='" & kou201 & "']").Count

                                        lvtkou201 = Ar1.IndexOf(kbun201)

                                        For Each cn As TreeNode In phn.Nodes(lvtkou201).Nodes
                                            If cn.Text = kou201 & " (" & photkou20z201 & ")" Then
                                                syatree.SelectedNode = cn
                                                GoTo yeslook107
                                            End If
                                        Next

yeslook107:

                                        ' The 工種 found by the search above is the node added at
                                        ' the start of this branch for the same photo.
                                        syatree.SelectedNode.Nodes.Add(syu201 & " (" & photsyuz201 & ")")
                                        syatree.SelectedNode.Collapse()
                                        syatree.SelectedNode = Nothing

                                        If photnodeall(i).SelectNodes("撮影工種区分/細別").Count = 0 Then
                                        Else
                                            sai201 = photnodeall(i).SelectSingleNode("撮影工種区分").SelectSingleNode("細別").InnerText

                                            If Ar4.Contains(kbun201 & kou201 & syu201 & sai201) Then
                                            Else

                                                Ar4.Add(kbun201 & kou201 & syu201 & sai201)

                                                photkouz201 = xdc.SelectNodes("//写真区分[text()='" & kbun201 & "']/../工種[text()='" & kou201 & "']/../種別[text()='" & syu201 & "']/../細別[text()='" & sai201 & "']").Count
                                                photsyuz201 = xdc.SelectNodes("//写真区分[text()='" & kbun201 & "']/../工種[text()='" & kou201 & "']/../種別[text()='" & syu201 & "']").Count
                                                photkou20z201 = xdc.SelectNodes("//写真区分[text()='" & kbun201 & "']/../工種[text()='" & kou201 & "']").Count

                                                lvtkou201 = Ar1.IndexOf(kbun201)

                                                For Each cn As TreeNode In phn.Nodes(lvtkou201).Nodes
                                                    If cn.Text = kou201 & " (" & photkou20z201 & ")" Then
                                                        syatree.SelectedNode = cn
                                                        For Each sn As TreeNode In cn.Nodes
                                                            If sn.Text = syu201 & " (" & photsyuz201 & ")" Then
                                                                syatree.SelectedNode = sn
                                                                GoTo yeslook1017
                                                            End If
                                                        Next
                                                        GoTo yeslook1017
                                                    End If
                                                Next

yeslook1017:

                                                syatree.SelectedNode.Nodes.Add(sai201 & " (" & photkouz201 & ")")
                                                syatree.SelectedNode.Collapse()
                                                syatree.SelectedNode = Nothing
                                            End If
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If

            Else '大分類

                ' kd is read through the same path as the If test above, so it holds the 写真-大分類
                ' that did not equal kj.
                Dim kd As String
                kd = photnodeall(i).SelectSingleNode("撮影工種区分").SelectSingleNode("写真-大分類").InnerText

                ' Ar5 keeps each non-工事 写真-大分類 to a single root node. Its count covers every photo
                ' carrying that 写真-大分類.
                If Ar5.Contains(kd) Then
                Else

                    Ar5.Add(kd)
                    ' This count covers the whole document. A 写真-大分類 found on five photos gives a
                    ' root reading its name followed by (5), added after the 工事 root and any roots
                    ' made earlier.
                    photccount = xdc.SelectNodes("//写真-大分類[text()='" & kd & "']").Count

                    ' These roots get no children, so their photos appear only as grid rows.
                    syatree.Nodes.Add(kd & " (" & photccount & ")")

                End If

            End If

        Next

        ' This second pass uses Ar6, Ar7 and Ar8 instead of Ar2, Ar3 and Ar4 because the first
        ' pass has already filled those lists. Reusing them would make every Contains test true,
        ' and syatrees would get no 工種, 種別 or 細別 nodes. Ar1 is shared because both trees got the
        ' same eight category nodes in the same order, and both passes meet any other category in
        ' the same photo order.
        If h20 = True Then

            ' The second pass walks the same photos in the same order as the first. That order
            ' keeps the category indexes aligned between the two trees.
            For i = 0 To photcount - 1

                If photnodeall(i).SelectSingleNode("撮影工種区分").SelectSingleNode("写真-大分類").InnerText = kj Then


                    Dim kbun, kou, syu, sai As String
                    Dim lvtkou As Integer
                    Dim photkouz, photkou20z, photsyu20z As String

                    If photnodeall(i).SelectNodes("撮影工種区分/写真区分").Count = 0 Then
                    Else
                        kbun = photnodeall(i).SelectSingleNode("撮影工種区分").SelectSingleNode("写真区分").InnerText

                        ' Ar1.IndexOf gives the same position in kind20n as in phn. A category
                        ' outside the eight is in Ar1 from the first pass, so it counts as present
                        ' only once kind20n has a node at that index.
                        If Ar1.IndexOf(kbun) < kind20n.Nodes.Count Then

                            If photnodeall(i).SelectNodes("撮影工種区分/工種").Count = 0 Then
                            Else
                                kou = photnodeall(i).SelectSingleNode("撮影工種区分").SelectSingleNode("工種").InnerText

                                ' Ar6 plays the role Ar2 played in the first pass, but for 工種
                                ' nodes under kind20n.
                                If Ar6.Contains(kbun & kou) Then

                                    If photnodeall(i).SelectNodes("撮影工種区分/種別").Count = 0 Then
                                    Else
                                        syu = photnodeall(i).SelectSingleNode("撮影工種区分").SelectSingleNode("種別").InnerText

                                        ' Ar7 keys use the same joined form as Ar3, so a photo
                                        ' produces identical key text in both lists. The lists
                                        ' differ only in which tree they track.
                                        If Ar7.Contains(kbun & kou & syu) Then

                                            If photnodeall(i).SelectNodes("撮影工種区分/細別").Count = 0 Then
                                            Else
                                                sai = photnodeall(i).SelectSingleNode("撮影工種区分").SelectSingleNode("細別").InnerText

                                                If Ar8.Contains(kbun & kou & syu & sai) Then
                                                Else

                                                    Ar8.Add(kbun & kou & syu & sai)

                                                    ' These are the first pass's counts limited to
                                                    ' photos whose 提出頻度写真 is 1. From 工種, 種別 or 細別 the
                                                    ' path climbs two levels, since all three sit in
                                                    ' 撮影工種区分 inside 写真情報.
                                                    photkouz = xdc.SelectNodes("//写真区分[text()='" & kbun & "']/../工種[text()='" & kou & "']/../種別[text()='" & syu & "']/../細別[text()='" & sai & "']/../../提出頻度写真[number(.)=1]").Count
                                                    ' The 種別 and 工種 counts rebuild the labels of nodes
                                                    ' added earlier in this pass, so they must use the
                                                    ' same filtered XPath as those labels did.
                                                    photsyu20z = xdc.SelectNodes("//写真区分[text()='" & kbun & "']/../工種[text()='" & kou & "']/../種別[text()='" & syu & "']/../../提出頻度写真[number(.)=1]").Count
                                                    photkou20z = xdc.SelectNodes("//写真区分[text()='" & kbun & "']/../工種[text()='" & kou & "']/../../提出頻度写真[number(.)=1]").Count

                                                    lvtkou = Ar1.IndexOf(kbun)

                                                    ' The search runs inside kind20n, so its labels must
                                                    ' carry the submission counts computed just above,
                                                    ' not the first pass's totals.
                                                    For Each cn As TreeNode In kind20n.Nodes(lvtkou).Nodes
                                                        ' A 工種 with no marked photos shows (0) and is still
                                                        ' found by that text, so a zero count does not stop
                                                        ' the lookup.
                                                        If cn.Text = kou & " (" & photkou20z & ")" Then
                                                            syatrees.SelectedNode = cn
                                                            For Each sn As TreeNode In cn.Nodes
                                                                If sn.Text = syu & " (" & photsyu20z & ")" Then
                                                                    syatrees.SelectedNode = sn
                                                                    GoTo yeslook201
                                                                End If
                                                            Next
                                                            GoTo yeslook201
                                                        End If
                                                    Next

yeslook201:

                                                    syatrees.SelectedNode.Nodes.Add(sai & " (" & photkouz & ")")
                                                    syatrees.SelectedNode.Collapse()
                                                    syatrees.SelectedNode = Nothing
                                                End If
                                            End If
                                        Else

                                            Ar7.Add(kbun & kou & syu)

                                            ' Both counts are filtered by 提出頻度写真, so the new 種別
                                            ' label can read (0) when none of its photos is
                                            ' marked.
                                            photsyu20z = xdc.SelectNodes("//写真区分[text()='" & kbun & "']/../工種[text()='" & kou & "']/../種別[text()='" & syu & "']/../../提出頻度写真[number(.)=1]").Count
                                            photkou20z = xdc.SelectNodes("//写真区分[text()='" & kbun & "']/../工種[text()='" & kou & "']/../../提出頻度写真[number(.)=1]").Count

                                            lvtkou = Ar1.IndexOf(kbun)

                                            For Each cn As TreeNode In kind20n.Nodes(lvtkou).Nodes
                                                If cn.Text = kou & " (" & photkou20z & ")" Then
                                                    syatrees.SelectedNode = cn
                                                    GoTo yeslook202
                                                End If
                                            Next

yeslook202:

                                            syatrees.SelectedNode.Nodes.Add(syu & " (" & photsyu20z & ")")
                                            syatrees.SelectedNode.Collapse()
                                            syatrees.SelectedNode = Nothing

                                            If photnodeall(i).SelectNodes("撮影工種区分/細別").Count = 0 Then
                                            Else
                                                sai = photnodeall(i).SelectSingleNode("撮影工種区分").SelectSingleNode("細別").InnerText

                                                If Ar8.Contains(kbun & kou & syu & sai) Then
                                                Else

                                                    Ar8.Add(kbun & kou & syu & sai)

                                                    photkouz = xdc.SelectNodes("//写真区分[text()='" & kbun & "']/../工種[text()='" & kou & "']/../種別[text()='" & syu & "']/../細別[text()='" & sai & "']/../../提出頻度写真[number(.)=1]").Count
                                                    photsyu20z = xdc.SelectNodes("//写真区分[text()='" & kbun & "']/../工種[text()='" & kou & "']/../種別[text()='" & syu & "']/../../提出頻度写真[number(.)=1]").Count
                                                    photkou20z = xdc.SelectNodes("//写真区分[text()='" & kbun & "']/../工種[text()='" & kou & "']/../../提出頻度写真[number(.)=1]").Count

                                                    lvtkou = Ar1.IndexOf(kbun)

                                                    For Each cn As TreeNode In kind20n.Nodes(lvtkou).Nodes
                                                        If cn.Text = kou & " (" & photkou20z & ")" Then
                                                            syatrees.SelectedNode = cn
                                                            For Each sn As TreeNode In cn.Nodes
                                                                If sn.Text = syu & " (" & photsyu20z & ")" Then
                                                                    syatrees.SelectedNode = sn
                                                                    GoTo yeslook2020
                                                                End If
                                                            Next
                                                            GoTo yeslook2020
                                                        End If
                                                    Next

yeslook2020:

                                                    syatrees.SelectedNode.Nodes.Add(sai & " (" & photkouz & ")")
                                                    syatrees.SelectedNode.Collapse()
                                                    syatrees.SelectedNode = Nothing

                                                End If
                                            End If
                                        End If
                                    End If
                                Else

                                    Ar6.Add(kbun & kou)

                                    ' The 工種 count climbs two levels from 工種 to 写真情報, which
                                    ' matches the labels searched for later in this pass.
                                    photkou20z = xdc.SelectNodes("//写真区分[text()='" & kbun & "']/../工種[text()='" & kou & "']/../../提出頻度写真[number(.)=1]").Count

                                    lvtkou = Ar1.IndexOf(kbun)

                                    ' Every 工種 that appears gets a node here even when none of its
                                    ' photos is marked 1, so a label can read " (0)".
                                    kind20n.Nodes(lvtkou).Nodes.Add(kou & " (" & photkou20z & ")")

                                    If photnodeall(i).SelectNodes("撮影工種区分/種別").Count = 0 Then
                                    Else
                                        syu = photnodeall(i).SelectSingleNode("撮影工種区分").SelectSingleNode("種別").InnerText

                                        If Ar7.Contains(kbun & kou & syu) Then

                                            If photnodeall(i).SelectNodes("撮影工種区分/細別").Count = 0 Then
                                            Else
                                                sai = photnodeall(i).SelectSingleNode("撮影工種区分").SelectSingleNode("細別").InnerText

                                                If Ar8.Contains(kbun & kou & syu & sai) Then
                                                Else

                                                    Ar8.Add(kbun & kou & syu & sai)

                                                    photkouz = xdc.SelectNodes("//写真区分[text()='" & kbun & "']/../工種[text()='" & kou & "']/../種別[text()='" & syu & "']/../細別[text()='" & sai & "']/../../提出頻度写真[number(.)=1]").Count
                                                    photsyu20z = xdc.SelectNodes("//写真区分[text()='" & kbun & "']/../工種[text()='" & kou & "']/../種別[text()='" & syu & "']/../../提出頻度写真[number(.)=1]").Count
                                                    photkou20z = xdc.SelectNodes("//写真区分[text()='" & kbun & "']/../工種[text()='" & kou & "']/../../提出頻度写真[number(.)=1]").Count

                                                    lvtkou = Ar1.IndexOf(kbun)

                                                    For Each cn As TreeNode In kind20n.Nodes(lvtkou).Nodes
                                                        If cn.Text = kou & " (" & photkou20z & ")" Then
                                                            syatrees.SelectedNode = cn
                                                            For Each sn As TreeNode In cn.Nodes
                                                                If sn.Text = syu & " (" & photsyu20z & ")" Then
                                                                    syatrees.SelectedNode = sn
                                                                    GoTo yeslook2021
                                                                End If
                                                            Next
                                                            GoTo yeslook2021
                                                        End If
                                                    Next

yeslook2021:

                                                    syatrees.SelectedNode.Nodes.Add(sai & " (" & photkouz & ")")
                                                    syatrees.SelectedNode.Collapse()
                                                    syatrees.SelectedNode = Nothing
                                                End If
                                            End If
                                        Else

                                            ' As in the first pass, the photo that creates a 工種
                                            ' usually creates its first 種別 here as well.
                                            Ar7.Add(kbun & kou & syu)

                                            photsyu20z = xdc.SelectNodes("//写真区分[text()='" & kbun & "']/../工種[text()='" & kou & "']/../種別[text()='" & syu & "']/../../提出頻度写真[number(.)=1]").Count
                                            photkou20z = xdc.SelectNodes("//写真区分[text()='" & kbun & "']/../工種[text()='" & kou & "']/../../提出頻度写真[number(.)=1]").Count

                                            lvtkou = Ar1.IndexOf(kbun)

                                            For Each cn As TreeNode In kind20n.Nodes(lvtkou).Nodes
                                                If cn.Text = kou & " (" & photkou20z & ")" Then
                                                    syatrees.SelectedNode = cn
                                                    GoTo yeslook2022
                                                End If
                                            Next

yeslook2022:

                                            ' The 工種 found by the search above was added a few
                                            ' lines earlier by this same photo.
                                            syatrees.SelectedNode.Nodes.Add(syu & " (" & photsyu20z & ")")
                                            syatrees.SelectedNode.Collapse()
                                            syatrees.SelectedNode = Nothing

                                            If photnodeall(i).SelectNodes("撮影工種区分/細別").Count = 0 Then
                                            Else
                                                sai = photnodeall(i).SelectSingleNode("撮影工種区分").SelectSingleNode("細別").InnerText

                                                If Ar8.Contains(kbun & kou & syu & sai) Then
                                                Else

                                                    Ar8.Add(kbun & kou & syu & sai)

                                                    photkouz = xdc.SelectNodes("//写真区分[text()='" & kbun & "']/../工種[text()='" & kou & "']/../種別[text()='" & syu & "']/../細別[text()='" & sai & "']/../../提出頻度写真[number(.)=1]").Count
                                                    photsyu20z = xdc.SelectNodes("//写真区分[text()='" & kbun & "']/../工種[text()='" & kou & "']/../種別[text()='" & syu & "']/../../提出頻度写真[number(.)=1]").Count
                                                    photkou20z = xdc.SelectNodes("//写真区分[text()='" & kbun & "']/../工種[text()='" & kou & "']/../../提出頻度写真[number(.)=1]").Count

                                                    lvtkou = Ar1.IndexOf(kbun)

                                                    For Each cn As TreeNode In kind20n.Nodes(lvtkou).Nodes
                                                        If cn.Text = kou & " (" & photkou20z & ")" Then
                                                            syatrees.SelectedNode = cn
                                                            For Each sn As TreeNode In cn.Nodes
                                                                If sn.Text = syu & " (" & photsyu20z & ")" Then
                                                                    syatrees.SelectedNode = sn
                                                                    GoTo yeslook20211
                                                                End If
                                                            Next
                                                            GoTo yeslook20211
                                                        End If
                                                    Next

yeslook20211:

                                                    syatrees.SelectedNode.Nodes.Add(sai & " (" & photkouz & ")")
                                                    syatrees.SelectedNode.Collapse()
                                                    syatrees.SelectedNode = Nothing

                                                End If
                                            End If

                                        End If
                                    End If
                                End If
                            End If
                        Else

                            ' kbun is already in Ar1 from the first pass, so this Add appends a
                            ' second copy. IndexOf still returns the first copy's position, which
                            ' equals the index kind20n.Nodes.Add gives the new node, because
                            ' categories arrive in the same order in both passes.
                            Ar1.Add(kbun)

                            ' This count climbs from 写真区分 to 写真情報 and counts only photos whose
                            ' 提出頻度写真 is 1.
                            photccount = xdc.SelectNodes("//写真区分[text()='" & kbun & "']/../../提出頻度写真[number(.)=1]").Count

                            ' The node is appended at the end of kind20n, at the index Ar1.IndexOf
                            ' gives for kbun. The next photo of this category therefore passes the
                            ' index test and takes the known-category branch.
                            kind20n.Nodes.Add(kbun & " (" & photccount & ")")

                            If photnodeall(i).SelectNodes("撮影工種区分/工種").Count = 0 Then
                            Else
                                kou = photnodeall(i).SelectSingleNode("撮影工種区分").SelectSingleNode("工種").InnerText


                                If Ar6.Contains(kbun & kou) Then


                                    If photnodeall(i).SelectNodes("撮影工種区分/種別").Count = 0 Then
                                    Else
                                        syu = photnodeall(i).SelectSingleNode("撮影工種区分").SelectSingleNode("種別").InnerText

                                        If Ar7.Contains(kbun & kou & syu) Then


                                            If photnodeall(i).SelectNodes("撮影工種区分/細別").Count = 0 Then
                                            Else
                                                sai = photnodeall(i).SelectSingleNode("撮影工種区分").SelectSingleNode("細別").InnerText

                                                If Ar8.Contains(kbun & kou & syu & sai) Then
                                                Else

                                                    Ar8.Add(kbun & kou & syu & sai)

                                                    photkouz = xdc.SelectNodes("//写真区分[text()='" & kbun & "']/../工種[text()='" & kou & "']/../種別[text()='" & syu & "']/../細別[text()='" & sai & "']/../../提出頻度写真[number(.)=1]").Count
                                                    photsyu20z = xdc.SelectNodes("//写真区分[text()='" & kbun & "']/../工種[text()='" & kou & "']/../種別[text()='" & syu & "']/../../提出頻度写真[number(.)=1]").Count
                                                    photkou20z = xdc.SelectNodes("//写真区分[text()='" & kbun & "']/../工種[text()='" & kou & "']/../../提出頻度写真[number(.)=1]").Count

                                                    lvtkou = Ar1.IndexOf(kbun)

                                                    For Each cn As TreeNode In kind20n.Nodes(lvtkou).Nodes
                                                        If cn.Text = kou & " (" & photkou20z & ")" Then
                                                            syatrees.SelectedNode = cn
                                                            For Each sn As TreeNode In cn.Nodes
                                                                If sn.Text = syu & " (" & photsyu20z & ")" Then
                                                                    syatrees.SelectedNode = sn
                                                                    GoTo yeslook2023
                                                                End If
                                                            Next
                                                            GoTo yeslook2023
                                                        End If
                                                    Next

yeslook2023:

                                                    syatrees.SelectedNode.Nodes.Add(sai & " (" & photkouz & ")")
                                                    syatrees.SelectedNode.Collapse()
                                                    syatrees.SelectedNode = Nothing
                                                End If

                                            End If

                                        Else

                                            Ar7.Add(kbun & kou & syu)

                                            photsyu20z = xdc.SelectNodes("//写真区分[text()='" & kbun & "']/../工種[text()='" & kou & "']/../種別[text()='" & syu & "']/../../提出頻度写真[number(.)=1]").Count
                                            photkou20z = xdc.SelectNodes("//写真区分[text()='" & kbun & "']/../工種[text()='" & kou & "']/../../提出頻度写真[number(.)=1]").Count

                                            lvtkou = Ar1.IndexOf(kbun)

                                            For Each cn As TreeNode In kind20n.Nodes(lvtkou).Nodes
                                                If cn.Text = kou & " (" & photkou20z & ")" Then
                                                    syatrees.SelectedNode = cn
                                                    GoTo yeslook2024
                                                End If
                                            Next

yeslook2024:

                                            syatrees.SelectedNode.Nodes.Add(syu & " (" & photsyu20z & ")")
                                            syatrees.SelectedNode.Collapse()
                                            syatrees.SelectedNode = Nothing

                                            If photnodeall(i).SelectNodes("撮影工種区分/細別").Count = 0 Then
                                            Else
                                                sai = photnodeall(i).SelectSingleNode("撮影工種区分").SelectSingleNode("細別").InnerText

                                                If Ar8.Contains(kbun & kou & syu & sai) Then
                                                Else

                                                    Ar8.Add(kbun & kou & syu & sai)

                                                    photkouz = xdc.SelectNodes("//写真区分[text()='" & kbun & "']/../工種[text()='" & kou & "']/../種別[text()='" & syu & "']/../細別[text()='" & sai & "']/../../提出頻度写真[number(.)=1]").Count
                                                    photsyu20z = xdc.SelectNodes("//写真区分[text()='" & kbun & "']/../工種[text()='" & kou & "']/../種別[text()='" & syu & "']/../../提出頻度写真[number(.)=1]").Count
                                                    photkou20z = xdc.SelectNodes("//写真区分[text()='" & kbun & "']/../工種[text()='" & kou & "']/../../提出頻度写真[number(.)=1]").Count

                                                    lvtkou = Ar1.IndexOf(kbun)

                                                    For Each cn As TreeNode In kind20n.Nodes(lvtkou).Nodes
                                                        If cn.Text = kou & " (" & photkou20z & ")" Then
                                                            syatrees.SelectedNode = cn
                                                            For Each sn As TreeNode In cn.Nodes
                                                                If sn.Text = syu & " (" & photsyu20z & ")" Then
                                                                    syatrees.SelectedNode = sn
                                                                    GoTo yeslook20241
                                                                End If
                                                            Next
                                                            GoTo yeslook20241
                                                        End If
                                                    Next

yeslook20241:

                                                    syatrees.SelectedNode.Nodes.Add(sai & " (" & photkouz & ")")
                                                    syatrees.SelectedNode.Collapse()
                                                    syatrees.SelectedNode = Nothing
                                                End If
                                            End If

                                        End If
                                    End If

                                Else

                                    ' For a category just appended, this is the usual path, and
                                    ' the 工種 goes straight under the new node.
                                    Ar6.Add(kbun & kou)

                                    photkou20z = xdc.SelectNodes("//写真区分[text()='" & kbun & "']/../工種[text()='" & kou & "']/../../提出頻度写真[number(.)=1]").Count

                                    lvtkou = Ar1.IndexOf(kbun)

                                    ' The 工種 node goes under the category node just appended,
                                    ' found by the same Ar1 index.
                                    kind20n.Nodes(lvtkou).Nodes.Add(kou & " (" & photkou20z & ")")

                                    If photnodeall(i).SelectNodes("撮影工種区分/種別").Count = 0 Then
                                    Else
                                        syu = photnodeall(i).SelectSingleNode("撮影工種区分").SelectSingleNode("種別").InnerText

                                        If Ar7.Contains(kbun & kou & syu) Then

                                            If photnodeall(i).SelectNodes("撮影工種区分/細別").Count = 0 Then
                                            Else
                                                sai = photnodeall(i).SelectSingleNode("撮影工種区分").SelectSingleNode("細別").InnerText

                                                If Ar8.Contains(kbun & kou & syu & sai) Then
                                                Else

                                                    Ar8.Add(kbun & kou & syu & sai)

                                                    photkouz = xdc.SelectNodes("//写真区分[text()='" & kbun & "']/../工種[text()='" & kou & "']/../種別[text()='" & syu & "']/../細別[text()='" & sai & "']/../../提出頻度写真[number(.)=1]").Count
                                                    photsyu20z = xdc.SelectNodes("//写真区分[text()='" & kbun & "']/../工種[text()='" & kou & "']/../種別[text()='" & syu & "']/../../提出頻度写真[number(.)=1]").Count
                                                    photkou20z = xdc.SelectNodes("//写真区分[text()='" & kbun & "']/../工種[text()='" & kou & "']/../../提出頻度写真[number(.)=1]").Count

                                                    lvtkou = Ar1.IndexOf(kbun)

                                                    For Each cn As TreeNode In kind20n.Nodes(lvtkou).Nodes
                                                        If cn.Text = kou & " (" & photkou20z & ")" Then
                                                            syatrees.SelectedNode = cn
                                                            For Each sn As TreeNode In cn.Nodes
                                                                If sn.Text = syu & " (" & photsyu20z & ")" Then
                                                                    syatrees.SelectedNode = sn
                                                                    GoTo yeslook2025
                                                                End If
                                                            Next
                                                            GoTo yeslook2025
                                                        End If
                                                    Next

yeslook2025:

                                                    syatrees.SelectedNode.Nodes.Add(sai & " (" & photkouz & ")")
                                                    syatrees.SelectedNode.Collapse()
                                                    syatrees.SelectedNode = Nothing
                                                End If
                                            End If
                                        Else

                                            ' This is the usual branch for the first photo of a
                                            ' category new to kind20n that carries a 種別. That
                                            ' photo adds the category, its 工種 and this 種別.
                                            Ar7.Add(kbun & kou & syu)

                                            photsyu20z = xdc.SelectNodes("//写真区分[text()='" & kbun & "']/../工種[text()='" & kou & "']/../種別[text()='" & syu & "']/../../提出頻度写真[number(.)=1]").Count
                                            photkou20z = xdc.SelectNodes("//写真区分[text()='" & kbun & "']/../工種[text()='" & kou & "']/../../提出頻度写真[number(.)=1]").Count

                                            lvtkou = Ar1.IndexOf(kbun)

                                            For Each cn As TreeNode In kind20n.Nodes(lvtkou).Nodes
                                                If cn.Text = kou & " (" & photkou20z & ")" Then
                                                    syatrees.SelectedNode = cn
                                                    GoTo yeslook2026
                                                End If
                                            Next

yeslook2026:
                                            syatrees.SelectedNode.Nodes.Add(syu & " (" & photsyu20z & ")")
                                            syatrees.SelectedNode.Collapse()
                                            syatrees.SelectedNode = Nothing

                                            If photnodeall(i).SelectNodes("撮影工種区分/細別").Count = 0 Then
                                            Else
                                                sai = photnodeall(i).SelectSingleNode("撮影工種区分").SelectSingleNode("細別").InnerText

                                                If Ar8.Contains(kbun & kou & syu & sai) Then
                                                Else

                                                    Ar8.Add(kbun & kou & syu & sai)

                                                    photkouz = xdc.SelectNodes("//写真区分[text()='" & kbun & "']/../工種[text()='" & kou & "']/../種別[text()='" & syu & "']/../細別[text()='" & sai & "']/../../提出頻度写真[number(.)=1]").Count
                                                    photsyu20z = xdc.SelectNodes("//写真区分[text()='" & kbun & "']/../工種[text()='" & kou & "']/../種別[text()='" & syu & "']/../../提出頻度写真[number(.)=1]").Count
                                                    photkou20z = xdc.SelectNodes("//写真区分[text()='" & kbun & "']/../工種[text()='" & kou & "']/../../提出頻度写真[number(.)=1]").Count

                                                    lvtkou = Ar1.IndexOf(kbun)

                                                    For Each cn As TreeNode In kind20n.Nodes(lvtkou).Nodes
                                                        If cn.Text = kou & " (" & photkou20z & ")" Then
                                                            syatrees.SelectedNode = cn
                                                            For Each sn As TreeNode In cn.Nodes
                                                                If sn.Text = syu & " (" & photsyu20z & ")" Then
                                                                    syatrees.SelectedNode = sn
                                                                    GoTo yeslook20261
                                                                End If
                                                            Next
                                                            GoTo yeslook20261
                                                        End If
                                                    Next

yeslook20261:

                                                    syatrees.SelectedNode.Nodes.Add(sai & " (" & photkouz & ")")
                                                    syatrees.SelectedNode.Collapse()
                                                    syatrees.SelectedNode = Nothing
                                                End If
                                            End If
                                        End If
                                    End If
                                End If
                            End If

                        End If
                    End If


                Else


                    Dim kd2 As String
                    kd2 = photnodeall(i).SelectSingleNode("撮影工種区分").SelectSingleNode("写真-大分類").InnerText

                    ' Ar9 is the second-pass counterpart of Ar5. The root node it guards counts
                    ' only photos whose 提出頻度写真 is 1.
                    If Ar9.Contains(kd2) Then
                    Else

                        Ar9.Add(kd2)
                        ' 写真-大分類 also sits in 撮影工種区分, so two steps up reach 写真情報 and its 提出頻度写真.
                        photccount = xdc.SelectNodes("//写真-大分類[text()='" & kd2 & "']/../../提出頻度写真[number(.)=1]").Count

                        ' Roots for other 写真-大分類 values are added in the order they first appear,
                        ' after the 工事 root, and they get no children.
                        syatrees.Nodes.Add(kd2 & " (" & photccount & ")")


                    End If

                End If

            Next


        End If
        ' The roots are expanded before EndUpdate so their first level shows as soon as painting
        ' resumes.
        syatree.Nodes(0).Expand()
        ' Only the 工事 root of each tree is expanded here. The roots for other 写真-大分類 values stay
        ' closed, and they have no children anyway.
        syatrees.Nodes(0).Expand()
        ' Each EndUpdate pairs with the BeginUpdate on the same tree, so the order between the two
        ' trees does not matter.
        syatrees.EndUpdate()
        syatree.EndUpdate()
        ' The tree stays disabled until the grid is bound and sized, and is enabled again once the
        ' columns are set.
        syatree.Enabled = False

        ' These locals hold one photo's values while its row is built. Every one that goes into
        ' the row is reassigned for each photo.
        Dim serialnum As Integer
        Dim serial2 As String
        Dim medianum As String
        Dim filen As String
        Dim syatitle As String
        Dim synum As String
        Dim syukbun As String
        Dim syuwkou As String
        Dim syuwsyu As String
        Dim syuwsai As String
        Dim syuttime As String
        Dim syuttitle As String
        Dim liview As String
        Dim syutkind As String

        ' This loop runs over every 写真情報, including photos that got no tree node and photos under
        ' other 写真-大分類 values, so the grid gets one row per photo.
        For i = 0 To photcount - 1
            ' Each absent element is shown as "-", so every visible column gets a value.
            If photnodeall(i).SelectNodes("写真ファイル情報/シリアル番号").Count = 0 Then
                serial2 = "-"
            Else
                serial2 = photnodeall(i).SelectSingleNode("写真ファイル情報").SelectSingleNode("シリアル番号").InnerText
                ' Converting to Int32 and back to text drops leading zeros, so "0012" becomes
                ' "12".
                serialnum = Convert.ToInt32(serial2)
                ' Assigning the Integer back to the String converts it to text. If the text is not
                ' a whole number, Convert.ToInt32 throws and execution resumes here, so serial2
                ' takes the last value serialnum held, which is 0 before any successful
                ' conversion.
                serial2 = serialnum
            End If

            ' Each field is checked with SelectNodes before SelectSingleNode reads it, so an
            ' absent element gives "-" instead of an error.
            If photnodeall(i).SelectNodes("撮影工種区分/写真タイトル").Count = 0 Then
                syatitle = "-"
            Else
                syatitle = photnodeall(i).SelectSingleNode("撮影工種区分").SelectSingleNode("写真タイトル").InnerText
            End If

            ' synum holds the photo's 写真-大分類 and fills the narrow column 2.
            If photnodeall(i).SelectNodes("撮影工種区分/写真-大分類").Count = 0 Then
                synum = "-"
            Else
                synum = photnodeall(i).SelectSingleNode("撮影工種区分").SelectSingleNode("写真-大分類").InnerText
            End If

            If photnodeall(i).SelectNodes("撮影工種区分/写真区分").Count = 0 Then
                syukbun = "-"
            Else
                syukbun = photnodeall(i).SelectSingleNode("撮影工種区分").SelectSingleNode("写真区分").InnerText
            End If

            If photnodeall(i).SelectNodes("撮影工種区分/工種").Count = 0 Then
                syuwkou = "-"
            Else
                syuwkou = photnodeall(i).SelectSingleNode("撮影工種区分").SelectSingleNode("工種").InnerText
            End If

            If photnodeall(i).SelectNodes("撮影工種区分/種別").Count = 0 Then
                syuwsyu = "-"
            Else
                syuwsyu = photnodeall(i).SelectSingleNode("撮影工種区分").SelectSingleNode("種別").InnerText
            End If

            If photnodeall(i).SelectNodes("撮影工種区分/細別").Count = 0 Then
                syuwsai = "-"
            Else
                syuwsai = photnodeall(i).SelectSingleNode("撮影工種区分").SelectSingleNode("細別").InnerText
            End If

            ' The date is kept exactly as written in the XML and is not parsed here.
            If photnodeall(i).SelectNodes("撮影情報/撮影年月日").Count = 0 Then
                syuttime = "-"
            Else
                syuttime = photnodeall(i).SelectSingleNode("撮影情報").SelectSingleNode("撮影年月日").InnerText
            End If

            If photnodeall(i).SelectNodes("撮影情報/撮影箇所").Count = 0 Then
                syuttitle = "-"
            Else
                syuttitle = photnodeall(i).SelectSingleNode("撮影情報").SelectSingleNode("撮影箇所").InnerText
            End If

            If photnodeall(i).SelectNodes("写真ファイル情報/メディア番号").Count = 0 Then
                medianum = "-"
            Else
                medianum = photnodeall(i).SelectSingleNode("写真ファイル情報").SelectSingleNode("メディア番号").InnerText
            End If

            ' An absent file name is stored as "-" like the visible fields, even though its column
            ' is hidden.
            If photnodeall(i).SelectNodes("写真ファイル情報/写真ファイル名").Count = 0 Then
                filen = "-"
            Else
                filen = photnodeall(i).SelectSingleNode("写真ファイル情報").SelectSingleNode("写真ファイル名").InnerText
            End If

            If photnodeall(i).SelectNodes("提出頻度写真").Count = 0 Then
                ' An absent 提出頻度写真 is stored as "0", the same as a photo not marked for
                ' submission.
                syutkind = "0"
            Else
                ' InnerText keeps the value as written, so "01" is stored here as "01", although
                ' the XPath counts above treat it as 1.
                syutkind = photnodeall(i).SelectSingleNode("提出頻度写真").InnerText
            End If

            ' liview holds the photo's position in photnodeall, which is document order. This lets
            ' a grid row be traced back to its 写真情報 node even after the grid is sorted.
            liview = i
            ' The arguments follow DataTable2's column order, and the column indexes set below
            ' rely on it: 9 is the media number, 10 the file name, 11 the position and 12 the
            ' submission value.
            photds.DataTable2.AddDataTable2Row(serial2, syatitle, synum, syukbun, syuwkou, syuwsyu, syuwsai, syuttime, syuttitle, medianum, filen, liview, syutkind)

        Next


        ' AutoGenerateColumns is left at its default, so binding creates one grid column for each
        ' DataTable2 column, in the table's order. That is why the indexes 0 to 12 used below
        ' match the arguments passed to AddDataTable2Row.
        photo.DataSource = photds.DataTable2
        ' The handlers attach to this grid instance. photload makes a new grid on each call, so
        ' each grid gets one subscription per event.
        AddHandler photo.CellDoubleClick, AddressOf hyou_DoubleClick
        AddHandler photo.CellMouseClick, AddressOf hyou_CellMouseClick

        Dim row As Integer
        ' RowCount equals photcount here because AllowUserToAddRows is False, so no blank new-row
        ' line is counted.
        row = photo.RowCount

        ' The height follows the row count. For example, 30 rows give 30 * 20 + 27 = 627 pixels.
        photo.Size = New System.Drawing.Size(510, row * 20 + 27)
        ' Adding the grid to Panel2 gives it a binding context. A DataGridView outside any form
        ' does not generate its bound columns, so this Add must come before the Columns calls
        ' below.
        syaspl.Panel2.Controls.Add(photo)

        ' The widths follow the argument order: 0 serial number, 1 title, 2 写真-大分類, 3 写真区分, 4 工種,
        ' 5 種別, 6 細別, 7 撮影年月日, 8 撮影箇所 and 9 media number.
        photo.Columns(0).Width = 45
        photo.Columns(1).Width = 150
        photo.Columns(2).Width = 50
        photo.Columns(3).Width = 100
        photo.Columns(4).Width = 100
        photo.Columns(5).Width = 100
        photo.Columns(6).Width = 100
        photo.Columns(7).Width = 70
        photo.Columns(8).Width = 100
        photo.Columns(9).Width = 70
        ' Only the media number column is centered, and the others keep the default alignment.
        photo.Columns(9).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
        ' Columns 10 to 12 are hidden but stay in the bound table, so each row still carries its
        ' file name, position and submission value.
        photo.Columns(10).Visible = False
        photo.Columns(11).Visible = False
        photo.Columns(12).Visible = False

        syatree.Enabled = True
        ' Select gives the tree keyboard focus, so the arrow keys move through its nodes as soon
        ' as the load finishes.
        syatree.Select()

        ' The thumbnail and album panels share Panel2 with the grid and start hidden, which
        ' matches the list button pkubun1 being checked.
        thum = New FlowLayoutPanel
        With thum
            .Dock = DockStyle.Fill
            .BackColor = Color.LightYellow
            .BorderStyle = BorderStyle.FixedSingle
            .Margin = New Padding(5, 5, 5, 5)
            .Padding = New Padding(2, 3, 2, 3)
            .AutoSize = True
            ' GrowAndShrink lets thum and album size to whatever is later put in them. Both are
            ' created empty here.
            .AutoSizeMode = AutoSizeMode.GrowAndShrink
            .Visible = False
            .AutoScroll = True
        End With
        syaspl.Panel2.Controls.Add(thum)

        ' album is built with the same settings as thum, so here the two differ only in name.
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

        ' Button2 is shown only after the photo view has been built.
        Button2.Visible = True
        ' tlp8 and actcon both receive photfile's path, and nothing in this method reads them
        ' afterwards.
        tlp8 = photfile
        actcon = tlp8

        ' RunWorkerAsync throws InvalidOperationException while bgWorker is still busy. The value
        ' 100 reaches the DoWork handler as e.Argument.
        bgWorker.RunWorkerAsync(100)

    End Sub

End Class
