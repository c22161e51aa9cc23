Public Class ChatController
    ''' <summary>
    ''' Render Controller for applying render emotion
    ''' </summary>
    Dim rc As New RenderController
    Dim apppath As String = Application.StartupPath & "\"
    Dim config As String = apppath & "config\"
    ''' <summary>
    ''' Output Random Sentence from the given SentenceFileName (File will be read from Config folder)
    ''' </summary>
    ''' <param name="SentenceFileName">Name of the Target Sentence Bank. Example: wake, sleep, talking</param>
    Function GetRandomSentence(SentenceFileName As String)
        Dim TotalSentence As New System.Text.StringBuilder
        If SentenceFileName.Contains(".aro") = False Then SentenceFileName = SentenceFileName & ".aro"
        If My.Computer.FileSystem.FileExists(config & SentenceFileName) Then
            ' Sentence bank files must be saved in code page 950.
            Dim f As New IO.StreamReader(config & SentenceFileName, System.Text.Encoding.GetEncoding(950))
            Dim newline As String = ""
            While (f.Peek <> -1)
                newline = f.ReadLine
                ' Lines are joined without a separator, so one sentence may span several lines and
                ' its line breaks are lost.
                TotalSentence.Append(newline)
            End While
            f.Close()
            ' Each "}" ends one sentence; the leading "{" stays until RandomChat removes it.
            Dim sArray As String() = TotalSentence.ToString.Split("}")
            Dim counter = 0
            Dim rn As New Random
            ' Picks 0 to Length-2, so every sentence can come and the text after the last "}" never
            ' does. Example: "{a}{b}" splits into "{a", "{b" and "", so index 0 or 1 is chosen.
            Dim rndoutput As Integer = rn.Next(0, sArray.Length - 1)

            For Each sentence In sArray
                If counter < rndoutput Then
                    counter += 1
                ElseIf counter = rndoutput Then
                    DebugWindow.log(counter)
                    DebugWindow.log(sentence)
                    Return sentence 'If found your sentence. Return this.
                End If
                Application.DoEvents()
            Next
        Else
            Return Nothing
        End If
        Return Nothing
    End Function
    ''' <summary>
    ''' Random Chat Function. Specify which database you want to generate from and this will call GetRandomSentence() and display the chat on the balloon.
    ''' </summary>
    ''' <param name="SentenceBank">wake, sleep, talking</param>
    Function RandomChat(SentenceBank As String)

        Dim selectedSentence As String = GetRandomSentence(SentenceBank)
        If String.IsNullOrEmpty(selectedSentence) Then
            Return Nothing
        End If
        If selectedSentence.Contains("{") Then
            selectedSentence = selectedSentence.Replace("{", "")
        End If
        Dim sLength = selectedSentence.Length
        ' A trailing "|" is dropped so Split leaves no empty last command.
        If sLength > 0 AndAlso selectedSentence.Substring(sLength - 1, 1) = "|" Then
            selectedSentence = selectedSentence.Substring(0, sLength - 1)
        End If
        Dim splitted() As String = selectedSentence.Split("|")
        ' Commands run in file order, so a delay pauses between the texts and expressions around
        ' it.
        For Each command As String In splitted
            DebugWindow.log("Chat Controller Applied CMD: " & command)
            If command.Contains("interface=") Then

                If command.Contains("{") Then
                    command = command.Replace("{", "")
                End If
                Try
                    ' A non-numeric value fails the string-to-Integer conversion and that command
                    ' is skipped.
                    Dim expression As Integer = command.Replace("interface=", "")
                    ghost.expressid = expression
                    ghost.UpdateRender()
                Catch ex As Exception

                End Try

            Else

                If command.Contains("delay(") Then
                    Try
                        command = command.Replace("delay(", "")
                        command = command.Replace(")", "")
                        ' A delay that is not a whole number is skipped the same way.
                        Dim time As Integer = command
                        rc.delay(time)
                    Catch ex As Exception

                    End Try
                Else
                    If command.Length > 0 Then
                        balloon.DisplayText(command)
                    End If

                End If
            End If
        Next
        ghost.StartCountDownReset()
        Return Nothing
    End Function
    ''' <summary>
    ''' Read data in configuration folder with text file containing one entry one line. aro format is also accepted.
    ''' </summary>
    ''' <param name="item">Item's name to read</param>
    Public Function ReadConfig(item As String)
        Try
            Dim ac As New ArConfig
            Dim configfolder As String = Application.StartupPath & "\config\"
            ' Any failure, including a missing entry, returns Nothing.
            Return ac.ReadConfig(configfolder, item).Trim
        Catch ex As Exception
            Return Nothing
        End Try

    End Function
End Class
