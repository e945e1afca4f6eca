' Turns the path in openfile into a tabbed view. xmlload picks a branch by the bare file name.
' Each branch first builds a fresh TabControl through tab(), may build one tab page, may record
' the path in a per-kind field, and then calls a per-kind load routine. Each tab routine creates
' one TabPage holding a docked single-column TableLayoutPanel and adds it to TabControl1, so tab()
' must run before any of them. Several routine pairs assign the same page and panel fields, so the
' fields hold whatever the later call created.
Imports System.Xml
Imports System.IO
Imports System.Windows.Forms.ListView
Imports System.Text.Encoding
Imports System.Data.OleDb
Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    Private Sub xmlload()
        ' Any runtime error in this sub stops it and shows the error message. Tabs built so far
        ' stay in place.
        On Error GoTo xmlloadErr
        ' root is set to the folder of the chosen file before any branch runs, so every routine
        ' called below sees it; for C:\work\INDEX_C.XML it becomes C:\work.
        root = IO.Path.GetDirectoryName(openfile)
        ' Dir returns only the file name when the file exists and an empty string when it does
        ' not, so a missing file falls to Case Else. The match against the upper-case literals is
        ' an ordinary string comparison, so a file stored as index_c.xml also reaches Case Else
        ' unless the project compares text without case.
        Select Case Dir(openfile)
            ' INDEX_D.XML, INDEX_ED.XML and INDEX_MD.XML take the same path: no tab page is built
            ' and no file field is set here, only inddload runs after tab().
            Case "INDEX_D.XML"
                Call tab()
                Call inddload()
            ' The C-style indexes (INDEX_C, INDEX_EC, INDEX_MC) all build TabPage1 through tabindc
            ' before calling their own load routine.
            Case "INDEX_C.XML"
                Call tab()
                Call tabindc()
                Call indcload()
            ' DRAWINGS.XML and DRAWING.XML both store into drafile and call draload; they differ
            ' only in the tab routine, since tabdras and tabdra fill the same TabPage2 and
            ' TableLayoutPanel3 fields with different labels.
            Case "DRAWINGS.XML"
                Call tab()
                drafile = openfile
                Call tabdras()
                Call draload()
            ' As in the other branches that keep the path, it goes into its field before the load
            ' call; this branch builds no tab page itself.
            Case "DRAWINGF.XML"
                Call tab()
                draffile = openfile
                Call drafload()
            Case "MEET.XML"
                Call tab()
                meetfile = openfile
                Call meetload()
            Case "PLAN.XML"
                Call tab()
                planfile = openfile
                Call planload()
            Case "OTHRS.XML"
                Call tab()
                othfile = openfile
                Call othload()
            Case "REGISTER.XML"
                Call tab()
                ragifile = openfile
                Call ragiload()
            Case "PHOTO.XML"
                Call tab()
                photfile = openfile
                Call photload()
            Case "DRAWING.XML"
                Call tab()
                drafile = openfile
                Call tabdra()
                Call draload()
            Case "REPORT.XML"
                Call tab()
                repofile = openfile
                Call repoload()
            Case "SURVEY.XML"
                Call tab()
                survfile = openfile
                Call survload()
            Case "BORING.XML"
                Call tab()
                borfile = openfile
                Call borload()
            Case "INDEX_EC.XML"
                Call tab()
                Call tabindc()
                Call indecload()
            Case "FACILITY.XML"
                Call tab()
                facifile = openfile
                Call faciload()
            Case "INDEX_ED.XML"
                Call tab()
                Call inddload()
            Case "INDEX_MD.XML"
                Call tab()
                Call inddload()
            Case "INDEX_MC.XML"
                Call tab()
                Call tabindc()
                Call indmcload()
            ' Reached for any unlisted name and for a missing file; root has already changed, but
            ' no TabControl is created.
            Case Else
                MessageBox.Show("選択したファイルは正しくありません")
        End Select
        ' Without this exit a successful run would fall through into the failure message below.
        Exit Sub

