''' <summary>
''' Records the current folder in aa, sets L61 and L71 to 1/15 and runs the message loop on a bare
''' form until that form closes; the form's one button hides it and shows a new Formd.
''' </summary>
Module Module1

    Public a As String
    Public aa As String
    Public g As Graphics
    Public j1 As Integer
    Public j2 As Integer
    Public hirix As Single
    Public hiriy As Single
    Public L61 As Single
    Public L71 As Single
    Public fs As Form
    Friend WithEvents Button1 As Button

    Sub Main()
        aa = CurDir()
        L61 = 1 / 15
        L71 = 1 / 15
        fs = New Form
        Button1 = New Button
        Button1.Text = "結果表示"
        fs.Controls.Add(Button1)
        Application.Run(fs)
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        fs.Hide()
        Call New Formd().Show()
    End Sub
End Module
