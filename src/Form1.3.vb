' Builds a tab page at runtime on TabControl1, each holding a one-column, two-row yellow
' TableLayoutPanel that fills the page. The two builders differ only in the tab caption. Both
' store their new page and panel in the same TabPage8 and TableLayoutPanel9 fields, so those
' fields reference whichever ran last while any earlier page stays in TabControl1. TabControl1
' must exist before either is called.
Partial Class Form1
    Inherits System.Windows.Forms.Form

    Private Sub tabfaci()

        Me.TabPage8 = New System.Windows.Forms.TabPage
        With Me.TabPage8
            .Name = "TabPage8"
            .Text = "設備図書"
            .BackColor = System.Drawing.Color.White
            .ForeColor = System.Drawing.Color.Black
            .BorderStyle = System.Windows.Forms.BorderStyle.None
        End With
        Me.TabControl1.TabPages.Add(Me.TabPage8)

        Me.TableLayoutPanel9 = New System.Windows.Forms.TableLayoutPanel
        With Me.TableLayoutPanel9
            .RowCount = 2
            .ColumnCount = 1
            .Dock = System.Windows.Forms.DockStyle.Fill
            .BackColor = System.Drawing.Color.LightYellow
            ' Controls added beyond the two initial cells create new rows rather than columns, and
            ' AutoScroll lets the page scroll once they overflow.
            .GrowStyle = System.Windows.Forms.TableLayoutPanelGrowStyle.AddRows
            .CellBorderStyle = System.Windows.Forms.TableLayoutPanelCellBorderStyle.None
            .AutoScroll = True
        End With
        Me.TabPage8.Controls.Add(Me.TableLayoutPanel9)

    End Sub

    Private Sub tabbook()

        Me.TabPage8 = New System.Windows.Forms.TabPage
        With Me.TabPage8
            .Name = "TabPage8"
            .Text = "完成図書"
            .BackColor = System.Drawing.Color.White
            .ForeColor = System.Drawing.Color.Black
            .BorderStyle = System.Windows.Forms.BorderStyle.None
        End With
        Me.TabControl1.TabPages.Add(Me.TabPage8)

        '完成図書
        Me.TableLayoutPanel9 = New System.Windows.Forms.TableLayoutPanel
        With Me.TableLayoutPanel9
            .RowCount = 2
            .ColumnCount = 1
            .Dock = System.Windows.Forms.DockStyle.Fill
            .BackColor = System.Drawing.Color.LightYellow
            .GrowStyle = System.Windows.Forms.TableLayoutPanelGrowStyle.AddRows
            .CellBorderStyle = System.Windows.Forms.TableLayoutPanelCellBorderStyle.None
            .AutoScroll = True
        End With
        Me.TabPage8.Controls.Add(Me.TableLayoutPanel9)

    End Sub

    ''' <summary>
    ''' WithEvents lets Handles clauses bind to whatever grid is later assigned here; nothing in
    ''' this file assigns it.
    ''' </summary>
    Private WithEvents hyoukouji As System.Windows.Forms.DataGridView
End Class
