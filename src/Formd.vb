''' <summary>
''' Draws plotter commands read from hpgl.dat in folder aa, either onto PictureBox1 or onto a
''' printed page, using two copies of the same line parser. When the form is activated, Timer1
''' starts; its first tick calls DrawHpgl soon afterwards, and later ticks redraw every 100 seconds.
''' The print menu items pass PrintDocument1 through a dialog, which raises PrintPage. Each line is
''' split into a two-letter command in Module1.a and up to two argument strings. Pen position,
''' colour, label size and angle are locals for one pass. The scale in hirix and hiriy is set by SC
''' and used by every later command, so SC must come before any PU or PD.
''' </summary>
Public Class Formd


    ''' <summary>
    ''' Opens hpgl.dat and draws each recognised command on a Graphics taken from PictureBox1. It
    ''' stops at end of file, at NR or at SP0, and each exit path closes file number 1 and disposes
    ''' the Graphics, pen, brush and font.
    ''' </summary>
    Private Sub DrawHpgl()
        Dim lineText As String
        Dim firstArg As String
        Dim secondArg As String
        Dim penX As Single
        Dim penY As Single
        Dim toX As Single
        Dim toY As Single
        Dim yMin As Single
        Dim yMax As Single
        Dim xMax As Single
        Dim xMin As Single
        Dim radius As Single
        Dim red As Integer
        Dim green As Integer
        Dim blue As Integer
        Dim commaPos As Integer
        Dim semicolonPos As Integer
        Dim etxPos As Integer
        Dim labelShift As Single
        Dim kaku As Single

        ' The pen and brush start black and blue, and SP12 recolours both together, so after the
        ' first such command lines and label text share one colour.
        Dim linePen = New Pen(Color.Black)
        Dim textBrush = New SolidBrush(Color.Blue)
        Dim labelFont = New Font("ＭＳ 明朝", 9)

        ' The control does not keep drawing done through CreateGraphics, so the picture lasts only
        ' until the box repaints, and Timer1 calls this method again to restore it.
        g = PictureBox1.CreateGraphics()

        ' Clearing first lets each timer redraw start from a blank white box instead of drawing
        ' over the previous pass.
        g.Clear(Color.White)

        ' Any error, including a malformed line, jumps to FileError and shows the missing-file
        ' message.
        On Error GoTo FileError
        FileOpen(1, aa + "\hpgl.dat", OpenMode.Input)

        Do Until EOF(1)
            lineText = LineInput(1)
            ' The positions are 1-based and are 0 when the character is absent; for "PU100,200;"
            ' commaPos is 6 and semicolonPos is 10.
            commaPos = InStr(lineText, ",")
            semicolonPos = InStr(lineText, ";")
            etxPos = InStr(lineText, Chr(3))
            Module1.a = Mid(lineText, 1, 2)


            ' A line with no comma has one argument, ending at ";" or, failing that, at the Chr(3)
            ' character. With a comma, the first argument runs to that comma, and everything up to
            ' the semicolon goes into secondArg, any further commas included. For "PU100,200;"
            ' this gives "100" and "200".
            If commaPos = 0 Then
                If semicolonPos = 0 Then
                    firstArg = Mid(lineText, 3, etxPos - 3)
                Else
                    firstArg = Mid(lineText, 3, semicolonPos - 3)
                End If
            Else
                firstArg = Mid(lineText, 3, commaPos - 3)
                secondArg = Mid(lineText, commaPos + 1, semicolonPos - commaPos - 1)
            End If

            Select Case Module1.a
                Case "SC"
                    ' SC carries four values, so secondArg holds the last three joined by commas,
                    ' and j1 and j2 are the two comma positions inside it. For "SC0,1000,0,500;"
                    ' secondArg is "1000,0,500", j1 is 5 and j2 is 7, giving xMax 1000, yMin 0 and
                    ' yMax 500.
                    j1 = InStr(secondArg, ",")
                    j2 = InStr(j1 + 1, secondArg, ",")
                    xMin = Val(firstArg)
                    xMax = Val(Mid(secondArg, 1, j1 - 1))
                    yMin = Val(Mid(secondArg, j1 + 1, j2 - j1 - 1))
                    yMax = Val(Mid(secondArg, j2 + 1, Len(secondArg) - j2))

                    ' The plot range is stretched to 648 by 400 units; with the example above,
                    ' hirix is 648/1000 = 0.648 and hiriy is 400/500 = 0.8.
                    hirix = 648 / (xMax - xMin)
                    hiriy = 400 / (yMax - yMin)

                    ' The translation moves x = xMin to 0, so with hirix 0.648 an x of 1000 lands
                    ' at 648. It stays on g for the rest of the pass, and rotated labels undo only
                    ' their own transforms.
                    g.TranslateTransform(-xMin * hirix, -yMin * hiriy)

                Case "SP"
                    ' SP0 ends the whole drawing instead of selecting a pen, jumping straight to
                    ' the cleanup at Done.
                    If firstArg = "0" Then GoTo Done
                    ' The components are reset first, so a secondArg value not listed below, such
                    ' as "SP12,9;", gives black.
                    red = 0
                    green = 0
                    blue = 0
                    If firstArg = "12" Then
                        If Val(secondArg) = 1 Then
                            blue = 255
                        ElseIf Val(secondArg) = 2 Then
                            green = 255
                        ElseIf Val(secondArg) = 3 Then
                            green = 255
                            blue = 255
                        ElseIf Val(secondArg) = 4 Then
                            red = 255
                        ElseIf Val(secondArg) = 5 Then
                            red = 255
                            blue = 255
                        ElseIf Val(secondArg) = 6 Then
                            red = 255
                            green = 255
                        ElseIf Val(secondArg) = 7 Then
                            red = 255
                            green = 255
                            blue = 255
                        ElseIf Val(secondArg) = 16 Then
                            red = 255
                            green = 128
                        ElseIf Val(secondArg) = 20 Then
                            red = 128
                            green = 128
                            blue = 128
                        ElseIf Val(secondArg) = 8 Then
                            red = 224
                            green = 224
                            blue = 224
                        ElseIf Val(secondArg) = 14 Then
                            red = 255
                            green = 255
                            blue = 192
                        ElseIf Val(secondArg) = 21 Then
                            red = 224
                            green = 224
                            blue = 224
                        End If
                        ' RGB puts red in the low byte and FromOle reads it back the same way, so
                        ' "SP12,4;" gives pure red for both lines and text.
                        linePen.Color = ColorTranslator.FromOle(RGB(red, green, blue))
                        textBrush.Color = ColorTranslator.FromOle(RGB(red, green, blue))
                    Else
                        ' Any SP other than 0 or 12 sets the line width instead of a colour; for
                        ' example, "SP3;" gives a pen 3 units wide, and text is unchanged.
                        linePen.Width = Val(firstArg)
                    End If

                ' LT lines are accepted and have no effect.
                Case "LT"
                Case "PU"
                    ' PU only moves the pen and draws nothing. The position is stored already
                    ' scaled, so PD, CI and LB can use it directly.
                    penX = Val(firstArg) * hirix
                    ' Flips y so that ymax is at the top. With the SC translation, y = ymax lands
                    ' at 0 and y = ymin lands at (yMax - yMin) * hiriy = 400.
                    penY = (yMax + yMin - Val(secondArg)) * hiriy
                Case "PD"
                    toX = Val(firstArg) * hirix
                    toY = (yMax + yMin - Val(secondArg)) * hiriy
                    ' Each PD draws from the current pen position and then makes its end point the
                    ' new position, so a run of PD lines forms one connected path.
                    g.DrawLine(linePen, penX, penY, toX, toY)
                    penX = toX
                    penY = toY
                Case "CI"
                    ' The radius is used as given, without being multiplied by hirix.
                    radius = Val(firstArg)
                    ' The circle is centred on the pen position, and DrawEllipse takes a bounding
                    ' box, hence the offset by radius and the 2 * radius size.
                    g.DrawEllipse(linePen, penX - radius, penY - radius, 2 * radius, 2 * radius)
                Case "SI"
                    ' Each unit of size becomes an offset of 20: "SI0.5;" gives 10, so LB then
                    ' draws unrotated text 5 to the left of and 10 above the pen.
                    labelShift = Val(firstArg) * 40 * 0.5
                Case "DI"
                    ' Only these two exact pairs change the angle; any other DI arguments leave
                    ' kaku as it was.
                    If firstArg = "1" And secondArg = "0" Then
                        kaku = 0
                    ElseIf firstArg = "0" And secondArg = "1" Then
                        kaku = 90
                    End If
                Case "LB"
                    ' Only unrotated labels use labelShift; rotated ones are anchored at the pen
                    ' position itself.
                    If kaku = 0 Then
                        g.DrawString(firstArg, labelFont, textBrush, penX - labelShift / 2, penY - labelShift)
                    Else
                        ' Moving the origin to the pen and rotating by -kaku turns the text
                        ' counter-clockwise on screen, since y grows downward. The inverse steps,
                        ' applied in reverse order, restore the SC translation for the lines that
                        ' follow.
                        g.TranslateTransform(penX, penY)
                        g.RotateTransform(-kaku)
                        g.DrawString(firstArg, labelFont, textBrush, 0, 0)
                        g.RotateTransform(kaku)
                        g.TranslateTransform(-penX, -penY)

                        ' Resetting kaku makes a DI rotation apply to one label only; the next
                        ' label is horizontal unless DI is given again.
                        kaku = 0
                    End If
                Case "NR"
                    ' NR ends the pass, and control falls through to Done for the same cleanup as
                    ' at end of file.
                    Exit Do
            End Select
            ' Clearing both arguments stops a later line without a comma from reusing this line's
            ' secondArg.
            firstArg = ""
            secondArg = ""
        Loop
