''' <summary>
''' Works out where a magnifier box sits on the combined desktop and which part of the screen it
''' magnifies, all driven by the live mouse position. The constructor takes the bounding rectangle
''' of all monitors, and the BoxSize setter derives padding and per-axis lock flags from it, so both
''' must be set before the box is positioned. Reading Location runs MoveBox, which nudges the box
''' one pixel at a time until the cursor rests just outside its padded edge, and then
''' ScreenMarginAdjustment keeps a margin from the screen edge. ZoomOrigion and ZoomCursorLocation
''' give the top-left of the captured region, clamped to the desktop, and the cursor's position
''' inside that region.
''' </summary>
Public Class clsLayout

    ''' <summary>
    ''' Last cursor position MoveBox reacted to; it starts at (0,0), so the first read of Location
    ''' moves the box unless the cursor is exactly there.
    ''' </summary>
    Private _Cursor As New Point()
    Private _ULScreen As New Point()
    Private _LRScreen As New Point()
    Private _BoxLocation As New Point()
    ''' <summary>
    ''' Set only by the BoxSize setter: when the padded box is wider or taller than the desktop,
    ''' that axis is centred rather than moved.
    ''' </summary>
    Private _BoxLocationXLocked As Boolean = False
    Private _BoxLocationYLocked As Boolean = False
    ''' <summary>
    ''' Extra shift added to the cursor's default spot inside the zoomed image; set through the
    ''' ZoomCursorOffset sub.
    ''' </summary>
    Private _ZoomCursorOffset As New Point()
    Private _BoxSize As New Size()

    Public ZoomFactor As Single
    ''' <summary>
    ''' Width in pixels of the dead band just outside the padded box where the cursor causes no
    ''' movement on that axis.
    ''' </summary>
    Const _MouseBoxBuffer = 5

    Sub New(ByVal ZoomFactor As Single, ByVal BoxLocation As Point, ByVal BoxSize As Size)
        Dim Screen As Screen


        Me.ZoomFactor = ZoomFactor
        _BoxLocation = BoxLocation


        ' Builds the union of all monitor bounds; because both corners start at (0,0), the result
        ' always includes the origin.
        For Each Screen In Screen.AllScreens
            If _ULScreen.Y > Screen.Bounds.Top Then _ULScreen.Y = Screen.Bounds.Top
            If _ULScreen.X > Screen.Bounds.Left Then _ULScreen.X = Screen.Bounds.Left
            If _LRScreen.Y < Screen.Bounds.Bottom Then _LRScreen.Y = Screen.Bounds.Bottom
            If _LRScreen.X < Screen.Bounds.Right Then _LRScreen.X = Screen.Bounds.Right
        Next

        ' Goes through the setter after the screen bounds exist, because the lock flags compare
        ' the padded box against them.
        Me.BoxSize = BoxSize

    End Sub

#Region "Screen Properties"
    Public ReadOnly Property ScreenSize() As Size
        Get
            Return New Size(_LRScreen.X - _ULScreen.X, _LRScreen.Y - _ULScreen.Y)
        End Get
    End Property
    Private ReadOnly Property _ULZoomableArea() As Point
        Get
            Return _ULScreen
        End Get
    End Property
    Private ReadOnly Property _LRZoomableArea() As Point
        Get
            ' The last allowed origin, chosen so the captured ZoomSize region still ends at the
            ' lower-right screen edge.
            Return _LRScreen - ZoomSize
        End Get
    End Property
#End Region

