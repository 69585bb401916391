''' <summary>
''' Checks how Formd turns hpgl.dat into pictures: each test writes the file and opens the form
''' through Shown, then reads pixels from the screen with OnScreen or from a preview page with
''' Printed, while Both yields both images for one file so checks cover display and print. Answer's
''' timer must start before the step that opens a dialog, and its list gets the dialog it clicked.
''' Shown makes a new temporary folder current and sets aa from it, so a test can rewrite hpgl.dat
''' there between prints. Tests run one at a time because they share Module1's globals and the
''' current folder.
''' </summary>
Public Class FormdTest

    ' SC0,1000,0,800 maps x onto 0..648 and y onto 400..0: a red line at y = 400 lands at y = 200.
    Const RedLine = "SC0,1000,0,800; SP12,4; SP3; PU100,400; PD900,400;"
    Const Red = &HFFFF0000, White = &HFFFFFFFF

    <Fact>
    Public Sub DisplayDrawsHpglDat()
        Dim f = Shown(RedLine)
        Dim b = OnScreen(f)
        f.Dispose()
        Assert.Equal(Red, b.GetPixel(324, 200).ToArgb())
        Assert.Equal(White, b.GetPixel(324, 100).ToArgb())
    End Sub

    <Fact>
    Public Sub MissingFileShowsMessageAndCloses()
        Dim box = Answer("OK")
        Dim f = Shown(Nothing)
        Assert.True(f.IsDisposed)
        Dim text = box.Single().GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
        Assert.Equal("HPGL.DATが存在しないか使用中です。", text.GetValue(box(0)))
    End Sub

    <Fact>
    Public Sub PrintSetupPrintsUnlessCancelled()
        PrintsUnlessCancelled(Function(f) f.MenuItem2)
    End Sub

    <Fact>
    Public Sub PrintPrintsUnlessCancelled()
        PrintsUnlessCancelled(Function(f) f.MenuItem3)
    End Sub

    Private Sub PrintsUnlessCancelled(item As Func(Of Formd, MenuItem))
        For Each button In {"OK", "Cancel"}
            Dim f = Shown(RedLine)
            Answer(button)
            Dim page = Printed(f, AddressOf item(f).PerformClick)
            f.Dispose()
            If button = "OK" Then Assert.Equal(Red, page.GetPixel(324, 200).ToArgb()) Else Assert.Null(page)
        Next
    End Sub

    ' A malformed line raises out of Print, and hpgl.dat is closed all the same: the next print draws it.
    <Fact>
    Public Sub MalformedLineRaisesOutOfPrintAndClosesTheFile()
        Dim f = Shown(RedLine)
        IO.File.WriteAllText(IO.Path.Combine(aa, "hpgl.dat"), "PU100,400")
        Assert.ThrowsAny(Of ArgumentException)(Function() Printed(f))
        IO.File.WriteAllText(IO.Path.Combine(aa, "hpgl.dat"), RedLine.Replace(" ", vbLf))
        Dim page = Printed(f)
        f.Dispose()
        Assert.Equal(Red, page.GetPixel(324, 200).ToArgb())
    End Sub

    ' SC100,1100,200,1000 maps x to (x - 100) * 0.648 and y to (1000 - y) * 0.5: the line from 600,900 to
    ' 900,900 runs from 324,50 to 518,50.
    <Fact>
    Public Sub ScMovesXminLeftAndYmaxToTop()
        For Each b In Both("SC100,1100,200,1000; SP12,4; SP3; PU600,900; PD900,900;")
            Assert.Equal(Red, b.GetPixel(330, 50).ToArgb())
            Assert.Equal(White, b.GetPixel(315, 50).ToArgb())
        Next
    End Sub

    ' Each SP12,n draws a line 7 wide at y = 10, 30, ...; then SP1 draws the last one 1 wide.
    <Fact>
    Public Sub SpSetsColourOrWidth()
        Dim table = {{1, &HFF}, {2, &HFF00}, {3, &HFFFF}, {4, &HFF0000}, {5, &HFF00FF}, {6, &HFFFF00},
                     {16, &HFF8000}, {20, &H808080}, {8, &HE0E0E0}, {14, &HFFFFC0}, {21, &HE0E0E0}, {9, 0}}
        Dim dat = "SC0,1000,0,800; SP7;"
        For i = 0 To table.GetUpperBound(0)
            dat &= $" SP12,{table(i, 0)}; PU100,{780 - 40 * i}; PD900,{780 - 40 * i};"
        Next
        For Each b In Both(dat & " SP1; PU100,200; PD900,200;")
            For i = 0 To table.GetUpperBound(0)
                Assert.Equal(table(i, 1), b.GetPixel(324, 10 + 20 * i).ToArgb() And &HFFFFFF)
                Assert.Equal(table(i, 1), b.GetPixel(324, 12 + 20 * i).ToArgb() And &HFFFFFF)
            Next
            Assert.Equal(White, b.GetPixel(324, 302).ToArgb())
        Next
    End Sub

    <Fact>
    Public Sub Sp0AndNrEndTheDrawing()
        For Each ending In {"SP0;", "NR;"}
            For Each b In Both(RedLine & " " & ending & " PU100,200; PD900,200;")
                Assert.Equal(Red, b.GetPixel(324, 200).ToArgb())
                Assert.Equal(White, b.GetPixel(324, 300).ToArgb())
            Next
        Next
    End Sub
End Class
