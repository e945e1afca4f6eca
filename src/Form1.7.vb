' Custom-paints the cells of the kyoutu and zumen grids so that a selected cell keeps its normal
' background instead of the selection highlight. The kyoutu handler also rewrites each cell's
' borders before painting, so that rows and highlighted column spans read as joined blocks.
Option Explicit On

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    Public Sub kyoutu_CellPainting(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellPaintingEventArgs) Handles kyoutu.CellPainting

        On Error Resume Next

        ' Dropping every bottom border leaves row separation to top borders, so hiding a top
        ' border visually joins a cell to the one above.
        e.AdvancedBorderStyle.Bottom = DataGridViewAdvancedCellBorderStyle.None
        If e.ColumnIndex = 0 Then
            e.AdvancedBorderStyle.Right = DataGridViewAdvancedCellBorderStyle.None
        End If
        ' An empty first-column cell keeps a right border, and its top border is left as the grid
        ' passed it, so it looks like part of the group above.
        If e.ColumnIndex = 0 And e.Value = "" Then
            e.AdvancedBorderStyle.Right = DataGridViewAdvancedCellBorderStyle.Single
        End If
        If e.ColumnIndex = 0 And e.Value = "" Then
        Else
            e.AdvancedBorderStyle.Top = kyoutu.AdvancedCellBorderStyle.Top
        End If
        ' Yellow or SeaShell rows span columns 1 and 2, with the span closed on column 2's right;
        ' LightYellow in column 2 opens its right side.
        If e.ColumnIndex = 1 And (e.CellStyle.BackColor = Color.Yellow Or e.CellStyle.BackColor = Color.SeaShell) Then
            e.AdvancedBorderStyle.Right = DataGridViewAdvancedCellBorderStyle.None
        End If
        If e.ColumnIndex = 2 And e.CellStyle.BackColor = Color.LightYellow Then
            e.AdvancedBorderStyle.Right = DataGridViewAdvancedCellBorderStyle.None
        End If
        If e.ColumnIndex = 2 And (e.CellStyle.BackColor = Color.Yellow Or e.CellStyle.BackColor = Color.SeaShell) Then
            e.AdvancedBorderStyle.Right = DataGridViewAdvancedCellBorderStyle.Single
        End If


        ' The row before row_k (for example index 4 when row_k is 5) gets its bottom border back,
        ' closing the table.
        If e.RowIndex = row_k - 1 Then
            e.AdvancedBorderStyle.Bottom = kyoutu.AdvancedCellBorderStyle.Bottom
        End If


        ' Header cells have index -1, so they skip this and are painted by the grid's default
        ' painting.
        If e.ColumnIndex >= 0 And e.RowIndex >= 0 Then
            'Select regions.
            Dim paintParts As DataGridViewPaintParts = (e.PaintParts And Not DataGridViewPaintParts.SelectionBackground)

            ''Paint the cell.
            e.Paint(e.ClipBounds, paintParts)

            ''Set the handled property to True so the system doesn't repaint the cell.
            e.Handled = True
        End If

    End Sub

    ''' <summary>
    ''' Header cells are left to the default painting here too.
    ''' </summary>
    Public Sub zumen_CellPainting(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellPaintingEventArgs) Handles zumen.CellPainting

        If e.ColumnIndex >= 0 And e.RowIndex >= 0 Then
            'Select regions.
            Dim paintParts As DataGridViewPaintParts = (e.PaintParts And Not DataGridViewPaintParts.SelectionBackground)

            ''Paint the cell.
            e.Paint(e.ClipBounds, paintParts)

            ''Set the handled property to True so the system doesn't repaint the cell.
            e.Handled = True
        End If

    End Sub


End Class