#Region "Zoom Origin"
    Public ReadOnly Property DefaultZoomOrigion() As Point
        Get
            ' Centres the capture on the cursor, e.g. cursor (500,400) with ZoomSize 200x150 gives
            ' (400,325); Single halves are rounded to Integer.
            Return Windows.Forms.Cursor.Position - New Point(ZoomSize.Width / 2, ZoomSize.Height / 2)
        End Get
    End Property

    Public ReadOnly Property ZoomOrigion() As Point
        Get
            ' Clamps each axis to the zoomable range, e.g. cursor X 50 gives default X -50, which
            ' becomes 0 when the left edge is 0.
            ZoomOrigion = DefaultZoomOrigion
            If ZoomOrigion.X < _ULZoomableArea.X Then
                ZoomOrigion.X = _ULZoomableArea.X
            ElseIf ZoomOrigion.X > _LRZoomableArea.X Then
                ZoomOrigion.X = _LRZoomableArea.X
            End If
            If ZoomOrigion.Y < _ULZoomableArea.Y Then
                ZoomOrigion.Y = _ULZoomableArea.Y
            ElseIf ZoomOrigion.Y > _LRZoomableArea.Y Then
                ZoomOrigion.Y = _LRZoomableArea.Y
            End If
        End Get
    End Property
    Public Sub ZoomCursorOffset(ByVal X As Integer, ByVal Y As Integer)
        _ZoomCursorOffset = New Point(X, Y)
    End Sub
    Public ReadOnly Property DefaultZoomCursorLocation() As Point
        Get
            Return New Point(ZoomSize.Width / 2, ZoomSize.Height / 2) + _ZoomCursorOffset
        End Get
    End Property
    ''' <summary>
    ''' The cursor's position inside the captured region; away from the edges it is the centre plus
    ''' _ZoomCursorOffset, and it moves off-centre when ZoomOrigion has been clamped.
    ''' </summary>
    Public ReadOnly Property ZoomCursorLocation() As Point
        Get
            Dim DefaultOffset As New Point(0, 0)
            Dim CursorPosition As Point = Windows.Forms.Cursor.Position
            ' Adds how far the cursor is past the clamp line, e.g. cursor X 50, left edge 0, half
            ' width 100 gives -50, so the cursor is drawn at 100 - 50 = 50.
            If CursorPosition.X < _ULZoomableArea.X + (ZoomSize.Width / 2) Then
                DefaultOffset.X = CursorPosition.X - (_ULZoomableArea.X + (ZoomSize.Width / 2))
            ElseIf CursorPosition.X > _LRZoomableArea.X + (ZoomSize.Width / 2) Then
                DefaultOffset.X = CursorPosition.X - (_LRZoomableArea.X + (ZoomSize.Width / 2))
            End If

            If CursorPosition.Y < _ULZoomableArea.Y + (ZoomSize.Height / 2) Then
                DefaultOffset.Y = CursorPosition.Y - (_ULZoomableArea.Y + (ZoomSize.Height / 2))
            ElseIf CursorPosition.Y > _LRZoomableArea.Y + (ZoomSize.Height / 2) Then
                DefaultOffset.Y = CursorPosition.Y - (_LRZoomableArea.Y + (ZoomSize.Height / 2))
            End If
            Return DefaultZoomCursorLocation + DefaultOffset
        End Get
    End Property
#End Region

    Public ReadOnly Property ZoomSize() As Size
        Get
            ' The source region is the box shrunk by the zoom, e.g. a 400x300 box at ZoomFactor 2
            ' captures 200x150; a ZoomFactor of 0 makes the Integer conversion overflow.
            Return New Size(_BoxSize.Width / ZoomFactor, _BoxSize.Height / ZoomFactor)
        End Get
    End Property
    Public ReadOnly Property ZoomArea() As Rectangle
        Get
            Return New Rectangle(New Point(0, 0), ZoomSize)
        End Get
    End Property
    Public WriteOnly Property BoxSize() As Size
        Set(ByVal value As Size)
            _BoxSize = value
            ' The lock flags are computed only here, so changing ZoomFactor afterwards leaves them
            ' out of date until BoxSize is set again.
            If _BoxSize.Width + (BoxPadding.Width * 2) > _LRScreen.X - _ULScreen.X Then
                _BoxLocationXLocked = True
            Else
                _BoxLocationXLocked = False
            End If
            If _BoxSize.Height + (BoxPadding.Height * 2) > _LRScreen.Y - _ULScreen.Y Then
                _BoxLocationYLocked = True
            Else
                _BoxLocationYLocked = False
            End If
        End Set
    End Property
    Private ReadOnly Property BoxPadding() As Size
        Get
            ' e.g. a 340-pixel-wide box at ZoomFactor 2 gives 340 / 3.4 = 100 pixels of horizontal
            ' padding.
            Return New Size(_BoxSize.Width / (ZoomFactor * 1.7), _BoxSize.Height / (ZoomFactor * 1.7))
        End Get
    End Property

