Imports System.IO
''' <summary>
''' Settings and plug-in API store. A setting is its own file in the folder, item.txt or item.aro;
''' a plug-in API file holds one item=value entry a line.
''' </summary>
Public Class ArConfig
    ''' <summary>
    ''' Returns the text of the item's file, or Nothing when the item has none.
    ''' </summary>
    Public Function ReadConfig(folder As String, item As String) As String
        For Each extension In {".txt", ".aro"}
            If File.Exists(folder & item & extension) Then Return File.ReadAllText(folder & item & extension)
        Next
        Return Nothing
    End Function

    Public Sub WriteConfig(folder As String, item As String, content As String)
        File.WriteAllText(folder & item & ".txt", content)
    End Sub

    ''' <summary>
    ''' Returns the value of the entry in folder\aroname.aro, or Nothing when the file or entry is missing.
    ''' </summary>
    Public Function ReadAPI(aroname As String, folder As String, item As String) As String
        If Not File.Exists(folder & aroname & ".aro") Then Return Nothing
        For Each line In File.ReadAllLines(folder & aroname & ".aro")
            If line.StartsWith(item & "=") Then Return line.Substring(item.Length + 1)
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' Sets the entry's value, adding the entry when it is missing; the other entries stay.
    ''' </summary>
    Public Sub WriteAPI(aroname As String, folder As String, item As String, newcontent As String)
        Dim path As String = folder & aroname & ".aro"
        Dim lines As New List(Of String)
        If File.Exists(path) Then lines.AddRange(File.ReadAllLines(path))
        Dim index As Integer = lines.FindIndex(Function(line) line.StartsWith(item & "="))
        If index < 0 Then
            lines.Add(item & "=" & newcontent)
        Else
            lines(index) = item & "=" & newcontent
        End If
        File.WriteAllLines(path, lines)
    End Sub
End Class
