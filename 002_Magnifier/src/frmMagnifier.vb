' Shows a magnified copy of the screen in a borderless form, redrawn on each tick of a timer. Each
' tick copies a client-sized block of the desktop, draws the mouse cursor into it, then stretches
' the layout's zoom area back over the whole client area, applying the chosen colour mode. A
' layout object owns all the geometry (where to capture, where the cursor goes, where the form
' sits), and the form pushes size and zoom changes into it. Tray menu text boxes edit zoom,
' refresh delay, opacity and a hide hotkey, and a second timer fades the menus out once the mouse
' leaves them. Settings are read on load and written back on exit.
Imports System.Drawing.Drawing2D
Imports System.Drawing.Imaging
Imports System.Runtime.InteropServices
Imports System.Text.RegularExpressions

Public Class frmMagnifier
    Dim ImageAttributes As New ImageAttributes
    Dim myLayout As clsLayout
    Dim activeMenu As ContextMenuStrip
    Dim FixingText As Boolean
#Region " Form Load Resize "
    ''' <summary>
    ''' Order matters here: the layout is built before any saved setting is applied, because the
    ''' Horizontal and Vertical size handlers read its ScreenSize. Assigning the zoom, refresh delay
    ''' and opacity texts fires their TextChanged handlers, which validate the saved values and push
    ''' them into the layout, the timer and the form. Passing Nothing to the click handlers applies
    ''' a saved mode without a real click.
    ''' </summary>
    Private Sub frmMagnify_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'load the colormatrix for grayscale colors
        Dim cm As New ColorMatrix(New Single()() {New Single() {0.3, 0.3, 0.3, 0, 0}, New Single() {0.59, 0.59, 0.59, 0, 0}, New Single() {0.11, 0.11, 0.11, 0, 0}, New Single() {0, 0, 0, 1, 0}, New Single() {0, 0, 0, 0, 1}})
        ImageAttributes.SetColorMatrix(cm)
        myLayout = New clsLayout(itmZoom.Text, Me.PointToScreen(Me.ClientRectangle.Location), Me.ClientRectangle.Size)

        KeyPressDecoder.KeyPressDecoder.ModifyKeySort(Keys.LWin) = -100
        KeyPressDecoder.KeyPressDecoder.ModifyKeySort(Keys.RWin) = -100
        KeyPressDecoder.KeyPressDecoder.KeyWrapper = "<>"

        itmRefreshDelay.Text = My.Settings.RefreshDelay
        Select Case My.Settings.SizeMode
            Case "Custom" : itmSizeCustom_Click(Nothing, Nothing)
            Case "Default" : itmSizeDefault_Click(Nothing, Nothing)
            Case "Horizontal" : itmSizeHorizontal_Click(Nothing, Nothing)
            Case "Vertical" : itmSizeVertical_Click(Nothing, Nothing)
            Case Else : itmSizeVertical_Click(Nothing, Nothing)
        End Select
        Me.Location = My.Settings.Location
        itmZoom.Text = My.Settings.Zoom
        itmDetach.Checked = My.Settings.Detached
        itmLockedCursorMode.Checked = My.Settings.LockedCursor

        Select Case My.Settings.ColorMode
            Case "Normal" : itmNormal.Checked = True
            Case "Grayscale" : itmGrayScale_Click(Nothing, Nothing)
            Case "Invert" : itmInvertColors_Click(Nothing, Nothing)
            Case Else : itmNormal.Checked = True
        End Select

        hotkeyHide.Ctrl = My.Settings.HKCtrl
        hotkeyHide.Alt = My.Settings.HKAlt
        hotkeyHide.Shift = My.Settings.HKShift
        hotkeyHide.WindowsKey = My.Settings.HKWin
        hotkeyHide.KeyCode = My.Settings.HKKey
        itmHotkey.Text = KeyPressDecoder.KeyPressDecoder.HotKeyString(hotkeyHide.Ctrl, hotkeyHide.Alt, hotkeyHide.Shift, hotkeyHide.WindowsKey, hotkeyHide.KeyCode)

        itmOpacity.Text = My.Settings.Opacity : Me.Opacity = itmOpacity.Text / 100
    End Sub
#End Region

    ''' <summary>
    ''' Each tick runs capture, cursor overlay and repaint, in that order. TopMost is asserted again
    ''' on every tick, except while one of the menu text boxes has focus. When the form is not
    ''' detached, its position comes from the layout on each tick.
    ''' </summary>
    Private Sub tmrRepaint_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tmrRepaint.Tick
        If Not itmZoom.Focused And Not itmOpacity.Focused And Not itmRefreshDelay.Focused And Not itmHotkey.Focused Then Me.TopMost = True
        If Not itmDetach.Checked Then Me.Location = myLayout.Location
        ' Minimized, the client area is empty and there is nothing to capture into.
        If Me.ClientSize.Width = 0 Or Me.ClientSize.Height = 0 Then Exit Sub
        Dim bmpScreen As Bitmap = CaptureDesktop()
        CombineCursorDesktop(bmpScreen, CaptureCursor())
        RepaintMagnifier(bmpScreen)
        GC.Collect()
    End Sub

    ''' <summary>
    ''' The zoom area is a smaller rectangle inside the captured bitmap, and stretching it over the
    ''' full client rectangle produces the magnification. Inverted colours were already applied
    ''' during capture, so they take the same plain path as Normal; only Grayscale goes through the
    ''' colour matrix. Because the cursor was drawn into the bitmap beforehand, it is scaled and
    ''' greyed along with the screen.
    ''' </summary>
    Private Sub RepaintMagnifier(ByRef screenBMP As Bitmap)
        Dim gMagnifier As Graphics = Me.CreateGraphics
        gMagnifier.SmoothingMode = SmoothingMode.HighSpeed
        gMagnifier.CompositingQuality = CompositingQuality.HighSpeed
        gMagnifier.PixelOffsetMode = PixelOffsetMode.HighSpeed
        gMagnifier.InterpolationMode = InterpolationMode.Low

        If itmNormal.Checked Or itmInvertColors.Checked Then
            gMagnifier.DrawImage(screenBMP, Me.ClientRectangle, myLayout.ZoomArea, GraphicsUnit.Pixel)
        ElseIf itmGrayscale.Checked Then
            gMagnifier.DrawImage(screenBMP, Me.ClientRectangle, myLayout.ZoomArea.X, myLayout.ZoomArea.Y, myLayout.ZoomArea.Width, myLayout.ZoomArea.Height, GraphicsUnit.Pixel, ImageAttributes)
        End If
    End Sub

    ''' <summary>
    ''' Copies a block the size of the client area from the desktop DC, starting at the layout's
    ''' origin in screen coordinates. CAPTUREBLT also brings in layered windows. In locked-cursor
    ''' mode the default origin is used instead of the current one. The desktop DC and the bitmap's
    ''' HDC are released before returning, and GDI+ cannot use the bitmap until its HDC has been
    ''' released.
    ''' </summary>
    Private Function CaptureDesktop() As Bitmap
        Dim bmpScreen As Bitmap = New Bitmap(Me.ClientRectangle.Width, Me.ClientRectangle.Height), gDesktop As Graphics
        gDesktop = Graphics.FromImage(bmpScreen)
        gDesktop.SmoothingMode = SmoothingMode.HighSpeed
        gDesktop.CompositingQuality = CompositingQuality.HighSpeed
        gDesktop.PixelOffsetMode = PixelOffsetMode.HighSpeed
        gDesktop.InterpolationMode = InterpolationMode.Low
        Dim hdcDesktop As IntPtr, hdcScreen As IntPtr, hwndScreen As IntPtr
        hwndScreen = GetDesktopWindow()
        hdcScreen = GetDC(hwndScreen)
        hdcDesktop = gDesktop.GetHdc
        If itmLockedCursorMode.Checked Then
            If myLayout.ZoomCursorLocation <> myLayout.DefaultZoomCursorLocation Then
                Call BitBlt(hdcDesktop, Me.ClientRectangle.X, Me.ClientRectangle.Y, Me.ClientRectangle.Width, Me.ClientRectangle.Height, hdcScreen, myLayout.DefaultZoomOrigion.X, myLayout.DefaultZoomOrigion.Y, dwRop.WHITENESS)
            End If
            Call BitBlt(hdcDesktop, Me.ClientRectangle.X, Me.ClientRectangle.Y, Me.ClientRectangle.Width, Me.ClientRectangle.Height, hdcScreen, myLayout.DefaultZoomOrigion.X, myLayout.DefaultZoomOrigion.Y, dwRop.SRCCOPY Or dwRop.CAPTUREBLT)
        Else
            Call BitBlt(hdcDesktop, Me.ClientRectangle.X, Me.ClientRectangle.Y, Me.ClientRectangle.Width, Me.ClientRectangle.Height, hdcScreen, myLayout.ZoomOrigion.X, myLayout.ZoomOrigion.Y, dwRop.SRCCOPY Or dwRop.CAPTUREBLT)
        End If
        ' NOTSRCCOPY with the bitmap as both source and target inverts every pixel in place. This
        ' runs before the cursor is added, so the cursor itself keeps its real colours.
        If itmInvertColors.Checked Then Call BitBlt(hdcDesktop, Me.ClientRectangle.X, Me.ClientRectangle.Y, Me.ClientRectangle.Width, Me.ClientRectangle.Height, hdcDesktop, 0, 0, dwRop.NOTSRCCOPY)
        Call ReleaseDC(hwndScreen, hdcScreen)
        gDesktop.ReleaseHdc(hdcDesktop)
        Return bmpScreen
    End Function

    ''' <summary>
    ''' cbSize has to be filled in before GetCursorInfo, or the call fails.
    ''' </summary>
    Private Function CaptureCursor() As Bitmap
        Dim iCursor As New CursorInfo
        Dim iInfo As New IconInfo
        iCursor.cbSize = Marshal.SizeOf(iCursor)
        If GetCursorInfo(iCursor) Then
            ' A hidden cursor, or any failing call, returns Nothing, and the capture is then
            ' drawn without a cursor.
            If iCursor.flags = CursorFlags.CURSOR_SHOWING Then
                If GetIconInfo(iCursor.hCursor, iInfo) Then
                    ' The hotspot is handed to the layout negated, so a hotspot at (7,3) is passed
                    ' as (-7,-3).
                    myLayout.ZoomCursorOffset(-iInfo.xHotspot, -iInfo.yHotspot)
                    Dim bmpCursor As Bitmap = System.Drawing.Icon.FromHandle(iCursor.hCursor).ToBitmap
                    ' GetIconInfo creates both bitmaps for the caller, so they are deleted here
                    ' once the cursor image has been made from the handle.
                    Call DeleteObject(iInfo.hbmColor)
                    Call DeleteObject(iInfo.hbmMask)
                    Return bmpCursor
                End If
            End If
        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' Does nothing when no cursor was captured. The cursor is drawn into the unscaled capture, at
    ''' the default cursor location in locked mode and at the current one otherwise.
    ''' </summary>
    Public Sub CombineCursorDesktop(ByRef bmpScreen As Bitmap, ByRef bmpCursor As Bitmap)
        If Not bmpCursor Is Nothing Then
            Dim gScreen As Graphics = Graphics.FromImage(bmpScreen)
            gScreen.SmoothingMode = SmoothingMode.HighSpeed
            gScreen.CompositingQuality = CompositingQuality.HighSpeed
            gScreen.PixelOffsetMode = PixelOffsetMode.HighSpeed
            gScreen.InterpolationMode = InterpolationMode.Low
            If itmLockedCursorMode.Checked Then
                gScreen.DrawImage(bmpCursor, myLayout.DefaultZoomCursorLocation)
            Else
                gScreen.DrawImage(bmpCursor, myLayout.ZoomCursorLocation)
            End If
            gScreen.Flush()
        End If
    End Sub

#Region " System tray menu "
    ''' <summary>
    ''' The timer is stopped first so that no capture runs while the settings are saved and the form
    ''' closes. If no colour item is checked, Normal is saved. If no size item is checked, the saved
    ''' SizeMode keeps its earlier value.
    ''' </summary>
    Private Sub itmExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles itmExit.Click
        tmrRepaint.Stop()

        My.Settings.RefreshDelay = tmrRepaint.Interval
        My.Settings.Size = Me.ClientRectangle.Size
        My.Settings.Location = Me.Location
        My.Settings.Zoom = itmZoom.Text
        My.Settings.Detached = itmDetach.Checked
        My.Settings.LockedCursor = itmLockedCursorMode.Checked

        If itmNormal.Checked Then
            My.Settings.ColorMode = "Normal"
        ElseIf itmGrayscale.Checked Then
            My.Settings.ColorMode = "Grayscale"
        ElseIf itmInvertColors.Checked Then
            My.Settings.ColorMode = "Invert"
        Else
            My.Settings.ColorMode = "Normal"
        End If

        If itmSizeCustom.Checked Then
            My.Settings.SizeMode = "Custom"
        ElseIf itmSizeDefault.Checked Then
            My.Settings.SizeMode = "Default"
        ElseIf itmSizeHorizontal.Checked Then
            My.Settings.SizeMode = "Horizontal"
        ElseIf itmSizeVertical.Checked Then
            My.Settings.SizeMode = "Vertical"
        End If

        My.Settings.HKCtrl = hotkeyHide.Ctrl
        My.Settings.HKAlt = hotkeyHide.Alt
        My.Settings.HKShift = hotkeyHide.Shift
        My.Settings.HKWin = hotkeyHide.WindowsKey
        My.Settings.HKKey = hotkeyHide.KeyCode

        My.Settings.Opacity = itmOpacity.Text

        ' Hiding the tray icon before closing takes it out of the tray at once.
        notifyMenu.Visible = False
        contextOpacityMenu.Dispose() : contextZoomMenu.Dispose() : contextRefreshMenu.Dispose() : contextHotkeyMenu.Dispose()
        Me.Close()
    End Sub

    ''' <summary>
    ''' The three colour handlers act as a radio group, and each one leaves only its own item
    ''' checked.
    ''' </summary>
    Private Sub itmNormal_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles itmNormal.Click
        itmNormal.Checked = True : itmGrayscale.Checked = False : itmInvertColors.Checked = False
    End Sub

    Private Sub itmGrayScale_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles itmGrayscale.Click
        itmNormal.Checked = False : itmGrayscale.Checked = True : itmInvertColors.Checked = False
    End Sub

    Private Sub itmInvertColors_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles itmInvertColors.Click
        itmNormal.Checked = False : itmGrayscale.Checked = False : itmInvertColors.Checked = True
    End Sub

    ''' <summary>
    ''' Selecting the whole text on mouse-up lets a new value be typed straight over the old one.
    ''' </summary>
    Private Sub itmZoom_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles itmZoom.MouseUp
        itmZoom.SelectAll()
    End Sub

    ''' <summary>
    ''' Assigning Text below raises TextChanged again (under Mono twice, the first time before the
    ''' new text can be read), so FixingText sends those nested calls back and the fix-ups run once,
    ''' in order. The comparisons rely on implicit string-to-number conversion.
    ''' Only the first '.' is kept. Empty, "." or 0 become 1, and anything above 100 becomes 100.
    ''' </summary>
    Private Sub itmZoom_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles itmZoom.TextChanged
        If FixingText Then Exit Sub
        FixingText = True
        ' The lookbehind matches any '.' with an earlier '.' before it, so "1.5.2a" becomes
        ' "1.52".
        itmZoom.Text = Regex.Replace(itmZoom.Text, "[^0-9.]|(?<=\..*)\.", "")
        ' After the text is replaced, the caret is put back at the end of it.
        itmZoom.SelectionStart = itmZoom.Text.Length
        If itmZoom.Text = "" Then itmZoom.Text = 1 : itmZoom.SelectAll()
        If itmZoom.Text = "." OrElse itmZoom.Text = 0 Then itmZoom.Text = 1 : itmZoom.SelectAll()
        If itmZoom.Text > 100 Then itmZoom.Text = 100 : itmZoom.SelectAll()
        FixingText = False
        ' This runs after the flag is cleared, so the layout gets only the final text. The guard
        ' covers the first change, made before the layout exists.
        If myLayout IsNot Nothing Then myLayout.ZoomFactor = itmZoom.Text
    End Sub

    ''' <summary>
    ''' FixingText is shared with the zoom and opacity handlers. Only digits are kept, empty or 0
    ''' becomes 100, and anything above 10000 becomes 10000, so the timer interval stays between 1
    ''' and 10000 ms.
    ''' </summary>
    Private Sub itmRefreshDelay_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles itmRefreshDelay.TextChanged
        If FixingText Then Exit Sub
        FixingText = True
        itmRefreshDelay.Text = Regex.Replace(itmRefreshDelay.Text, "[^0-9]", "")
        itmRefreshDelay.SelectionStart = itmRefreshDelay.Text.Length
        If itmRefreshDelay.Text = "" Then itmRefreshDelay.Text = 100 : itmRefreshDelay.SelectAll()
        If itmRefreshDelay.Text = 0 Then itmRefreshDelay.Text = 100 : itmRefreshDelay.SelectAll()
        If itmRefreshDelay.Text > 10000 Then itmRefreshDelay.Text = 10000 : itmRefreshDelay.SelectAll()
        FixingText = False
        tmrRepaint.Interval = itmRefreshDelay.Text
    End Sub

    ''' <summary>
    ''' Digits only, with empty or 0 becoming 100, so the form can never be made fully transparent.
    ''' A text of 75 gives an Opacity of 0.75.
    ''' </summary>
    Private Sub itmOpacity_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles itmOpacity.TextChanged
        If FixingText Then Exit Sub
        FixingText = True
        itmOpacity.Text = Regex.Replace(itmOpacity.Text, "[^0-9]", "")
        itmOpacity.SelectionStart = itmOpacity.Text.Length
        If itmOpacity.Text = "" Then itmOpacity.Text = 100 : itmOpacity.SelectAll()
        If itmOpacity.Text = 0 Then itmOpacity.Text = 100 : itmOpacity.SelectAll()
        If itmOpacity.Text > 100 Then itmOpacity.Text = 100 : itmOpacity.SelectAll()
        FixingText = False
        Me.Opacity = itmOpacity.Text / 100
    End Sub

    ''' <summary>
    ''' A detached form gets a caption and control box. An attached form has neither and is moved by
    ''' the layout on each tick.
    ''' </summary>
    Private Sub itmDetach_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles itmDetach.CheckedChanged
        If itmDetach.Checked Then
            Me.Text = "Magnify"
            Me.ControlBox = True
        Else
            Me.Text = ""
            Me.ControlBox = False
        End If
    End Sub

    ''' <summary>
    ''' Keeps the layout's box size in step with the client area, including changes made by the size
    ''' menu items. The guard covers resizes that happen before Load has built the layout.
    ''' </summary>
    Private Sub frmMagnifier_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        If myLayout IsNot Nothing Then myLayout.BoxSize = Me.ClientRectangle.Size
    End Sub

    ''' <summary>
    ''' The timer stops along with the form, so no captures run while it is hidden.
    ''' </summary>
    Private Sub itmHide_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles itmHide.CheckedChanged
        Me.Visible = Not itmHide.Checked
        tmrRepaint.Enabled = Not itmHide.Checked
    End Sub

    Private Sub hotkeyHide_HotkeyPressed(ByVal sender As Object, ByVal e As System.EventArgs) Handles hotkeyHide.HotkeyPressed
        itmHide.Checked = Not itmHide.Checked
    End Sub

    ''' <summary>
    ''' The four size handlers act as a radio group. Custom restores the client size saved on exit.
    ''' </summary>
    Private Sub itmSizeCustom_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles itmSizeCustom.Click
        SetClientSizeCore(My.Settings.Size.Width, My.Settings.Size.Height)
        itmSizeCustom.Checked = True : itmSizeDefault.Checked = False : itmSizeHorizontal.Checked = False : itmSizeVertical.Checked = False
    End Sub

    Private Sub itmSizeDefault_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles itmSizeDefault.Click
        SetClientSizeCore(300, 300)
        itmSizeCustom.Checked = False : itmSizeDefault.Checked = True : itmSizeHorizontal.Checked = False : itmSizeVertical.Checked = False
    End Sub

    Private Sub itmSizeHorizontal_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles itmSizeHorizontal.Click
        ' Full screen width and a tenth of its height, so a 1920x1080 screen gives a 1920x108
        ' strip.
        SetClientSizeCore(myLayout.ScreenSize.Width, myLayout.ScreenSize.Height * 0.1)
        itmSizeCustom.Checked = False : itmSizeDefault.Checked = False : itmSizeHorizontal.Checked = True : itmSizeVertical.Checked = False
    End Sub

    Private Sub itmSizeVertical_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles itmSizeVertical.Click
        ' A tenth of the screen width and its full height, so 1920x1080 gives a 192x1080 strip.
        SetClientSizeCore(myLayout.ScreenSize.Width * 0.1, myLayout.ScreenSize.Height)
        itmSizeCustom.Checked = False : itmSizeDefault.Checked = False : itmSizeHorizontal.Checked = False : itmSizeVertical.Checked = True
    End Sub
