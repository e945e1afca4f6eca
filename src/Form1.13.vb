' Handles a right-click on the drawing-name column of the kanzu grid by building the full path of
' that row's drawing file and opening a context menu at the pointer. The path goes into the
' form-level safile. It is built from root and the row's file name, with a DRAWINGF subfolder
' added unless the opened file is itself DRAWINGF.XML.
Imports System.Xml
Imports System.IO

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' WithEvents lets methods elsewhere in Form1 attach to these controls through Handles clauses.
    ''' </summary>
    Private WithEvents kubun1 As System.Windows.Forms.RadioButton
    Private WithEvents kubun2 As System.Windows.Forms.RadioButton
    Private WithEvents kubun3 As System.Windows.Forms.RadioButton
    Private WithEvents kubun4 As System.Windows.Forms.RadioButton
    Private WithEvents kubun5 As System.Windows.Forms.RadioButton
    Private WithEvents kubun6 As System.Windows.Forms.RadioButton
    Private WithEvents kubun7 As System.Windows.Forms.RadioButton
    Private WithEvents kubun8 As System.Windows.Forms.RadioButton
    Private WithEvents kubun9 As System.Windows.Forms.RadioButton
    Private WithEvents kubun10 As System.Windows.Forms.RadioButton
    Private WithEvents syurui1 As System.Windows.Forms.RadioButton
    Private WithEvents syurui2 As System.Windows.Forms.RadioButton
    Private WithEvents syurui3 As System.Windows.Forms.RadioButton
    Private WithEvents syurui4 As System.Windows.Forms.RadioButton
    Private WithEvents syurui5 As System.Windows.Forms.RadioButton
    Private WithEvents syurui6 As System.Windows.Forms.RadioButton
    Private WithEvents syurui7 As System.Windows.Forms.RadioButton
    Private WithEvents syurui8 As System.Windows.Forms.RadioButton
    Private WithEvents syurui9 As System.Windows.Forms.RadioButton
    Private WithEvents syurui10 As System.Windows.Forms.RadioButton
    Private WithEvents meet As System.Windows.Forms.DataGridView
    Private WithEvents choh1 As System.Windows.Forms.RadioButton
    Private WithEvents choh2 As System.Windows.Forms.RadioButton
    Private WithEvents choh3 As System.Windows.Forms.RadioButton
    Private WithEvents choh4 As System.Windows.Forms.RadioButton
    Private WithEvents choh5 As System.Windows.Forms.RadioButton
    Private WithEvents choh6 As System.Windows.Forms.RadioButton
    Private WithEvents choh7 As System.Windows.Forms.ComboBox

#Region "XMLファイル検索してデータグリッドビュー表示、関連図面選択時の処理"

#Region "関連図面クリックしたとき(menu表示)"

    Private Sub kanzu_CellMouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellMouseEventArgs) Handles kanzu.CellMouseClick

        Dim dgv As DataGridView = CType(sender, DataGridView)

        If e.Button = Windows.Forms.MouseButtons.Right Then

            ' Negative indices mean a header cell was clicked, so only real data cells in the
            ' drawing-name column get through.
            If (e.RowIndex >= 0) AndAlso e.ColumnIndex >= 0 AndAlso _
             dgv.Columns(e.ColumnIndex).Name = "図 面 名" Then '右クリックされたら

                ' The file name sits two columns to the right of the clicked name cell, so the
                ' grid's column order must keep that offset.
                Dim drawingfile As String = dgv.Item(e.ColumnIndex + 2, e.RowIndex).Value

                ' Dir returns the bare file name only when openfile exists, so any other name or a
                ' missing file selects the subfolder path; e.g. root C:\d and A1.dwg give
                ' C:\d\DRAWINGF\A1.dwg.
                If Dir(openfile) = "DRAWINGF.XML" Then
                    safile = root + "\" + drawingfile 'path
                Else
                    safile = root + "\" + "DRAWINGF" + "\" + drawingfile 'path
                End If

                ' safile is set before the menu opens, so it holds the clicked row's path while
                ' the menu is shown.
                ContextMenuStrip1.Show(MousePosition) '表示
            End If
        End If

    End Sub


#End Region


#End Region



End Class
