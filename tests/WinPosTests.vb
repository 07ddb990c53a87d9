Partial Public Class YFSearchTests
    <Fact>
    Public Sub WindowPlacement()
        ' This form is saved maximized, with a fixed border and bounds 40, 50, 320, 240.
        Dim iForm As New Form With {.Name = "PosForm", .Bounds = New Rectangle(40, 50, 320, 240)}
        iForm.FormBorderStyle = FormBorderStyle.FixedSingle
        iForm.WindowState = FormWindowState.Maximized
        saveWinPos(iForm)

        Dim iForm2 As New Form With {.Name = "PosForm"}
        loadWinPos(iForm2)
        ' Loading under the same form name restores the state, the border style and the normal
        ' bounds.
        Assert.Equal(FormWindowState.Maximized, iForm2.WindowState)
        Assert.Equal(FormBorderStyle.FixedSingle, iForm2.FormBorderStyle)
        Assert.Equal(New Rectangle(40, 50, 320, 240), iForm2.Bounds)

        Dim iForm3 As New Form With {.Name = "NoSection", .Bounds = New Rectangle(5, 6, 200, 100)}
        ' A name with no saved data leaves the bounds, the Normal state and the Sizable border as
        ' they were.
        loadWinPos(iForm3)
        Assert.Equal(New Rectangle(5, 6, 200, 100), iForm3.Bounds)
        Assert.Equal(FormWindowState.Normal, iForm3.WindowState)
        Assert.Equal(FormBorderStyle.Sizable, iForm3.FormBorderStyle)
    End Sub
End Class