xmlloadErr:
        ' Err.Description carries the runtime's text for the error that jumped here.
        MessageBox.Show("ファイルの読み込みに失敗しました" & vbCrLf & Err.Description)
    End Sub

    ''' <summary>
    ''' Each panel field is filled by one or two tab routines below and docked in one page: 2 in
    ''' TabPage1, 3 in TabPage2, 4 in TabPage3, 5 in TabPage4, 6 in TabPage5, 7 in TabPage6, 8 in
    ''' TabPage7, 10 in TabPage9, 11 in TabPage10. WithEvents makes any Handles clause follow
    ''' whatever instance the field currently holds.
    ''' </summary>
    Private WithEvents TableLayoutPanel2 As TableLayoutPanel
    Private WithEvents TableLayoutPanel3 As TableLayoutPanel
    Private WithEvents TableLayoutPanel4 As TableLayoutPanel
    Private WithEvents TableLayoutPanel5 As TableLayoutPanel
    Private WithEvents TableLayoutPanel6 As TableLayoutPanel
    Private WithEvents TableLayoutPanel7 As TableLayoutPanel
    Private WithEvents TableLayoutPanel8 As TableLayoutPanel
    Private WithEvents TableLayoutPanel9 As TableLayoutPanel
    Private WithEvents TableLayoutPanel10 As TableLayoutPanel
    Private WithEvents TableLayoutPanel11 As TableLayoutPanel


    ''' <summary>
    ''' Each call makes a brand-new TabControl and adds it to Panel2; the field then points at the
    ''' new control, and every tab routine below adds its page to that one.
    ''' </summary>
    Private Sub tab()
        TabControl1 = New TabControl
        With TabControl1
            .Name = "TabControl1"
            .Text = "成果品"
            ' Tabs sit on the right edge, and Fill docking makes the control take the free area of
            ' Panel2.
            .Alignment = TabAlignment.Right
            .Dock = DockStyle.Fill
        End With
        ' Font attributes cannot be changed in place, so a new Font is built from the current
        ' family, size, style, unit and character set; only the last argument, gdiVerticalFont, is
        ' set to True.
        TabControl1.Font = New Font(TabControl1.Font.FontFamily, TabControl1.Font.Size, TabControl1.Font.Style, TabControl1.Font.Unit, TabControl1.Font.GdiCharSet, True)
        Me.Panel2.Controls.Add(TabControl1)

    End Sub

    ''' <summary>
    ''' Assigns the same TabPage1 and TableLayoutPanel2 fields as tabindd and differs only in the
    ''' label (工事情報); requires TabControl1 from tab().
    ''' </summary>
    Private Sub tabindc()
        TabPage1 = New TabPage
        With TabPage1
            .Name = "TabPage1"
            .Text = "工事情報"
            .BackColor = Color.White
            .ForeColor = Color.Black
            .BorderStyle = BorderStyle.None
        End With
        TabControl1.TabPages.Add(TabPage1)

        TableLayoutPanel2 = New TableLayoutPanel
        With TableLayoutPanel2
            ' Two rows and one column are only the starting grid. With AddRows growth, controls
            ' added beyond those cells append rows, and AutoScroll lets the page scroll once the
            ' rows outgrow it. The same layout is used by every tab routine here.
            .RowCount = 2
            .ColumnCount = 1
            .Dock = DockStyle.Fill
            .BackColor = Color.LightYellow
            .GrowStyle = System.Windows.Forms.TableLayoutPanelGrowStyle.AddRows
            .CellBorderStyle = System.Windows.Forms.TableLayoutPanelCellBorderStyle.None
            .AutoScroll = True
        End With
        TabPage1.Controls.Add(TableLayoutPanel2)

    End Sub
    ''' <summary>
    ''' Shares TabPage2 and TableLayoutPanel3 with tabdra; this version labels the page 発注図面.
    ''' </summary>
    Private Sub tabdras()
        TabPage2 = New TabPage
        With TabPage2
            .Name = "TabPage2"
            .Text = "発注図面"
            .BackColor = Color.White
            .ForeColor = Color.Black
            .BorderStyle = BorderStyle.None
        End With
        TabControl1.TabPages.Add(TabPage2)

        TableLayoutPanel3 = New TableLayoutPanel
        With TableLayoutPanel3
            .RowCount = 2
            .ColumnCount = 1
            .Dock = DockStyle.Fill
            .BackColor = Color.LightYellow
            .GrowStyle = System.Windows.Forms.TableLayoutPanelGrowStyle.AddRows
            .CellBorderStyle = System.Windows.Forms.TableLayoutPanelCellBorderStyle.None
            .AutoScroll = True
        End With
        TabPage2.Controls.Add(TableLayoutPanel3)

    End Sub
    ''' <summary>
    ''' Shares TabPage3 and TableLayoutPanel4 with tabrepo, so after both run the fields hold the
    ''' later page and panel.
    ''' </summary>
    Private Sub tabdraf()
        TabPage3 = New TabPage
        With TabPage3
            .Name = "TabPage3"
            .Text = "完成図面"
            .BackColor = Color.White
            .ForeColor = Color.Black
            .BorderStyle = BorderStyle.None
        End With
        TabControl1.TabPages.Add(TabPage3)

        TableLayoutPanel4 = New TableLayoutPanel
        With TableLayoutPanel4
            .RowCount = 2
            .ColumnCount = 1
            .Dock = DockStyle.Fill
            .BackColor = Color.LightYellow
            .GrowStyle = System.Windows.Forms.TableLayoutPanelGrowStyle.AddRows
            .CellBorderStyle = System.Windows.Forms.TableLayoutPanelCellBorderStyle.None
            .AutoScroll = True
        End With
        TabPage3.Controls.Add(TableLayoutPanel4)

    End Sub
    ''' <summary>
    ''' Shares TabPage4 and TableLayoutPanel5 with tabsur.
    ''' </summary>
    Private Sub tabmeet()
        TabPage4 = New TabPage
        With TabPage4
            .Name = "TabPage4"
            .Text = "打合せ簿"
            .BackColor = Color.White
            .ForeColor = Color.Black
            .BorderStyle = BorderStyle.None
        End With
        TabControl1.TabPages.Add(TabPage4)

        TableLayoutPanel5 = New TableLayoutPanel
        With TableLayoutPanel5
            .RowCount = 2
            .ColumnCount = 1
            .Dock = DockStyle.Fill
            .BackColor = Color.LightYellow
            .GrowStyle = System.Windows.Forms.TableLayoutPanelGrowStyle.AddRows
            .CellBorderStyle = System.Windows.Forms.TableLayoutPanelCellBorderStyle.None
            .AutoScroll = True
        End With
        TabPage4.Controls.Add(TableLayoutPanel5)

    End Sub
    ''' <summary>
    ''' Among the routines here, only this one assigns TabPage5 and TableLayoutPanel6.
    ''' </summary>
    Private Sub tabplan()
        TabPage5 = New TabPage
        With TabPage5
            .Name = "TabPage5"
            .Text = "施工計画書"
            .BackColor = Color.White
            .ForeColor = Color.Black
            .BorderStyle = BorderStyle.None
        End With
        TabControl1.TabPages.Add(TabPage5)

        TableLayoutPanel6 = New TableLayoutPanel
        With TableLayoutPanel6
            .RowCount = 2
            .ColumnCount = 1
            .Dock = DockStyle.Fill
            .BackColor = Color.LightYellow
            .GrowStyle = System.Windows.Forms.TableLayoutPanelGrowStyle.AddRows
            .CellBorderStyle = System.Windows.Forms.TableLayoutPanelCellBorderStyle.None
            .AutoScroll = True
        End With
        TabPage5.Controls.Add(TableLayoutPanel6)

    End Sub
    ''' <summary>
    ''' Among the routines here, only this one assigns TabPage6 and TableLayoutPanel7.
    ''' </summary>
    Private Sub taboth()
        TabPage6 = New TabPage
        With TabPage6
            .Name = "TabPage6"
            .Text = "その他資料"
            .BackColor = Color.White
            .ForeColor = Color.Black
            .BorderStyle = BorderStyle.None
        End With
        TabControl1.TabPages.Add(TabPage6)

        TableLayoutPanel7 = New TableLayoutPanel
        With TableLayoutPanel7
            .RowCount = 2
            .ColumnCount = 1
            .Dock = DockStyle.Fill
            .BackColor = Color.LightYellow
            .GrowStyle = System.Windows.Forms.TableLayoutPanelGrowStyle.AddRows
            .CellBorderStyle = System.Windows.Forms.TableLayoutPanelCellBorderStyle.None
            .AutoScroll = True
        End With
        TabPage6.Controls.Add(TableLayoutPanel7)

    End Sub
    ''' <summary>
    ''' Shares TabPage7 and TableLayoutPanel8 with tabphotd; unlike it, the label depends on the
    ''' opened file.
    ''' </summary>
    Private Sub tabphot()
        TabPage7 = New TabPage
        With TabPage7
            .Name = "TabPage7"
            .BackColor = Color.White
            .ForeColor = Color.Black
            .BorderStyle = BorderStyle.None
        End With
        ' Or evaluates both Dir calls even when the first matches. The label becomes 工事写真 for
        ' INDEX_C.XML or INDEX_EC.XML and 写真 for any other name, including INDEX_MC.XML and a
        ' missing file.
        If Dir(openfile) = "INDEX_C.XML" Or Dir(openfile) = "INDEX_EC.XML" Then
            TabPage7.Text = "工事写真"
        Else
            TabPage7.Text = "写真"
        End If
        TabControl1.TabPages.Add(TabPage7)

        TableLayoutPanel8 = New TableLayoutPanel
        With TableLayoutPanel8
            .RowCount = 2
            .ColumnCount = 1
            .Dock = DockStyle.Fill
            .BackColor = Color.LightYellow
            .GrowStyle = System.Windows.Forms.TableLayoutPanelGrowStyle.AddRows
            .CellBorderStyle = System.Windows.Forms.TableLayoutPanelCellBorderStyle.None
            .AutoScroll = True
        End With
        TabPage7.Controls.Add(TableLayoutPanel8)

    End Sub
    ''' <summary>
    ''' Numbering breaks the pattern here: TabPage10 holds TableLayoutPanel11, and no other routine
    ''' here assigns either field.
    ''' </summary>
    Private Sub tabragi()
        TabPage10 = New TabPage
        With TabPage10
            .Name = "TabPage10"
            .Text = "台帳"
            .BackColor = Color.White
            .ForeColor = Color.Black
            .BorderStyle = BorderStyle.None
        End With
        TabControl1.TabPages.Add(TabPage10)

        TableLayoutPanel11 = New TableLayoutPanel
        With TableLayoutPanel11
            .RowCount = 2
            .ColumnCount = 1
            .Dock = DockStyle.Fill
            .BackColor = Color.LightYellow
            .GrowStyle = System.Windows.Forms.TableLayoutPanelGrowStyle.AddRows
            .CellBorderStyle = System.Windows.Forms.TableLayoutPanelCellBorderStyle.None
            .AutoScroll = True
        End With
        TabPage10.Controls.Add(TableLayoutPanel11)

    End Sub
    ''' <summary>
    ''' Same fields and layout as tabindc; only the label differs (業務情報), so whichever of the two
    ''' runs later owns TabPage1 and TableLayoutPanel2.
    ''' </summary>
    Private Sub tabindd()
        TabPage1 = New TabPage
        With TabPage1
            .Name = "TabPage1"
            .Text = "業務情報"
            .BackColor = Color.White
            .ForeColor = Color.Black
            .BorderStyle = BorderStyle.None
        End With
        TabControl1.TabPages.Add(TabPage1)

        TableLayoutPanel2 = New TableLayoutPanel
        With TableLayoutPanel2
            .RowCount = 2
            .ColumnCount = 1
            .Dock = DockStyle.Fill
            .BackColor = Color.LightYellow
            .GrowStyle = System.Windows.Forms.TableLayoutPanelGrowStyle.AddRows
            .CellBorderStyle = System.Windows.Forms.TableLayoutPanelCellBorderStyle.None
            .AutoScroll = True
        End With
        TabPage1.Controls.Add(TableLayoutPanel2)

    End Sub
    ''' <summary>
    ''' Same fields as tabdras with the plain label 図面; xmlload calls it for DRAWING.XML.
    ''' </summary>
    Private Sub tabdra()
        TabPage2 = New TabPage
        With TabPage2
            .Name = "TabPage2"
            .Text = "図面"
            .BackColor = Color.White
            .ForeColor = Color.Black
            .BorderStyle = BorderStyle.None
        End With
        TabControl1.TabPages.Add(TabPage2)

        TableLayoutPanel3 = New TableLayoutPanel
        With TableLayoutPanel3
            .RowCount = 2
            .ColumnCount = 1
            .Dock = DockStyle.Fill
            .BackColor = Color.LightYellow
            .GrowStyle = System.Windows.Forms.TableLayoutPanelGrowStyle.AddRows
            .CellBorderStyle = System.Windows.Forms.TableLayoutPanelCellBorderStyle.None
            .AutoScroll = True
        End With
        TabPage2.Controls.Add(TableLayoutPanel3)

    End Sub
    ''' <summary>
    ''' Reuses TabPage3 and TableLayoutPanel4 from tabdraf under the label 報告書.
    ''' </summary>
    Private Sub tabrepo()
        TabPage3 = New TabPage
        With TabPage3
            .Name = "TabPage3"
            .Text = "報告書"
            .BackColor = Color.White
            .ForeColor = Color.Black
            .BorderStyle = BorderStyle.None
        End With
        TabControl1.TabPages.Add(TabPage3)

        TableLayoutPanel4 = New TableLayoutPanel
        With TableLayoutPanel4
            .RowCount = 2
            .ColumnCount = 1
            .Dock = DockStyle.Fill
            .BackColor = Color.LightYellow
            .GrowStyle = System.Windows.Forms.TableLayoutPanelGrowStyle.AddRows
            .CellBorderStyle = System.Windows.Forms.TableLayoutPanelCellBorderStyle.None
            .AutoScroll = True
        End With
        TabPage3.Controls.Add(TableLayoutPanel4)

    End Sub
    ''' <summary>
    ''' Always labels the page 写真, with no check on the opened file, while assigning the same fields
    ''' as tabphot.
    ''' </summary>
    Private Sub tabphotd()
        TabPage7 = New TabPage
        With TabPage7
            .Name = "TabPage7"
            .Text = "写真"
            .BackColor = Color.White
            .ForeColor = Color.Black
            .BorderStyle = BorderStyle.None
        End With
        TabControl1.TabPages.Add(TabPage7)

        TableLayoutPanel8 = New TableLayoutPanel
        With TableLayoutPanel8
            .RowCount = 2
            .ColumnCount = 1
            .Dock = DockStyle.Fill
            .BackColor = Color.LightYellow
            .GrowStyle = System.Windows.Forms.TableLayoutPanelGrowStyle.AddRows
            .CellBorderStyle = System.Windows.Forms.TableLayoutPanelCellBorderStyle.None
            .AutoScroll = True
        End With
        TabPage7.Controls.Add(TableLayoutPanel8)

    End Sub
    ''' <summary>
    ''' Reuses TabPage4 and TableLayoutPanel5 from tabmeet under the label 測量成果.
    ''' </summary>
    Private Sub tabsur()
        TabPage4 = New TabPage
        With TabPage4
            .Name = "TabPage4"
            .Text = "測量成果"
            .BackColor = Color.White
            .ForeColor = Color.Black
            .BorderStyle = BorderStyle.None
        End With
        TabControl1.TabPages.Add(TabPage4)

        TableLayoutPanel5 = New TableLayoutPanel
        With TableLayoutPanel5
            .RowCount = 2
            .ColumnCount = 1
            .Dock = DockStyle.Fill
            .BackColor = Color.LightYellow
            .GrowStyle = System.Windows.Forms.TableLayoutPanelGrowStyle.AddRows
            .CellBorderStyle = System.Windows.Forms.TableLayoutPanelCellBorderStyle.None
            .AutoScroll = True
        End With
        TabPage4.Controls.Add(TableLayoutPanel5)

    End Sub
    ''' <summary>
    ''' Among the routines here, only this one assigns TabPage9 and TableLayoutPanel10.
    ''' </summary>
    Private Sub tabbor()
        TabPage9 = New TabPage
        With TabPage9
            .Name = "TabPage9"
            .Text = "地質・土質"
            .BackColor = Color.White
            .ForeColor = Color.Black
            .BorderStyle = BorderStyle.None
        End With
        TabControl1.TabPages.Add(TabPage9)

        TableLayoutPanel10 = New TableLayoutPanel
        With TableLayoutPanel10
            .RowCount = 2
            .ColumnCount = 1
            .Dock = DockStyle.Fill
            .BackColor = Color.LightYellow
            .GrowStyle = System.Windows.Forms.TableLayoutPanelGrowStyle.AddRows
            .CellBorderStyle = System.Windows.Forms.TableLayoutPanelCellBorderStyle.None
            .AutoScroll = True
        End With
        TabPage9.Controls.Add(TableLayoutPanel10)

    End Sub

End Class