#End Region

#Region " Context menus "

    Private Sub notifyMenu_Click(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles notifyMenu.MouseClick
        If e.Button = Windows.Forms.MouseButtons.Left Then contextNotifyMenu.Show()
    End Sub

    ''' <summary>
    ''' The decoder builds the combination from successive key-downs, and its result is shown in the
    ''' text box and copied into the hotkey. SuppressKeyPress stops the key itself from being typed,
    ''' so only the decoder's string appears.
    ''' </summary>
    Private Sub itmHotkey_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles itmHotkey.KeyDown
        KeyPressDecoder.KeyPressDecoder.KeyDown(e)
        itmHotkey.Text = KeyPressDecoder.KeyPressDecoder.HotKeyString()
        hotkeyHide.Alt = KeyPressDecoder.KeyPressDecoder.Alt
        hotkeyHide.Ctrl = KeyPressDecoder.KeyPressDecoder.Ctrl
        hotkeyHide.Shift = KeyPressDecoder.KeyPressDecoder.Shift
        hotkeyHide.WindowsKey = KeyPressDecoder.KeyPressDecoder.Win
        hotkeyHide.KeyCode = KeyPressDecoder.KeyPressDecoder.PressedKey
        e.SuppressKeyPress = True
    End Sub

    Private Sub itmHotkey_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles itmHotkey.KeyUp
        KeyPressDecoder.KeyPressDecoder.KeyUp(e)
    End Sub

    ''' <summary>
    ''' The hotkey is disabled while it is being recorded, so pressing the current combination does
    ''' not toggle Hide.
    ''' </summary>
    Private Sub contextHotkeyMenu_Opened(ByVal sender As Object, ByVal e As System.EventArgs) Handles contextHotkeyMenu.Opened
        hotkeyHide.Enabled = False
        itmHotkey.Focus()
    End Sub

    ''' <summary>
    ''' Clearing the decoder makes the next recording start with no keys held over.
    ''' </summary>
    Private Sub contextHotkeyMenu_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles contextHotkeyMenu.Closed
        hotkeyHide.Enabled = True
        KeyPressDecoder.KeyPressDecoder.Clear()
    End Sub

#Region " Close menu when the mouse moves away "
    ''' <summary>
    ''' Each menu's MouseEnter records that menu as the one under the mouse, and tmrCloseMenu tests
    ''' the cursor against it.
    ''' </summary>
    Private Sub contextNotifyMenu_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles contextNotifyMenu.MouseEnter
        activeMenu = sender
    End Sub

    Private Sub contextZoomMenu_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles contextZoomMenu.MouseEnter
        activeMenu = sender
    End Sub

    Private Sub contextRefreshMenu_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles contextRefreshMenu.MouseEnter
        activeMenu = sender
    End Sub

    Private Sub contextHotkeyMenu_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles contextHotkeyMenu.MouseEnter
        activeMenu = sender
    End Sub

    Private Sub contextSizeMenu_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles contextSizeMenu.MouseEnter
        activeMenu = sender
    End Sub

    Private Sub contextOpacityMenu_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles contextOpacityMenu.MouseEnter
        activeMenu = sender
    End Sub

    ''' <summary>
    ''' The cursor counts as off the menus only when it is outside both the root tray menu and the
    ''' given menu. That menu's bounds are read late-bound from its Left, Top, Width and Height.
    ''' With no Return reached, the function gives False.
    ''' </summary>
    Private Function MouseOffMenu(ByVal sender As Object) As Boolean
        If MouseOut(New Rectangle(contextNotifyMenu.PointToScreen(contextNotifyMenu.ClientRectangle.Location), contextNotifyMenu.ClientRectangle.Size)) Then
            If MouseOut(New Rectangle(sender.left, sender.top, sender.width, sender.height)) Then
                Return True
            End If
        End If
    End Function

    ''' <summary>
    ''' Edges count as outside: for Left 10 and Right 20, X = 10 and X = 20 are out, and X = 19 is
    ''' in.
    ''' </summary>
    Private Function MouseOut(ByVal r As Rectangle) As Boolean
        If r.Left >= Cursor.Position.X Or r.Right <= Cursor.Position.X Or r.Top >= Cursor.Position.Y Or r.Bottom <= Cursor.Position.Y Then Return True
    End Function

    Private Sub contextNotifyMenu_Opened(ByVal sender As Object, ByVal e As System.EventArgs) Handles contextNotifyMenu.Opened
        activeMenu = sender
        tmrCloseMenu.Start()
    End Sub

    ''' <summary>
    ''' Pointing back at the root menu means later ticks test the root's bounds and not those of a
    ''' submenu.
    ''' </summary>
    Private Sub contextNotifyMenu_Closing(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolStripDropDownClosingEventArgs) Handles contextNotifyMenu.Closing
        activeMenu = contextNotifyMenu
    End Sub

    ''' <summary>
    ''' While the mouse is off the menus, each tick lowers the opacity by 0.02, so about 50 ticks
    ''' take it from 1 to 0. Going back onto a menu restores full opacity. All submenus copy the
    ''' root's opacity. At 0 the timer stops, the menu closes and its opacity is reset to 1 for the
    ''' next time it opens.
    ''' </summary>
    Private Sub tmrCloseMenu_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles tmrCloseMenu.Tick
        If activeMenu IsNot Nothing Then
            If MouseOffMenu(activeMenu) Then
                contextNotifyMenu.Opacity -= 0.02
            Else
                contextNotifyMenu.Opacity = 1
            End If
            contextHotkeyMenu.Opacity = contextNotifyMenu.Opacity
            contextOpacityMenu.Opacity = contextNotifyMenu.Opacity
            contextRefreshMenu.Opacity = contextNotifyMenu.Opacity
            contextSizeMenu.Opacity = contextNotifyMenu.Opacity
            contextZoomMenu.Opacity = contextNotifyMenu.Opacity
            If contextNotifyMenu.Opacity <= 0 Then
                tmrCloseMenu.Stop()
                contextNotifyMenu.Close()
                contextNotifyMenu.Opacity = 1
            End If
        End If
    End Sub
#End Region

#End Region

End Class
