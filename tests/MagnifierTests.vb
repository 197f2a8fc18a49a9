''' <summary>
''' One test a job of the Magnifier (M1-M12), each on a real frmMagnifier driven through its tray
''' menu's items and boxes and its timers, as the user drives it.
''' </summary>
Public Class MagnifierTests

    ''' <summary>
    ''' Moves the pointer to P by way of a point beside it, so that the layout sees it move, and lets
    ''' the magnifier repaint.
    ''' </summary>
    Private Shared Sub PointAt(ByVal P As Point)
        Cursor.Position = P + New Size(3, 3)
        Pump(200)
        Cursor.Position = P
        Pump(300)
    End Sub

    Private Shared Function ViewPixel(ByVal F As frmMagnifier, ByVal X As Integer, ByVal Y As Integer) As Color
        Dim Client As Rectangle = F.RectangleToScreen(F.ClientRectangle)
        ' Each call takes a fresh shot of the whole screen; the client point is turned into screen
        ' coordinates first.
        Return ScreenShot().GetPixel(Client.X + X, Client.Y + Y)
    End Function

    ''' <summary>
    ''' True where the view at Place shows something other than the screen pixel at Pointer,
    ''' which it magnifies there: the cursor drawn in.
    ''' </summary>
    Private Shared Function ShowsCursor(ByVal F As frmMagnifier, ByVal Place As Point, ByVal Pointer As Point) As Boolean
        ' Pointer is in screen coordinates, and Place is in the view's client coordinates.
        Return ViewPixel(F, Place.X, Place.Y).ToArgb() <> ScreenShot().GetPixel(Pointer.X, Pointer.Y).ToArgb()
    End Function

    ''' <summary>
    ''' Presses keys on the X display as the user does, through xdotool.
    ''' </summary>
    Private Shared Sub Xdotool(ByVal Arguments As String)
        ' The pump after xdotool exits gives the hotkey's 50 ms poll timer time to pick up the key
        ' and the form time to react.
        Process.Start("xdotool", Arguments).WaitForExit()
        Pump(400)
    End Sub

    Private Shared Sub KeyDownIn(ByVal Box As ToolStripTextBox, ByVal ParamArray Pressed() As Keys)
        For Each Key As Keys In Pressed
            ' OnKeyDown is protected, so reflection calls it to run the box's key-down handling as
            ' a real key press would, with no X input.
            GetType(ToolStripControlHost).GetMethod("OnKeyDown", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(Box, {New KeyEventArgs(Key)})
        Next
    End Sub

    <Fact>
    Public Sub M1_MagnifiesTheScreenAroundThePointerWithThePointerDrawnIn()
        ' The pattern spans 600-1000 by 300-700; (725, 425) is the pointer less 75, half of the
        ' 150-pixel capture that a 300-pixel view takes at zoom 2, so the pointer lands near the
        ' view's middle at (151, 151), and a share of 0.8 allows some pixels to differ.
        Using Pattern As Form = ShowPattern(New Rectangle(600, 300, 400, 400))
            WithMagnifier(Sub(F)
                              PointAt(New Point(800, 500))
                              ' The box stays clear of the pointer and on the desktop, the
                              ' clsLayout rules that LayoutTests checks.
                              Assert.False(F.Bounds.Contains(Cursor.Position))
                              Assert.True(Screen.PrimaryScreen.Bounds.Contains(F.Bounds))
                              Assert.InRange(ShareMagnified(F, New Point(725, 425), 2), 0.8, 1)
                              Assert.True(ShowsCursor(F, New Point(151, 151), New Point(800, 500)))
                          End Sub)
        End Using
    End Sub

    <Fact>
    Public Sub M2_ColourModesOneCheckedAtATime()
        Using Red As New Form With {.FormBorderStyle = FormBorderStyle.None, .StartPosition = FormStartPosition.Manual, .BackColor = Color.Red}
            Red.Bounds = New Rectangle(600, 300, 400, 400)
            Red.Show()
            WithMagnifier(Sub(F)
                              PointAt(New Point(800, 500))
                              ' View pixel (20, 20) magnifies a point inside the red form, so each
                              ' mode's rendering of red can be read there.
                              Assert.Equal(Color.Red.ToArgb(), ViewPixel(F, 20, 20).ToArgb())
                              F.itmGrayscale.PerformClick()
                              Pump(300)
                              Dim Gray As Color = ViewPixel(F, 20, 20)
                              Assert.True(Gray.R = Gray.G And Gray.G = Gray.B)
                              ' 0.3 x 255 = 76.5, so 72 to 80 leaves room for rounding.
                              Assert.InRange(CInt(Gray.R), 72, 80) ' 0.3 of red
                              F.itmInvertColors.PerformClick()
                              Pump(300)
                              ' Inverting red (255, 0, 0) gives (0, 255, 255), which is cyan.
                              Assert.Equal(Color.Cyan.ToArgb(), ViewPixel(F, 20, 20).ToArgb())
                              ' The modes act as one choice: clicking one unchecks the other two.
                              Assert.False(F.itmNormal.Checked Or F.itmGrayscale.Checked)
                              F.itmNormal.PerformClick()
                              Pump(300)
                              Assert.Equal(Color.Red.ToArgb(), ViewPixel(F, 20, 20).ToArgb())
                              Assert.False(F.itmInvertColors.Checked Or F.itmGrayscale.Checked)
                          End Sub)
        End Using
    End Sub

    <Fact>
    Public Sub M3_ZoomBoxTakesDigitsAndDotsFromOneToHundredAndTheViewFollows()
        Using Pattern As Form = ShowPattern(New Rectangle(600, 300, 400, 400))
            WithMagnifier(Sub(F)
                              ' Each pair is what is typed and what the box keeps: text with no
                              ' usable number, and 0, become 1; 250 is capped at 100; letters are
                              ' dropped and only the first dot is kept, so 1.2.3 becomes 1.23.
                              For Each Typed As String() In {({"abc", "1"}), ({"", "1"}), ({".", "1"}), ({"0", "1"}), ({"250", "100"}), ({"1.5x", "1.5"}), ({"1.2.3", "1.23"})}
                                  F.itmZoom.TextBox.Text = Typed(0)
                                  Assert.Equal(Typed(1), F.itmZoom.Text)
                              Next
                              F.itmZoom.TextBox.Text = "5"
                              PointAt(New Point(800, 500))
                              ' At zoom 5 the 300-pixel view captures 60 pixels, so the origin is
                              ' (800 - 30, 500 - 30).
                              Assert.InRange(ShareMagnified(F, New Point(770, 470), 5), 0.8, 1)
                          End Sub)
        End Using
    End Sub

    <Fact>
    Public Sub M4_RefreshDelayBoxSetsTheRepaintInterval()
        WithMagnifier(Sub(F)
                          ' Values below 1 or not numbers fall back to 100 ms, 20000 is capped at
                          ' 10000, and in each case the timer interval equals the box's text.
                          For Each Typed As String() In {({"abc", "100"}), ({"0", "100"}), ({"20000", "10000"}), ({"250", "250"})}
                              F.itmRefreshDelay.TextBox.Text = Typed(0)
                              Assert.Equal(Typed(1), F.itmRefreshDelay.Text)
                              Assert.Equal(CInt(Typed(1)), F.tmrRepaint.Interval)
                          Next
                      End Sub)
    End Sub

    <Fact>
    Public Sub M5_OpacityBoxSetsTheWindowsOpacityInPercent()
        WithMagnifier(Sub(F)
                          Assert.Equal("100", F.itmOpacity.Text)
                          Assert.Equal(1.0, F.Opacity)
                          ' 50 gives opacity 0.5, while x, 0 and 250 all give 100 percent; the
                          ' comparison is to three decimal places.
                          For Each Typed As String() In {({"50", "50"}), ({"x", "100"}), ({"0", "100"}), ({"250", "100"})}
                              F.itmOpacity.TextBox.Text = Typed(0)
                              Assert.Equal(Typed(1), F.itmOpacity.Text)
                              Assert.Equal(Typed(1) / 100, F.Opacity, 3)
                          Next
                      End Sub)
    End Sub

    <Fact>
    Public Sub M6_TheHotkeySetInItsBoxHidesAndShowsTheWindowFromAnywhere()
        WithMagnifier(Sub(F)
                          ' The default hotkey is Win+G, shown with the <> wrapper and the +
                          ' separator; xdotool's super is the Windows key in the X grab of the
                          ' Hotkey class.
                          Assert.Equal("<Win>+<G>", F.itmHotkey.Text)
                          Xdotool("key super+g")
                          Assert.False(F.Visible)
                          Xdotool("key super+g")
                          Assert.True(F.Visible)

                          ' Opening the hotkey menu disables the global hotkey, and closing the
                          ' menu enables it again with the combination typed in the box.
                          F.contextHotkeyMenu.Show()
                          Assert.False(F.hotkeyHide.Enabled)
                          KeyDownIn(F.itmHotkey, Keys.ControlKey, Keys.Menu, Keys.H)
                          Assert.Equal("<Ctrl>+<Alt>+<H>", F.itmHotkey.Text)
                          F.contextHotkeyMenu.Close()
                          Assert.True(F.hotkeyHide.Enabled)

                          ' The old Win+G no longer toggles the window once the new combination is
                          ' set.
                          Xdotool("key super+g")
                          Assert.True(F.Visible)
                          Xdotool("key ctrl+alt+h")
                          Assert.False(F.Visible)
                          Xdotool("key ctrl+alt+h")
                          Assert.True(F.Visible)
                      End Sub)
    End Sub

    <Fact>
    Public Sub M7_SizePresets()
        WithMagnifier(Sub(F)
                          ' The custom size is set straight in the settings; the vertical preset
                          ' is 128 = 1280 / 10 wide and the full 1024 high, and the horizontal one
                          ' is 1280 wide and 102 = 1024 / 10 high, rounded down.
                          Magnifier.My.MySettings.Default.Size = New Size(250, 200)
                          F.itmSizeVertical.PerformClick()
                          Assert.Equal(New Size(128, 1024), F.ClientSize)
                          F.itmSizeHorizontal.PerformClick()
                          Assert.Equal(New Size(1280, 102), F.ClientSize)
                          F.itmSizeDefault.PerformClick()
                          Assert.Equal(New Size(300, 300), F.ClientSize)
                          F.itmSizeCustom.PerformClick()
                          Assert.Equal(New Size(250, 200), F.ClientSize)
                          ' Choosing Custom unchecks the other presets.
                          Assert.False(F.itmSizeDefault.Checked Or F.itmSizeVertical.Checked Or F.itmSizeHorizontal.Checked)
                      End Sub)
    End Sub

    <Fact>
    Public Sub M8_LockedCursorCentresTheCaptureOnThePointer()
        Using Pattern As Form = ShowPattern(New Rectangle(0, 0, 300, 300))
            WithMagnifier(Sub(F)
                              ' Near the corner the capture is kept inside the desktop, and the
                              ' cursor is drawn where the pointer is.
                              PointAt(New Point(20, 30))
                              ' Near the corner the origin clamps to (0, 0), so the cursor is
                              ' drawn at twice its offset from there, plus one: (41, 61).
                              Assert.InRange(ShareMagnified(F, New Point(0, 0), 2), 0.8, 1)
                              Assert.True(ShowsCursor(F, New Point(41, 61), New Point(20, 30)))
                              F.itmLockedCursorMode.PerformClick()
                              Pump(300)
                              ' Locked, the capture centres on the pointer even off the desktop:
                              ' the origin is (-55, -45), its part beyond the screen is expected
                              ' black, and the cursor sits in the view's middle.
                              Assert.InRange(ShareMagnified(F, New Point(20 - 75, 30 - 75), 2), 0.8, 1)
                              Assert.True(ShowsCursor(F, New Point(151, 151), New Point(20, 30)))
                          End Sub)
        End Using
    End Sub

    <Fact>
    Public Sub M9_DetachedTheWindowStaysWhereItIsPutAndCapturesAtItsNewSize()
        Using Pattern As Form = ShowPattern(New Rectangle(600, 300, 400, 400))
            WithMagnifier(Sub(F)
                              ' Detached, the window gets a title and a control box.
                              F.itmDetach.PerformClick()
                              Assert.Equal("Magnify", F.Text)
                              Assert.True(F.ControlBox)
                              F.Location = New Point(100, 600)
                              F.ClientSize = New Size(200, 160)
                              PointAt(New Point(800, 500))
                              Assert.Equal(New Point(100, 600), F.Location)
                              ' At 200x160 and zoom 2 the capture is 100x80, centred on the
                              ' pointer: origin (800 - 50, 500 - 40).
                              Assert.InRange(ShareMagnified(F, New Point(750, 460), 2), 0.8, 1)
                              F.itmDetach.PerformClick()
                              ' A new point is used so that the re-attached window moves away from
                              ' where it was put.
                              PointAt(New Point(820, 520))
                              Assert.NotEqual(New Point(100, 600), F.Location)
                              Assert.False(F.ControlBox)
                          End Sub)
        End Using
    End Sub

    <Fact>
    Public Sub M10_HideFromTheMenuStopsCapturing()
        WithMagnifier(Sub(F)
                          F.itmHide.PerformClick()
                          ' Hiding also stops the repaint timer, and showing again starts it.
                          Assert.False(F.Visible Or F.tmrRepaint.Enabled)
                          F.itmHide.PerformClick()
                          Assert.True(F.Visible And F.tmrRepaint.Enabled)
                      End Sub)
    End Sub

    <Fact>
    Public Sub M11_ExitSavesEverySettingAndTheNextStartRestoresThem()
        ' Everything the second start checks is changed here, and then Exit closes the form.
        WithMagnifier(Sub(F)
                          F.itmZoom.TextBox.Text = "3"
                          F.itmRefreshDelay.TextBox.Text = "250"
                          F.itmOpacity.TextBox.Text = "50"
                          F.itmGrayscale.PerformClick()
                          F.itmSizeDefault.PerformClick()
                          F.itmLockedCursorMode.PerformClick()
                          F.itmDetach.PerformClick()
                          F.Location = New Point(123, 45)
                          F.contextHotkeyMenu.Show()
                          KeyDownIn(F.itmHotkey, Keys.ControlKey, Keys.Menu, Keys.H)
                          F.contextHotkeyMenu.Close()
                          F.itmExit.PerformClick()
                          ' The tray icon is hidden and the text box menus disposed too, or Mono's finalizer trips over them once the process ends.
                          Assert.True(F.IsDisposed And Not F.notifyMenu.Visible And F.itmOpacity.IsDisposed And F.itmZoom.IsDisposed And F.itmRefreshDelay.IsDisposed And F.itmHotkey.IsDisposed)
                      End Sub)
        ' What My.Application does when the main form has closed; Reload reads it back from disk.
        Magnifier.My.MySettings.Default.Save()
        Magnifier.My.MySettings.Default.Reload()
        ' KeepSettings stops WithMagnifier from resetting the settings just reloaded.
        WithMagnifier(Sub(F)
                          Assert.Equal("3", F.itmZoom.Text)
                          Assert.Equal(250, F.tmrRepaint.Interval)
                          Assert.Equal("50", F.itmOpacity.Text)
                          Assert.Equal(0.5, F.Opacity)
                          Assert.True(F.itmGrayscale.Checked And Not F.itmNormal.Checked)
                          Assert.True(F.itmSizeDefault.Checked And Not F.itmSizeCustom.Checked)
                          Assert.Equal(New Size(300, 300), F.ClientSize)
                          Assert.True(F.itmLockedCursorMode.Checked And F.itmDetach.Checked)
                          Assert.Equal(New Point(123, 45), F.Location)
                          ' The hotkey set in the box before Exit comes back as Ctrl+Alt+H without
                          ' Win.
                          Assert.True(F.hotkeyHide.Ctrl And F.hotkeyHide.Alt And Not F.hotkeyHide.WindowsKey)
                          Assert.Equal(Keys.H, F.hotkeyHide.KeyCode)
                          Assert.Equal("<Ctrl>+<Alt>+<H>", F.itmHotkey.Text)
                      End Sub, KeepSettings:=True)
    End Sub

    <Fact>
    Public Sub M12_AClickOnTheTrayIconOpensTheMenuWhichClosesOnceThePointerLeaves()
        WithMagnifier(Sub(F)
                          ' NotifyIcon keeps its tray window in a private field, a Form in Mono;
                          ' its bounds give the icon's place on screen.
                          Dim Icon As Rectangle = CType(GetType(NotifyIcon).GetField("window", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(F.notifyMenu), Form).Bounds
                          ' A 10 ms interval lets the close-menu timer run many times within the
                          ' 2-second pump below.
                          F.tmrCloseMenu.Interval = 10
                          ' The right button (3) is clicked first, then the left button (1); each
                          ' click must open the menu.
                          For Each Button As String In {"3", "1"}
                              Xdotool("mousemove " & Icon.X + 5 & " " & Icon.Y + 5 & " click " & Button)
                              Assert.True(F.contextNotifyMenu.Visible)
                              ' Moving the pointer away from the menu should close it within the
                              ' pump.
                              Cursor.Position = New Point(100, 100)
                              Pump(2000)
                              Assert.False(F.contextNotifyMenu.Visible)
                          Next
                      End Sub)
    End Sub

End Class