#Region "Internal Screen Margins"
    ''' <summary>
    ''' On each unlocked axis, keeps twice the padding between the box and the screen edge on the
    ''' side where the cursor lies relative to the box centre.
    ''' </summary>
    Private Sub ScreenMarginAdjustment()
        If Not (_BoxLocationXLocked) Then
            If MouseLocation.Contains("L") Then
                If _BoxLocation.X - (BoxPadding.Width * 2) < _ULScreen.X Then _BoxLocation.X = _ULScreen.X + (BoxPadding.Width * 2)
            End If
            If MouseLocation.Contains("R") Then
                If (_BoxLocation.X + _BoxSize.Width) + (BoxPadding.Width * 2) > _LRScreen.X Then
                    _BoxLocation.X = (_LRScreen.X - _BoxSize.Width) - (BoxPadding.Width * 2)
                End If
            End If

        End If
        If Not (_BoxLocationYLocked) Then
            If MouseLocation.Contains("T") Then
                If _BoxLocation.Y - (BoxPadding.Height * 2) < _ULScreen.Y Then _BoxLocation.Y = _ULScreen.Y + BoxPadding.Height * 2
            End If
            If MouseLocation.Contains("B") Then
                If (_BoxLocation.Y + _BoxSize.Height) + (BoxPadding.Height * 2) > _LRScreen.Y Then
                    _BoxLocation.Y = (_LRScreen.Y - _BoxSize.Height) - (BoxPadding.Height * 2)
                End If
            End If
        End If
    End Sub
#End Region

    Public Property Location() As Point
        Get
            ' Reading Location is not passive: it may move the box toward or away from the current
            ' cursor first.
            MoveBox()
            Return _BoxLocation
        End Get
        Set(ByVal Value As Point)
            ' A locked axis ignores the requested value and centres the box on the desktop;
            ' otherwise the box is held at least one padding inside the screen.
            If _BoxLocationXLocked Then
                _BoxLocation.X = ((_LRScreen.X + _ULScreen.X) / 2) - (_BoxSize.Width / 2)
            ElseIf Value.X - BoxPadding.Width < _ULScreen.X Then
                _BoxLocation.X = _ULScreen.X + BoxPadding.Width
            ElseIf Value.X + _BoxSize.Width + BoxPadding.Width > _LRScreen.X Then
                _BoxLocation.X = (_LRScreen.X - _BoxSize.Width) - BoxPadding.Width
            Else
                _BoxLocation.X = Value.X
            End If

            If _BoxLocationYLocked Then
                _BoxLocation.Y = ((_LRScreen.Y + _ULScreen.Y) / 2) - (_BoxSize.Height / 2)
            ElseIf Value.Y - BoxPadding.Height < _ULScreen.Y Then
                _BoxLocation.Y = _ULScreen.Y + BoxPadding.Height
            ElseIf Value.Y + _BoxSize.Height + BoxPadding.Height > _LRScreen.Y Then
                _BoxLocation.Y = (_LRScreen.Y - _BoxSize.Height) - BoxPadding.Height
            Else
                _BoxLocation.Y = Value.Y
            End If

        End Set
    End Property

