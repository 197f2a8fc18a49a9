''' <summary>
''' Stand-in for the Hotkey component of the ManagedWinapi library, which no registry serves. It is
''' not that library: it grabs the chosen key combination on the X display's root window through
''' libX11 while Enabled, and raises HotkeyPressed on the UI thread when the combination is pressed.
''' The Windows key is X's Super (Mod4).
''' </summary>
Public Class Hotkey
    Inherits Component

    Public Event HotkeyPressed As EventHandler

    Private _Ctrl, _Alt, _Shift, _WindowsKey, _Enabled As Boolean
    Private _KeyCode As Keys
    Private _Display As IntPtr
    Private _GrabbedKey, _GrabbedModifiers As Integer
    ' Polls the display on the thread that made the component, so the event arrives there.
    Private WithEvents _Poll As New Timer With {.Interval = 50}

    Private Declare Function XOpenDisplay Lib "libX11" (ByVal name As IntPtr) As IntPtr
    Private Declare Function XCloseDisplay Lib "libX11" (ByVal display As IntPtr) As Integer
    Private Declare Function XDefaultRootWindow Lib "libX11" (ByVal display As IntPtr) As IntPtr
    Private Declare Function XKeysymToKeycode Lib "libX11" (ByVal display As IntPtr, ByVal keysym As IntPtr) As Byte
    Private Declare Function XGrabKey Lib "libX11" (ByVal display As IntPtr, ByVal keycode As Integer, ByVal modifiers As Integer, ByVal window As IntPtr, ByVal ownerEvents As Boolean, ByVal pointerMode As Integer, ByVal keyboardMode As Integer) As Integer
    Private Declare Function XUngrabKey Lib "libX11" (ByVal display As IntPtr, ByVal keycode As Integer, ByVal modifiers As Integer, ByVal window As IntPtr) As Integer
    Private Declare Function XSync Lib "libX11" (ByVal display As IntPtr, ByVal discard As Boolean) As Integer
    Private Declare Function XPending Lib "libX11" (ByVal display As IntPtr) As Integer
    Private Declare Function XNextEvent Lib "libX11" (ByVal display As IntPtr, ByVal xevent() As Integer) As Integer

    Private Const KeyPress As Integer = 2, GrabModeAsync As Integer = 1
    ' The grab is repeated with Caps Lock and Num Lock on, which X counts as modifiers.
    Private ReadOnly LockMasks() As Integer = {0, 2, 16, 18}

    Public Sub New(ByVal container As IContainer)
        container.Add(Me)
    End Sub

    Public Property Ctrl() As Boolean
        Get
            Return _Ctrl
        End Get
        Set(ByVal value As Boolean)
            _Ctrl = value : Regrab()
        End Set
    End Property

    Public Property Alt() As Boolean
        Get
            Return _Alt
        End Get
        Set(ByVal value As Boolean)
            _Alt = value : Regrab()
        End Set
    End Property

    Public Property Shift() As Boolean
        Get
            Return _Shift
        End Get
        Set(ByVal value As Boolean)
            _Shift = value : Regrab()
        End Set
    End Property

    Public Property WindowsKey() As Boolean
        Get
            Return _WindowsKey
        End Get
        Set(ByVal value As Boolean)
            _WindowsKey = value : Regrab()
        End Set
    End Property

    Public Property KeyCode() As Keys
        Get
            Return _KeyCode
        End Get
        Set(ByVal value As Keys)
            _KeyCode = value : Regrab()
        End Set
    End Property

    Public Property Enabled() As Boolean
        Get
            Return _Enabled
        End Get
        Set(ByVal value As Boolean)
            _Enabled = value : Regrab()
        End Set
    End Property

    ''' <summary>
    ''' Releases the combination grabbed before, then grabs the current one while Enabled.
    ''' </summary>
    Private Sub Regrab()
        If _Display = IntPtr.Zero Then _Display = XOpenDisplay(IntPtr.Zero)
        If _Display = IntPtr.Zero Then Exit Sub
        Dim Root As IntPtr = XDefaultRootWindow(_Display)
        If _GrabbedKey <> 0 Then
            For Each LockMask As Integer In LockMasks
                XUngrabKey(_Display, _GrabbedKey, _GrabbedModifiers Or LockMask, Root)
            Next
            _GrabbedKey = 0
        End If
        If _Enabled Then
            _GrabbedKey = XKeysymToKeycode(_Display, New IntPtr(KeySym(_KeyCode)))
            _GrabbedModifiers = If(_Shift, 1, 0) Or If(_Ctrl, 4, 0) Or If(_Alt, 8, 0) Or If(_WindowsKey, 64, 0)
            If _GrabbedKey <> 0 Then
                For Each LockMask As Integer In LockMasks
                    XGrabKey(_Display, _GrabbedKey, _GrabbedModifiers Or LockMask, Root, True, GrabModeAsync, GrabModeAsync)
                Next
            End If
        End If
        XSync(_Display, False)
        _Poll.Enabled = _GrabbedKey <> 0
    End Sub

    ''' <summary>
    ''' The X keysym of a Windows key code, or 0 for a key that has none here.
    ''' </summary>
    Private Shared Function KeySym(ByVal Key As Keys) As Integer
        Select Case Key
            Case Keys.A To Keys.Z, Keys.D0 To Keys.D9, Keys.Space : Return Key
            Case Keys.F1 To Keys.F24 : Return &HFFBE + (Key - Keys.F1)
            Case Keys.NumPad0 To Keys.NumPad9 : Return &HFFB0 + (Key - Keys.NumPad0)
            Case Keys.PageUp To Keys.Down : Return {&HFF55, &HFF56, &HFF57, &HFF50, &HFF51, &HFF52, &HFF53, &HFF54}(Key - Keys.PageUp)
            Case Keys.Back : Return &HFF08
            Case Keys.Tab : Return &HFF09
            Case Keys.Enter : Return &HFF0D
            Case Keys.Escape : Return &HFF1B
            Case Keys.Insert : Return &HFF63
            Case Keys.Delete : Return &HFFFF
        End Select
        Return 0
    End Function

    Private Sub _Poll_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles _Poll.Tick
        Dim XEvent(47) As Integer
        Do While XPending(_Display) > 0
            XNextEvent(_Display, XEvent)
            If XEvent(0) = KeyPress Then RaiseEvent HotkeyPressed(Me, EventArgs.Empty)
        Loop
    End Sub

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If _Display <> IntPtr.Zero Then
            _Enabled = False : Regrab()
            XCloseDisplay(_Display)
            _Display = IntPtr.Zero
        End If
        If disposing Then _Poll.Dispose()
        MyBase.Dispose(disposing)
    End Sub
End Class
