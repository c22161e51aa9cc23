' Stand-in for the outside ArOZ_Network library's text client, which no registry serves.
' Frames on the wire: the client sends its name once, then (target, length, bytes) per message;
' the server sends (sender ID, length, bytes), the ID empty for the host.
Imports System.IO
Imports System.Net.Sockets
Imports System.Text
Imports System.Threading

Namespace ArOZ_Network
    Public Class Client
        Public Event Connected()
        Public Event Disconnected()
        Public Event errEncounter(ex As Exception)
        Public Event DataReceived(Data As Byte(), ID As String)
        Private tcp As TcpClient
        Private writer As BinaryWriter
        ' Events from the receiving thread are raised on the thread that called Connect.
        Private context As SynchronizationContext
        Private closing As Boolean = False

        Public Sub Connect(ip As String, port As Integer, name As String)
            context = If(SynchronizationContext.Current, New SynchronizationContext())
            Try
                tcp = New TcpClient()
                tcp.Connect(ip, port)
                writer = New BinaryWriter(tcp.GetStream())
                writer.Write(name)
                writer.Flush()
                Dim receiver As New Thread(AddressOf Receive)
                receiver.IsBackground = True
                receiver.Start(New BinaryReader(tcp.GetStream()))
                RaiseEvent Connected()
            Catch ex As Exception
                RaiseEvent errEncounter(ex)
            End Try
        End Sub

        Private Sub Receive(reader As BinaryReader)
            Try
                Do
                    Dim id As String = reader.ReadString()
                    Dim data As Byte() = reader.ReadBytes(reader.ReadInt32())
                    context.Post(Sub() RaiseEvent DataReceived(data, id), Nothing)
                Loop
            Catch ex As Exception
                If Not closing Then context.Post(Sub() RaiseEvent Disconnected(), Nothing)
            End Try
        End Sub

        Public Sub SendData(data As Byte(), targetID As String)
            Try
                SyncLock Me
                    writer.Write(If(targetID, ""))
                    writer.Write(data.Length)
                    writer.Write(data)
                    writer.Flush()
                End SyncLock
            Catch ex As Exception
                RaiseEvent errEncounter(ex)
            End Try
        End Sub

        Public Sub Disconnect()
            closing = True
            If tcp IsNot Nothing Then tcp.Close()
        End Sub

        Public Shared Function Convert2Ascii(text As String) As Byte()
            Return Encoding.UTF8.GetBytes(text)
        End Function

        Public Shared Function ConvertFromAscii(data As Byte()) As String
            Return Encoding.UTF8.GetString(data)
        End Function
    End Class
End Namespace