Done:
        FileClose(1)
        g.Dispose()
        linePen.Dispose()
        textBrush.Dispose()
        labelFont.Dispose()
        Exit Sub

FileError:

        ' The error path repeats the cleanup and, after the message, disposes this form, so a
        ' failed draw does not leave it open.
        FileClose(1)
        g.Dispose()
        linePen.Dispose()
        textBrush.Dispose()
        labelFont.Dispose()
        MsgBox("HPGL.DATが存在しないか使用中です。")
        MyBase.Dispose()

    End Sub

    Private Sub Formd_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Top = 0
        Me.Left = 0
        ' The form is pinned to the top-left corner and sized from 12000 by 9000, scaled by L61
        ' and L71.
        Me.Width = 12000 * L61
        Me.Height = 9000 * L71
        Me.Text = "結果表示"
    End Sub
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click

        ' Shows fs and then disposes this form, so this Formd instance cannot be shown again.
        Call fs.Show()
        MyBase.Dispose()

    End Sub

    Private Sub Formd_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Activated
        ' A 1 ms interval makes the first draw run right after activation, outside the Activated
        ' handler. Each reactivation restarts it, so the picture is redrawn soon after the form
        ' regains focus.
        Timer1.Interval = 1
        Timer1.Enabled = True

    End Sub

    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        ' Raising the interval first means later ticks redraw every 100000 ms (100 seconds) for as
        ' long as the timer stays enabled.
        Timer1.Interval = 100000
        DrawHpgl()

    End Sub

    Private Sub MenuItem2_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuItem2.Click
        ' Attaching PrintDocument1 lets the page-setup choices apply to the print. Any result
        ' other than Cancel prints at once through PrintDocument1_PrintPage.
        PageSetupDialog1.Document = PrintDocument1
        If PageSetupDialog1.ShowDialog() <> Windows.Forms.DialogResult.Cancel Then
            PrintDocument1.Print()
        End If

    End Sub

    Private Sub MenuItem3_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuItem3.Click
        ' Same flow as the page-setup item, but the print dialog chooses the printer first.
        PrintDialog1.Document = PrintDocument1
        If PrintDialog1.ShowDialog() <> Windows.Forms.DialogResult.Cancel Then
            PrintDocument1.Print()
        End If
    End Sub

    ''' <summary>
    ''' Same parser as DrawHpgl, but drawn on the printer page. There is no error handler here, so a
    ''' missing or malformed file raises out of Print, after hpgl.dat is closed. HasMorePages is
    ''' never set, so the output is always a single page.
    ''' </summary>
    Private Sub PrintDocument1_PrintPage(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs) Handles PrintDocument1.PrintPage
        Dim lineText As String
        Dim firstArg As String
        Dim secondArg As String
        Dim penX As Single
        Dim penY As Single
        Dim toX As Single
        Dim toY As Single
        Dim yMin As Single
        Dim yMax As Single
        Dim xMax As Single
        Dim xMin As Single
        Dim radius As Single
        Dim red As Integer
        Dim green As Integer
        Dim blue As Integer
        Dim commaPos As Integer
        Dim semicolonPos As Integer
        Dim etxPos As Integer
        Dim labelShift As Single
        Dim kaku As Single

        Dim linePen = New Pen(Color.Black)
        Dim textBrush = New SolidBrush(Color.Blue)
        Dim labelFont = New Font("ＭＳ 明朝", 9)

        FileOpen(1, aa + "\hpgl.dat", OpenMode.Input)

        Try
            Do Until EOF(1)
                lineText = LineInput(1)
                commaPos = InStr(lineText, ",")
                semicolonPos = InStr(lineText, ";")
                etxPos = InStr(lineText, Chr(3))
                Module1.a = Mid(lineText, 1, 2)


                If commaPos = 0 Then
                    If semicolonPos = 0 Then
                        firstArg = Mid(lineText, 3, etxPos - 3)
                    Else
                        firstArg = Mid(lineText, 3, semicolonPos - 3)
                    End If
                Else
                    firstArg = Mid(lineText, 3, commaPos - 3)
                    secondArg = Mid(lineText, commaPos + 1, semicolonPos - commaPos - 1)
                End If

                Select Case Module1.a
                    Case "SC"
                        j1 = InStr(secondArg, ",")
                        j2 = InStr(j1 + 1, secondArg, ",")
                        xMin = Val(firstArg)
                        xMax = Val(Mid(secondArg, 1, j1 - 1))
                        yMin = Val(Mid(secondArg, j1 + 1, j2 - j1 - 1))
                        yMax = Val(Mid(secondArg, j2 + 1, Len(secondArg) - j2))

                        hirix = 648 / (xMax - xMin)
                        hiriy = 400 / (yMax - yMin)
                        ' The translation goes onto the page's own Graphics, so the 648 by 400
                        ' layout is placed relative to that Graphics' origin on each printed page.
                        e.Graphics.TranslateTransform(-xMin * hirix, -yMin * hiriy)

                    Case "SP"
                        ' Ends reading here in the same way that GoTo Done does in DrawHpgl.
                        If firstArg = "0" Then Exit Do
                        red = 0
                        green = 0
                        blue = 0
                        If firstArg = "12" Then
                            If Val(secondArg) = 1 Then
                                blue = 255
                            ElseIf Val(secondArg) = 2 Then
                                green = 255
                            ElseIf Val(secondArg) = 3 Then
                                green = 255
                                blue = 255
                            ElseIf Val(secondArg) = 4 Then
                                red = 255
                            ElseIf Val(secondArg) = 5 Then
                                red = 255
                                blue = 255
                            ElseIf Val(secondArg) = 6 Then
                                red = 255
                                green = 255
                            ElseIf Val(secondArg) = 7 Then
                                red = 255
                                green = 255
                                blue = 255
                            ElseIf Val(secondArg) = 16 Then
                                red = 255
                                green = 128

                            ElseIf Val(secondArg) = 20 Then
                                red = 128
                                green = 128
                                blue = 128
                            ElseIf Val(secondArg) = 8 Then
                                red = 224
                                green = 224
                                blue = 224
                            ElseIf Val(secondArg) = 14 Then
                                red = 255
                                green = 255
                                blue = 192
                            ElseIf Val(secondArg) = 21 Then
                                red = 224
                                green = 224
                                blue = 224
                            End If
                            linePen.Color = ColorTranslator.FromOle(RGB(red, green, blue))
                            textBrush.Color = ColorTranslator.FromOle(RGB(red, green, blue))
                        Else
                            linePen.Width = Val(firstArg)
                        End If

                    Case "LT"
                    Case "PU"
                        penX = Val(firstArg) * hirix
                        penY = (yMax + yMin - Val(secondArg)) * hiriy
                    Case "PD"
                        toX = Val(firstArg) * hirix
                        toY = (yMax + yMin - Val(secondArg)) * hiriy
                        e.Graphics.DrawLine(linePen, penX, penY, toX, toY)
                        penX = toX
                        penY = toY
                    Case "CI"
                        radius = Val(firstArg)
                        e.Graphics.DrawEllipse(linePen, penX - radius, penY - radius, 2 * radius, 2 * radius)
                    Case "SI"
                        labelShift = Val(firstArg) * 40 * 0.5
                    Case "DI"
                        If firstArg = "1" And secondArg = "0" Then
                            kaku = 0
                        ElseIf firstArg = "0" And secondArg = "1" Then
                            kaku = 90
                        End If
                    Case "LB"
                        If kaku = 0 Then
                            e.Graphics.DrawString(firstArg, labelFont, textBrush, penX - labelShift / 2, penY - labelShift)
                        Else
                            ' Same rotate-and-restore sequence as the on-screen label, so later
                            ' lines keep the SC translation.
                            e.Graphics.TranslateTransform(penX, penY)
                            e.Graphics.RotateTransform(-kaku)
                            e.Graphics.DrawString(firstArg, labelFont, textBrush, 0, 0)
                            e.Graphics.RotateTransform(kaku)
                            e.Graphics.TranslateTransform(-penX, -penY)

                            kaku = 0
                        End If
                    Case "NR"
                        Exit Do
                End Select
                firstArg = ""
                secondArg = ""
            Loop
        Finally
            ' Finally closes file number 1 and frees the pen, brush and font on every exit from
            ' the loop, including NR, SP0 and exceptions. The page Graphics belongs to the print
            ' system and is not disposed here.
            FileClose(1)
            linePen.Dispose()
            textBrush.Dispose()
            labelFont.Dispose()
        End Try

    End Sub
End Class
