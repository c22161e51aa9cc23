' Runs a borderless desktop character window that the user drags with the left mouse button and
' that is held to the screen's bottom or corner according to the "ghost.alignmenttodesktop"
' setting. Its appearance is drawn through RenderController from three shared fields: two layer
' ids and an expression id. A timer blinks the eyes by rendering frames 100 and 101 between those
' expressions. Settings and a plugin message item are read from text stores under the application
' folder; dropped files are handed to TCPComm, and messages a plugin leaves in the API store are
' shown in the balloon.
Imports System.IO
Imports System.Text

Imports System.Net.Sockets
Imports System.Threading
Imports System.Threading.Thread

Public Class ghost
    Dim IsFormBeingDragged As Boolean = False
    Dim MouseDownX As Integer
    Dim MouseDownY As Integer
    Dim debugger As DebugWindow
    Dim screenWidth As Integer = Screen.PrimaryScreen.Bounds.Width
    Dim screenHeight As Integer = Screen.PrimaryScreen.Bounds.Height
    Dim eyeclosed As Boolean = False
    ''' <summary>
    ''' Read once, when the form is built, so a changed setting takes effect only after the form is
    ''' created again.
    ''' </summary>
    Dim ghostalignment As String = ReadConfig("ghost.alignmenttodesktop")
    Public clothid As Integer = 0
    Public clothid2 As Integer = 0
    Public expressid As Integer = 0
    Dim fileloc As String = ""
    Dim cc As New ChatController
    Dim rc As New RenderController


    Private Sub ghost_MouseDown(sender As Object, e As MouseEventArgs) Handles Me.MouseDown
        If e.Button = Windows.Forms.MouseButtons.Left Then
            IsFormBeingDragged = True
            MouseDownX = e.X
            MouseDownY = e.Y
        End If
    End Sub

    Private Sub ghost_MouseUp(sender As Object, e As MouseEventArgs) Handles Me.MouseUp
        If e.Button = Windows.Forms.MouseButtons.Left Then
            IsFormBeingDragged = False
        End If
    End Sub

    ''' <summary>
    ''' The form moves by the cursor's offset from the point where the button was pressed, so the
    ''' grabbed spot stays under the cursor. "fixed" locks both axes and "toground" locks only Y;
    ''' any other value moves freely.
    ''' </summary>
    Private Sub ghost_MouseMove(sender As Object, e As MouseEventArgs) Handles Me.MouseMove
        If IsFormBeingDragged Then
            Dim temp As Point = New Point
            If ghostalignment = "fixed" Then
                temp.X = Me.Location.X
            Else
                temp.X = Me.Location.X + (e.X - MouseDownX)
            End If

            If ghostalignment = "toground" Or ghostalignment = "fixed" Then
                temp.Y = Me.Location.Y
            Else
                temp.Y = Me.Location.Y + (e.Y - MouseDownY)
            End If
            Me.Location = temp
        End If
    End Sub


    Private Sub Button1_Click(sender As Object, e As EventArgs)
        TCPComm.Show()
    End Sub


    Private Sub ghost_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        'Load the ghost to buttom
        Me.Left = screenWidth - Me.Width
        Me.Top = screenHeight - Me.Height

        ' Runs before TopMost and the transparency key are set.
        ApplyLastLayer()

        Me.TopMost = True

        ' ReadConfig returns an Object holding text, so this comparison and the colour arguments
        ' rely on implicit conversion; the setting must be Boolean text and each channel must be a
        ' number from 0 to 255.
        If ReadConfig("ghost.transparent.enable") = True Then
            Me.TransparencyKey = Color.FromArgb(ReadConfig("ghost.transparent.r"), ReadConfig("ghost.transparent.g"), ReadConfig("ghost.transparent.b"))
        End If

        'Let ghost shell be able to drag object into
        Me.AllowDrop = True

    End Sub

    Private Sub ghost_MouseDoubleClick(sender As Object, e As MouseEventArgs) Handles Me.MouseDoubleClick
        rc.delay(0.1)
        ' Stops a pending expression reset so it cannot fire while the random chat is under way.
        ResetExpression.Enabled = False 'Reset the expression when random chat
        IsFormBeingDragged = False 'Disable drag when double click
        cc.RandomChat("chat")
    End Sub

    Public Sub StartCountDownReset()
        ResetExpression.Enabled = True
    End Sub

    Public Sub UpdateRender()
        rc.UpdateRender(clothid, clothid2, expressid)
    End Sub

    ''' <summary>
    ''' Blink cycle: open at 4500 ms renders 100 for 30 ms, then 101 for 400 ms, then 100 again for
    ''' 30 ms, then the current expression for 4500 ms. Any state outside these pairs, such as the
    ''' form's starting interval, falls to the Else branch.
    ''' </summary>
    Private Sub Timer1_Tick(sender As Object, e As EventArgs) Handles Timer1.Tick
        ' It is abit random for me to do the eye blinking idles
        ' So i let the timer do it

        Dim rc As RenderController = New RenderController
        If eyeclosed = True And Timer1.Interval = 30 Then
            rc.UpdateRender(clothid, clothid2, expressid)
            Timer1.Interval = 4500
            eyeclosed = False
        ElseIf eyeclosed = False And Timer1.Interval = 4500 Then
            rc.UpdateRender(clothid, clothid2, 100) 'Eye Blinking
            Timer1.Interval = 30
        ElseIf eyeclosed = True And Timer1.Interval = 400 Then
            rc.UpdateRender(clothid, clothid2, 100)
            Timer1.Interval = 30
        Else
            rc.UpdateRender(clothid, clothid2, 101)
            eyeclosed = True
            Timer1.Interval = 400
        End If
        GC.Collect()
    End Sub


    Public Sub ApplyLastLayer()
        ' If a value is missing or not numeric, that statement is skipped and the id stays 0.
        On Error Resume Next
        Dim aconfig As ArConfig = New ArConfig
        Dim configloc As String = Application.StartupPath & "\config\"
        Dim render As New RenderController

        ' A stored value such as "surface3" becomes layer id 3.
        Dim l1ID As Integer = aconfig.ReadConfig(configloc, "currentl1").Replace("surface", "")
        Dim l2ID As Integer = aconfig.ReadConfig(configloc, "currentl2").Replace("surface", "")
        clothid = l1ID
        clothid2 = l2ID
        expressid = 0
        render.UpdateRender(clothid, l2ID, expressid)
    End Sub

    ''' <summary>
    ''' The return type is undeclared, so the result is an Object holding the trimmed text.
    ''' </summary>
    Public Function ReadConfig(item As String)
        Dim aconfig As ArConfig = New ArConfig
        Dim configloc As String = Application.StartupPath & "\config\"
        Return aconfig.ReadConfig(configloc, item).Trim
    End Function

    Public Function ReadAPI(aroname As String, apiRelativeDirectory As String, item As String)
        Dim aconfig As ArConfig = New ArConfig
        Dim configloc As String = Application.StartupPath & "\" & apiRelativeDirectory
        Return aconfig.ReadAPI(aroname, configloc, item).Trim
    End Function

    Public Sub WriteAPI(aroname As String, apiRelativeDirectory As String, item As String, newcontent As String)
        Dim aconfig As ArConfig = New ArConfig
        Dim configloc As String = Application.StartupPath & "\" & apiRelativeDirectory
        aconfig.WriteAPI(aroname, configloc, item, newcontent)
    End Sub

    Private Sub ghost_DragDrop(sender As Object, e As DragEventArgs) Handles Me.DragDrop
        Dim droppedFiles() As String = e.Data.GetData(DataFormats.FileDrop)
        Dim fileaddr = New StringBuilder

        For Each vFile In droppedFiles
            ' Each path is followed by "|", so dropping "a.txt" and "b.txt" gives "a.txt|b.txt|".
            fileaddr.Append(vFile + "|")
        Next

        fileloc = fileaddr.ToString
        TCPComm.Show()
        TCPComm.TextBox7.Text = fileloc
        balloon.DisplayText("如要把這些檔案傳送到伺服器，按 Send File")
    End Sub

    Private Sub ghost_DragEnter(sender As Object, e As DragEventArgs) Handles Me.DragEnter
        If e.Data.GetDataPresent(DataFormats.FileDrop) Then
            e.Effect = DragDropEffects.Copy
        End If
    End Sub

    ''' <summary>
    ''' Reapplies the alignment on every tick, so the window returns to the bottom edge or corner
    ''' after the form is moved or resized.
    ''' </summary>
    Private Sub LocControl_Tick(sender As Object, e As EventArgs) Handles LocControl.Tick
        If ghostalignment = "free" Then

        ElseIf ghostalignment = "toground" Then
            If Not Me.Top = screenHeight - Me.Height Then
                Me.Top = screenHeight - Me.Height
            End If
        ElseIf ghostalignment = "fixed" Then
            Me.Left = screenWidth - Me.Width
            Me.Top = screenHeight - Me.Height
        End If

    End Sub

    Private Sub ghost_MouseClick(sender As Object, e As MouseEventArgs) Handles Me.MouseClick
        On Error Resume Next
        If e.Button = MouseButtons.Right Then
            GhostMenu.Show()

        End If
    End Sub

    ''' <summary>
    ''' Fires once after StartCountDownReset, then disables itself; the cleared expression is drawn
    ''' when the blink cycle next renders expressid.
    ''' </summary>
    Private Sub ResetExpression_Tick(sender As Object, e As EventArgs) Handles ResetExpression.Tick
        expressid = 0
        ResetExpression.Enabled = False
    End Sub

    Private Sub APIUpdate_Tick(sender As Object, e As EventArgs) Handles APIUpdate.Tick
        Dim balloonRx As String = ReadAPI("api", "plugins\API\", "balloon.rx")
        If balloonRx <> "" Then
            'Found some message
            balloon.DisplayText(balloonRx)
            ' Clearing the item after showing it stops the next poll from showing the same message
            ' again.
            WriteAPI("api", "plugins\API\", "balloon.rx", "")
        End If
    End Sub
End Class
