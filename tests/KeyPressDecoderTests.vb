''' <summary>
''' The decoder keeps its state in one module, shared with the Magnifier's tests, so each test
''' starts from a clean state.
''' </summary>
Public Class KeyPressDecoderTests

    ''' <summary>
    ''' xUnit builds a new instance for each test, so this runs before every one; the separator is
    ''' set here because ClearAll leaves it as it was, as K4 shows.
    ''' </summary>
    Public Sub New()
        Decoder.ClearAll()
        Decoder.KeySeparator = "+"
    End Sub

    <Fact>
    Public Sub K1_HeldKeysAsAKeyString()
        ' Held keys are listed by code, not by press order: ControlKey 17, A 65 and LShiftKey 160
        ' give Ctrl+A+Shift, and the second A adds nothing.
        Decoder.KeyDown(Keys.A)
        Decoder.KeyDown(New KeyEventArgs(Keys.ControlKey Or Keys.Control))
        Decoder.KeyDown(Keys.LShiftKey)
        Decoder.KeyDown(Keys.RShiftKey) ' the same name as LShiftKey: held once
        Decoder.KeyDown(Keys.A)
        Assert.Equal("Ctrl+A+Shift", Decoder.ToString())
        ' KeyUp releases LShiftKey, the code held for Shift, and returns the string of what is
        ' still held.
        Assert.Equal("Ctrl+A", Decoder.KeyUp(New KeyEventArgs(Keys.LShiftKey)))

        Decoder.KeySeparator = " - "
        Decoder.KeyWrapper = "[]"
        ' The weight is added to the code when the string is built, also for a key already held: A
        ' sorts at 65 - 100 = -35, before Ctrl at 17 and 300 at 300.
        Decoder.ModifyKeySort(Keys.A) = -100
        Decoder.KeyDown(300)
        Assert.Equal("[A] - [Ctrl] - [[300]]", Decoder.ToString())
    End Sub

    <Fact>
    Public Sub K2_HotKeyStringFromTheHeldKeys()
        Assert.Equal("[No Key Pressed]", Decoder.HotKeyString())
        Decoder.KeyDown(Keys.B)
        Assert.Equal("B", Decoder.HotKeyString()) ' no modifier held: the key alone
        ' B is already held; the hot key string orders the modifiers Ctrl, Alt, Shift, Win
        ' whatever the press order, and PressedKey is A, the lowest non-modifier code.
        For Each Key As Keys In {Keys.B, Keys.ShiftKey, Keys.LWin, Keys.Menu, Keys.ControlKey, Keys.A}
            Decoder.KeyDown(Key)
        Next
        Assert.True(Decoder.Ctrl And Decoder.Alt And Decoder.Shift And Decoder.Win)
        Assert.Equal(Keys.A, Decoder.PressedKey)
        Assert.Equal("Ctrl+Alt+Shift+Win+A", Decoder.HotKeyString())
    End Sub

    <Fact>
    Public Sub K3_HotKeyStringFromGivenFlagsLeavesTheStateAlone()
        Decoder.KeyDown(Keys.Menu)
        Assert.Equal("Ctrl+Shift+H", Decoder.HotKeyString(True, False, True, False, Keys.H))
        Assert.Equal("Alt+Win+F1", Decoder.HotKeyString(False, True, False, True, Keys.F1))
        Assert.Equal("[No Key Pressed]", Decoder.HotKeyString(False, False, False, False, Keys.None))
        Assert.Equal("H", Decoder.HotKeyString(False, False, False, False, Keys.H))
        Assert.Equal("Alt", Decoder.ToString())
    End Sub

    <Fact>
    Public Sub K4_ClearForgetsTheKeysAndClearAllTheWrapperAndWeights()
        ' Clear forgets only the held keys and keeps separator, wrapper and weight; ClearAll also
        ' drops wrapper and weight but keeps the separator "-".
        Decoder.KeySeparator = "-"
        Decoder.KeyWrapper = "<>"
        Decoder.ModifyKeySort(Keys.A) = -100
        Decoder.KeyDown(Keys.ControlKey)
        Decoder.KeyDown(Keys.A)
        Decoder.Clear()
        Assert.Equal("", Decoder.ToString())
        Decoder.KeyDown(Keys.ControlKey)
        Decoder.KeyDown(Keys.A)
        Assert.Equal("<A>-<Ctrl>", Decoder.ToString())
        Decoder.ClearAll()
        Assert.Equal("", Decoder.ToString())
        Decoder.KeyDown(Keys.ControlKey)
        Decoder.KeyDown(Keys.A)
        Assert.Equal("Ctrl-A", Decoder.ToString())
    End Sub

    <Fact>
    Public Sub OnlyModifiersHeldGiveNoPressedKeyAndNoKeyInTheHotKey()
        Decoder.KeyDown(Keys.ShiftKey)
        Decoder.KeyDown(Keys.RControlKey)
        Assert.Equal(Keys.None, Decoder.PressedKey)
        Assert.Equal("Ctrl+Shift", Decoder.HotKeyString())
        Decoder.KeyDown(Keys.F5)
        Decoder.KeyDown(Keys.Escape)
        Assert.Equal("Ctrl+Shift+Esc", Decoder.HotKeyString()) ' the first non-modifier in sorted order
    End Sub

    <Fact>
    Public Sub KeysWithOneNameAreHeldOnceAndKeyUpMatchesTheExactCode()
        ' MediaPlayPause and 250 share the name Play, and LMenu and RMenu share the name Alt, so
        ' two keys are held, each as the first code given; KeyUp of RMenu releases nothing because
        ' LMenu is the held code.
        Decoder.KeyDown(Keys.MediaPlayPause)
        Decoder.KeyDown(250) ' also "Play"
        Decoder.KeyDown(Keys.LMenu)
        Decoder.KeyDown(Keys.RMenu)
        Assert.Equal(2, Decoder.PressedKeys.Length)
        Assert.Equal("Alt+Play", Decoder.KeyUp(New KeyEventArgs(Keys.RMenu)))
        Assert.Equal("Play", Decoder.KeyUp(New KeyEventArgs(Keys.LMenu)))
    End Sub

    <Fact>
    Public Sub TheFirstWeightStaysAndAWeightOntoAnotherHeldCodeCollides()
        ' The second weight is ignored: with 100, Ctrl sorts at 117, after A at 65.
        Decoder.ModifyKeySort(Keys.ControlKey) = 100
        Decoder.ModifyKeySort(Keys.ControlKey) = -100
        Decoder.KeyDown(Keys.ControlKey)
        Decoder.KeyDown(Keys.A)
        Assert.Equal("A+Ctrl", Decoder.ToString())
        Decoder.ClearAll()
        Decoder.ModifyKeySort(Keys.ControlKey) = 48 ' 17 + 48 = 65, the code of A
        Decoder.KeyDown(Keys.ControlKey)
        Decoder.KeyDown(Keys.A)
        ' Equal sort values throw only when the string is built, not at KeyDown.
        Assert.Throws(Of ArgumentException)(Function() Decoder.ToString())
    End Sub

End Class
