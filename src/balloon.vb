Public Class balloon
    ''' <summary>
    ''' Shows the text in the balloon beside the ghost; each call replaces the text before.
    ''' </summary>
    Public Sub DisplayText(ByVal text As String)
        Label1.Text = text
        Me.Left = Math.Max(0, ghost.Left - Me.Width)
        Me.Top = ghost.Top
        Me.Show()
    End Sub
End Class
