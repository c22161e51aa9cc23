' Stand-in for the ArOZ server that the TCP control panel talks to, which is another program.
' Listens on 127.0.0.1: text on port 1010 (the host answers, or relays to a named client) and
' files on port 1011, kept in the folder given as the first argument (default: server_files).
' The frames are those of the ArOZ_Network stand-in in stubs/ArOZ_Network.
Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Text
Imports System.Threading

Public Module Server
    Private ReadOnly clients As New Dictionary(Of String, BinaryWriter)
    Private folder As String

    Sub Main(args As String())
        Start(If(args.Length > 0, args(0), "server_files"))
        Console.WriteLine("Listening on 127.0.0.1:1010 (text) and 127.0.0.1:1011 (files in " & folder & ")")
        Thread.Sleep(Timeout.Infinite)
    End Sub

    Public Sub Start(filesFolder As String)
        folder = filesFolder
        Directory.CreateDirectory(folder)
        Listen(1010, AddressOf ServeText)
        Listen(1011, AddressOf ServeFiles)
    End Sub

    Private Sub Listen(port As Integer, serve As Action(Of TcpClient))
        Dim listener As New TcpListener(IPAddress.Loopback, port)
        listener.Start()
        Background(Sub()
                       Do
                           Dim connection As TcpClient = listener.AcceptTcpClient()
                           Background(Sub() serve(connection))
                       Loop
                   End Sub)
    End Sub

    Private Sub Background(work As Action)
        Dim worker As New Thread(Sub()
                                     Try
                                         work()
                                     Catch ex As Exception When Not TypeOf ex Is ThreadAbortException
                                         Console.WriteLine(ex.Message)
                                     End Try
                                 End Sub)
        worker.IsBackground = True
        worker.Start()
    End Sub

    ''' <summary>
    ''' A message with no target is for the host, which answers it; one with a target is relayed.
    ''' </summary>
    Private Sub ServeText(connection As TcpClient)
        Dim reader As New BinaryReader(connection.GetStream())
        Dim writer As New BinaryWriter(connection.GetStream())
        Dim name As String = reader.ReadString().Trim()
        SyncLock clients
            clients(name) = writer
        End SyncLock
        Try
            Do
                Dim target As String = reader.ReadString()
                Dim data As Byte() = reader.ReadBytes(reader.ReadInt32())
                Console.WriteLine(name & " -> " & If(target = "", "Host", target) & ": " & Encoding.UTF8.GetString(data))
                Dim peer As BinaryWriter = Nothing
                SyncLock clients
                    clients.TryGetValue(target, peer)
                End SyncLock
                If target = "" Then
                    Send(writer, "", Encoding.UTF8.GetBytes("Received: " & Encoding.UTF8.GetString(data)))
                ElseIf peer IsNot Nothing Then
                    Send(peer, name, data)
                Else
                    Send(writer, "", Encoding.UTF8.GetBytes("No client named " & target & " is connected."))
                End If
            Loop
        Catch ex As IOException
            Console.WriteLine(name & " left.")
        Finally
            SyncLock clients
                If clients.ContainsKey(name) AndAlso clients(name) Is writer Then clients.Remove(name)
            End SyncLock
            connection.Close()
        End Try
    End Sub

    Private Sub Send(writer As BinaryWriter, id As String, data As Byte())
        SyncLock writer
            writer.Write(id)
            writer.Write(data.Length)
            writer.Write(data)
            writer.Flush()
        End SyncLock
    End Sub

    Private Sub ServeFiles(connection As TcpClient)
        Using connection
            Dim stream As NetworkStream = connection.GetStream()
            Dim reader As New BinaryReader(stream)
            Dim writer As New BinaryWriter(stream)
            Dim command As String = reader.ReadString()
            If command = "PUT" Then
                Dim target As String = Path.Combine(folder, reader.ReadString())
                Dim remaining As Long = reader.ReadInt64()
                ' The bytes go to a .part file first, so an aborted upload leaves no file behind.
                Try
                    Using file As FileStream = IO.File.Create(target & ".part")
                        Dim buffer(65535) As Byte
                        While remaining > 0
                            Dim count As Integer = stream.Read(buffer, 0, CInt(Math.Min(buffer.Length, remaining)))
                            If count = 0 Then Throw New EndOfStreamException("Upload aborted: " & target)
                            file.Write(buffer, 0, count)
                            remaining -= count
                        End While
                    End Using
                    IO.File.Delete(target)
                    IO.File.Move(target & ".part", target)
                    writer.Write("<-Done")
                Finally
                    IO.File.Delete(target & ".part")
                End Try
            ElseIf command = "GET" Then
                Dim requested As String = reader.ReadString()
                Dim source As String = Path.Combine(folder, requested)
                If IO.File.Exists(source) Then
                    Using file As FileStream = IO.File.OpenRead(source)
                        writer.Write(file.Length)
                        file.CopyTo(stream)
                    End Using
                Else
                    writer.Write(-1L)
                    writer.Write("ERR: No such file on the server: " & requested)
                End If
            End If
        End Using
    End Sub
End Module
