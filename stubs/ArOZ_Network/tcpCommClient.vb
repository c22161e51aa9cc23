' Stand-in for the outside file-transfer client library, which no registry serves.
' Each transfer opens its own connection to the file port: the client sends "PUT", name, length and
' the bytes, and the server answers "<-Done"; or it sends "GET" and a server path, and the server
' answers the length and the bytes, or -1 and an "ERR: " text. Status text goes to the callback on
' channel 255, from the transfer's own thread.
Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Text
Imports System.Threading

Namespace ArOZ_Network
    Public Class tcpCommClient
        Public Delegate Sub ClientCallback(bytes As Byte(), dataChannel As Integer)
        Public ReadOnly ClientCallbackObject As ClientCallback
        Private server As String
        Private port As Integer
        Private running As Boolean = False
        Private transfers As Integer = 0
        Private receivedFolder As String = "downloads"
        Private incomingName As String = ""
        Private outgoingName As String = ""
        Private percentReceived As Integer = 0
        Private percentSent As Integer = 0
        Private cancelIncoming As Boolean = False
        Private cancelOutgoing As Boolean = False
        Private started As DateTime = DateTime.Now
        Private moved As Long = 0

        Public Sub New(callback As ClientCallback)
            ClientCallbackObject = callback
        End Sub

        ''' <summary>
        ''' Checks that the server answers on the port; transfers then connect to it one by one.
        ''' </summary>
        Public Sub Connect(ip As String, port As Integer)
            server = ip
            Me.port = port
            cancelIncoming = False
            cancelOutgoing = False
            Try
                Using probe As New TcpClient(ip, port)
                    Dim writer As New BinaryWriter(probe.GetStream())
                    writer.Write("HELLO")
                End Using
                running = True
            Catch ex As Exception
                running = False
            End Try
        End Sub

        Public Sub StopRunning()
            running = False
            cancelIncoming = True
            cancelOutgoing = True
        End Sub

        ''' <summary>
        ''' True while connected, and after StopRunning until the last transfer has ended.
        ''' </summary>
        Public Function isClientRunning() As Boolean
            Return running OrElse transfers > 0
        End Function

        Public Function GetLocalIpAddress() As IPAddress
            For Each address In Dns.GetHostAddresses(Dns.GetHostName())
                If address.AddressFamily = AddressFamily.InterNetwork Then Return address
            Next
            Return IPAddress.Loopback
        End Function

        Public Sub SetReceivedFilesFolder(path As String)
            receivedFolder = path
        End Sub

        Public Function GetIncomingFileName() As String
            Return incomingName
        End Function

        Public Function GetOutgoingFileName() As String
            Return outgoingName
        End Function

        Public Function GetPercentOfFileReceived() As Integer
            Return percentReceived
        End Function

        Public Function GetPercentOfFileSent() As Integer
            Return percentSent
        End Function

        Public Function GetMbps() As String
            Dim seconds As Double = (DateTime.Now - started).TotalSeconds
            Return (If(seconds > 0, moved * 8 / 1000000 / seconds, 0)).ToString("0.00") & " Mbps"
        End Function

        Public Sub CancelIncomingFileTransfer()
            cancelIncoming = True
        End Sub

        Public Sub CancelOutgoingFileTransfer()
            cancelOutgoing = True
        End Sub

        Public Sub SendFile(localPath As String)
            cancelOutgoing = False
            StartTransfer(Sub() Upload(localPath))
        End Sub

        Public Sub GetFile(serverPath As String)
            cancelIncoming = False
            StartTransfer(Sub() Download(serverPath))
        End Sub

        Private Sub StartTransfer(work As Action)
            Interlocked.Increment(transfers)
            Dim worker As New Thread(Sub()
                                         Try
                                             work()
                                         Catch ex As Exception
                                             Report("ERR: " & ex.Message)
                                         Finally
                                             Interlocked.Decrement(transfers)
                                         End Try
                                     End Sub)
            worker.IsBackground = True
            worker.Start()
        End Sub

        Private Sub Upload(localPath As String)
            outgoingName = Path.GetFileName(localPath)
            percentSent = 0
            Using source As FileStream = File.OpenRead(localPath), connection As New TcpClient(server, port)
                Dim stream As NetworkStream = connection.GetStream()
                Dim writer As New BinaryWriter(stream)
                writer.Write("PUT")
                writer.Write(outgoingName)
                writer.Write(source.Length)
                Report("Sending file: " & outgoingName)
                If Copy(source, stream, source.Length, cancelOutgoing, percentSent) Then
                    Report(New BinaryReader(stream).ReadString())
                Else
                    Report("<-Aborted.")
                End If
            End Using
        End Sub

        Private Sub Download(serverPath As String)
            incomingName = Path.GetFileName(serverPath.Replace("\", "/"))
            percentReceived = 0
            Using connection As New TcpClient(server, port)
                Dim stream As NetworkStream = connection.GetStream()
                Dim writer As New BinaryWriter(stream)
                Dim reader As New BinaryReader(stream)
                writer.Write("GET")
                writer.Write(serverPath)
                Dim length As Long = reader.ReadInt64()
                If length < 0 Then
                    Report(reader.ReadString())
                    Return
                End If
                Directory.CreateDirectory(receivedFolder)
                Dim target As String = Path.Combine(receivedFolder, incomingName)
                Report("Receiving file: " & incomingName)
                Dim complete As Boolean
                Using file As FileStream = IO.File.Create(target)
                    complete = Copy(stream, file, length, cancelIncoming, percentReceived)
                End Using
                If complete Then
                    Report("->Done")
                Else
                    IO.File.Delete(target)
                    Report("->Aborted.")
                End If
            End Using
        End Sub

        ''' <summary>
        ''' Moves length bytes, keeping the percentage and speed up to date; False when cancelled.
        ''' </summary>
        Private Function Copy(source As Stream, target As Stream, length As Long, ByRef cancel As Boolean, ByRef percent As Integer) As Boolean
            Dim buffer(65535) As Byte
            Dim done As Long = 0
            started = DateTime.Now
            moved = 0
            While done < length
                If cancel Then Return False
                Dim count As Integer = source.Read(buffer, 0, CInt(Math.Min(buffer.Length, length - done)))
                If count = 0 Then Throw New EndOfStreamException()
                target.Write(buffer, 0, count)
                done += count
                moved = done
                percent = CInt(done * 100 \ length)
            End While
            percent = 100
            Return True
        End Function

        Private Sub Report(text As String)
            Try
                ClientCallbackObject(Encoding.UTF8.GetBytes(text), 255)
            Catch ex As Exception
                ' The form that shows the status may have closed meanwhile.
            End Try
        End Sub
    End Class
End Namespace
