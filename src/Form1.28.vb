' Paints the survey grid's cell borders so rows read as grouped blocks: bottom lines are dropped
' except on the row before row_c1, top and right lines depend on column 0's text and the cell's
' back color, and the focus frame is never drawn on data cells.
Imports System.Text.RegularExpressions 'Regex 正規表現に使用
Imports System.Windows.Forms.VisualStyles.VisualStyleElement.ListView
Imports System.Media
Imports System.Text
Imports System.Data.OleDb
Imports System.Data.SqlClient


Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    Public Sub survey_CellPainting(sender As Object, e As System.Windows.Forms.DataGridViewCellPaintingEventArgs) Handles survey.CellPainting
        ' An error in any comparison skips only that statement, leaving the border as already set.
        On Error Resume Next
        e.AdvancedBorderStyle.Bottom = DataGridViewAdvancedCellBorderStyle.None
        If e.ColumnIndex = 0 Then
            e.AdvancedBorderStyle.Right = DataGridViewAdvancedCellBorderStyle.None
        End If
        ' A blank column 0 cell gets its right line back, overriding the removal above.
        If e.ColumnIndex = 0 And e.Value = "" Then
            e.AdvancedBorderStyle.Right = DataGridViewAdvancedCellBorderStyle.Single
        End If
        ' Blank column 0 cells get no top line, so they continue the block above.
        If e.ColumnIndex = 0 And e.Value = "" Then
        Else

            e.AdvancedBorderStyle.Top = survey.AdvancedCellBorderStyle.Top
        End If
        ' For Yellow or SeaShell cells, column 1 drops its right line while column 2 keeps one.
        If e.ColumnIndex = 1 And (e.CellStyle.BackColor = Color.Yellow Or e.CellStyle.BackColor = Color.SeaShell) Then
            e.AdvancedBorderStyle.Right = DataGridViewAdvancedCellBorderStyle.None
        End If
        If e.ColumnIndex = 2 And (e.CellStyle.BackColor = Color.LightYellow) Then
            e.AdvancedBorderStyle.Right = DataGridViewAdvancedCellBorderStyle.None
        End If
        If e.ColumnIndex = 2 And (e.CellStyle.BackColor = Color.Yellow Or e.CellStyle.BackColor = Color.SeaShell) Then
            e.AdvancedBorderStyle.Right = DataGridViewAdvancedCellBorderStyle.Single
        End If

        ' With row_c1 = 10, only row index 9 gets a bottom line.
        If e.RowIndex = row_c1 - 1 Then
            e.AdvancedBorderStyle.Bottom = survey.AdvancedCellBorderStyle.Bottom
        End If
        ' Header cells (index -1) fall through to default painting.
        If e.ColumnIndex >= 0 And e.RowIndex >= 0 Then
            'ペイントパーツの構成要素からフォーカス枠を除外する
            Dim paintParts As DataGridViewPaintParts = e.PaintParts And Not DataGridViewPaintParts.Focus

            'セルの描画を行う
            e.Paint(e.ClipBounds, paintParts)

            '描画が完了したことを知らせる
            e.Handled = True
        End If
    End Sub

End Class
