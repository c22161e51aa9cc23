Imports ArOZ_Omega

''' <summary>
''' The TCP panel against the stand-in server, which UI.Run starts on 127.0.0.1.
''' </summary>
Public Class TCPCommTests
    Inherits ProgramTest

    ''' <summary>
    ''' Showing the panel connects it to the configured server, and the log must report that at
    ''' once.
    ''' </summary>
    Private Function OpenPanel() As TCPComm
        Dim panel As TCPComm = Forms.TCPComm
        panel.Show()
        Assert.Contains("Connected!", panel.TextBox4.Text)
        Return panel
    End Function

    ''' <summary>
    ''' Queued files are written to one shared temp folder. The name matters because the server
    ''' stores an upload under the same file name.
    ''' </summary>
    Private Function TempFile(name As String, content As Byte()) As String
        Dim folder As String = Path.Combine(Path.GetTempPath(), "aroz_queue")
        Directory.CreateDirectory(folder)
        File.WriteAllBytes(Keep(Path.Combine(folder, name)), content)
        Return Path.Combine(folder, name)
    End Function

    <Fact>
    Sub TextGoesToTheHostAndToANamedClient()
        Run(Sub()
                Dim panel As TCPComm = OpenPanel()
                panel.TextBox1.Text = "hello"
                panel.Button1.PerformClick()
                ' The host's answer arrives from the receiving thread through a posted callback,
                ' so the log is checked repeatedly through Pump rather than once.
                Assert.True(Pump(Function() panel.TextBox4.Text.Contains("Host: Received: hello")))
                ' The host's answer also appears in the balloon.
                Assert.Equal("Received: hello", Forms.balloon.Label1.Text)

                Dim peer As New ArOZ_Network.Client()
                Dim heard As String = ""
                AddHandler peer.DataReceived, Sub(data, id) heard = id & ": " & ArOZ_Network.Client.ConvertFromAscii(data)
                ' A second client registers as "peer", so the server has a named client to relay
                ' to.
                peer.Connect("127.0.0.1", 1010, "peer")
                ' The dialog that Button2 opens is answered with the target name "peer".
                OnDialog(Sub(box)
                             box.Controls.OfType(Of TextBox)().First().Text = "peer"
                             box.AcceptButton.PerformClick()
                         End Sub)
                panel.Button2.PerformClick()
                panel.TextBox1.Text = "hi peer"
                ' Pressing Enter in the message box sends the message, just as Button1 does.
                Fire(panel.TextBox1, "OnKeyDown", New KeyEventArgs(Keys.Enter))
                Assert.True(Pump(Function() heard <> ""))
                ' The server labels a relayed message with the sender's registered name, which the
                ' panel shows in TextBox2.
                Assert.Equal(panel.TextBox2.Text & ": hi peer", heard)
                ' The peer answers by targeting that name, and the panel's log shows the sender as
                ' "peer".
                peer.SendData(ArOZ_Network.Client.Convert2Ascii("hi back"), panel.TextBox2.Text)
                Assert.True(Pump(Function() panel.TextBox4.Text.Contains("peer: hi back")))
                peer.Disconnect()
                panel.Close()
            End Sub)
    End Sub

    <Fact>
    Sub AnUnreachableServerShowsAnErrorFileButtonsEndThenReconnectConnects()
        Run(Sub()
                SetConfig("tcpcommip", "127.0.0.2")
                ' Each call expects the panel to raise an error dialog as it is shown, closes that
                ' dialog, checks that no connection was reported and queues one file.
                Dim open As Func(Of TCPComm) = Function()
                                                   Dim shown As Boolean = False
                                                   OnDialog(Sub(box)
                                                                shown = True
                                                                box.Close()
                                                            End Sub)
                                                   Dim panel As TCPComm = Forms.TCPComm
                                                   panel.Show()
                                                   Assert.True(shown)
                                                   Assert.DoesNotContain("Connected!", panel.TextBox4.Text)
                                                   panel.TextBox7.Text = TempFile("one.txt", {1}) & "|"
                                                   Return panel
                                               End Function
                ' With no file client running, Send File and Get File send nothing and still end.
                Assert.True(ClickEnds(open().Button3))
                Assert.True(ClickEnds(open().Button4))
                Dim last As TCPComm = open()
                ' Reconnect uses the address typed into TextBox8.
                last.TextBox8.Text = "127.0.0.1"
                last.Button6.PerformClick()
                Assert.Contains("Connected!", last.TextBox4.Text)
                last.Close()
            End Sub)
    End Sub

    <Fact>
    Sub SendFileUploadsEveryQueuedFileAndCloses()
        Run(Sub()
                ' 300001 random bytes with a fixed seed. This is more than four 65536-byte
                ' buffers, so the upload needs five reads and the content can be compared byte for
                ' byte.
                Dim big(300000) As Byte
                Call New Random(1).NextBytes(big)
                Dim one As String = Keep(Path.Combine(ServerFiles, "one.txt")), two As String = Keep(Path.Combine(ServerFiles, "two.bin"))
                Dim panel As TCPComm = OpenPanel()
                panel.TextBox7.Text = TempFile("one.txt", {1, 2, 3}) & "|" & TempFile("two.bin", big) & "|"
                ' The assertions straight after the click show that it returns only once every
                ' queued file has been stored.
                panel.Button3.PerformClick()
                Assert.Equal({1, 2, 3}, File.ReadAllBytes(one))
                Assert.Equal(big, File.ReadAllBytes(two))
                ' Splitting on the message gives one more piece than it has occurrences, so 3
                ' pieces mean two completed files.
                Assert.Equal(2, panel.TextBox4.Text.Split({"File->Server: Transfer complete."}, StringSplitOptions.None).Length - 1)
                Assert.Equal("傳送完成了。", Forms.balloon.Label1.Text)
                ' The panel closes itself once the queue is done.
                Assert.True(panel.IsDisposed)
            End Sub)
    End Sub

    <Fact>
    Sub GetFileDownloadsEveryQueuedServerFile()
        Run(Sub()
                ' A plain file name in a Get File request resolves inside the server's files
                ' folder.
                File.WriteAllText(Keep(Path.Combine(ServerFiles, "fetch.txt")), "from server")
                ' Downloads land in a downloads folder under the program's start-up path.
                Dim target As String = Keep(Path.Combine(Application.StartupPath, "downloads", "fetch.txt"))
                Dim panel As TCPComm = OpenPanel()
                panel.TextBox7.Text = "fetch.txt|"
                panel.Button4.PerformClick()
                Assert.Equal("from server", File.ReadAllText(target))
                Assert.Contains("File->Client: Transfer complete.", panel.TextBox4.Text)
                Assert.Equal("接收完成了。", Forms.balloon.Label1.Text)
            End Sub)
    End Sub

    <Fact>
    Sub CancelAbortsATransferAndAnErrorShowsAMessageBox()
        Run(Sub()
                Dim uploaded As String = Keep(Path.Combine(ServerFiles, "large.bin"))
                Dim panel As TCPComm = OpenPanel()
                ' 50000001 zero bytes, so the transfer is still running when the cancel click
                ' comes.
                panel.TextBox7.Text = TempFile("large.bin", New Byte(50000000) {}) & "|"
                AddHandler panel.TextBox4.TextChanged, Sub()
                                                           ' While a file is sending, Button3 reads "Sending".
                                                           ' BeginInvoke runs the second press after the
                                                           ' handler returns, and that press cancels the
                                                           ' upload.
                                                           If panel.TextBox4.Text.Contains("Sending: large.bin") AndAlso panel.Button3.Text = "Sending" Then
                                                               panel.BeginInvoke(New Action(AddressOf panel.Button3.PerformClick))
                                                           End If
                                                       End Sub
                panel.Button3.PerformClick()
                Assert.Contains("File->Server: Transfer aborted.", panel.TextBox4.Text)
                ' The server writes uploads to a .part file first, so an aborted upload leaves no
                ' large.bin behind.
                Assert.False(File.Exists(uploaded))

                panel = OpenPanel()
                Dim caption As String = Nothing
                ' Once the error box has closed, this timer presses Button4 a second time, 300 ms
                ' later.
                Dim cancel As New Windows.Forms.Timer With {.Interval = 300}
                AddHandler cancel.Tick, Sub()
                                            cancel.Stop()
                                            panel.Button4.PerformClick()
                                        End Sub
                OnDialog(Sub(box)
                             caption = box.Text
                             box.Close()
                             cancel.Start() ' as a user would, once the box has gone
                         End Sub)
                panel.TextBox7.Text = "missing.txt|"
                panel.Button4.PerformClick()
                ' A missing server file raises a box captioned "ERROR".
                Assert.Equal("ERROR", caption)

                ' Reconnect during a transfer aborts it, and the queue goes on with the next file.
                File.WriteAllBytes(uploaded, New Byte(50000000) {})
                ' large.bin, written just above, is now on the server for the download pass, and
                ' fetch.txt follows it in the queue.
                File.WriteAllText(Keep(Path.Combine(ServerFiles, "fetch.txt")), "from server")
                Dim fetched As String = Keep(Path.Combine(Application.StartupPath, "downloads", "fetch.txt"))
                Dim one As String = Keep(Path.Combine(ServerFiles, "one.txt"))
                ' One pass interrupts an upload and one interrupts a download. Each pass presses
                ' Reconnect as soon as the log shows that the large transfer has begun.
                For Each transfer In {"Sending: large.bin", "Receiving: large.bin"}
                    panel = OpenPanel()
                    ' TextChanged fires for every later log line, so the flag makes sure Reconnect
                    ' is pressed only once.
                    Dim reconnecting As Boolean = False
                    AddHandler panel.TextBox4.TextChanged, Sub()
                                                               If panel.TextBox4.Text.Contains(transfer) AndAlso Not reconnecting Then
                                                                   reconnecting = True
                                                                   panel.BeginInvoke(New Action(AddressOf panel.Button6.PerformClick))
                                                               End If
                                                           End Sub
                    If transfer.StartsWith("Sending") Then
                        ' After large.bin is aborted, the queue must still upload one.txt.
                        panel.TextBox7.Text = TempFile("large.bin", New Byte(50000000) {}) & "|" & TempFile("one.txt", {1}) & "|"
                        Assert.True(ClickEnds(panel.Button3))
                        Assert.Contains("File->Server: Transfer aborted.", panel.TextBox4.Text)
                        Assert.Equal({1}, File.ReadAllBytes(one))
                    Else
                        ' After the large download is aborted, fetch.txt must still arrive.
                        panel.TextBox7.Text = "large.bin|fetch.txt|"
                        Assert.True(ClickEnds(panel.Button4))
                        Assert.Contains("File->Client: Transfer aborted.", panel.TextBox4.Text)
                        Assert.Equal("from server", File.ReadAllText(fetched))
                    End If
                Next
            End Sub)
    End Sub

    <Fact>
    Sub SyncBoxCopiesNewMusicThenAsksTheServerToSort()
        Run(Sub()
                ' The folders end in "/", because the settings and the file names are joined by
                ' plain concatenation.
                Dim source As String = Path.Combine(Path.GetTempPath(), "aroz_music") & "/"
                Dim target As String = Path.Combine(Path.GetTempPath(), "aroz_synced") & "/"
                Directory.CreateDirectory(source)
                Directory.CreateDirectory(target)
                ' The expected target shows that only new.mp4 is copied. old.mp4 is skipped
                ' because old.mp3 already exists, and cover.jpg is not copied.
                For Each name In {"new.mp4", "old.mp4", "cover.jpg"}
                    File.WriteAllText(source & name, name)
                Next
                File.WriteAllText(target & "old.mp3", "old")
                SetConfig("syncbox.target", target)
                ' A missing folder ends the pass and the timer stays on to try again.
                SetConfig("syncbox.source", source & "missing/")
                Dim failed As SyncBox = Forms.SyncBox
                failed.Show()
                ' After a failed pass, the timer switches to a 600000 ms (ten minute) retry and
                ' stays enabled.
                Assert.True(Pump(Function() failed.Timer1.Interval = 600000, 15))
                Assert.True(failed.Timer1.Enabled)
                failed.Close()
                SetConfig("syncbox.source", source)
                ' The panel instance is taken before the sync runs, so the asserts can check the
                ' log it keeps and that it was closed afterwards.
                Dim panel As TCPComm = Forms.TCPComm
                Dim box As SyncBox = Forms.SyncBox
                box.Show()
                ' The sync box closes itself once copying and the sort request are done.
                Assert.True(Pump(Function() box.IsDisposed, 15))
                Assert.Equal({"new.mp4", "old.mp3"}, Directory.GetFiles(target).Select(Function(f) Path.GetFileName(f)).OrderBy(Function(f) f))
                ' The sort request goes to the host as text, and the host echoes it back.
                Assert.Contains("Host: Received: /Msorter", panel.TextBox4.Text)
                Assert.True(panel.IsDisposed)
                Directory.Delete(source, True)
                Directory.Delete(target, True)
            End Sub)
    End Sub
End Class
