''' <summary>
''' Accepts files dragged onto the form, showing a copy effect only when the dragged data is a file
''' list. On drop, it joins the paths into one string, stores it in filelocs and shows it in
''' TCPComm.TextBox7.
''' </summary>
Public Class DropPanel
    Dim filelocs As String = Nothing
    Private Sub DropPanel_Load(sender As Object, e As EventArgs) Handles Me.Load
        Me.AllowDrop = True
    End Sub

    Private Sub DropPanel_DragDrop(sender As Object, e As DragEventArgs) Handles Me.DragDrop
        Dim files() As String = e.Data.GetData(DataFormats.FileDrop)
        Dim sb As New System.Text.StringBuilder()
        For Each fl In files
            ' Each path is followed by a pipe, so the files a and b give "a|b|", with a trailing
            ' separator.
            sb.Append(fl & "|")
        Next
        filelocs = sb.ToString()
        TCPComm.TextBox7.Text = filelocs
    End Sub

    Private Sub DropPanel_DragEnter(sender As Object, e As DragEventArgs) Handles Me.DragEnter
        If e.Data.GetDataPresent(DataFormats.FileDrop) Then
            e.Effect = DragDropEffects.Copy
        End If
    End Sub
End Class
