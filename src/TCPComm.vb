' Runs two connections to one host for a chat and file panel: an ArOZ_Network.Client on port 1010
' carries text messages, and a tcpCommClient on port 1011 carries file transfers and their status
' strings. Both are opened on load, shut down on closing, and reopened by Button6. File transfers
' report back through UpdateUI, which may arrive off the UI thread. The Send and Get buttons'
' captions double as transfer state: the queue loops pump messages until UpdateUI or SendFile sets
' the caption back.
Imports System.Threading
Imports ArOZ_Network.Client
Imports System.Text

Public Class TCPComm
    Public IsClosing As Boolean = False
    ''' <summary>
    ''' UpdateUI is handed to the file client as its callback, so every file-channel message and
    ''' status string arrives there.
    ''' </summary>
    Public _Clientf As New tcpCommClient(AddressOf UpdateUI)
    Private WithEvents Client As ArOZ_Network.Client
    ''' <summary>
    ''' Set only by AutoPopUp; once true, the first chat message received closes the form.
    ''' </summary>
    Dim autoclose As Boolean = False
    ''' <summary>
    ''' Empty by default, chosen through Button2; an empty target sends to the host.
    ''' </summary>
    Dim TargetID As String = ""
    Dim nextfile As Boolean = True
    Dim nextdir As String = ""
    Private Sub TCPComm_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim AConfig = New ArConfig
        Dim ConfigFolder As String = Application.StartupPath & "\config\"
        ' The host address is trimmed before use, and the same value is used for both the 1010 and
        ' 1011 connections.
        TextBox8.Text = AConfig.ReadConfig(ConfigFolder, "tcpcommip").Trim
        TextBox2.Text = AConfig.ReadConfig(ConfigFolder, "name")
        Client = New ArOZ_Network.Client()
        Client.Connect(TextBox8.Text, 1010, TextBox2.Text)
        '懶人版P2P通訊	
        _Clientf.Connect(TextBox8.Text.Trim(), 1011)
    End Sub

    Private Sub TCPComm_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        Client.Disconnect()
        '懶人版P2P通訊	
        _Clientf.StopRunning()
    End Sub

    Private Sub Connected() Handles Client.Connected
        On Error Resume Next
        TextBox4.AppendText("Connected!" & vbCrLf)
    End Sub

    Private Sub Disconnected() Handles Client.Disconnected
        On Error Resume Next
        TextBox4.AppendText("Lost connection!" & vbCrLf)
    End Sub

    Private Sub errHandler(ex As Exception) Handles Client.errEncounter
        MsgBox(ex.Message)
    End Sub

    Private Sub DataReceived(Data As Byte(), ID As String) Handles Client.DataReceived
        ' For strings, = Nothing is true for both null and "", so a message without a sender ID is
        ' labelled Host.
        If ID = Nothing Then
            ID = "Host"
        End If
        Dim str = ConvertFromAscii(Data)
        balloon.DisplayText(str)
        TextBox4.AppendText(ID & ": " & str & vbCrLf)
        ' Only true after AutoPopUp, so a popped-up panel shows one message and then closes.
        If autoclose = True Then
            Me.Close()
        End If
    End Sub

    Public Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        Client.SendData(Convert2Ascii(TextBox1.Text), TargetID)
        TextBox1.Text = ""
        TextBox1.Focus()
    End Sub

    Public Sub AutoPopUp()
        Me.Show()
        autoclose = True
    End Sub

    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        TargetID = InputBox("Enter the client ID you wish to send him information, leave blank to send the data to the host", "Please write down the client ID you wish to send the data to")
    End Sub

    Private Function BytesToString(ByVal data() As Byte) As String
        Dim utf8 As New System.Text.UTF8Encoding()
        Return utf8.GetString(data)
    End Function
    Private Function StrToByteArray(ByVal text As String) As Byte()
        Dim utf8 As New System.Text.UTF8Encoding()
        Return utf8.GetBytes(text)
    End Function
    Public Sub UpdateUI(ByVal bytes() As Byte, ByVal dataChannel As Integer)
        If Me.InvokeRequired Then
            ' Calls from the file client's thread are re-posted to the UI thread with the same
            ' bytes and channel; the return stops this call from touching controls off-thread.
            Me.Invoke(_Clientf.ClientCallbackObject, New Object() {bytes, dataChannel})
            Return '不更新就離開
        End If
        Dim pleaseNewLine As Boolean = False
        ' Channels below 251 are plain text and channel 255 is status; channels 251 to 254 fall
        ' through and are ignored.
        If (dataChannel < 251) Then
            'data messages in here; any bytes you send in a message will end up in here, at whatever channel you sent them on	        
            '這是接到資料的時候連動的	
            TextBox4.AppendText(BytesToString(bytes))
        ElseIf (dataChannel = 255) Then
            'file end/status channel: I use this to send strings describring the file transfer status, or error messages
            'For this example, I just append these so I can see what happened
            Dim utf8EndMessage As String = BytesToString(bytes)
            Dim smallEndMessage As String = ""
            ' The prefix tests rely on lengths: "Receiving file: a.txt" gives its first 15
            ' characters, "Receiving file:", and matches. A message too short for a test keeps the
            ' prefix from the previous test.
            If (utf8EndMessage.Length > 15) Then
                smallEndMessage = utf8EndMessage.Substring(0, 15)
            End If
            If (smallEndMessage = "Receiving file:") Then
                TextBox4.AppendText("Receiving: " & _Clientf.GetIncomingFileName() & vbCrLf)
                pleaseNewLine = True
            End If
            If (utf8EndMessage.Length > 13) Then
                smallEndMessage = utf8EndMessage.Substring(0, 13)
            End If
            If (smallEndMessage = "Sending file:") Then
                TextBox4.AppendText("Sending: " & _Clientf.GetOutgoingFileName() & vbCrLf)
                pleaseNewLine = True
            End If
            If (utf8EndMessage = "->Done") Then
                TextBox4.AppendText("File->Client: Transfer complete." & vbCrLf)
                ' Resetting the caption ends the wait loop in Button4_Click, which moves on to the
                ' next queued path.
                Button4.Text = "Get File"
                pleaseNewLine = True
            End If
            If (utf8EndMessage = "<-Done") Then
                TextBox4.AppendText("File->Server: Transfer complete." & vbCrLf)
                Button3.Text = "Send File"
                ' Resetting the caption ends the wait loop in btSendFile_Click or
                ' SendFilesToServer.
                nextfile = True
                pleaseNewLine = True
            End If
            If (utf8EndMessage = "->Aborted.") Then
                TextBox4.AppendText("File->Client: Transfer aborted." & vbCrLf)
                Button4.Text = "Get File"
                pleaseNewLine = True
            End If
            If (utf8EndMessage = "<-Aborted.") Then
                TextBox4.AppendText("File->Server: Transfer aborted." & vbCrLf)
                Button3.Text = "Send File"
                pleaseNewLine = True
            End If
            If (utf8EndMessage.Length > 4) Then
                smallEndMessage = utf8EndMessage.Substring(0, 4)
            End If
            If (smallEndMessage = "UBS:") Then
                pleaseNewLine = True
            End If
            If (utf8EndMessage.Length > 4) Then
                smallEndMessage = utf8EndMessage.Substring(0, 5)
            End If
            If (smallEndMessage = "ERR: ") Then 'space at end; not a command
                ' Splitting on ": " shows only the text between the first and second separators:
                ' "ERR: a: b" shows "a". The "ERR: " prefix guarantees at least two parts.
                Dim errSplit() As String = Split(utf8EndMessage, ": ")
                MsgBox(If(errSplit(1), ""), MsgBoxStyle.Critical, "ERROR")
                pleaseNewLine = True
            End If
        End If
    End Sub
    '以下是FILE TRANSFER的部分 - - - - -
    Private Sub frmClient_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        ' Stops the file client, then pumps messages until it reports stopped, so pending Invoke
        ' calls into UpdateUI can still run on the UI thread.
        IsClosing = True
        _Clientf.StopRunning()
        While (_Clientf.isClientRunning())
            Application.DoEvents()
        End While
    End Sub
    Private Sub frmClient_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        IsClosing = True
        _Clientf.StopRunning()
        While (_Clientf.isClientRunning())
            Application.DoEvents()
        End While
    End Sub
    Private Sub frmClient_Load(sender As Object, e As EventArgs) Handles Me.Load
        TextBox3.Text = _Clientf.GetLocalIpAddress().ToString()
        ' Incoming files are written under the downloads folder beside the executable.
        _Clientf.SetReceivedFilesFolder(Application.StartupPath & "\downloads")
        tmrPoll.Start()
    End Sub

    Private Sub Button4_Click(sender As Object, e As EventArgs) Handles Button4.Click
        If (Button4.Text = "Get File") Then
            ' TextBox7 holds a "|"-separated queue. "a|b|" splits into "a", "b" and "". The empty
            ' entry is skipped because "" = Nothing is true.
            Dim dirToSave() = TextBox7.Text.Split("|"c)
            For Each p In dirToSave
                If p = Nothing Then
                    Continue For
                End If
                TextBox5.Text = p

                Button4.Text = "Cancel"
                If (_Clientf.isClientRunning()) Then
                    _Clientf.GetFile(TextBox5.Text.Trim())
                Else
                    ' Nothing was requested, so no reply will end the wait below.
                    Button4.Text = "Get File"
                End If
                ' The UI thread pauses, then pumps messages until UpdateUI restores "Get File" on
                ' "->Done" or "->Aborted.".
                System.Threading.Thread.Sleep(200)
                While (Button4.Text <> "Get File")
                    Application.DoEvents()
                End While
                System.Threading.Thread.Sleep(200)

                ' Every occurrence of the finished path is removed from the queue text, but
                ' separators stay: "a|b" becomes "|b" and then "|". The loop still walks the array
                ' split before any removal.
                TextBox7.Text = TextBox7.Text.Replace(TextBox5.Text, Nothing)
            Next
        Else
            ' A click while the caption reads "Cancel" cancels the incoming transfer instead of
            ' starting one.
            _Clientf.CancelIncomingFileTransfer()
            Button4.Text = "Get File"
        End If
        balloon.DisplayText("接收完成了。")
        ' The form closes after the loop or the cancel, either way.
        Me.Close()
    End Sub

    Private Sub tmrPoll_Tick(sender As Object, e As EventArgs) Handles tmrPoll.Tick
        ' Polled by the timer started in frmClient_Load. Both percentages are converted to Integer
        ' for the progress bars.
        ProgressBar1.Value = CInt(_Clientf.GetPercentOfFileReceived())
        ProgressBar2.Value = CInt(_Clientf.GetPercentOfFileSent())
        Me.Text = "ArOZ Omega TCP Communication Control Panel (" & _Clientf.GetMbps() & ")"
        ' Joins the sent percentage and the running flag with no separator, e.g. 42 and True show
        ' as "42True".
        Label4.Text = CUInt(_Clientf.GetPercentOfFileSent()) & _Clientf.isClientRunning()
    End Sub

    Private Sub btSendFile_Click(sender As Object, e As EventArgs) Handles Button3.Click
        If (Button3.Text = "Send File") Then
            ' Same queue walk as Button4_Click, but for outgoing files through SendFile; it ends
            ' by closing the form.
            Dim dirToSave() = TextBox7.Text.Split("|"c)
            For Each p In dirToSave
                If p = Nothing Then
                    Continue For
                End If
                TextBox6.Text = p

                ' The button text doubles as the transfer state. UpdateUI resets it when it gets
                ' "<-Done" or "<-Aborted.", and SendFile when nothing could be sent.
                Button3.Text = "Sending"
                SendFile()
                System.Threading.Thread.Sleep(200)

                While (Button3.Text <> "Send File")
                    Application.DoEvents()
                End While
                System.Threading.Thread.Sleep(200)

                TextBox7.Text = TextBox7.Text.Replace(TextBox6.Text, Nothing)
            Next

        Else
            _Clientf.CancelOutgoingFileTransfer()
            Button3.Text = "Send File"

        End If
        balloon.DisplayText("傳送完成了。")
        Me.Close()
    End Sub
    ''' <summary>
    ''' Public form of the send loop that leaves the form open afterwards.
    ''' </summary>
    Public Sub SendFilesToServer()
        If (Button3.Text = "Send File") Then
            Dim dirToSave() = TextBox7.Text.Split("|"c)
            For Each p In dirToSave
                If p = Nothing Then
                    Continue For
                End If
                TextBox6.Text = p

                Button3.Text = "Sending"
                SendFile()
                System.Threading.Thread.Sleep(200)

                While (Button3.Text <> "Send File")
                    Application.DoEvents()
                End While
                System.Threading.Thread.Sleep(200)

                TextBox7.Text = TextBox7.Text.Replace(TextBox6.Text, Nothing)
            Next

        Else
            _Clientf.CancelOutgoingFileTransfer()
            Button3.Text = "Send File"

        End If
    End Sub


    Private Sub Button5_Click(sender As Object, e As EventArgs) Handles Button5.Click
        DropPanel.Show()
    End Sub

    Private Sub SendFile()
        If (_Clientf.isClientRunning()) Then
            ' Line breaks are stripped from the path before it is handed to the file client.
            _Clientf.SendFile(TextBox6.Text.Replace(vbCrLf, ""))
        Else
            ' Nothing was sent, so no reply will end the wait in the queue loops.
            Button3.Text = "Send File"
        End If
    End Sub

    Private Sub Button6_Click(sender As Object, e As EventArgs) Handles Button6.Click
        IsClosing = True
        Client.Disconnect()
        '懶人版P2P通訊	
        _Clientf.StopRunning()
        ' Both connections are torn down, and the wait ensures the file client has stopped before
        ' Connect is called on it again. A new chat client replaces the old one.
        While (_Clientf.isClientRunning())
            Application.DoEvents()
        End While
        Client = New ArOZ_Network.Client()
        Client.Connect(TextBox8.Text, 1010, TextBox2.Text)
        '懶人版P2P通訊	
        _Clientf.Connect(TextBox8.Text.Trim(), 1011)

    End Sub

    Private Sub TextBox1_KeyDown(sender As Object, e As KeyEventArgs) Handles TextBox1.KeyDown
        If e.KeyCode = Keys.Enter Then
            ' Same send as Button1_Click, triggered by Enter in the message box.
            Client.SendData(Convert2Ascii(TextBox1.Text), TargetID)
            TextBox1.Text = ""
            TextBox1.Focus()
        End If
    End Sub

End Class
