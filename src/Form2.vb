'オリジナルファイルの一覧用フォーム。ファイル名をクリックすると3列目のパスのファイルを開く。
Public Class Form2

    Private Sub DataGridView1_CellContentClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridView1.CellContentClick
        ' Header clicks arrive with a RowIndex below zero. Of the data columns, only the first one
        ' reacts.
        If e.RowIndex < 0 Or e.ColumnIndex <> 0 Then Exit Sub
        ' The file to open comes from the third column (index 2) of the clicked row, not from the
        ' clicked cell.
        Dim fpath As String = DataGridView1(2, e.RowIndex).Value
        'ファイル情報のない行は何もしない
        If fpath = "" Then Exit Sub
        If System.IO.File.Exists(fpath) Then
            Try
                ' Process.Start opens the file with its associated program. Any exception while
                ' starting is turned into an information box instead of propagating.
                System.Diagnostics.Process.Start(fpath)
            Catch ex As Exception
                MsgBox("このファイルは開けません。", MsgBoxStyle.Information, "ファイルを開く")
            End Try
        Else
            MsgBox("指定されたファイルが存在しません。", MsgBoxStyle.Information, "ファイルを開く")
        End If
    End Sub
End Class
