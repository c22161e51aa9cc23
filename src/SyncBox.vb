' Once the timer fires, this form copies .mp4 files from a configured source folder into a target
' folder, skipping any whose matching .mp3 already exists there. It then sends "/Msorter" through
' TCPComm's button handler and closes itself. Both paths come from RenderController.ReadConfig,
' and a pass that fails with an IOException re-arms the timer.
Imports System.IO
Public Class SyncBox
    Dim rc As New RenderController
    Private Sub SyncBox_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Me.Left = 0
        Me.Top = 0


    End Sub

    Private Sub Timer1_Tick(sender As Object, e As EventArgs) Handles Timer1.Tick
        balloon.DisplayText("音樂檔案庫自動同步開始")
        Label2.Text = Label2.Text & vbNewLine & "Sync Starting"
        Timer1.Enabled = False
        ' 600000 ms is ten minutes; it only matters when the timer is re-enabled after a failed
        ' pass.
        Timer1.Interval = 600000 'Min
        
        Try
            SyncStart(rc.ReadConfig("syncbox.source"), rc.ReadConfig("syncbox.target"))
        Catch ex As IOException
            ' A missing folder, an offline share or a locked file ends this pass. The timer is
            ' started again, so the sync is tried once more after the interval.
            Label2.Text = Label2.Text & vbNewLine & ex.Message
            Timer1.Enabled = True
        End Try


    End Sub


    Private Sub SyncStart(ByVal filedir As String, ByVal syncto As String)
        Dim di As New IO.DirectoryInfo(filedir)
        Dim sourceFiles As IO.FileInfo() = di.GetFiles()
        Dim sourceFile As IO.FileInfo


        For Each sourceFile In sourceFiles
            ' The .mp3 test decides whether to skip: "song.mp4" is copied only while syncto &
            ' "song.mp3" is missing, and the copy overwrites any "song.mp4" already in the target.
            If sourceFile.Name.Contains(".mp4") Then
                If Not My.Computer.FileSystem.FileExists(syncto & sourceFile.Name.Replace(".mp4", ".mp3")) Then
                    Label2.Text = "Now Processing" & vbNewLine & sourceFile.Name
                    ' Folder and file name are joined without a separator, so both configured
                    ' paths must end with one.
                    My.Computer.FileSystem.CopyFile(filedir & sourceFile.Name, syncto & sourceFile.Name, True)
                    Application.DoEvents()
                End If
                Application.DoEvents()

            End If

        Next


        Label2.Text = "Done Sync, poping out the remote cmd interface"
        TCPComm.AutoPopUp()
        TCPComm.TextBox1.Text = "/Msorter"

        ' The handler is called directly with placeholder arguments, as if the button had been
        ' clicked.
        TCPComm.Button1_Click("", Nothing)
        rc.delay(2)

        Me.Close()
    End Sub

    Private Sub Label2_Click(sender As Object, e As EventArgs) Handles Label2.Click

    End Sub
End Class
