''' <summary>
''' A debug form that runs test commands typed into TextBox2 when Button1 is clicked. The commands
''' read or write a "test" entry in the startup config folder through one shared ArConfig instance
''' and show the results in TextBox1. Other buttons trigger a render update and a random chat.
''' </summary>
Public Class DebugWindow
    Dim arc As New ArConfig

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        If TextBox2.Text = "TestReadConfig" Then
            Dim temp As String = arc.ReadConfig(Application.StartupPath & "\config\", "test")
            ' A Nothing result from ReadConfig is shown as READ ERROR instead of being appended.
            If temp = Nothing Then
                TextBox1.AppendText("READ ERROR")
            Else
                TextBox1.AppendText(temp)
            End If
        ElseIf TextBox2.Text = "TestWriteConfig" Then
            arc.WriteConfig(Application.StartupPath & "\config\", "test", "You are Welcome.")
        ElseIf TextBox2.Text = "c1535" Then

        End If

        ' The command box is cleared after every click, including for unrecognised commands.
        TextBox2.Text = ""
    End Sub

    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        Dim rd As New RenderController
        rd.UpdateRender(1353, 1000, 2)
    End Sub

    Public Sub log(ByVal msg As String)
        ' The whole text is rebuilt with a newline before each message, so even the first logged
        ' line starts on a new line.
        TextBox1.Text = TextBox1.Text & vbNewLine & msg
    End Sub

    Private Sub DebugWindow_Load(sender As Object, e As EventArgs) Handles MyBase.Load

    End Sub

    Private Sub Button3_Click(sender As Object, e As EventArgs) Handles Button3.Click
        Dim cc As New ChatController
        cc.RandomChat("chat")
    End Sub
End Class
