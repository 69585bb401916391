Public Class Formd


    ''' <summary>
    ''' Reads hpgl.dat line by line and draws it on PictureBox1. Each line begins with a two-letter
    ''' command. The first argument runs up to a comma, a ';' or Chr(3). A second argument sits
    ''' between the comma and ';', so a line with a comma must also have a ';'.
    ''' </summary>
    Private Sub OUT1()
        Dim what As String
        Dim gg As String
        Dim gg9 As String
        Dim p1 As Single
        Dim q1 As Single
        Dim p2 As Single
        Dim q2 As Single
        Dim p As Single
        Dim q0 As Single
        Dim p0 As Single
        Dim r As Single
        Dim rr0 As Integer
        Dim rr1 As Integer
        Dim rr2 As Integer
        Dim gg1 As Integer
        Dim gg2 As Integer
        Dim gg3 As Integer
        Dim shir As Single
        Dim kaku As Single

        Dim p9 = New Pen(Color.Black)
        Dim SB = New SolidBrush(Color.Blue)
        Dim font20 = New Font("ＭＳ 明朝", 9)

        ' A new Graphics is made on each call, so translations from earlier calls do not carry
        ' over. The drawing is not retained, and a repaint of the box erases it.
        g = PictureBox1.CreateGraphics()

        g.Clear(Color.White)

        ' Any error, including a malformed line, jumps to L10 and shows the missing-file message.
        On Error GoTo L10
        FileOpen(1, aa + "\hpgl.dat", OpenMode.Input)

        Do Until EOF(1)
            what = LineInput(1)
            gg1 = InStr(what, ",")
            gg2 = InStr(what, ";")
            gg3 = InStr(what, Chr(3))
            Module1.a = Mid(what, 1, 2)


            If gg1 = 0 Then
                If gg2 = 0 Then
                    gg = Mid(what, 3, gg3 - 3)
                Else
                    gg = Mid(what, 3, gg2 - 3)
                End If
            Else
                gg = Mid(what, 3, gg1 - 3)
                gg9 = Mid(what, gg1 + 1, gg2 - gg1 - 1)
            End If

            Select Case Module1.a
                ' SCxmin,xmax,ymin,ymax maps the plot onto 648 x 400. For example, SC0,1000,0,800
                ' gives hirix 0.648 and hiriy 0.5.
                Case "SC"
                    j1 = InStr(gg9, ",")
                    j2 = InStr(j1 + 1, gg9, ",")
                    r = Val(gg)
                    p0 = Val(Mid(gg9, 1, j1 - 1))
                    p = Val(Mid(gg9, j1 + 1, j2 - j1 - 1))
                    q0 = Val(Mid(gg9, j2 + 1, Len(gg9) - j2))

                    hirix = 648 / (p0 - r)
                    hiriy = 400 / (q0 - p)

                    ' Moves xmin to the left edge. Each further SC line adds another translation
                    ' on top of this one.
                    g.TranslateTransform(-r * hirix, -p * hiriy)

                Case "SP"
                    ' SP0 ends the drawing, and the rest of the file is ignored.
                    If gg = "0" Then GoTo 900
                    rr0 = 0
                    rr1 = 0
                    rr2 = 0
                    ' SP12,n picks the colour for both the pen and the text brush. A number not
                    ' listed gives black. Any other SP value sets the pen width instead.
                    If gg = "12" Then
                        If Val(gg9) = 1 Then
                            rr2 = 255
                        ElseIf Val(gg9) = 2 Then
                            rr1 = 255
                        ElseIf Val(gg9) = 3 Then
                            rr1 = 255
                            rr2 = 255
                        ElseIf Val(gg9) = 4 Then
                            rr0 = 255
                        ElseIf Val(gg9) = 5 Then
                            rr0 = 255
                            rr2 = 255
                        ElseIf Val(gg9) = 6 Then
                            rr0 = 255
                            rr1 = 255
                        ElseIf Val(gg9) = 7 Then
                            rr0 = 255
                            rr1 = 255
                            rr2 = 255
                        ElseIf Val(gg9) = 16 Then
                            rr0 = 255
                            rr1 = 128
                        ElseIf Val(gg9) = 20 Then
                            rr0 = 128
                            rr1 = 128
                            rr2 = 128
                        ElseIf Val(gg9) = 8 Then
                            rr0 = 224
                            rr1 = 224
                            rr2 = 224
                        ElseIf Val(gg9) = 14 Then
                            rr0 = 255
                            rr1 = 255
                            rr2 = 192
                        ElseIf Val(gg9) = 21 Then
                            rr0 = 224
                            rr1 = 224
                            rr2 = 224
                        End If
                        ' RGB puts red in the low byte, which is the OLE order that FromOle
                        ' expects.
                        p9.Color = ColorTranslator.FromOle(RGB(rr0, rr1, rr2))
                        SB.Color = ColorTranslator.FromOle(RGB(rr0, rr1, rr2))
                    Else
                        p9.Width = Val(gg)
                    End If

                Case "LT"
                Case "PU"
                    p1 = Val(gg) * hirix
                    ' Flips y so that ymax is at the top. With the SC translation, y = ymax lands
                    ' at 0 and y = ymin lands at (q0 - p) * hiriy = 400.
                    q1 = (q0 + p - Val(gg9)) * hiriy
                Case "PD"
                    p2 = Val(gg) * hirix
                    q2 = (q0 + p - Val(gg9)) * hiriy
                    ' PD draws from the current point and then makes the end point the new current
                    ' point, so consecutive PD lines form a polyline.
                    g.DrawLine(p9, p1, q1, p2, q2)
                    p1 = p2
                    q1 = q2
                Case "CI"
                    ' The radius is used as given, without being multiplied by hirix. This reuses
                    ' r, since SC has already applied its translation.
                    r = Val(gg)
                    g.DrawEllipse(p9, p1 - r, q1 - r, 2 * r, 2 * r)
                Case "SI"
                    ' For example, SI0.3 gives 6. The label is shifted left by half of this and up
                    ' by all of it.
                    shir = Val(gg) * 40 * 0.5
                Case "DI"
                    ' DI1,0 means horizontal and DI0,1 means 90 degrees. Other values leave the
                    ' angle unchanged.
                    If gg = "1" And gg9 = "0" Then
                        kaku = 0
                    ElseIf gg = "0" And gg9 = "1" Then
                        kaku = 90
                    End If
                Case "LB"
                    ' Label text stops at the first comma or ';'.
                    If kaku = 0 Then
                        g.DrawString(gg, font20, SB, p1 - shir / 2, q1 - shir)
                    Else
                        g.TranslateTransform(p1, q1)
                        ' The y axis points down, so a negative angle turns the text
                        ' counter-clockwise on screen.
                        g.RotateTransform(-kaku)
                        g.DrawString(gg, font20, SB, 0, 0)
                        ' Undone in reverse order so the SC translation is restored for the
                        ' following commands.
                        g.RotateTransform(kaku)
                        g.TranslateTransform(-p1, -q1)

                        ' A rotation applies to one label only.
                        kaku = 0
                    End If
                Case "NR"
                    Exit Do
            End Select
            ' Cleared so that a line without a comma does not reuse the previous second argument.
            gg = ""
            gg9 = ""
        Loop
900:
        FileClose(1)
        g.Dispose()
        p9.Dispose()
        SB.Dispose()
        font20.Dispose()
        Exit Sub

L10:

        FileClose(1)
        g.Dispose()
        p9.Dispose()
        SB.Dispose()
        font20.Dispose()
        MsgBox("HPGL.DATが存在しないか使用中です。")
        ' Closes this form when the file cannot be drawn.
        MyBase.Dispose()

    End Sub

    Private Sub Formd_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Top = 0
        Me.Left = 0
        Me.Width = 12000 * L61
        Me.Height = 9000 * L71
        Me.Text = "結果表示"
    End Sub
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click

        Call fs.Show()
        ' Dispose also releases Timer1, so no further redraw ticks occur.
        MyBase.Dispose()

    End Sub

    Private Sub Formd_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Activated
        ' The first draw happens almost at once after activation.
        Timer1.Interval = 1
        Timer1.Enabled = True

    End Sub

    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        ' After that, the box is redrawn about every 100 seconds while the timer runs.
        Timer1.Interval = 100000
        OUT1()

    End Sub

    Private Sub MenuItem2_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuItem2.Click
        Dim result As System.Windows.Forms.DialogResult
        PageSetupDialog1.Document = PrintDocument1
        result = PageSetupDialog1.ShowDialog()
        If result = Windows.Forms.DialogResult.Cancel Then
        Else
            ' Prints straight after page setup unless the user cancels.
            PrintDocument1.Print()
        End If

    End Sub

    Private Sub MenuItem3_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuItem3.Click
        Dim result As System.Windows.Forms.DialogResult
        PrintDialog1.Document = PrintDocument1
        result = PrintDialog1.ShowDialog()
        If result = Windows.Forms.DialogResult.Cancel Then
        Else
            PrintDocument1.Print()
        End If
    End Sub

    ''' <summary>
    ''' Same parser as OUT1, but drawn on the printer page. There is no error handler here, so a
    ''' missing or malformed file raises out of Print, after hpgl.dat is closed. HasMorePages is
    ''' never set, so the output is always a single page.
    ''' </summary>
    Private Sub PrintDocument1_PrintPage(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs) Handles PrintDocument1.PrintPage
        Dim what As String
        Dim gg As String
        Dim gg9 As String
        Dim p1 As Single
        Dim q1 As Single
        Dim p2 As Single
        Dim q2 As Single
        Dim p As Single
        Dim q0 As Single
        Dim p0 As Single
        Dim r As Single
        Dim rr0 As Integer
        Dim rr1 As Integer
        Dim rr2 As Integer
        Dim gg1 As Integer
        Dim gg2 As Integer
        Dim gg3 As Integer
        Dim shir As Single
        Dim kaku As Single

        Dim p9 = New Pen(Color.Black)
        Dim SB = New SolidBrush(Color.Blue)
        Dim font20 = New Font("ＭＳ 明朝", 9)

        FileOpen(1, aa + "\hpgl.dat", OpenMode.Input)

        Try
            Do Until EOF(1)
                what = LineInput(1)
                gg1 = InStr(what, ",")
                gg2 = InStr(what, ";")
                gg3 = InStr(what, Chr(3))
                Module1.a = Mid(what, 1, 2)


                If gg1 = 0 Then
                    If gg2 = 0 Then
                        gg = Mid(what, 3, gg3 - 3)
                    Else
                        gg = Mid(what, 3, gg2 - 3)
                    End If
                Else
                    gg = Mid(what, 3, gg1 - 3)
                    gg9 = Mid(what, gg1 + 1, gg2 - gg1 - 1)
                End If

                Select Case Module1.a
                    Case "SC"
                        j1 = InStr(gg9, ",")
                        j2 = InStr(j1 + 1, gg9, ",")
                        r = Val(gg)
                        p0 = Val(Mid(gg9, 1, j1 - 1))
                        p = Val(Mid(gg9, j1 + 1, j2 - j1 - 1))
                        q0 = Val(Mid(gg9, j2 + 1, Len(gg9) - j2))

                        hirix = 648 / (p0 - r)
                        hiriy = 400 / (q0 - p)
                        e.Graphics.TranslateTransform(-r * hirix, -p * hiriy)

                    Case "SP"
                        ' Ends reading here in the same way that GoTo 900 does in OUT1.
                        If gg = "0" Then Exit Do
                        rr0 = 0
                        rr1 = 0
                        rr2 = 0
                        If gg = "12" Then
                            If Val(gg9) = 1 Then
                                rr2 = 255
                            ElseIf Val(gg9) = 2 Then
                                rr1 = 255
                            ElseIf Val(gg9) = 3 Then
                                rr1 = 255
                                rr2 = 255
                            ElseIf Val(gg9) = 4 Then
                                rr0 = 255
                            ElseIf Val(gg9) = 5 Then
                                rr0 = 255
                                rr2 = 255
                            ElseIf Val(gg9) = 6 Then
                                rr0 = 255
                                rr1 = 255
                            ElseIf Val(gg9) = 7 Then
                                rr0 = 255
                                rr1 = 255
                                rr2 = 255
                            ElseIf Val(gg9) = 16 Then
                                rr0 = 255
                                rr1 = 128

                            ElseIf Val(gg9) = 20 Then
                                rr0 = 128
                                rr1 = 128
                                rr2 = 128
                            ElseIf Val(gg9) = 8 Then
                                rr0 = 224
                                rr1 = 224
                                rr2 = 224
                            ElseIf Val(gg9) = 14 Then
                                rr0 = 255
                                rr1 = 255
                                rr2 = 192
                            ElseIf Val(gg9) = 21 Then
                                rr0 = 224
                                rr1 = 224
                                rr2 = 224
                            End If
                            p9.Color = ColorTranslator.FromOle(RGB(rr0, rr1, rr2))
                            SB.Color = ColorTranslator.FromOle(RGB(rr0, rr1, rr2))
                        Else
                            p9.Width = Val(gg)
                        End If

                    Case "LT"
                    Case "PU"
                        p1 = Val(gg) * hirix
                        q1 = (q0 + p - Val(gg9)) * hiriy
                    Case "PD"
                        p2 = Val(gg) * hirix
                        q2 = (q0 + p - Val(gg9)) * hiriy
                        e.Graphics.DrawLine(p9, p1, q1, p2, q2)
                        p1 = p2
                        q1 = q2
                    Case "CI"
                        r = Val(gg)
                        e.Graphics.DrawEllipse(p9, p1 - r, q1 - r, 2 * r, 2 * r)
                    Case "SI"
                        shir = Val(gg) * 40 * 0.5
                    Case "DI"
                        If gg = "1" And gg9 = "0" Then
                            kaku = 0
                        ElseIf gg = "0" And gg9 = "1" Then
                            kaku = 90
                        End If
                    Case "LB"
                        If kaku = 0 Then
                            e.Graphics.DrawString(gg, font20, SB, p1 - shir / 2, q1 - shir)
                        Else
                            e.Graphics.TranslateTransform(p1, q1)
                            e.Graphics.RotateTransform(-kaku)
                            e.Graphics.DrawString(gg, font20, SB, 0, 0)
                            e.Graphics.RotateTransform(kaku)
                            e.Graphics.TranslateTransform(-p1, -q1)

                            kaku = 0
                        End If
                    Case "NR"
                        Exit Do
                End Select
                gg = ""
                gg9 = ""
            Loop
        Finally
            FileClose(1)
            p9.Dispose()
            SB.Dispose()
            font20.Dispose()
        End Try

    End Sub
End Class
