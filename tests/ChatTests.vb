Imports System.Threading
Imports ArOZ_Omega

Public Class ChatTests
    Inherits ProgramTest

    <Fact>
    Sub DoubleClickChatsASentenceWithItsDelayAndExpressionThenResets()
        Run(Sub()
                ' The one-sentence bank mixes two texts with a delay(1) command and an interface=9
                ' command. The asserts below expect the handler to take at least one second, leave
                ' only the last text in the balloon and set expression 9.
                SetBank("chat", "{你好|delay(1)|interface=9|再見}")
                Dim ghost As ghost = Forms.ghost
                ghost.expressid = 0
                Dim started As DateTime = DateTime.Now
                Fire(ghost, "OnMouseDoubleClick", New MouseEventArgs(MouseButtons.Left, 2, 5, 5, 0))
                ' The double-click handler returns only after the delay has run, so the elapsed
                ' time is measured around Fire alone.
                Assert.True((DateTime.Now - started).TotalSeconds >= 1)
                Assert.Equal("再見", Forms.balloon.Label1.Text)
                Assert.Equal(9, ghost.expressid)
                ' Each command the controller carries out is logged to the debug window with this
                ' prefix.
                Assert.Contains("Chat Controller Applied CMD: interface=9", Forms.DebugWindow.TextBox1.Text)
                ' Applying an expression starts the ResetExpression timer, and a single tick of it
                ' puts the expression back to 0.
                Assert.True(ghost.ResetExpression.Enabled)
                Fire(ghost.ResetExpression, "OnTick", EventArgs.Empty)
                Assert.Equal(0, ghost.expressid)
            End Sub)
    End Sub

    <Fact>
    Sub EverySentenceOfTheBankCanComeAndNoEmptyOne()
        Run(Sub()
                ' Two one-line sentences, with a trailing line break that must not add an empty
                ' draw.
                SetBank("chat", "{a}" & vbCrLf & "{b}" & vbCrLf)
                Dim seen As New HashSet(Of String)
                ' Forty draws, each from a new controller, so that both sentences turn up with
                ' near certainty.
                For draw = 1 To 40
                    seen.Add(New ChatController().GetRandomSentence("chat"))
                    Thread.Sleep(15) ' Random is seeded from the clock
                Next
                ' The expected strings keep the opening brace but drop the closing one, because
                ' that is how GetRandomSentence returns them.
                Assert.True(seen.SetEquals({"{a", "{b"}), String.Join(",", seen))
                ' Each read closes the bank, so it can be rewritten at once.
                File.Open(Path.Combine(Application.StartupPath, "config", "chat.aro"), FileMode.Open, FileAccess.ReadWrite, FileShare.None).Close()
            End Sub)
    End Sub

    <Fact>
    Sub DebugWindowWritesAndReadsTheTestSetting()
        Run(Sub()
                ' The test setting file is deleted first, so the first read command finds nothing.
                File.Delete(Keep(Path.Combine(Application.StartupPath, "config", "test.txt")))
                Dim debug As DebugWindow = Forms.DebugWindow
                debug.Show()
                ' Each pair is a command typed into TextBox2 and the text that TextBox1 must end
                ' with afterwards. The read fails before any file exists and the write step also
                ' ends with READ ERROR. The second read then returns the text the write stored.
                For Each entry In {({"TestReadConfig", "READ ERROR"}), ({"TestWriteConfig", "READ ERROR"}), ({"TestReadConfig", "You are Welcome."})}
                    debug.TextBox2.Text = entry(0)
                    debug.Button1.PerformClick()
                    Assert.EndsWith(entry(1), debug.TextBox1.Text)
                    ' The command box is cleared after every click.
                    Assert.Equal("", debug.TextBox2.Text)
                Next
                debug.Close()
            End Sub)
    End Sub
End Class
