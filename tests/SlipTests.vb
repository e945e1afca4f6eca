Imports System.Drawing

'各ページの取りこぼし(issue 7)
Public Class SlipTests
    <Fact>
    Public Sub RegisterOpenedAlonePaints()
        Dim f = OpenDeliverable("slips/reg/REGISTER.XML")
        Dim g = Grid(f, "ragister")
        Assert.Equal("道路台帳平面図", g(1, 0).Value)
        Assert.True(InkIn(g, 1, 0) > 0)
        f.Close()
    End Sub

    <Fact>
    Public Sub EmptyListsLeaveTheLayoutRunning()
        For Each name In {"PLAN", "OTHRS", "REGISTER", "DRAWINGF", "FACILITY"}
            Dim f = OpenDeliverable("slips/empty/" & name & ".XML")
            Dim page = CType(Field(f, "Panel2"), Control)
            Dim w As Integer = page.Width
            f.Width += 40
            Application.DoEvents()
            Assert.True(w + 40 = page.Width, name & ".XML: 広げてもページの幅が " & page.Width)
            f.Close()
        Next
    End Sub
End Class
