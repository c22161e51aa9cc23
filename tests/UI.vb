Imports System.Reflection
Imports System.Threading

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Runs the tests on one thread with a message loop, as the program's UI thread: the default form
''' instances (My.Forms) are per thread. The stand-in server is started here, on 127.0.0.1.
''' </summary>
Friend Module UI
    Private ReadOnly work As New Concurrent.BlockingCollection(Of Action)
    Private uiThread As Thread
    Friend ReadOnly ServerFiles As String = Path.Combine(Path.GetTempPath(), "aroz_server_files")

    ReadOnly Property Forms As ArOZ_Omega.My.MyProject.MyForms
        Get
            Return ArOZ_Omega.My.MyProject.Forms
        End Get
    End Property

    Sub Run(body As Action)
        If uiThread Is Nothing Then
            Server.Start(ServerFiles)
            uiThread = New Thread(Sub()
                                      Application.SetUnhandledExceptionMode(UnhandledExceptionMode.ThrowException)
                                      SynchronizationContext.SetSynchronizationContext(New WindowsFormsSynchronizationContext())
                                      For Each action In work.GetConsumingEnumerable()
                                          action()
                                      Next
                                  End Sub)
            uiThread.IsBackground = True
            uiThread.SetApartmentState(ApartmentState.STA)
            uiThread.Start()
        End If
        Dim failure As Exception = Nothing
        Dim done As New ManualResetEventSlim()
        work.Add(Sub()
                     Try
                         body()
                     Catch ex As Exception
                         failure = ex
                     Finally
                         done.Set()
                     End Try
                 End Sub)
        done.Wait()
        If failure IsNot Nothing Then Throw New Exception(failure.ToString(), failure)
    End Sub

    ''' <summary>
    ''' Lets the program's timers and events run until the condition holds or the time is up.
    ''' </summary>
    Function Pump(condition As Func(Of Boolean), Optional seconds As Double = 10) As Boolean
        Dim deadline As DateTime = DateTime.Now.AddSeconds(seconds)
        While Not condition() AndAlso DateTime.Now < deadline
            Application.DoEvents()
            Thread.Sleep(10)
        End While
        Return condition()
    End Function

    ''' <summary>
    ''' Raises an event of a form, control or timer as Windows does, through its protected On... method.
    ''' </summary>
    Sub Fire(target As Object, method As String, e As EventArgs)
        target.GetType().GetMethod(method, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(target, {e})
    End Sub

    ''' <summary>
    ''' Hands the next modal dialog (MsgBox, InputBox) to answer once it shows, while the dialog's
    ''' own loop runs.
    ''' </summary>
    Sub OnDialog(answer As Action(Of Form))
        Dim watcher As New Windows.Forms.Timer With {.Interval = 50}
        AddHandler watcher.Tick, Sub()
                                     For Each open As Form In Application.OpenForms
                                         If open.Modal Then
                                             watcher.Stop()
                                             answer(open)
                                             Return
                                         End If
                                     Next
                                 End Sub
        watcher.Start()
    End Sub

    ''' <summary>
    ''' Clicks a TCP panel button whose click waits until its text comes back. True when the click
    ''' ended within the time; else the text is put back so that it can end.
    ''' </summary>
    Function ClickEnds(button As Button, Optional seconds As Double = 15) As Boolean
        Dim text As String = button.Text
        Dim watchdog As New Windows.Forms.Timer With {.Interval = CInt(seconds * 1000)}
        AddHandler watchdog.Tick, Sub()
                                      watchdog.Stop()
                                      button.Text = text
                                  End Sub
        watchdog.Start()
        button.PerformClick()
        Dim ended As Boolean = watchdog.Enabled
        watchdog.Stop()
        Return ended
    End Function

    Private ReadOnly kept As New Dictionary(Of String, Byte())

    ''' <summary>
    ''' Remembers a file (or that it is missing) so that Restore puts it back after the test.
    ''' </summary>
    Function Keep(file As String) As String
        If Not kept.ContainsKey(file) Then kept(file) = If(IO.File.Exists(file), IO.File.ReadAllBytes(file), Nothing)
        Return file
    End Function

    Sub Restore()
        For Each entry In kept
            If entry.Value Is Nothing Then File.Delete(entry.Key) Else File.WriteAllBytes(entry.Key, entry.Value)
        Next
        kept.Clear()
    End Sub

    Sub SetConfig(item As String, value As String)
        File.WriteAllText(Keep(Path.Combine(Application.StartupPath, "config", item & ".txt")), value)
    End Sub

    ''' <summary>
    ''' Writes a sentence bank into the config folder in code page 950, as the program reads it.
    ''' </summary>
    Sub SetBank(name As String, text As String)
        File.WriteAllText(Keep(Path.Combine(Application.StartupPath, "config", name & ".aro")), text, System.Text.Encoding.GetEncoding(950))
    End Sub

    ''' <summary>
    ''' Writes surfaceN.png into the ghost folder: transparent but for the area in the colour.
    ''' </summary>
    Sub SetSurface(id As Integer, colour As Color, area As Rectangle)
        Dim folder As String = Path.Combine(Application.StartupPath, "ghost", File.ReadAllText(Path.Combine(Application.StartupPath, "config", "ghostfolder.txt")).Trim())
        Using image As New Bitmap(228, 355), g As Graphics = Graphics.FromImage(image)
            g.FillRectangle(New SolidBrush(colour), area)
            image.Save(Keep(Path.Combine(folder, "surface" & id & ".png")), Imaging.ImageFormat.Png)
        End Using
    End Sub

    Function Pixel(x As Integer, y As Integer) As Integer
        Return CType(Forms.ghost.BackgroundImage, Bitmap).GetPixel(x, y).ToArgb()
    End Function
End Module

''' <summary>
''' Puts back the program's files that a test changed.
''' </summary>
Public MustInherit Class ProgramTest
    Implements IDisposable

    Public Sub Dispose() Implements IDisposable.Dispose
        Restore()
    End Sub
End Class
