Imports System.Windows.Forms

''' <summary>
''' All state is module-level, so every caller shares one set of pressed keys, sort weights, wrapper
''' and separator.
''' </summary>
Public Module KeyPressDecoder

    Public KeySeparator As String = "+"
    Private _PressedKeys(-1) As Integer
    ''' <summary>
    ''' Chr(0) in either slot means no character is written on that side.
    ''' </summary>
    Private _KeyWrapper() As Char = {Chr(0), Chr(0)}
    ''' <summary>
    ''' Maps a key code to a weight that is added to that code when sorting. Lower totals are listed
    ''' first.
    ''' </summary>
    Private _SortWeight As New Hashtable ' Create an index of keys that are listed first

    Public Property KeyWrapper() As String
        Get
            Return New String(_KeyWrapper)
        End Get
        Set(ByVal value As String)
            ' Only the first two characters are used, so "[]" gives "[Ctrl]+[A]". A value shorter
            ' than two characters throws IndexOutOfRangeException.
            _KeyWrapper(0) = value(0)
            _KeyWrapper(1) = value(1)
        End Set
    End Property

    Public WriteOnly Property ModifyKeySort(ByVal Key As Keys) As Integer
        Set(ByVal value As Integer)
            Dim key_int As Integer = Key
            ' The first weight set for a key stays. Later assignments are ignored until ClearAll
            ' empties the table.
            If Not _SortWeight.Contains(key_int) Then
                _SortWeight.Add(key_int, value)
            End If
        End Set
    End Property

    ' Returns an array of the keys currently pressed
    Public ReadOnly Property PressedKeys() As Keys()
        Get
            Return _PressedKeys
        End Get
    End Property

    ' Returns a string of the Hotkey
    Public Function ToString() As String
        Dim keys As String = ""
        ' Sorting rewrites _PressedKeys, so this call changes the order that PressedKeys and
        ' PressedKey return.
        Sort()
        For Each pressedkey As Integer In _PressedKeys
            ' Every key is prefixed with the separator and the leading one is stripped afterwards,
            ' so "+Ctrl+A" becomes "Ctrl+A". With no keys the result is "".
            keys &= KeySeparator
            If _KeyWrapper(0) <> Chr(0) Then keys &= _KeyWrapper(0)
            keys &= IntToString(pressedkey)
            If _KeyWrapper(1) <> Chr(0) Then keys &= _KeyWrapper(1)
        Next
        If keys.Length > KeySeparator.Length Then keys = keys.Substring(KeySeparator.Length)
        Return keys
    End Function

    ' The goal of a Hotkey string is it should always have at least one non-modify-key in the result
    ' We play the rules that the last presskey
    ' If no modify keys are used the last pressed key is the Hotkey
    ' If a modify key is used then the pressed "hotkey" is appended to the end
    ' Example
    ' Ctrl+Alt Go
    '             ^ Modify Control + Modify Alt        "Hotkey"   
    '   ^ First Modify Key     ^ Second Modify Key               ^ Combonation key (either set programmatically or the last most recent pressed key)
    ' so combonation keys are always modify keys, but a modify key can be a combonation key
    Public Function HotKeyString() As String
        ' Modifiers always appear in the fixed order Ctrl, Alt, Shift, Win, whatever the sort
        ' weights. When the non-modifier key is added, it comes last.
        Dim Keycodes As New ArrayList
        If Ctrl Then Keycodes.Add(Keys.ControlKey)
        If Alt Then Keycodes.Add(Keys.Menu)
        If Shift Then Keycodes.Add(Keys.ShiftKey)
        If Win Then Keycodes.Add(Keys.LWin)
        ' With no modifier and no other key held, Keys.None is listed and renders as "[No Key
        ' Pressed]".
        If Keycodes.Count = 0 And PressedKey = Keys.None Then Keycodes.Add(PressedKey) 'else remans 0 this is our hotkey
        If Not PressedKey = Keys.None Then Keycodes.Add(PressedKey) 'else remans 0 this is our hotkey
        Return HotKeyStringBuilder(Keycodes)
    End Function

    ''' <summary>
    ''' Builds from the given flags only. The pressed-key state is neither read nor changed.
    ''' </summary>
    Public Function HotKeyString(ByVal Ctrl As Boolean, ByVal Alt As Boolean, ByVal Shift As Boolean, ByVal Win As Boolean, ByVal Key As Keys) As String
        Dim Keycodes As New ArrayList
        If Ctrl = True Then Keycodes.Add(Keys.ControlKey)
        If Alt Then Keycodes.Add(Keys.Menu)
        If Shift Then Keycodes.Add(Keys.ShiftKey)
        If Win Then Keycodes.Add(Keys.LWin)
        If Keycodes.Count = 0 And Key = Keys.None Then Keycodes.Add(Key) 'else remans 0 this is our hotkey
        If Not Key = Keys.None Then Keycodes.Add(Key) 'else remans 0 this is our hotkey
        Return HotKeyStringBuilder(Keycodes)
    End Function

    ''' <summary>
    ''' Formats the same way as ToString but keeps list order. No sorting is applied.
    ''' </summary>
    Private Function HotKeyStringBuilder(ByVal KeysList As ArrayList) As String
        Dim keys As String = ""
        For Each pressedkey As Integer In KeysList
            keys &= KeySeparator
            If _KeyWrapper(0) <> Chr(0) Then keys &= _KeyWrapper(0)
            keys &= IntToString(pressedkey)
            If _KeyWrapper(1) <> Chr(0) Then keys &= _KeyWrapper(1)
        Next
        If keys.Length > KeySeparator.Length Then keys = keys.Substring(KeySeparator.Length)
        Return keys

    End Function

    ' Completly clears the Array
    Public Sub ClearAll()
        ReDim _PressedKeys(-1)
        ' ReDim without Preserve refills both slots with Chr(0), which turns the wrapper off.
        ' KeySeparator is not reset.
        ReDim _KeyWrapper(1)
        _SortWeight.Clear()
    End Sub

    ' Clears the Array of pressed keys
    Public Sub Clear()
        ReDim _PressedKeys(-1)
    End Sub

    Private Function IntToString(ByVal Key As Integer) As String
        ' Codes are Windows virtual-key values. The first matching Case wins, and an unlisted code
        ' renders as its number in brackets, so 300 gives "[300]".
        Select Case Key
            Case 0 : Return "[No Key Pressed]"
            Case 65 : Return "A"
            Case 66 : Return "B"
            Case 67 : Return "C"
            Case 68 : Return "D"
            Case 69 : Return "E"
            Case 70 : Return "F"
            Case 71 : Return "G"
            Case 72 : Return "H"
            Case 73 : Return "I"
            Case 74 : Return "J"
            Case 75 : Return "K"
            Case 76 : Return "L"
            Case 77 : Return "M"
            Case 78 : Return "N"
            Case 79 : Return "O"
            Case 80 : Return "P"
            Case 81 : Return "Q"
            Case 82 : Return "R"
            Case 83 : Return "S"
            Case 84 : Return "T"
            Case 85 : Return "U"
            Case 86 : Return "V"
            Case 87 : Return "W"
            Case 88 : Return "X"
            Case 89 : Return "Y"
            Case 90 : Return "Z"

                ' Number Keys
            Case 48 : Return "0"
            Case 49 : Return "1"
            Case 50 : Return "2"
            Case 51 : Return "3"
            Case 52 : Return "4"
            Case 53 : Return "5"
            Case 54 : Return "6"
            Case 55 : Return "7"
            Case 56 : Return "8"
            Case 57 : Return "9"

                ' Unique Keys
            Case 107 : Return "[Plus Sign]"
            Case 93 : Return "Apps"
            Case Keys.Alt : Return "Alt"   ' Should not be a pressed key
            Case 164 : Return "Alt"       ' Usually for the Right Alt
            Case 165 : Return "Alt"       ' Usually for the Right Alt
            Case 18 : Return "Alt"
            Case Keys.Back : Return "Backspace"
            Case 166 : Return "[Browser Back]"
            Case 171 : Return "[Browser Favorites]"
            Case 167 : Return "[Browser Foward]"
            Case 172 : Return "[Browser Home]"
            Case 168 : Return "[Browser Refresh]"
            Case 170 : Return "[Browser Search]"
            Case 169 : Return "[Browser Stop]"
            Case 20 : Return "[Caps Lock]"
            Case Keys.Control : Return "Ctrl"       ' Should not be a pressed key
            Case 162 : Return "Ctrl"          ' Usually for the Right Control
            Case 163 : Return "Ctrl"          ' Usually for the Right Control
            Case 17 : Return "Ctrl"
            Case 110 : Return "Decimal"
            Case 46 : Return "Delete"
            Case 111 : Return "/"
            Case 35 : Return "End"
            Case Keys.Enter : Return "Enter"
            Case Keys.Escape : Return "Esc"
            Case 112 : Return "F1"
            Case 113 : Return "F2"
            Case 114 : Return "F3"
            Case 115 : Return "F4"
            Case 116 : Return "F5"
            Case 117 : Return "F6"
            Case 118 : Return "F7"
            Case 119 : Return "F8"
            Case 120 : Return "F9"
            Case 121 : Return "F10"
            Case 122 : Return "F11"
            Case 123 : Return "F12"
            Case 124 : Return "F13"
            Case 125 : Return "F14"
            Case 126 : Return "F15"
            Case 127 : Return "F16"
            Case 128 : Return "F17"
            Case 129 : Return "F18"
            Case 130 : Return "F19"
            Case 131 : Return "F20"
            Case 132 : Return "F21"
            Case 133 : Return "F22"
            Case 134 : Return "F23"
            Case 135 : Return "F24"
            Case 47 : Return "Help"
            Case 36 : Return "Home"
            Case 45 : Return "Insert"
            Case 182 : Return "[App 1]"       ' warning may not be consistent across keyboards
            Case 183 : Return "[App 2]"       ' warning may not be consistent across keyboards
            Case 180 : Return "eMail"     ' warning may not be consistent across keyboards
            Case 1 : Return "[Left Mouse]"
            Case 4 : Return "[Middle Mouse]"
            Case 2 : Return "[Right Mouse]" ' known issue was clicking the right mouse displays the context menu and does not run my app but I know these codes are the same but issue dosen't replicate with shfit, ctrl, windows, (I being lazy may be a problem)
            Case 5 : Return "[Mouse 4]" 'thumb front
            Case 6 : Return "[Mouse 5]" 'thumb back
            Case 37 : Return "Left"
            Case 39 : Return "Right"
            Case 38 : Return "Up"
            Case 40 : Return "Down"
            Case 91 : Return "Win"     ' Should not be a pressed key
            Case 92 : Return "Win"     ' Should not be a pressed key
            Case 176 : Return "[Next Track]" ' warning may not be consistent across keyboards
            Case 179 : Return "Play"        ' warning may not be consistent across keyboards
            Case 177 : Return "[Previous Track]"   ' warning may not be consistent across keyboards
            Case 178 : Return "Stop"     ' warning may not be consistent across keyboards
            Case 106 : Return "*"
            Case 144 : Return "[Num Lock]"
            Case 96 : Return "[NumPad 0]"
            Case 97 : Return "[NumPad 1]"
            Case 98 : Return "[NumPad 2]"
            Case 99 : Return "[NumPad 3]"
            Case 100 : Return "[NumPad 4]"
            Case 101 : Return "[NumPad 5]"
            Case 102 : Return "[NumPad 6]"
            Case 103 : Return "[NumPad 7]"
            Case 104 : Return "[NumPad 8]"
            Case 105 : Return "[NumPad 9]"
            Case 34 : Return "[Page Down]"
            Case 33 : Return "[Page Up]"
            Case 19 : Return "[Break Pause]" ' warning may not be consistent across keyboards
            Case 250 : Return "Play"       ' warning may not be consistent across keyboards
            Case 44 : Return "[Print Screen]"
            Case 13 : Return "Enter"
            Case 145 : Return "[Scroll Lock]"
            Case Keys.Shift : Return "Shift"   ' Should not be a pressed key
            Case 160 : Return "Shift"           ' Usually for the Right Shift
            Case 161 : Return "Shift"           ' Usually for the Right Shift
            Case 16 : Return "Shift"
            Case 32 : Return "Space"
            Case 109 : Return "[Minus Sign]"
            Case 9 : Return "Tab"
            Case 174 : Return "[Volumn Down]"
            Case 173 : Return "Mute"   ' claims to be volumn mute but I think it is just mute the audio volumn does not change
            Case 175 : Return "[Volumn Up]"
            Case 251 : Return "Zoom"
            Case 226 : Return "\"  ' this is <> key not \ but it is the best I could come up with
            Case 221 : Return "]"  ' americanized keyboard
            Case 188 : Return "," ' americanized keyboard (after M) on international keyboards it is (<) after M
            Case 189 : Return "[Dash]" ' americanized keyboard Hyphen
            Case 219 : Return "[" ' americanized keyboard
            Case 190 : Return "Period" ' americanized keyboard Poriod
            Case 220 : Return "\" ' americanized keyboard
            Case 187 : Return "="
            Case 191 : Return "?" ' americanized keyboard
            Case 222 : Return "'" '' americanized keyboard
            Case 186 : Return ";" ' americanized keyboard
            Case 192 : Return "`" '' americanized keyboard
            Case Else : Return "[" & Key & "]"
        End Select
    End Function

    ' If Key is a new Integer then it adds it to the Pressed Keys Array
    ' Returns the Pressed Keys current value as a string
    Public Function KeyDown(ByVal Key As Integer) As String
        If Not PreviouslyPressed(Key) Then
            ' ReDim Preserve to the old length raises the upper bound by one, so the array grows
            ' by exactly one slot for the new key.
            ReDim Preserve _PressedKeys(_PressedKeys.Length)
            _PressedKeys(_PressedKeys.Length - 1) = Key
        End If
        ' Returns only this key's name, not the whole hotkey string.
        Return IntToString(Key)
    End Function

    ' If Key is a new Integer then it adds it to the Pressed Keys Array
    ' Returns the Pressed Keys current value as a string
    Public Function KeyDown(ByVal e As KeyEventArgs) As String
        ' KeyCode excludes modifier flags, so holding Ctrl arrives as ControlKey (17).
        Return KeyDown(e.KeyCode)
    End Function

    ' Removes Key integer from the Pressed Keys Array
    ' Returns the Pressed Keys current value as a string
    Public Function KeyUp(ByVal e As KeyEventArgs) As String
        ' Removal matches the exact key code rather than the name. The remaining keys keep their
        ' order until ToString re-sorts them.
        Dim OldPK() As Integer = _PressedKeys
        ReDim _PressedKeys(-1)
        For Each pressedkey As Integer In OldPK
            If Not pressedkey = e.KeyCode Then KeyDown(pressedkey)
        Next
        Return ToString()
    End Function

    ' Checks the current PressKeysArray == Key then
    ' If any matchs then return True
    ' Otherwise return False
    Private Function PreviouslyPressed(ByVal Key As Integer) As Boolean
        ' Keys count as the same when their display names match. Left, right and generic Shift
        ' (160, 161, 16) share a single entry, and 179 and 250 both read "Play". The first code
        ' stored stays in the array.
        For Each pressedkey As Integer In _PressedKeys
            If IntToString(pressedkey) = IntToString(Key) Then
                Return True
            End If
        Next
        Return False
    End Function

    ' Change the order of the pressed keys based on user set values
    Private Sub Sort()
        ' Each pressed key gets a sort value of its code plus any weight. Unweighted keys keep
        ' their code, so by default Shift (16) comes before Ctrl (17), and both come before A
        ' (65). A weight of -100 on Ctrl gives -83 and lists it first.
        Dim KeySorting As New Hashtable         ' create a temp sorting table
        Dim KeyLookUp As New Hashtable          ' temp table to link the real key code with the sorting key code
        Dim SortingList As New ArrayList        ' temp list hope array of sorted numbers
        For Each pressedKey As Integer In _PressedKeys      ' add all the pressed keys
            KeySorting.Add(pressedKey, pressedKey)
        Next
        For Each k As Integer In _SortWeight.Keys
            If KeySorting.Contains(k) Then      ' if we are using the key that has a set weight
                KeySorting(k) = k + _SortWeight(k) ' add the weight to it
            End If
        Next
        ReDim _PressedKeys(-1)                          ' reset the array
        For Each KeyCode As Object In KeySorting.Keys
            ' Sort values must be unique. If a weight makes one key's value equal another pressed
            ' key's value, Add throws ArgumentException: Ctrl (17) weighted 48 collides with A
            ' (65).
            KeyLookUp.Add(KeySorting(KeyCode), KeyCode)     ' create an index of which real key code is home to the sort code
        Next
        For Each SortValue As Integer In KeyLookUp.Keys     ' add all index value to out sorted list
            SortingList.Add(SortValue)
        Next
        SortingList.Sort()      ' sort the list lowest to highest
        For Each s As Integer In SortingList            ' for each number in order => convert back to real value from sort values
            ' Rebuilding through KeyDown runs the same-name check again. The codes are already
            ' unique at this point.
            KeyDown(KeyLookUp(s))
        Next
    End Sub

    ' Returns if the Control Modify Key is pressed
    Public ReadOnly Property Ctrl() As Boolean
        Get
            ' Each modifier check renders the full string, so reading Ctrl, Alt, Shift or Win also
            ' re-sorts _PressedKeys. The test is a text match on the rendered names.
            If ToString().Contains("Ctrl") Then Return True
            Return False
        End Get
    End Property

    ' Returns if the Alt Modify Key is pressed
    Public ReadOnly Property Alt() As Boolean
        Get
            If ToString().Contains("Alt") Then Return True
            Return False
        End Get
    End Property

    ' Returns if the Shif Modify Key is pressed
    Public ReadOnly Property Shift() As Boolean
        Get
            If ToString().Contains("Shift") Then Return True
            Return False
        End Get
    End Property

    ' Returns if the Windows Modify Key is pressed
    Public ReadOnly Property Win() As Boolean
        Get
            If ToString().Contains("Win") Then Return True
            Return False
        End Get
    End Property

    Public ReadOnly Property PressedKey() As Keys
        Get
            ' Returns the first non-modifier key in current array order. After any ToString call
            ' that is sorted order, not press order. Returns Keys.None when only modifiers are
            ' held.
            For Each keyi As Integer In _PressedKeys
                If IntToString(keyi) <> "Ctrl" And IntToString(keyi) <> "Alt" And IntToString(keyi) <> "Shift" And IntToString(keyi) <> "Win" Then
                    Return keyi
                End If
            Next
            Return Keys.None
        End Get
    End Property

End Module
