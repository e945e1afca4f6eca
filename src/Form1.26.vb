' Responds to a right-click on the report grid's 報告書名 column by building a report file path into
' safile and showing ContextMenuStrip1 at the cursor; it also declares the survey grid and the
' skubun radio buttons.
Imports System.Xml
Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    Private Sub report_CellMouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellMouseEventArgs) Handles report.CellMouseClick
        ' Cleared on every click, so a left click or a click outside the column leaves safile
        ' empty.
        safile = ""
        Dim view As DataGridView = CType(sender, DataGridView)
        If e.Button = System.Windows.Forms.MouseButtons.Right Then
            If (e.RowIndex >= 0) AndAlso e.ColumnIndex >= 0 AndAlso view.Columns(e.ColumnIndex).Name = "報告書名" Then
                ' The name comes from two columns right of the clicked cell.
                Dim reportName As String = CStr(view.Item(e.ColumnIndex + 2, e.RowIndex).Value)
                ' If the opened file is REPORT.XML, a report named a.doc resolves to root\a.doc;
                ' otherwise it resolves to root\REPORT\a.doc.
                If Dir(openfile) = "REPORT.XML" Then
                    safile = root & "\" & reportName
                Else
                    safile = root & "\REPORT\" & reportName
                End If
                ContextMenuStrip1.Show(Control.MousePosition)
            End If
        End If
    End Sub


    Private WithEvents survey As System.Windows.Forms.DataGridView
    Private WithEvents skubun1 As System.Windows.Forms.RadioButton
    Private WithEvents skubun2 As System.Windows.Forms.RadioButton
    Private WithEvents skubun3 As System.Windows.Forms.RadioButton
    Private WithEvents skubun4 As System.Windows.Forms.RadioButton
    Private WithEvents skubun5 As System.Windows.Forms.RadioButton
    Private WithEvents skubun6 As System.Windows.Forms.RadioButton
    Private WithEvents skubun7 As System.Windows.Forms.RadioButton
    Private WithEvents skubun9 As System.Windows.Forms.RadioButton
    Private WithEvents skubun8 As System.Windows.Forms.RadioButton


End Class
