' Builds the character picture shown on the ghost form by stacking three image layers over a base
' surface, each stretched to 228 by 355 pixels. UpdateRender loads each layer through LoadBitMap,
' resizes it with ResizeBitmap and hands the results to refreshimage, which composites them,
' disposes the inputs and swaps the form's background. ReadConfig and delay are helpers that
' SyncBox also uses.
Imports System.Drawing
Public Class RenderController
    ''' <summary>
    ''' Resolved once, when the object is created, from the ghostfolder setting, and it always ends
    ''' with a backslash.
    ''' </summary>
    Private ghostlocation As String = Application.StartupPath & "\ghost\" & ReadConfig("ghostfolder") & "\"
    Private eyelayer As Integer = 0

    ''' <summary>
    ''' Accepts a name with or without ".png". It looks first in the ghost folder, then in that
    ''' folder's inf subfolder, and otherwise loads TR.png from the shared ghost folder.
    ''' </summary>
    Function LoadBitMap(ByVal name As String)
        If name.Contains(".png") Then
            name = name.Replace(".png", "")
        End If
        Dim myresult As Bitmap
        If My.Computer.FileSystem.FileExists(ghostlocation & name & ".png") Then
            myresult = Image.FromFile((ghostlocation & name & ".png").Replace("\", "/"))
        ElseIf My.Computer.FileSystem.FileExists(ghostlocation & "\inf\" & name & ".png") Then
            myresult = Image.FromFile((ghostlocation & "\inf\" & name & ".png").Replace("\", "/"))
        Else
            myresult = Image.FromFile((Application.StartupPath & "\ghost\" & "TR.png").Replace("\", "/"))

        End If
        Return myresult
    End Function
    Private Sub refreshimage(ByVal background As Bitmap, ByVal layer1 As Bitmap, ByVal layer2 As Bitmap, ByVal layer3 As Bitmap, ByVal l1x As Integer, ByVal l1y As Integer, ByVal l2x As Integer, ByVal l2y As Integer, ByVal l3x As Integer, ByVal l3y As Integer)
        Dim bmpTemp As New Bitmap(228, 355)
        Dim g As Graphics = Graphics.FromImage(bmpTemp)
        ' The built-in TR resource is drawn first, then the background and the layers in order, so
        ' later layers cover earlier ones.
        g.DrawImage(My.Resources.TR, 0, 0)
        g.DrawImage(background, 0, 0)
        g.DrawImage(layer1, l1x, l1y)
        g.DrawImage(layer2, l2x, l2y)
        g.DrawImage(layer3, l3x, l3y)
        g.Dispose()
        ' The inputs are consumed here, so callers must not use these bitmaps after this call.
        background.Dispose()
        layer1.Dispose()
        layer2.Dispose()
        layer3.Dispose()

        ' The old picture is freed once the new one is in place.
        Dim oldimage As Image = ghost.BackgroundImage
        ghost.BackgroundImage = Nothing
        ghost.BackgroundImage = bmpTemp
        If oldimage IsNot Nothing Then oldimage.Dispose()
        ghost.Refresh()
    End Sub

    Function ResizeBitmap(ByVal bitmapToResize As Bitmap)
        Dim bmpTemp As New Bitmap(228, 355)
        Dim g As Graphics = Graphics.FromImage(bmpTemp)
        g.DrawImage(bitmapToResize, 0, 0, 228, 355)
        g.Dispose()
        ' Every caller passes a freshly loaded image and keeps only the resized copy.
        bitmapToResize.Dispose()
        Return bmpTemp
    End Function

    Sub UpdateRender(ByVal clothesid As Integer, ByVal clothesidl2 As Integer, ByVal expressionid As Integer)
        Dim background As Bitmap = LoadBitMap("surface0")
        background = ResizeBitmap(background)
        Dim layer1 As Bitmap
        Dim layer2 As Bitmap
        Dim layer3 As Bitmap
        'Layer 1 setup
        If clothesid = 0 Then
            layer1 = LoadBitMap("surface" & ghost.clothid)
            layer1 = ResizeBitmap(layer1)
        Else
            layer1 = LoadBitMap("surface" & clothesid)
            layer1 = ResizeBitmap(layer1)
            ghost.clothid = clothesid
        End If

        'Layer 2 setup
        If clothesidl2 = 0 Then
            layer2 = LoadBitMap("TR")
            layer2 = ResizeBitmap(layer2)
        Else
            layer2 = LoadBitMap("surface" & clothesidl2)
            layer2 = ResizeBitmap(layer2)
        End If

        'Layer 3 setup
        If expressionid = 0 Then
            layer3 = LoadBitMap("TR")
            layer3 = ResizeBitmap(layer3)
        Else
            layer3 = LoadBitMap("surface" & expressionid)
            layer3 = ResizeBitmap(layer3)
            ' Ids 100 and 101 are drawn but not remembered, so ghost.expressid keeps the last
            ' other expression. For example, UpdateRender(0, 0, 5) draws surface0, the stored
            ' outfit, TR and surface5, and sets expressid to 5.
            If expressionid = 101 Or expressionid = 100 Then
            Else
                ghost.expressid = expressionid
            End If

        End If

        refreshimage(background, layer1, layer2, layer3, 0, 0, 0, 0, 0, 0)
    End Sub

    Function ReadConfig(ByVal item As String)
        Try
            Dim ac As New ArConfig
            Dim settingfolder As String = Application.StartupPath & "\config\"
            ' Any exception yields Nothing, so callers must handle a Nothing result.
            Return ac.ReadConfig(settingfolder, item).Trim
        Catch ex As Exception
            Return Nothing
        End Try

    End Function

    ''' <summary>
    ''' Fractional seconds round up to a 10 ms step: 0.015 gives two passes, which is 20 ms.
    ''' </summary>
    Sub delay(ByVal seconds As Double)
        Dim i As Integer = 0
        ' Waits in 10 ms steps and pumps messages so the UI stays responsive. For example, 2
        ' gives 2000 ms, which is 200 passes.
        While i < seconds * 1000
            i = i + 10

            System.Threading.Thread.Sleep(10)
            System.Windows.Forms.Application.DoEvents()
        End While
    End Sub
End Class