#Region "Moving the Box"
    Private Sub MoveBox()
        ' Skips all work until the cursor has moved since the last call.
        If _Cursor = Windows.Forms.Cursor.Position Then Exit Sub
        Dim MovementIncriment As Point
        Dim MouseLocationString As String

        _Cursor = Windows.Forms.Cursor.Position
        MouseLocationString = MouseLocation()

        ' Loops while the cursor is far outside the padded box on some axis (O), or both axes
        ' carry a tag (length 6); it stops once the cursor is in the 5-pixel band on one axis and
        ' not far outside on the other.
        Do While MouseLocationString.Contains("O") Or MouseLocationString.Length > 4
            With MouseLocationString
                MovementIncriment = _BoxLocation
                ' Cursor inside the padded span: the box moves one pixel away from it, e.g. a
                ' cursor left of centre moves the box right.
                If .Contains("IX") Then
                    If .Contains("L") Then MovementIncriment.X += 1
                    If .Contains("R") Then MovementIncriment.X -= 1
                End If
                If .Contains("IY") Then
                    If .Contains("T") Then MovementIncriment.Y += 1
                    If .Contains("B") Then MovementIncriment.Y -= 1
                End If
                ' Cursor far outside: the box moves one pixel toward it.
                If .Contains("OX") Then
                    If .Contains("L") Then MovementIncriment.X -= 1
                    If .Contains("R") Then MovementIncriment.X += 1
                End If
                If .Contains("OY") Then
                    If .Contains("T") Then MovementIncriment.Y -= 1
                    If .Contains("B") Then MovementIncriment.Y += 1
                End If
            End With

            Location = MovementIncriment
            ' Stops early only when the setter changed both requested coordinates, meaning the box
            ' is clamped on both axes.
            If Not (_BoxLocation.X = MovementIncriment.X) And Not (_BoxLocation.Y = MovementIncriment.Y) Then Exit Do

            MouseLocationString = MouseLocation()
        Loop
        ScreenMarginAdjustment()
    End Sub
    Private Function MouseLocation() As String

        MouseLocation = ""

        Dim CenterPoint As Point
        Dim YBufferTop, YBufferBottom, XBufferLeft, XBufferRight As Integer
        XBufferLeft = (_BoxLocation - BoxPadding).X
        XBufferRight = (_BoxLocation + BoxPadding + _BoxSize).X
        YBufferTop = (_BoxLocation - BoxPadding).Y
        YBufferBottom = (_BoxLocation + BoxPadding + _BoxSize).Y
        ' The centre of the box, not of the padded area, decides L/R and T/B.
        CenterPoint = New Point(_BoxSize.Width / 2, _BoxSize.Height / 2) + _BoxLocation

        If (Windows.Forms.Cursor.Position.X <= CenterPoint.X) Then
            MouseLocation &= "L"
        End If
        If (Windows.Forms.Cursor.Position.X > CenterPoint.X) Then
            MouseLocation &= "R"
        End If
        If (Windows.Forms.Cursor.Position.Y <= CenterPoint.Y) Then
            MouseLocation &= "T"
        End If
        If (Windows.Forms.Cursor.Position.Y > CenterPoint.Y) Then
            MouseLocation &= "B"
        End If

        ' The range is inclusive, so the padded edge counts as inside; points within 5 pixels
        ' beyond it get no X tag.
        Select Case Windows.Forms.Cursor.Position.X
            Case XBufferLeft To XBufferRight
                MouseLocation &= "IX"
            Case Is < XBufferLeft - _MouseBoxBuffer, Is > XBufferRight + _MouseBoxBuffer
                MouseLocation &= "OX"
        End Select


        Select Case Windows.Forms.Cursor.Position.Y
            Case YBufferTop To YBufferBottom
                MouseLocation &= "IY"
            Case Is < YBufferTop - _MouseBoxBuffer, Is > YBufferBottom + _MouseBoxBuffer
                MouseLocation &= "OY"
        End Select

    End Function
#End Region

End Class
