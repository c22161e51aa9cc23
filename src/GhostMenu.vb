''' <summary>
''' A pop-up menu that places itself beside the ghost window and opens the TCP panel, the sync box
''' or the debug window, hiding itself after each choice.
''' </summary>
Public Class GhostMenu
    Private Sub GhostMenu_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Opens at the ghost's left edge, below where the balloon shows.
        Me.Left = Math.Max(0, ghost.Left - Me.Width)
        Me.Top = ghost.Bottom - Me.Height
    End Sub

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        TCPComm.Show()
        Me.Hide()
    End Sub

    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        SyncBox.Show()
        Me.Hide()
    End Sub

    Private Sub Button3_Click(sender As Object, e As EventArgs) Handles Button3.Click
        DebugWindow.Show()
        Me.Hide()
    End Sub
End Class
