' Shows the project's specification documents in a grid and lets the user open or right-click
' them, and handles right-clicks on the drawing list grid. tokkiload builds a title label and a
' read-only grid of the files in root\DRAWINGS\SPEC and adds both to TableLayoutPanel3. Clicking a
' link opens the file through the shell. Right-clicking a row stores its full path in the shared
' safile field and shows ContextMenuStrip1. Each handler finds the file name in a hidden cell two
' columns to the right of the clicked column, and every path is built from root, so root must be
' set before the grid is built or clicked.
Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    '図面７の情報一覧
    Private Sub zumen_CellMouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellMouseEventArgs) Handles zumen.CellMouseClick
        ' Clearing safile first means a left click, or a click outside the name column, leaves no
        ' path from an earlier click.
        safile = ""
        Dim myDG As DataGridView = CType(sender, DataGridView)
        ' The double negative is true only for the right mouse button.
        If Not (e.Button <> Windows.Forms.MouseButtons.Right) Then
            If e.RowIndex >= 0 And myDG.Columns(e.ColumnIndex).Name = "図 面 名" Then
                ' The file name is read from the cell two columns to the right of the clicked name
                ' cell.
                Dim value As String = myDG(e.ColumnIndex + 2, e.RowIndex).Value
                ' Dir returns only the file name part, so the branch depends on which index file
                ' is open and, for index files, which drawing XML drafile names. For example,
                ' openfile INDEX_C.XML with drafile DRAWINGS.XML gives root\DRAWINGS\name.
                If Dir(openfile) = "DRAWINGS.XML" Or Dir(openfile) = "DRAWING.XML" Then
                    safile = root & "\" & value
                ElseIf Dir(openfile) = "INDEX_C.XML" And Dir(drafile) = "DRAWINGS.XML" Then
                    safile = root & "\DRAWINGS\" & value
                ElseIf Dir(openfile) = "INDEX_D.XML" And Dir(drafile) = "DRAWING.XML" Then
                    safile = root & "\DRAWING\" & value
                ElseIf Dir(openfile) = "INDEX_EC.XML" And Dir(drafile) = "DRAWINGS.XML" Then
                    safile = root & "\DRAWINGS\" & value
                ElseIf Dir(openfile) = "INDEX_ED.XML" And Dir(drafile) = "DRAWING.XML" Then
                    safile = root & "\DRAWING\" & value
                ElseIf Dir(openfile) = "INDEX_MD.XML" And Dir(drafile) = "DRAWING.XML" Then
                    safile = root & "\DRAWING\" & value
                ElseIf Dir(openfile) = "INDEX_MC.XML" And Dir(drafile) = "DRAWINGS.XML" Then
                    safile = root & "\DRAWINGS\" & value
                Else : safile = ""
                End If
                ' The menu appears at the screen cursor position even when no branch matched and
                ' safile is empty.
                ContextMenuStrip1.Show(MousePosition)
            End If
        End If
    End Sub

    Private Sub tokkiload()
        ' Any failing statement below is skipped and building continues, so the grid can end up
        ' partly built or partly filled without any message.
        On Error Resume Next

        title = New Label
        title.Size = New Size(480, 50)
        title.Text = "特記仕様書"
        title.Font = New Font(15, 15)
        title.Dock = DockStyle.Fill
        title.TextAlign = ContentAlignment.MiddleCenter
        TableLayoutPanel3.Controls.Add(title)

        ' Assigning the field connects the Handles clauses below to this new grid.
        tokkih = New DataGridView
        With tokkih
            .ColumnCount = 0
            .ColumnHeadersBorderStyle = DataGridViewHeaderBorderStyle.Single
            .ColumnHeadersDefaultCellStyle.BackColor = Color.LightCyan
            .ColumnHeadersDefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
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
            ' Setting this to Nothing leaves no cell highlighted when the grid first appears.
            .CurrentCell = Nothing
            .Margin = New Padding(20, 0, 10, 10)
            .RowsDefaultCellStyle.Padding = New Padding(8, 3, 8, 3)
            .ScrollBars = ScrollBars.Vertical
        End With

        ' The order of the Columns.Add calls sets the indexes: link at 0, size at 1, hidden file
        ' name at 2, type at 3. The click handlers rely on link + 2 reaching the file name.
        Dim colc As DataGridViewLinkColumn = New DataGridViewLinkColumn
        With colc
            .Name = "特記仕様書"
            .Width = 150
            ' Each link shows its own cell value, the numbered title, not a shared column text.
            .UseColumnTextForLinkValue = False
            .DefaultCellStyle.SelectionBackColor = Color.White
            .DefaultCellStyle.SelectionForeColor = Color.Black
            .SortMode = DataGridViewColumnSortMode.NotSortable
        End With
        tokkih.Columns.Add(colc)

        Dim colc2 As DataGridViewTextBoxColumn = New DataGridViewTextBoxColumn
        With colc2
            .Name = "ファイルサイズ"
            .Width = 85
            .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            .DefaultCellStyle.SelectionBackColor = Color.White
            .DefaultCellStyle.SelectionForeColor = Color.Black
            .SortMode = DataGridViewColumnSortMode.NotSortable
        End With
        tokkih.Columns.Add(colc2)

        Dim colc3 As DataGridViewTextBoxColumn = New DataGridViewTextBoxColumn
        With colc3
            .Name = "ファイル名"
            .Visible = False
        End With
        tokkih.Columns.Add(colc3)

        Dim colc4 As DataGridViewTextBoxColumn = New DataGridViewTextBoxColumn
        With colc4
            .Name = "ファイル形式"
            .Width = 100
            .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
            .DefaultCellStyle.SelectionBackColor = Color.White
            .DefaultCellStyle.SelectionForeColor = Color.Black
            .SortMode = DataGridViewColumnSortMode.NotSortable
        End With
        tokkih.Columns.Add(colc4)

        Dim specDir As String = root & "\DRAWINGS\SPEC"
        If IO.Directory.Exists(specDir) Then
            ' The pattern matches names that begin with SPEC. The folder is listed a second time
            ' below to get the names.
            Dim filecount As Integer = IO.Directory.GetFiles(specDir, "SPEC**.*", IO.SearchOption.TopDirectoryOnly).Length
            If Not filecount = 0 Then
                Dim files() As String = IO.Directory.GetFiles(specDir, "SPEC**.*", IO.SearchOption.TopDirectoryOnly)
                For Each file As String In files
                    ' Mid is 1-based, so it takes characters 5 and 6. For SPEC01.XLS that is "01",
                    ' which gives the label 特記仕様書01.
                    Dim srtNumber As String = Mid(Dir(file), 5, 2)
                    Dim srtTokkiNumber As String = "特記仕様書" & srtNumber
                    Dim fi As New System.IO.FileInfo(file)
                    Dim lonFileSize As Long = fi.Length
                    ' Sizes use 1000, not 1024. For example, 1,234,567 bytes becomes 1234.567 and
                    ' prints as "1,235 KB". Under 500 bytes the value rounds to zero and prints
                    ' as "0 KB".
                    Dim dblFileSize As Double = lonFileSize / 1000
                    Dim strFileSize As String = Format(dblFileSize, "#,0") & " KB"
                    Dim strFileName As String = System.IO.Path.GetFileName(file)
                    Dim esyu As String
                    ' Characters 8 to 10 are the extension only when the name has exactly six
                    ' characters before the dot, as in SPEC01.XLS, which gives "XLS".
                    Dim kaikaii As String = Mid(Dir(file), 8, 3)
                    ' An unmapped extension is shown as its raw three characters.
                    Select Case kaikaii
                        Case "XLS"
                            esyu = "EXCEL"
                        Case "DOC"
                            esyu = "WORD"
                        Case "JTD"
                            esyu = "一太郎"
                        Case Else
                            esyu = kaikaii
                    End Select
                    ' The values are given in column order, so the file name goes into the hidden
                    ' third column.
                    tokkih.Rows.Add(srtTokkiNumber, strFileSize, strFileName, esyu)
                Next
            Else
                ' A single placeholder row is added. Clicking its link builds
                ' root\DRAWINGS\SPEC\-, which fails the existence check and shows the not-found
                ' message.
                tokkih.Rows.Add("-", "-", "-", "-")
            End If
        Else
            tokkih.Rows.Add("-", "-", "-", "-")
        End If
        Dim row As Integer = tokkih.RowCount
        ' Each row is 30 pixels and the header and border take 27. Height is capped at 147 =
        ' 4×30+27, so a fifth row or more scrolls vertically. Two rows give 87.
        If row > 4 Then
            tokkih.Size = New Size(350, 147)
        Else
            tokkih.Size = New Size(350, (row * 30) + 27)
        End If
        TableLayoutPanel3.Controls.Add(tokkih)
    End Sub
    Public Sub tokkih_CellPainting(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellPaintingEventArgs) Handles tokkih.CellPainting

        ' Header cells have index -1 and keep default painting.
        If e.ColumnIndex >= 0 And e.RowIndex >= 0 Then
            'セルのパーツのビットフラグを取得する
            'DataGridViewPaintParts.Backgroundを削除し、選択されていても背景が塗りつぶされない
            'ようにする
            Dim paintParts As DataGridViewPaintParts
            paintParts = e.PaintParts And Not DataGridViewPaintParts.Background

            '削除して描画する
            e.Paint(e.ClipBounds, paintParts)

            '描画が完了したことを知らせる
            e.Handled = True
        End If

    End Sub
    ''' <summary>
    ''' Opens the linked file with its associated program through the shell. The local safile hides
    ''' the form field, so this click does not change the path the context menu uses.
    ''' </summary>
    Private Sub tokkih_CellContentClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles tokkih.CellContentClick

        Dim myDG As DataGridView = CType(sender, DataGridView)
        If e.RowIndex >= 0 And myDG.Columns(e.ColumnIndex).Name = "特記仕様書" Then
            Dim value As String = myDG(e.ColumnIndex + 2, e.RowIndex).Value
            Dim safile As String = root & "\DRAWINGS\SPEC\" & value
            If IO.File.Exists(safile) Then
                Try
                    Process.Start(safile)
                Catch ex As Exception
                    MsgBox("このファイルは開けません。", MsgBoxStyle.Information, "ファイルを開く")
                End Try
            Else
                MsgBox("指定されたファイルが存在しません。", MsgBoxStyle.Information, "ファイルを開く")
            End If
        End If
        ' Focus moves to the panel after every content click, including clicks outside the link
        ' column.
        TableLayoutPanel3.Select()

    End Sub
    ''' <summary>
    ''' Right-click version of the link handler: it stores the path without checking that the file
    ''' exists.
    ''' </summary>
    Private Sub tokkih_CellMouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellMouseEventArgs) Handles tokkih.CellMouseClick

        safile = ""
        Dim myDG As DataGridView = CType(sender, DataGridView)
        If Not (e.Button <> Windows.Forms.MouseButtons.Right) Then
            If e.RowIndex >= 0 And myDG.Columns(e.ColumnIndex).Name = "特記仕様書" Then
                Dim value As String = myDG(e.ColumnIndex + 2, e.RowIndex).Value
                safile = root & "\DRAWINGS\SPEC\" & value
                ContextMenuStrip1.Show(MousePosition)
            End If
        End If

    End Sub

    ''' <summary>
    ''' Declared WithEvents so that Handles clauses can bind to a grid assigned later.
    ''' </summary>
    Private WithEvents kanzu As DataGridView

    Private WithEvents kyoutu2 As DataGridView

End Class
