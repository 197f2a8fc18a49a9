<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Runs the Magnifier's form on the X display in DISPLAY (with a system tray), the stand-ins in
''' stubs/ behind it, and reads the screen back.
''' </summary>
Module Desktop

    ''' <summary>
    ''' Runs the message loop for a while, so that windows show and timers tick.
    ''' </summary>
    Sub Pump(ByVal Milliseconds As Integer)
        Dim Watch As Stopwatch = Stopwatch.StartNew()
        Do
            Application.DoEvents()
            Threading.Thread.Sleep(5)
        Loop While Watch.ElapsedMilliseconds < Milliseconds
    End Sub

    ''' <summary>
    ''' Shows a new frmMagnifier, on default settings unless the saved ones are kept, hands it to
    ''' Test and disposes it, which also releases its global hotkey and tray icon.
    ''' </summary>
    Sub WithMagnifier(ByVal Test As Action(Of frmMagnifier), Optional ByVal KeepSettings As Boolean = False)
        If Not KeepSettings Then Magnifier.My.MySettings.Default.Reset()
        KeyPressDecoder.KeyPressDecoder.ClearAll()
        KeyPressDecoder.KeyPressDecoder.KeySeparator = "+"
        Dim Form As New frmMagnifier
        Try
            Form.Show()
            Pump(300)
            Test(Form)
        Finally
            ' Mono's NotifyIcon and ContextMenuStrip do not join the form's components; left to the
            ' finalizer they throw once the process is shutting down.
            For Each Component As IDisposable In {Form.notifyMenu, Form.contextNotifyMenu, Form.contextOpacityMenu, Form.contextZoomMenu, Form.contextRefreshMenu, Form.contextHotkeyMenu, Form.contextSizeMenu}
                Component.Dispose()
            Next
            Form.Dispose()
            Pump(100)
        End Try
    End Sub

    ''' <summary>
    ''' Shows a borderless window of 12-pixel squares in many colours, none of them black or white.
    ''' </summary>
    Function ShowPattern(ByVal Bounds As Rectangle) As Form
        Dim Pattern As New Bitmap(Bounds.Width, Bounds.Height)
        For x As Integer = 0 To Bounds.Width - 1
            For y As Integer = 0 To Bounds.Height - 1
                Pattern.SetPixel(x, y, Color.FromArgb(40 + ((x \ 12) * 53) Mod 180, 40 + ((y \ 12) * 97) Mod 180, 40 + ((x \ 12 + y \ 12) * 31) Mod 180))
            Next
        Next
        Dim Window As New Form With {.FormBorderStyle = FormBorderStyle.None, .StartPosition = FormStartPosition.Manual, .BackgroundImage = Pattern}
        Window.Bounds = Bounds
        Window.Show()
        Pump(200)
        Return Window
    End Function

    Function ScreenShot() As Bitmap
        Dim Shot As New Bitmap(Screen.PrimaryScreen.Bounds.Width, Screen.PrimaryScreen.Bounds.Height)
        Graphics.FromImage(Shot).CopyFromScreen(0, 0, 0, 0, Shot.Size)
        Return Shot
    End Function

    ''' <summary>
    ''' The share of sampled pixels of the form's client area that show the screen pixel they
    ''' magnify from Origin at Zoom (black outside the screen), leaving out the middle, where the
    ''' cursor may be drawn.
    ''' </summary>
    Function ShareMagnified(ByVal Form As frmMagnifier, ByVal Origin As Point, ByVal Zoom As Single) As Double
        Dim Shot As Bitmap = ScreenShot()
        Dim Client As Rectangle = Form.RectangleToScreen(Form.ClientRectangle)
        Dim Hits, Total As Integer
        For u As Integer = 3 To Client.Width - 3 Step 7
            For v As Integer = 3 To Client.Height - 3 Step 7
                If Math.Abs(u - Client.Width \ 2) < 40 And Math.Abs(v - Client.Height \ 2) < 40 Then Continue For
                Dim Source As New Point(Origin.X + Int(u / Zoom), Origin.Y + Int(v / Zoom))
                Dim Expected As Color = If(Screen.PrimaryScreen.Bounds.Contains(Source), Shot.GetPixel(Source.X, Source.Y), Color.Black)
                Total += 1
                If Shot.GetPixel(Client.X + u, Client.Y + v).ToArgb() = Expected.ToArgb() Then Hits += 1
            Next
        Next
        Return Hits / Total
    End Function

End Module
