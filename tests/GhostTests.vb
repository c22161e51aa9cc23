Imports ArOZ_Omega

Public Class GhostTests
    Inherits ProgramTest

    ''' <summary>
    ''' Colours are compared as ARGB integers, because Color equality also compares names and so a
    ''' named colour never equals the same colour read from a pixel.
    ''' </summary>
    Private ReadOnly red As Integer = Color.Red.ToArgb(), green As Integer = Color.Lime.ToArgb()
    Private ReadOnly blue As Integer = Color.Blue.ToArgb(), yellow As Integer = Color.Yellow.ToArgb()

    ''' <summary>
    ''' Surface 0 red all over, clothes 7 green on the left half, layer 8 blue on the top half and
    ''' expression 9 yellow in the top-left corner.
    ''' </summary>
    Private Sub SetLayers()
        ' 228 by 355 is the whole surface. The other layers cover its left half (114), its top
        ' half (177) and its top-left quarter corner (57 by 88).
        SetSurface(0, Color.Red, New Rectangle(0, 0, 228, 355))
        SetSurface(7, Color.Lime, New Rectangle(0, 0, 114, 355))
        SetSurface(8, Color.Blue, New Rectangle(0, 0, 228, 177))
        SetSurface(9, Color.Yellow, New Rectangle(0, 0, 57, 88))
    End Sub

    <Fact>
    Sub StartShowsTheGhostBottomRightOnTopWithTheConfiguredLayersAndKey()
        Run(Sub()
                SetLayers()
                ' currentl1 and currentl2 choose the clothes and layer surfaces that are drawn at
                ' start.
                SetConfig("currentl1", "surface7")
                SetConfig("currentl2", "surface8")
                SetConfig("ghost.transparent.r", "1")
                ' Setting the default instance to Nothing disposes it, so the next access builds a
                ' new ghost that loads the settings written above.
                Forms.ghost = Nothing
                Dim ghost As ghost = Forms.ghost
                ghost.Show()
                Dim screen As Rectangle = Windows.Forms.Screen.PrimaryScreen.Bounds
                Assert.Equal(New Point(screen.Width - ghost.Width, screen.Height - ghost.Height), ghost.Location)
                Assert.True(ghost.TopMost)
                ' The key's red channel comes from the setting and the other two channels are 64.
                Assert.Equal(Color.FromArgb(1, 64, 64).ToArgb(), ghost.TransparencyKey.ToArgb())
                ' (170,300) lies only under surface 0, (50,300) under the clothes in the left
                ' half, and (50,150) under the top-half layer but below the expression corner.
                Assert.Equal({red, green, blue}, {Pixel(170, 300), Pixel(50, 300), Pixel(50, 150)})
            End Sub)
    End Sub

    <Fact>
    Sub RenderDrawsTheLayersInOrderAndFallsBackForMissingImages()
        Run(Sub()
                SetLayers()
                Dim render As New RenderController
                ' The arguments are clothes 7, layer 8 and expression 9, drawn in that order over
                ' surface 0.
                render.UpdateRender(7, 8, 9)
                ' (170,50) shows the layer over surface 0, and (20,20) shows the expression
                ' because it is drawn last.
                Assert.Equal({red, green, blue, blue, yellow}, {Pixel(170, 300), Pixel(50, 300), Pixel(50, 150), Pixel(170, 50), Pixel(20, 20)})
                Assert.Equal({7, 9}, {Forms.ghost.clothid, Forms.ghost.expressid})
                ' No surface 55 was set, so the corner shows the layer beneath instead of failing.
                render.UpdateRender(7, 8, 55)
                Assert.Equal(blue, Pixel(20, 20))
            End Sub)
    End Sub

    <Fact>
    Sub BlinkClosesAndReopensTheEyesThenShowsTheExpression()
        Run(Sub()
                SetLayers()
                ' Full-size cyan and magenta surfaces make each blink frame visible at any pixel.
                SetSurface(100, Color.Cyan, New Rectangle(0, 0, 228, 355))
                SetSurface(101, Color.Magenta, New Rectangle(0, 0, 228, 355))
                Dim ghost As ghost = Forms.ghost
                ' Ticks advance until the 4500 ms wait between blinks, so that the next tick
                ' starts a blink at a known step.
                While ghost.Timer1.Interval <> 4500
                    Fire(ghost.Timer1, "OnTick", EventArgs.Empty)
                End While
                ' The expression is set only now, so that the blink ends on the yellow corner.
                ghost.expressid = 9
                ' Each tick must show surface 100 for 30 ms, then 101 for 400 ms, then 100 for 30
                ' ms again, and finally the expression with the 4500 ms wait.
                For Each expected In {({Color.Cyan.ToArgb(), 30}), ({Color.Magenta.ToArgb(), 400}), ({Color.Cyan.ToArgb(), 30}), ({yellow, 4500})}
                    Fire(ghost.Timer1, "OnTick", EventArgs.Empty)
                    Assert.Equal(expected, {Pixel(20, 20), ghost.Timer1.Interval})
                Next
            End Sub)
    End Sub

    ''' <summary>
    ''' The mouse goes down at (10,10) and moves to (60,40), a drag of (50,30). With free, both
    ''' offsets apply. With toground, only the horizontal one applies and the bottom edge snaps.
    ''' With fixed, the ghost does not move and snaps to the bottom-right corner.
    ''' </summary>
    <Theory>
    <InlineData("free", 50, 30, False, False)>
    <InlineData("toground", 50, 0, False, True)>
    <InlineData("fixed", 0, 0, True, True)>
    Sub DragAndAlignmentMoveTheGhostAsTheSettingAllows(alignment As String, dx As Integer, dy As Integer, snapX As Boolean, snapY As Boolean)
        Run(Sub()
                SetConfig("ghost.alignmenttodesktop", alignment)
                Forms.ghost = Nothing
                Dim ghost As ghost = Forms.ghost
                ghost.Show()
                ghost.Location = New Point(300, 200)
                Fire(ghost, "OnMouseDown", New MouseEventArgs(MouseButtons.Left, 1, 10, 10, 0))
                Fire(ghost, "OnMouseMove", New MouseEventArgs(MouseButtons.Left, 0, 60, 40, 0))
                Fire(ghost, "OnMouseUp", New MouseEventArgs(MouseButtons.Left, 1, 60, 40, 0))
                Assert.Equal(New Point(300 + dx, 200 + dy), ghost.Location)
                ' The LocControl tick applies the alignment setting to wherever the drag left the
                ' ghost.
                Fire(ghost.LocControl, "OnTick", EventArgs.Empty)
                Dim screen As Rectangle = Windows.Forms.Screen.PrimaryScreen.Bounds
                Assert.Equal(New Point(If(snapX, screen.Width - ghost.Width, 300 + dx), If(snapY, screen.Height - ghost.Height, 200 + dy)), ghost.Location)
            End Sub)
    End Sub

    <Fact>
    Sub PluginMessageShowsOnceInTheBalloonAndIsCleared()
        Run(Sub()
                Dim api As String = Keep(Path.Combine(Application.StartupPath, "plugins", "API", "api.aro"))
                ' An unrelated entry comes before balloon.rx, to show that the tick clears only
                ' that entry's value and keeps every line in place.
                File.WriteAllLines(api, {"other=1", "balloon.rx=Hello"})
                Fire(Forms.ghost.APIUpdate, "OnTick", EventArgs.Empty)
                Assert.Equal("Hello", Forms.balloon.Label1.Text)
                ' The entry stays with an empty value, so the next tick has nothing to show.
                Assert.Equal({"other=1", "balloon.rx="}, File.ReadAllLines(api))
                ' The label is emptied by hand, so that an unwanted second display would be
                ' visible.
                Forms.balloon.Label1.Text = ""
                Fire(Forms.ghost.APIUpdate, "OnTick", EventArgs.Empty)
                Assert.Equal("", Forms.balloon.Label1.Text)
            End Sub)
    End Sub

    <Fact>
    Sub RightClickOpensTheMenuAndEachEntryItsWindow()
        Run(Sub()
                Dim menu As GhostMenu = Forms.GhostMenu
                ' Each menu button is paired with the window it must open.
                Dim entries As New Dictionary(Of Button, Form) From {{menu.Button1, Forms.TCPComm}, {menu.Button2, Forms.SyncBox}, {menu.Button3, Forms.DebugWindow}}
                For Each entry In entries
                    ' The menu hides itself after every choice, so each round right-clicks the
                    ' ghost again to reopen it.
                    Fire(Forms.ghost, "OnMouseClick", New MouseEventArgs(MouseButtons.Right, 1, 5, 5, 0))
                    Assert.True(menu.Visible)
                    entry.Key.PerformClick()
                    Assert.True(entry.Value.Visible)
                    Assert.False(menu.Visible)
                    ' The window is closed, so that the next round's visibility check starts from
                    ' a hidden window.
                    entry.Value.Close()
                Next
            End Sub)
    End Sub

    <Fact>
    Sub DroppedFilesFillTheTcpPanelQueue()
        Run(Sub()
                ' A drag that carries only text is refused (Effect stays None), while a file drop
                ' is accepted with Copy.
                Dim text As New DragEventArgs(New DataObject(DataFormats.Text, "a"), 0, 0, 0, DragDropEffects.Copy, DragDropEffects.None)
                Fire(Forms.ghost, "OnDragEnter", text)
                Assert.Equal(DragDropEffects.None, text.Effect)
                Dim files As New DataObject(DataFormats.FileDrop, New String() {"a", "b"})
                Dim enter As New DragEventArgs(files, 0, 0, 0, DragDropEffects.Copy, DragDropEffects.None)
                Fire(Forms.ghost, "OnDragEnter", enter)
                Assert.Equal(DragDropEffects.Copy, enter.Effect)
                Fire(Forms.ghost, "OnDragDrop", enter)
                Dim panel As TCPComm = Forms.TCPComm
                Assert.True(panel.Visible)
                ' Each dropped path is added to the queue text followed by a "|", which is the
                ' queue format that the TCP tests also use.
                Assert.Equal("a|b|", panel.TextBox7.Text)
                ' The balloon points the user to the Send File action.
                Assert.Contains("Send File", Forms.balloon.Label1.Text)
                ' After Button5, a drop on DropPanel leaves only "c|", so the earlier entries no
                ' longer remain in the queue.
                panel.Button5.PerformClick()
                Fire(Forms.DropPanel, "OnDragDrop", New DragEventArgs(New DataObject(DataFormats.FileDrop, New String() {"c"}), 0, 0, 0, DragDropEffects.Copy, DragDropEffects.Copy))
                Assert.Equal("c|", panel.TextBox7.Text)
                Forms.DropPanel.Close()
                panel.Close()
            End Sub)
    End Sub
End Class
