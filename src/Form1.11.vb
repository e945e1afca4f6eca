' Data cells of both grids are painted here and marked Handled, so the grid's default painting is
' skipped; header cells with index -1 are left to default painting. For kyoutu2, each cell's
' border style is rewritten step by step, with later steps overriding earlier ones. kanzu cells
' are drawn without borders.
Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    Public Sub kyoutu2_CellPainting(sender As Object, e As DataGridViewCellPaintingEventArgs) Handles kyoutu2.CellPainting
        On Error Resume Next

        'セルの枠線描画
        e.AdvancedBorderStyle.Bottom = DataGridViewAdvancedCellBorderStyle.None
        If e.ColumnIndex = 0 Then
            e.AdvancedBorderStyle.Right = DataGridViewAdvancedCellBorderStyle.None 'セルの右端の枠線を表があればなしに
        End If
        ' An empty first-column cell gets its right border back, undoing the removal just above.
        If e.ColumnIndex = 0 And e.Value = "" Then
            e.AdvancedBorderStyle.Right = DataGridViewAdvancedCellBorderStyle.Single
        End If
        ' Only a non-empty first-column cell, or any cell in another column, takes the grid's top
        ' border.
        If e.ColumnIndex = 0 And e.Value = "" Then
        Else
            e.AdvancedBorderStyle.Top = kyoutu2.AdvancedCellBorderStyle.Top
        End If
        If e.ColumnIndex = 1 And (e.CellStyle.BackColor = Color.Yellow Or e.CellStyle.BackColor = Color.SeaShell) Then
            e.AdvancedBorderStyle.Right = DataGridViewAdvancedCellBorderStyle.None
        End If
        If e.ColumnIndex = 2 And (e.CellStyle.BackColor = Color.LightYellow) Then
            e.AdvancedBorderStyle.Right = DataGridViewAdvancedCellBorderStyle.None
        End If
        If e.ColumnIndex = 2 And (e.CellStyle.BackColor = Color.Yellow Or e.CellStyle.BackColor = Color.SeaShell) Then
            e.AdvancedBorderStyle.Right = DataGridViewAdvancedCellBorderStyle.Single
        End If
        ' For example, with row_k2 = 5, the row at index 4 gets the bottom border.
        If e.RowIndex = row_k2 - 1 Then e.AdvancedBorderStyle.Bottom = kyoutu2.AdvancedCellBorderStyle.Bottom

        If e.ColumnIndex >= 0 And e.RowIndex >= 0 Then
            ' All parts are kept, so e.Paint draws the cell together with the adjusted
            ' border.
            Dim parts As DataGridViewPaintParts = e.PaintParts
            'セルを描画する
            e.Paint(e.ClipBounds, parts)
            '描画が完了したことを知らせる
            e.Handled = True
        End If
    End Sub

    Public Sub kanzu_CellPainting(sender As Object, e As DataGridViewCellPaintingEventArgs) Handles kanzu.CellPainting
        If e.ColumnIndex >= 0 And e.RowIndex >= 0 Then
            ' Masking out Border keeps the background, content and other paint parts.
            Dim parts As DataGridViewPaintParts = e.PaintParts And (Not DataGridViewPaintParts.Border)
            'セルを描画する
            e.Paint(e.ClipBounds, parts)
            '描画が完了したことを知らせる
            e.Handled = True
        End If
    End Sub
End Class
