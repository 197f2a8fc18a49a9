''' <summary>
''' The short example of KeyPressDecoder: presses the keys given on the command line, in order, and
''' prints what the decoder makes of them.
''' </summary>
Module Program

    Const Usage As String = "usage: KeyPressDecoderExample [--separator S] [--wrapper XY] [--weight KEY=N]... KEY... (KEY: a Keys name such as ControlKey, Menu, LWin, A, or a key code)"

    ''' <summary>
    ''' Returns 0 after printing, or 2 through Fail for any argument it cannot use or when no key is
    ''' given.
    ''' </summary>
    Function Main(ByVal args() As String) As Integer
        Dim Pressed As New List(Of Keys)
        Dim Key As Keys
        Try
            ' An option moves i past its value, so a missing value makes args(i) throw, and the
            ' Catch turns that into the usage exit.
            For i As Integer = 0 To args.Length - 1
                Select Case args(i)
                    Case "--separator" : i += 1 : KeyPressDecoder.KeyPressDecoder.KeySeparator = args(i)
                    Case "--wrapper" : i += 1 : KeyPressDecoder.KeyPressDecoder.KeyWrapper = args(i)
                    Case "--weight"
                        i += 1
                        ' KEY=N is split at the equals sign; without one, Weight(1) throws and
                        ' ends in the Catch.
                        Dim Weight() As String = args(i).Split("="c)
                        If Not [Enum].TryParse(Weight(0), True, Key) Then Return Fail()
                        KeyPressDecoder.KeyPressDecoder.ModifyKeySort(Key) = Weight(1)
                    Case Else
                        ' TryParse takes a Keys name in any letter case, or a number such as 300
                        ' that has no Keys name.
                        If Not [Enum].TryParse(args(i), True, Key) Then Return Fail()
                        Pressed.Add(Key)
                End Select
            Next
        Catch ' an option without its value, or with one it cannot take
            Return Fail()
        End Try
        If Pressed.Count = 0 Then Return Fail()

        ' Key is the loop variable, so after the loop it holds the last key given, which the KeyUp
        ' and HotKeyString lines below use.
        For Each Key In Pressed
            KeyPressDecoder.KeyPressDecoder.KeyDown(Key)
        Next
        Console.WriteLine(KeyPressDecoder.KeyPressDecoder.ToString())
        Console.WriteLine(KeyPressDecoder.KeyPressDecoder.HotKeyString())
        Console.WriteLine(KeyPressDecoder.KeyPressDecoder.KeyUp(New KeyEventArgs(Key)))
        Console.WriteLine(KeyPressDecoder.KeyPressDecoder.HotKeyString(True, False, True, False, Key))
        ' ClearAll forgets the held keys, so the last line prints an empty line.
        KeyPressDecoder.KeyPressDecoder.ClearAll()
        Console.WriteLine(KeyPressDecoder.KeyPressDecoder.ToString())
        Return 0
    End Function

    Private Function Fail() As Integer
        Console.Error.WriteLine(Usage)
        Return 2
    End Function

End Module
