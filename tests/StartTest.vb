''' <summary>
''' Runs Main over an hpgl.dat holding only SP0; since Main blocks in its message loop, a timer
''' drives it: one tick clicks Module1's button and records that one Formd opened and fs hid, the
''' next clicks Formd's button, records it closed and fs shown again, then closes fs so Main
''' returns.
''' </summary>
Public Class StartTest

    <Fact>
    Public Sub MainOpensFormdAndReturns()
        Dim steps As New List(Of String)
        Dim t As New Timer With {.Interval = 300}
        AddHandler t.Tick,
            Sub()
                Dim shown = Application.OpenForms.OfType(Of Formd)().FirstOrDefault()
                If shown Is Nothing Then
                    Module1.Button1.PerformClick()
                    steps.Add("opened " & (Application.OpenForms.OfType(Of Formd)().Count() = 1 And Not fs.Visible))
                Else
                    shown.Button1.PerformClick()
                    steps.Add("back " & (shown.IsDisposed And fs.Visible))
                    ' Leaves no Formd open to disturb the tests after this one.
                    shown.Dispose()
                    t.Stop()
                    fs.Close()
                End If
            End Sub
        t.Start()
        Folder("SP0;")
        Module1.Main()
        Assert.Equal({"opened True", "back True"}, steps)
    End Sub
End Class
