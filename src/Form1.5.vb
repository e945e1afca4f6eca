' Part of the form that redraws cell borders in the hyoukouji grid so that adjacent cells appear
' merged, and that declares three further grids whose events the form can handle.
Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    Public Sub hyoukouji_CellPainting(sender As Object, e As DataGridViewCellPaintingEventArgs) Handles hyoukouji.CellPainting
        On Error Resume Next
        ' Every cell first loses its bottom border, so the rows run together; only the row at
        ' index row_c - 1 gets the grid's bottom border back further down.
        e.AdvancedBorderStyle.Bottom = DataGridViewAdvancedCellBorderStyle.None

        If e.ColumnIndex = 0 Then e.AdvancedBorderStyle.Right = DataGridViewAdvancedCellBorderStyle.None

        ' This runs after the previous line, so an empty column 0 cell keeps a single right
        ' border.
        If e.ColumnIndex = 0 And e.Value = "" Then e.AdvancedBorderStyle.Right = DataGridViewAdvancedCellBorderStyle.Single

        ' An empty column 0 cell keeps the top border the event supplied; every other cell takes
        ' the grid's top style.
        If e.ColumnIndex = 0 And e.Value = "" Then
        Else
            e.AdvancedBorderStyle.Top = hyoukouji.AdvancedCellBorderStyle.Top
        End If

        If e.ColumnIndex = 1 And (e.CellStyle.BackColor = Color.Yellow Or e.CellStyle.BackColor = Color.SeaShell) Then e.AdvancedBorderStyle.Right = DataGridViewAdvancedCellBorderStyle.None

        If e.ColumnIndex = 2 And e.CellStyle.BackColor = Color.LightYellow Then e.AdvancedBorderStyle.Right = DataGridViewAdvancedCellBorderStyle.None

        If e.ColumnIndex = 2 And (e.CellStyle.BackColor = Color.Yellow Or e.CellStyle.BackColor = Color.SeaShell) Then e.AdvancedBorderStyle.Right = DataGridViewAdvancedCellBorderStyle.Single

        If (e.RowIndex = row_c - 1) Then e.AdvancedBorderStyle.Bottom = hyoukouji.AdvancedCellBorderStyle.Bottom

        ' Header cells, which have a negative index, are left to default painting.
        If e.ColumnIndex >= 0 And e.RowIndex >= 0 Then
            '//背景を含めて描画する
            Dim paintParts As DataGridViewPaintParts =
                e.PaintParts
            e.Paint(e.ClipBounds, paintParts)
            '//描画が完了したことを知らせる
            e.Handled = True
        End If
    End Sub

    Private WithEvents zumen As DataGridView
    Private WithEvents kyoutu As DataGridView
    Private WithEvents tokkih As DataGridView
End Class
