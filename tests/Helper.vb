<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

Module Helper

    ' Writes hpgl.dat, one command a word, into a new temporary folder and makes that the current folder.
    Sub Folder(dat As String)
        Dim path = IO.Path.Combine(IO.Path.GetTempPath(), IO.Path.GetRandomFileName())
        IO.Directory.CreateDirectory(path)
        If dat IsNot Nothing Then IO.File.WriteAllText(IO.Path.Combine(path, "hpgl.dat"), dat.Replace(" ", vbLf))
        ChDir(path)
    End Sub

    ' Sets Module1's globals as Sub Main does, shows a Formd and waits until it has drawn.
    Function Shown(dat As String) As Formd
        Folder(dat)
        aa = CurDir()
        L61 = 1 / 15
        L71 = 1 / 15
        fs = New Form
        Dim f As New Formd
        f.Show()
        Drawn(f)
        ' Activation may draw before the box's first paint clears it: once the window has settled,
        ' Timer1's next redraw of the file is brought forward.
        If dat IsNot Nothing Then
            f.Timer1.Interval = 1
            Drawn(f)
        End If
        Return f
    End Function

    ' Waits until Timer1 has ticked and drawn, then lets the window settle.
    Sub Drawn(f As Formd)
        Dim until = Now.AddSeconds(10)
        Do While f.Timer1.Interval <> 100000 And Now < until
            Application.DoEvents()
            Threading.Thread.Sleep(20)
        Loop
        For i = 1 To 10
            Application.DoEvents()
            Threading.Thread.Sleep(30)
        Next
    End Sub

    ' Reads PictureBox1 back from the screen.
    Function OnScreen(f As Formd) As Bitmap
        Dim b As New Bitmap(f.PictureBox1.Width, f.PictureBox1.Height)
        Graphics.FromImage(b).CopyFromScreen(f.PictureBox1.PointToScreen(Point.Empty), Point.Empty, b.Size)
        Return b
    End Function

    ' The same hpgl.dat drawn on the screen and on the printed page.
    Function Both(dat As String) As Bitmap()
        Dim f = Shown(dat)
        Dim drawn = {OnScreen(f), Printed(f)}
        f.Dispose()
        Return drawn
    End Function

    ' Prints the page into an image instead of onto the printer.
    Function Printed(f As Formd, Optional print As Action = Nothing) As Bitmap
        Dim preview As New Drawing.Printing.PreviewPrintController
        f.PrintDocument1.PrintController = preview
        If print Is Nothing Then f.PrintDocument1.Print() Else print()
        Return preview.GetPreviewPageInfo().Select(Function(p) CType(p.Image, Bitmap)).FirstOrDefault()
    End Function

    ' Starts a timer that answers the next dialog with the button named; the list returned gets that dialog.
    Function Answer(button As String) As List(Of Form)
        Dim answered As New List(Of Form)
        Dim t As New Timer With {.Interval = 500}
        AddHandler t.Tick,
            Sub()
                For Each d In Application.OpenForms.Cast(Of Form)().Where(Function(x) x.Visible And Not TypeOf x Is Formd).ToList()
                    t.Stop()
                    answered.Add(d)
                    Buttons(d).First(Function(b) b.Text = button).PerformClick()
                Next
            End Sub
        t.Start()
        Return answered
    End Function

    Function Buttons(c As Control) As IEnumerable(Of Button)
        Return c.Controls.OfType(Of Button)().Concat(c.Controls.Cast(Of Control)().SelectMany(AddressOf Buttons))
    End Function
End Module
